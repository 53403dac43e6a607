' Declares the read-and-write adapter contract for privileges, keyed by a Long privilegeID that
' the users adapter's ByPrivilegeID members also take. It offers Update, a count, whole and paged
' fills, and Boolean and Integer loads by that ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxPrivilegesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xPrivilegesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByPrivilegeID(ByVal dataSet As xPrivilegesDataSet, ByVal privilegeID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xPrivilegesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xPrivilegesDataSet, ByVal privilegeID As Long) As Integer

End Interface
