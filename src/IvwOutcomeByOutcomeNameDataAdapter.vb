' Outcome-by-name view adapter contract: a settable Filter string, Fill and FillPage for either
' vwOutcomeByOutcomeNameDataSet or a plain DataSet, and a count, paged fill and whole fill that
' take one name string.
Imports System.Data

Public Interface IvwOutcomeByOutcomeNameDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwOutcomeByOutcomeNameDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By OutcomeName Methods"

	''' <summary>
	''' Takes the same strOutcomeName as the FillPage and Fill overloads below, so one value drives
	''' the count and both fills.
	''' </summary>
	Function GetRecordCount(ByVal strOutcomeName As String) As Integer

	''' <summary>
	''' Takes the name first, then startRow and maxRows. Both paging values are Integer, so the
	''' compiler does not check their order.
	''' </summary>
	Function FillPage(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal strOutcomeName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal strOutcomeName As String) As Integer

#End Region

End Interface
