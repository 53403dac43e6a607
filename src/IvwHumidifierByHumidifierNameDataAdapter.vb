' Humidifier-by-name view adapter contract: a settable Filter string, Fill and FillPage for either
' vwHumidifierByHumidifierNameDataSet or a plain DataSet, and a count, paged fill and whole fill
' that take one name string.
Imports System.Data

Public Interface IvwHumidifierByHumidifierNameDataAdapter

#Region "Properties"

	''' <summary>
	''' Has no ReadOnly or WriteOnly modifier, so implementers must provide both Get and Set.
	''' </summary>
	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwHumidifierByHumidifierNameDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By HumidifierName Methods"

	Function GetRecordCount(ByVal strHumidifierName As String) As Integer

	''' <summary>
	''' Takes the name first, then the Integer paging pair; the extra String argument separates this
	''' overload from FillPage(ds, startRow, maxRows).
	''' </summary>
	Function FillPage(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal strHumidifierName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal strHumidifierName As String) As Integer

#End Region

End Interface
