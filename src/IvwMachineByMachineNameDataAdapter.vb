' Machine-by-name view adapter contract: a settable Filter string, Fill and FillPage for either
' vwMachineByMachineNameDataSet or a plain DataSet, and a count, paged fill and whole fill that
' take one name string.
Imports System.Data

Public Interface IvwMachineByMachineNameDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwMachineByMachineNameDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By MachineName Methods"

	''' <summary>
	''' Takes the same strMachineName as the FillPage and Fill overloads below, so one value drives
	''' the count and both fills.
	''' </summary>
	Function GetRecordCount(ByVal strMachineName As String) As Integer

	''' <summary>
	''' Takes the name first, then the Integer paging pair; the extra String argument separates this
	''' overload from FillPage(ds, startRow, maxRows).
	''' </summary>
	Function FillPage(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal strMachineName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal strMachineName As String) As Integer

#End Region

End Interface
