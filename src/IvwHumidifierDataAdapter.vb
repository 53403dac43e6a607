' Humidifier view adapter contract: a settable Filter string, Fill and FillPage for either
' vwHumidifierDataSet or a plain DataSet, and a count, paged fill and whole fill that take one
' active flag.
Imports System.Data

Public Interface IvwHumidifierDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwHumidifierDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwHumidifierDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Active Methods"

	''' <summary>
	''' blnActive has no Optional default, so each count, paged fill and whole fill in this region
	''' must name one value for the flag.
	''' </summary>
	Function GetRecordCount(ByVal blnActive As Boolean) As Integer

	''' <summary>
	''' Takes four arguments with the Boolean second, against three for FillPage(ds, startRow,
	''' maxRows), so the two overloads differ by arity.
	''' </summary>
	Function FillPage(ByVal dataSet As vwHumidifierDataSet, ByVal blnActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwHumidifierDataSet, ByVal blnActive As Boolean) As Integer

#End Region

End Interface
