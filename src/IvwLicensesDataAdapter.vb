' License view adapter contract: a settable Filter string, Fill and FillPage for either
' vwLicensesDataSet or a plain DataSet, and a count, paged fill and whole fill that take key and
' value strings.
Imports System.Data

Public Interface IvwLicensesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwLicensesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwLicensesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Key And Value Methods"

	''' <summary>
	''' Takes key then value, both String, so a reversed pair still compiles. The same order holds
	''' for the FillPage and Fill overloads below.
	''' </summary>
	Function GetRecordCount(ByVal strKey As String, ByVal strValue As String) As Integer

	''' <summary>
	''' The two filters come before startRow and maxRows, giving five arguments against three for
	''' FillPage(ds, startRow, maxRows).
	''' </summary>
	Function FillPage(ByVal dataSet As vwLicensesDataSet, ByVal strKey As String, ByVal strValue As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwLicensesDataSet, ByVal strKey As String, ByVal strValue As String) As Integer

#End Region

End Interface
