' Declares the adapter contract for a contacts view filtered by company. Whole and paged fills go
' into vwcContactsDataSet or a plain DataSet, and the company overloads of GetRecordCount,
' FillPage and Fill take intCompanyID, declared as a Long.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IvwcContactsDataAdapter

    Overloads Function FillPage(ByVal dataSet As vwcContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwcContactsDataSet) As Integer
    Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    Overloads Function GetRecordCount(ByVal intCompanyID As Long) As Integer
    Overloads Function FillPage(ByVal dataSet As vwcContactsDataSet, ByVal intCompanyID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As vwcContactsDataSet, ByVal intCompanyID As Long) As Integer

    Property Filter() As String

End Interface
