' Defaults view adapter contract: a settable Filter string, Fill and FillPage for either
' vwDefaultsDataSet or a plain DataSet, and a count, paged fill and whole fill that take one key
' string.
Imports System.Data

Public Interface IvwDefaultsDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwDefaultsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwDefaultsDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Key Methods"

	Function GetRecordCount(ByVal strKey As String) As Integer

	''' <summary>
	''' The String key placed before the Integer paging pair makes this a four-argument call, so
	''' overload resolution cannot confuse it with the three-argument FillPage.
	''' </summary>
	Function FillPage(ByVal dataSet As vwDefaultsDataSet, ByVal strKey As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwDefaultsDataSet, ByVal strKey As String) As Integer

#End Region

End Interface
