' Declares the read-and-write adapter contract for users, keyed by a Long userID. Besides Update,
' a count with no criteria and whole or paged fills, it has a count, page and fill trio that takes
' a Long privilegeID. A single user loads through FillByUserID, which returns a Boolean, or
' through Fill by userID, which returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxUsersDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xUsersDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCountByPrivilegeID(ByVal privilegeID As Long) As Integer
    Overloads Function FillPageByPrivilegeID(ByVal dataSet As xUsersDataSet, ByVal privilegeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByPrivilegeID(ByVal dataSet As xUsersDataSet, ByVal privilegeID As Long) As Integer
    ''' <summary>
    ''' Shares its name with the error-logging adapter's FillByUserID, which takes the same Long key
    ''' but returns an Integer.
    ''' </summary>
    Overloads Function FillByUserID(ByVal dataSet As xUsersDataSet, ByVal userID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xUsersDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xUsersDataSet, ByVal userID As Long) As Integer

End Interface
