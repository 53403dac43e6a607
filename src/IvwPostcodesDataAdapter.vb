' Declares the adapter contract for a postcode view, which loads rows into vwPostcodesDataSet or a
' plain DataSet in full or by page. A postcode-number string drives the filtered GetRecordCount,
' FillPage and Fill overloads, and Filter is a read-write String property on the adapter.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPostcodesDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPostcodesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPostcodesDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strPostcodeNumber As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwPostcodesDataSet, ByVal strPostcodeNumber As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPostcodesDataSet, ByVal strPostcodeNumber As String) As Integer

    Property Filter() As String

End Interface
