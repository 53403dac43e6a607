''' <summary>
''' Outcome adapter contract: Update and a total count, plus Fill and FillPage overloads that take
''' either a plain DataSet or a ptOutcomeDataSet.
''' </summary>
Public Interface IptOutcomeDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptOutcomeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Has the same parameter types as Fill(ptOutcomeDataSet, Long), and VB cannot overload on
	''' return type alone, so this Boolean variant has its own name.
	''' </summary>
	Function FillByOutcomeID(ByVal dataSet As ptOutcomeDataSet, ByVal outcomeID As Long) As Boolean
	Function Fill(ByVal dataSet As ptOutcomeDataSet) As Integer
	Function Fill(ByVal dataSet As ptOutcomeDataSet, ByVal outcomeID As Long) As Integer
End Interface
