' Declares the read-and-write adapter contract for licenses, keyed by a String licenseKey. It
' provides Update, GetRecordCount, whole and paged fills into xLicensesDataSet, a Boolean
' FillByLicenseKey and an Integer Fill that takes the same key.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxLicensesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xLicensesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByLicenseKey(ByVal dataSet As xLicensesDataSet, ByVal licenseKey As String) As Boolean
    Overloads Function Fill(ByVal dataSet As xLicensesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xLicensesDataSet, ByVal licenseKey As String) As Integer

End Interface
