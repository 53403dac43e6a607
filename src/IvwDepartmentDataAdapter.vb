' Department view adapter contract: a settable Filter string, Fill and FillPage for either
' vwDepartmentDataSet or a plain DataSet, and a count, paged fill and whole fill that take code
' and name strings and an active flag.
Imports System.Data

Public Interface IvwDepartmentDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwDepartmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwDepartmentDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Code And Name And IsActive Methods"

	''' <summary>
	''' strCode and strName are both String, so a swapped pair still compiles. The flag has no
	''' Optional default and must be passed on every call.
	''' </summary>
	Function GetRecordCount(ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean) As Integer

	''' <summary>
	''' Takes the same three filters in the same order as GetRecordCount, followed by startRow and
	''' maxRows.
	''' </summary>
	Function FillPage(ByVal dataSet As vwDepartmentDataSet, ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwDepartmentDataSet, ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean) As Integer

#End Region

End Interface
