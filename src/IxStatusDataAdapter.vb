' Declares the read-and-write adapter contract for status entries, keyed by a Long statusID. The
' set is Update, a count with no criteria, whole and paged fills into xStatusDataSet, and a
' Boolean FillByStatusID alongside an Integer Fill by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxStatusDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xStatusDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByStatusID(ByVal dataSet As xStatusDataSet, ByVal statusID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xStatusDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xStatusDataSet, ByVal statusID As Long) As Integer

End Interface
