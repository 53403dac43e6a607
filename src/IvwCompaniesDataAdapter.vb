' Company view adapter contract: a settable Filter string, Fill and FillPage for either
' vwCompaniesDataSet or a plain DataSet, and a count, paged fill and whole fill that take three
' strings and two flags.
Imports System.Data

Public Interface IvwCompaniesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCompaniesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Code And Name And CompanyType And IsActive And Show Methods"

	''' <summary>
	''' Code, name and company type are all String, and the two flags are both Boolean, so a swap
	''' within either group still compiles; named arguments keep them straight.
	''' </summary>
	Function GetRecordCount(ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean) As Integer

	''' <summary>
	''' Takes the same five filters in the same order as GetRecordCount, followed by startRow and
	''' maxRows.
	''' </summary>
	Function FillPage(ByVal dataSet As vwCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	''' <summary>
	''' No parameter is Optional, so all five filters must be passed even for the whole fill.
	''' </summary>
	Function Fill(ByVal dataSet As vwCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean) As Integer

#End Region

End Interface
