' Declares the read-and-write adapter contract for error-log entries keyed by logId. Besides
' Update, a count with no criteria and whole or paged fills, it has a count, page and fill trio
' that takes a Long userID. Single entries load through FillByLogId, which returns a Boolean, or
' through Fill by logId, which returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxErrorLoggingDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xErrorLoggingDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCountByUserID(ByVal userID As Long) As Integer
    Overloads Function FillPageByUserID(ByVal dataSet As xErrorLoggingDataSet, ByVal userID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    ''' <summary>
    ''' Returns an Integer, whereas the users adapter's member with the same name returns a Boolean.
    ''' </summary>
    Overloads Function FillByUserID(ByVal dataSet As xErrorLoggingDataSet, ByVal userID As Long) As Integer
    Overloads Function FillByLogId(ByVal dataSet As xErrorLoggingDataSet, ByVal logId As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xErrorLoggingDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xErrorLoggingDataSet, ByVal logId As Long) As Integer

End Interface
