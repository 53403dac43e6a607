' Declares the adapter contract for a status view, with unfiltered whole and paged fills into a
' typed or plain DataSet. The filtered overloads of GetRecordCount, FillPage and Fill share one
' status string, and the adapter exposes a read-write Filter string.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwStatusDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwStatusDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStatusDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strStatus As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwStatusDataSet, ByVal strStatus As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStatusDataSet, ByVal strStatus As String) As Integer

    Property Filter() As String

End Interface
