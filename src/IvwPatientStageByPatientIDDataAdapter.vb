' Declares the adapter contract for a patient-stage view keyed by patient, which fills its typed
' DataSet or a plain DataSet in full or by page. GetRecordCount, FillPage and Fill each have an
' overload taking longPatientID, typed here as Integer, so counting and paging use one criterion.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwPatientStageByPatientIDDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientStageByPatientIDDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    ''' <summary>
    ''' Takes the same longPatientID as the paging overload below, so a caller can work out how many
    ''' pages there are before fetching any.
    ''' </summary>
    Overloads Function GetRecordCount(ByVal longPatientID As Integer) As Integer
    Overloads Function FillPage(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal longPatientID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal longPatientID As Integer) As Integer

    Property Filter() As String

End Interface
