' Address view adapter contract: a settable Filter string, Fill and FillPage for either
' vwAddressDataSet or a plain DataSet, and a count, paged fill and whole fill keyed by an Integer
' company ID.
Imports System.Data

Public Interface IvwAddressDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwAddressDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAddressDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By CompanyID Methods"

	''' <summary>
	''' Takes the same intCompanyID as the FillPage and Fill overloads below, so one value drives
	''' the count and both fills.
	''' </summary>
	Function GetRecordCount(ByVal intCompanyID As Integer) As Integer

	''' <summary>
	''' The company ID, startRow and maxRows are all Integer, so a misordered call still compiles.
	''' The argument count alone separates this overload from the two-Integer FillPage.
	''' </summary>
	Function FillPage(ByVal dataSet As vwAddressDataSet, ByVal intCompanyID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAddressDataSet, ByVal intCompanyID As Integer) As Integer

#End Region

End Interface
