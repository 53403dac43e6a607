' Country view adapter contract: a settable Filter string, Fill and FillPage for either
' vwCountriesDataSet or a plain DataSet, and a count, paged fill and whole fill that take code and
' name strings.
Imports System.Data

Public Interface IvwCountriesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwCountriesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCountriesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Code And Name Methods"

	''' <summary>
	''' Takes code then name, both String. Because a swapped pair compiles, callers must keep the
	''' order shared with the overloads below.
	''' </summary>
	Function GetRecordCount(ByVal strCode As String, ByVal strName As String) As Integer

	''' <summary>
	''' The two String filters come before startRow and maxRows, which keeps this overload apart
	''' from FillPage(ds, startRow, maxRows) by both arity and type.
	''' </summary>
	Function FillPage(ByVal dataSet As vwCountriesDataSet, ByVal strCode As String, ByVal strName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwCountriesDataSet, ByVal strCode As String, ByVal strName As String) As Integer

#End Region

End Interface
