' Declares the adapter contract for a site view looked up by site description, with unfiltered
' whole and paged fills into a typed or plain DataSet. The description string goes in the same way
' to GetRecordCount, FillPage and Fill; for example, a count of 45 at maxRows 20 means three
' FillPage calls.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwSiteBySiteDescriptionDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSiteBySiteDescriptionDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strSiteDescription As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal strSiteDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal strSiteDescription As String) As Integer

    Property Filter() As String

End Interface
