''' <summary>
''' Stage adapter contract: Update and a total count, plus Fill and FillPage overloads that take
''' either a plain DataSet or a ptStageDataSet.
''' </summary>
Public Interface IptStageDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Has the same parameter types as Fill(ptStageDataSet, Long), and VB cannot overload on return
	''' type, so this Boolean variant has its own name.
	''' </summary>
	Function FillByStageID(ByVal dataSet As ptStageDataSet, ByVal stageID As Long) As Boolean
	Function Fill(ByVal dataSet As ptStageDataSet) As Integer
	Function Fill(ByVal dataSet As ptStageDataSet, ByVal stageID As Long) As Integer
End Interface
