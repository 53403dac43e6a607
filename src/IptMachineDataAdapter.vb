''' <summary>
''' Machine adapter contract: Update and a total count, plus Fill and FillPage overloads that take
''' either a plain DataSet or a ptMachineDataSet.
''' </summary>
Public Interface IptMachineDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptMachineDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Has the same parameter types as Fill(ptMachineDataSet, Long), and VB cannot overload on
	''' return type alone, so this Boolean variant has its own name.
	''' </summary>
	Function FillByMachineID(ByVal dataSet As ptMachineDataSet, ByVal machineID As Long) As Boolean
	Function Fill(ByVal dataSet As ptMachineDataSet) As Integer
	Function Fill(ByVal dataSet As ptMachineDataSet, ByVal machineID As Long) As Integer
End Interface
