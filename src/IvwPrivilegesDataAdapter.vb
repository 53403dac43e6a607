' Declares the adapter contract for a privileges view, with whole and paged fills into a typed or
' plain DataSet. The filtered overloads of GetRecordCount, FillPage and Fill share one description
' string, and the Integer count is what a caller divides by maxRows to plan its pages.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPrivilegesDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPrivilegesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPrivilegesDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strDescription As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwPrivilegesDataSet, ByVal strDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPrivilegesDataSet, ByVal strDescription As String) As Integer

    Property Filter() As String

End Interface
