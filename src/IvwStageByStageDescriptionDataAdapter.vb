' Declares the adapter contract for a stage view looked up by stage description. Whole and paged
' fills go into vwStageByStageDescriptionDataSet or any DataSet, and the description overloads of
' GetRecordCount, FillPage and Fill all take one string, so callers can count before fetching
' pages.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwStageByStageDescriptionDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStageByStageDescriptionDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    ''' <summary>
    ''' Returns an Integer count for the given description, which is the figure a caller needs to
    ''' decide how many pages to request.
    ''' </summary>
    Overloads Function GetRecordCount(ByVal strStageDescription As String) As Integer
    Overloads Function FillPage(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal strStageDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal strStageDescription As String) As Integer

    Property Filter() As String

End Interface
