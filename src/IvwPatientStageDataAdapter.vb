' Declares the adapter contract for a patient-stage view searched by four criteria: first name,
' last name, site and an active flag. Alongside the unfiltered whole and paged fills,
' GetRecordCount, FillPage and Fill each accept that same set of criteria, so a search screen can
' count the results and then load them page by page.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPatientStageDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPatientStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientStageDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer
    ''' <summary>
    ''' The four criteria come before startRow and maxRows; in every FillPage overload here the
    ''' paging pair is last.
    ''' </summary>
    Overloads Function FillPage(ByVal dataSet As vwPatientStageDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientStageDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer

    Property Filter() As String

End Interface
