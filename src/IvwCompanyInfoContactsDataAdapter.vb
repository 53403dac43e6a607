' Company contact view adapter contract: a settable Filter string, Fill and FillPage for either
' vwCompanyInfoContactsDataSet or a plain DataSet, and a count, paged fill and whole fill that
' take an Integer company ID and an active flag.
Imports System.Data

Public Interface IvwCompanyInfoContactsDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwCompanyInfoContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCompanyInfoContactsDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By CompanyID And Active Methods"

	''' <summary>
	''' The order of Integer ID first and Boolean flag second is shared with the FillPage and Fill
	''' overloads below.
	''' </summary>
	Function GetRecordCount(ByVal intCompanyID As Integer, ByVal blnActive As Boolean) As Integer

	''' <summary>
	''' intCompanyID, startRow and maxRows are all Integer, so a call that swaps the ID with a
	''' paging value still compiles.
	''' </summary>
	Function FillPage(ByVal dataSet As vwCompanyInfoContactsDataSet, ByVal intCompanyID As Integer, ByVal blnActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCompanyInfoContactsDataSet, ByVal intCompanyID As Integer, ByVal blnActive As Boolean) As Integer

#End Region

End Interface
