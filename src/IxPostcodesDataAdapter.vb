' Declares the read-and-write adapter contract for postcodes, keyed by a Long postcodeID, the key
' the addresses adapter's ByPostcodeID members take. The set is Update, a count, whole and paged
' fills, and Boolean and Integer loads by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxPostcodesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xPostcodesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByPostcodeID(ByVal dataSet As xPostcodesDataSet, ByVal postcodeID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xPostcodesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xPostcodesDataSet, ByVal postcodeID As Long) As Integer

End Interface
