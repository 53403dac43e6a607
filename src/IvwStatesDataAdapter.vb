' Declares the adapter contract for a states view, which fills vwStatesDataSet or a plain DataSet
' fully or by page. A single name string is the criterion for the filtered GetRecordCount,
' FillPage and Fill overloads.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwStatesDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwStatesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStatesDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strName As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwStatesDataSet, ByVal strName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStatesDataSet, ByVal strName As String) As Integer

    Property Filter() As String

End Interface
