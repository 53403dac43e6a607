' Company adapter contract: a settable Filter string, Fill and FillPage for either
' sCompaniesDataSet or a plain DataSet, and a count, paged fill and whole fill filtered by a code
' string and a name string.
Imports System.Data

Public Interface IsCompaniesDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As sCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sCompaniesDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Code And Name Methods"

	''' <summary>
	''' All three members of this region take code first and name second. Both are String, so a call
	''' with them swapped compiles without complaint.
	''' </summary>
	Function GetRecordCount(ByVal strCode As String, ByVal strName As String) As Integer

	''' <summary>
	''' The two String filters come before the Integer paging pair, which keeps this overload
	''' distinct from FillPage(ds, startRow, maxRows) by both parameter count and type.
	''' </summary>
	Function FillPage(ByVal dataSet As sCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sCompaniesDataSet, ByVal strCode As String, ByVal strName As String) As Integer

#End Region

End Interface
