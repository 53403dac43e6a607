' Declares the read-and-write adapter contract for license-server entries, keyed by a String
' licenseServerKey. The set is Update, a count with no criteria, whole and paged fills, and two
' loads by key; FillByLicenseServerKey returns a Boolean and the keyed Fill returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxLicenseServerDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xLicenseServerDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByLicenseServerKey(ByVal dataSet As xLicenseServerDataSet, ByVal licenseServerKey As String) As Boolean
    Overloads Function Fill(ByVal dataSet As xLicenseServerDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xLicenseServerDataSet, ByVal licenseServerKey As String) As Integer

End Interface
