' Company type view adapter contract: a settable Filter string, Fill and FillPage for either
' vwCompanyTypesDataSet or a plain DataSet, and a count, paged fill and whole fill that take a
' company type string and a show flag.
Imports System.Data

Public Interface IvwCompanyTypesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwCompanyTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCompanyTypesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By CompanyType And Show Methods"

	''' <summary>
	''' Takes strCompanyType and blnShow in the same order the FillPage and Fill overloads below
	''' use.
	''' </summary>
	Function GetRecordCount(ByVal strCompanyType As String, ByVal blnShow As Boolean) As Integer

	''' <summary>
	''' The Integer paging pair comes last. startRow and maxRows share a type, so the compiler will
	''' not catch them swapped.
	''' </summary>
	Function FillPage(ByVal dataSet As vwCompanyTypesDataSet, ByVal strCompanyType As String, ByVal blnShow As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCompanyTypesDataSet, ByVal strCompanyType As String, ByVal blnShow As Boolean) As Integer

#End Region

End Interface
