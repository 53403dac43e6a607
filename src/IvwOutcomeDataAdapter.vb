' Outcome view adapter contract: a settable Filter string, Fill and FillPage for either
' vwOutcomeDataSet or a plain DataSet, and a count, paged fill and whole fill that take one active
' flag.
Imports System.Data

Public Interface IvwOutcomeDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwOutcomeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwOutcomeDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By IsActive Methods"

	''' <summary>
	''' The flag is spelled boolIsActive here, and calls that use named arguments must match that
	''' spelling.
	''' </summary>
	Function GetRecordCount(ByVal boolIsActive As Boolean) As Integer

	''' <summary>
	''' Takes four arguments with the Boolean second, against three for FillPage(ds, startRow,
	''' maxRows), so the two overloads differ by arity.
	''' </summary>
	Function FillPage(ByVal dataSet As vwOutcomeDataSet, ByVal boolIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwOutcomeDataSet, ByVal boolIsActive As Boolean) As Integer

#End Region

End Interface
