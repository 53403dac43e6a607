' Declares the adapter contract for a site view filtered by a description string and an active
' flag. The typed and plain DataSet fills load everything or one page, while GetRecordCount,
' FillPage and Fill take the two criteria in the same order, description first and then
' boolIsActive.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwSiteDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwSiteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSiteDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As Integer
    ''' <summary>
    ''' The criteria come before startRow and maxRows, as in the unfiltered FillPage overloads,
    ''' where the paging pair is also last.
    ''' </summary>
    Overloads Function FillPage(ByVal dataSet As vwSiteDataSet, ByVal strSiteDescription As String, ByVal boolIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSiteDataSet, ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As Integer

    Property Filter() As String

End Interface
