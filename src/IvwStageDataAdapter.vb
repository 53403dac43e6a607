' Declares the adapter contract for a stage view filtered by stage description and an active flag,
' the same two-criterion shape as the site view adapter. Typed and plain DataSet fills load all
' rows or one page, and Filter is a read-write String property.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwStageDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStageDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal strStageDescription As String, ByVal boolIsActive As Boolean) As Integer
    ''' <summary>
    ''' Pass the description and boolIsActive pair here exactly as given to GetRecordCount, or the
    ''' page arithmetic will not line up.
    ''' </summary>
    Overloads Function FillPage(ByVal dataSet As vwStageDataSet, ByVal strStageDescription As String, ByVal boolIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStageDataSet, ByVal strStageDescription As String, ByVal boolIsActive As Boolean) As Integer

    Property Filter() As String

End Interface
