' Declares the contract for an adapter over a patient lost-equipment view, which loads rows into
' vwPatientLostEquipmentDataSet or a plain DataSet, either whole or one page at a time. The date
' overloads of GetRecordCount, FillPage and Fill all take the same dCurrentDate, so a caller can
' count the matches first and then page through them.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPatientLostEquipmentDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientLostEquipmentDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal dCurrentDate As Date) As Integer
    Overloads Function FillPage(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal dCurrentDate As Date, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal dCurrentDate As Date) As Integer

    ''' <summary>
    ''' Read-write String property that every implementation must expose alongside the fill methods.
    ''' </summary>
    Property Filter() As String

End Interface
