' Configuration view adapter contract: a settable Filter string, Fill and FillPage for either
' vwConfigurationsDataSet or a plain DataSet, and a count, paged fill and whole fill that take
' key, value and PC strings.
Imports System.Data

Public Interface IvwConfigurationsDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwConfigurationsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwConfigurationsDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Key And Value And PC Methods"

	''' <summary>
	''' Key, value and PC are all String, so any reordering of them still compiles; named arguments
	''' keep the three apart.
	''' </summary>
	Function GetRecordCount(ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As Integer

	''' <summary>
	''' Takes the same three filters in the same order as GetRecordCount, followed by startRow and
	''' maxRows.
	''' </summary>
	Function FillPage(ByVal dataSet As vwConfigurationsDataSet, ByVal strKey As String, ByVal strValue As String, ByVal strPC As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwConfigurationsDataSet, ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As Integer

#End Region

End Interface
