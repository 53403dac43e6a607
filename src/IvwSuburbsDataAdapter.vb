' Declares the adapter contract for a suburbs view, which loads vwSuburbsDataSet or a plain
' DataSet in full or one page at a time. Counting, paging and filling by a suburb string use
' matching overloads, so a caller can size its pages before loading them.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwSuburbsDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwSuburbsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSuburbsDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strSuburb As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwSuburbsDataSet, ByVal strSuburb As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwSuburbsDataSet, ByVal strSuburb As String) As Integer

    Property Filter() As String

End Interface
