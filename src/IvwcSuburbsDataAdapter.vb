' Declares the adapter contract for a second suburbs view, which has its own vwcSuburbsDataSet and
' is filled whole or by page. A suburb string is the shared criterion of the filtered count, page
' and fill overloads, matching the member set of the vw suburbs adapter.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwcSuburbsDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwcSuburbsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwcSuburbsDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strSuburb As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwcSuburbsDataSet, ByVal strSuburb As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwcSuburbsDataSet, ByVal strSuburb As String) As Integer

    Property Filter() As String

End Interface
