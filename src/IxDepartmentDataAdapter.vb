' Declares the read-and-write adapter contract for departments, keyed by a Long departmentID, the
' same key the contacts adapter's ByDepartmentID members take. It offers Update, a count, whole
' and paged fills, and Boolean and Integer loads by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxDepartmentDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xDepartmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByDepartmentID(ByVal dataSet As xDepartmentDataSet, ByVal departmentID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xDepartmentDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xDepartmentDataSet, ByVal departmentID As Long) As Integer

End Interface
