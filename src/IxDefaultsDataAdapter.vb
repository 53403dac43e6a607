' Declares the read-and-write adapter contract for default entries, keyed by a Long defaultID. The
' set is Update, GetRecordCount, whole and paged fills, and two loads by a single ID, one
' returning a Boolean and one an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxDefaultsDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xDefaultsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByDefaultID(ByVal dataSet As xDefaultsDataSet, ByVal defaultID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xDefaultsDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xDefaultsDataSet, ByVal defaultID As Long) As Integer

End Interface
