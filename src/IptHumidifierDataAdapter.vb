''' <summary>
''' Humidifier adapter contract: Update and a total count, plus Fill and FillPage overloads that
''' take either a plain DataSet or a ptHumidifierDataSet.
''' </summary>
Public Interface IptHumidifierDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptHumidifierDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Has the same parameter types as Fill(ptHumidifierDataSet, Long), and VB cannot overload on
	''' return type alone, so this Boolean variant has its own name.
	''' </summary>
	Function FillByHumidifierID(ByVal dataSet As ptHumidifierDataSet, ByVal humidifierID As Long) As Boolean
	Function Fill(ByVal dataSet As ptHumidifierDataSet) As Integer
	Function Fill(ByVal dataSet As ptHumidifierDataSet, ByVal humidifierID As Long) As Integer
End Interface
