' Declares the read-and-write adapter contract for states, keyed by a Long stateID that the
' addresses adapter's ByStateID members also take. It declares Update, a count, whole and paged
' fills, and Boolean and Integer loads by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxStatesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xStatesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByStateID(ByVal dataSet As xStatesDataSet, ByVal stateID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xStatesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xStatesDataSet, ByVal stateID As Long) As Integer

End Interface
