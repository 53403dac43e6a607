' Declares the read-and-write adapter contract for salutations, keyed by a Long salutationID that
' the contacts adapter's BySalutationID members also take. The set is Update, GetRecordCount,
' whole and paged fills, and Boolean and Integer loads by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxSalutationDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xSalutationDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillBySalutationID(ByVal dataSet As xSalutationDataSet, ByVal salutationID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xSalutationDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xSalutationDataSet, ByVal salutationID As Long) As Integer

End Interface
