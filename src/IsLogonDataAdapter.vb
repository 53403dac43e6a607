' Logon adapter contract: a settable Filter string, Fill and FillPage for either sLogonDataSet or
' a plain DataSet, and a count, paged fill and whole fill that take a name, a password and an
' active flag.
Imports System.Data

Public Interface IsLogonDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As sLogonDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sLogonDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Name And Password And IsActive Methods"

	''' <summary>
	''' None of the three filter parameters is Optional, so every call must supply blnIsActive as
	''' well as both strings.
	''' </summary>
	Function GetRecordCount(ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean) As Integer

	''' <summary>
	''' strName and strPassword are both String, so a call with them reversed still compiles; named
	''' arguments make the pairing explicit.
	''' </summary>
	Function FillPage(ByVal dataSet As sLogonDataSet, ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sLogonDataSet, ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean) As Integer

#End Region

End Interface
