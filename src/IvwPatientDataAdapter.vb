' Patient view adapter contract: a settable Filter string, Fill and FillPage for either
' vwPatientDataSet or a plain DataSet, and a count, paged fill and whole fill that take five
' strings and an active flag.
Imports System.Data

Public Interface IvwPatientDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwPatientDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwPatientDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By FirstName And LastName And Stage And Outcome And Site And PatientIsActive Methods"

	''' <summary>
	''' First name, last name, stage, outcome and site are all String, so any reordering among them
	''' still compiles; named arguments keep them straight. The flag has no Optional default and
	''' must be passed on every call.
	''' </summary>
	Function GetRecordCount(ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer

	''' <summary>
	''' Takes the same six filters in the same order as GetRecordCount, followed by startRow and
	''' maxRows, for nine arguments in all.
	''' </summary>
	Function FillPage(ByVal dataSet As vwPatientDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	''' <summary>
	''' The whole-fill form of the same six-filter list, without the paging pair.
	''' </summary>
	Function Fill(ByVal dataSet As vwPatientDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer

#End Region

End Interface
