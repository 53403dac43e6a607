' Declares the read-and-write adapter contract for configuration entries, keyed by a String
' configurationKey rather than a numeric ID. Update, a count with no criteria and whole or paged
' fills sit beside FillByConfigurationKey, which returns a Boolean, and Fill by key, which returns
' an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxConfigurationsDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xConfigurationsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByConfigurationKey(ByVal dataSet As xConfigurationsDataSet, ByVal configurationKey As String) As Boolean
    Overloads Function Fill(ByVal dataSet As xConfigurationsDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xConfigurationsDataSet, ByVal configurationKey As String) As Integer

End Interface
