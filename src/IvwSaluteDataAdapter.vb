' Declares the adapter contract for a salute view, loaded into vwSaluteDataSet or a plain DataSet
' either entirely or as one page chosen by startRow and maxRows. A salute string is the single
' criterion shared by the filtered count, page and fill overloads.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwSaluteDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwSaluteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSaluteDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strSalute As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwSaluteDataSet, ByVal strSalute As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSaluteDataSet, ByVal strSalute As String) As Integer

    Property Filter() As String

End Interface
