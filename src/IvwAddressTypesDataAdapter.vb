' Address type view adapter contract: a settable Filter string, Fill and FillPage for either
' vwAddressTypesDataSet or a plain DataSet, and a count, paged fill and whole fill that take an
' address type string and an active flag.
Imports System.Data

Public Interface IvwAddressTypesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwAddressTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAddressTypesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By AddressType And IsActive Methods"

	''' <summary>
	''' blnIsActive is a plain Boolean with no Optional default, so each call passes one explicit
	''' value for the flag.
	''' </summary>
	Function GetRecordCount(ByVal strAddressType As String, ByVal blnIsActive As Boolean) As Integer

	''' <summary>
	''' The String and Boolean filters come before the Integer paging pair, in the same order the
	''' count and the whole fill use.
	''' </summary>
	Function FillPage(ByVal dataSet As vwAddressTypesDataSet, ByVal strAddressType As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAddressTypesDataSet, ByVal strAddressType As String, ByVal blnIsActive As Boolean) As Integer

#End Region

End Interface
