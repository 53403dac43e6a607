' Machine view adapter contract: a settable Filter string, Fill and FillPage for either
' vwMachineDataSet or a plain DataSet, and a count, paged fill and whole fill that take one active
' flag.
Imports System.Data

Public Interface IvwMachineDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwMachineDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwMachineDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Active Methods"

	''' <summary>
	''' The flag is named active here, not blnActive, and calls that use named arguments must use
	''' that spelling.
	''' </summary>
	Function GetRecordCount(ByVal active As Boolean) As Integer

	''' <summary>
	''' The Boolean comes second, with the Integer paging pair after it; this four-argument form
	''' differs from FillPage(ds, startRow, maxRows) by arity.
	''' </summary>
	Function FillPage(ByVal dataSet As vwMachineDataSet, ByVal active As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwMachineDataSet, ByVal active As Boolean) As Integer

#End Region
End Interface
