' Declares the adapter contract for a patient therapy-information view, filled into
' vwPatientTherapyInfoDataSet or a plain DataSet, whole or by page. The patient overloads take
' longPatientID as a Long, and GetRecordCount, FillPage and Fill share that argument so counting
' and loading can use one value.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPatientTherapyInfoDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientTherapyInfoDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal longPatientID As Long) As Integer
    Overloads Function FillPage(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal longPatientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal longPatientID As Long) As Integer

    Property Filter() As String

End Interface
