' Contact view adapter contract: a settable Filter string, Fill and FillPage for either
' vwContactsDataSet or a plain DataSet, and a count, paged fill and whole fill that take code,
' first-name and last-name strings.
Imports System.Data

Public Interface IvwContactsDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwContactsDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Code And FirstName And LastName Methods"

	''' <summary>
	''' All three filters are String, so a call that passes the first and last names in reverse
	''' still compiles; named arguments keep them apart.
	''' </summary>
	Function GetRecordCount(ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As Integer

	''' <summary>
	''' Takes the same three filters in the same order as GetRecordCount, followed by the Integer
	''' paging pair.
	''' </summary>
	Function FillPage(ByVal dataSet As vwContactsDataSet, ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwContactsDataSet, ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As Integer

#End Region

End Interface
