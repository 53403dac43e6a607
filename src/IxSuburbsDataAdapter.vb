' Declares the read-and-write adapter contract for suburbs, keyed by a Long suburbID, the key the
' addresses adapter's BySuburbID members take. It declares Update, a count, whole and paged fills,
' and Boolean and Integer loads by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxSuburbsDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xSuburbsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillBySuburbID(ByVal dataSet As xSuburbsDataSet, ByVal suburbID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xSuburbsDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xSuburbsDataSet, ByVal suburbID As Long) As Integer

End Interface
