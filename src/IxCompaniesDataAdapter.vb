' Declares the read-and-write adapter contract for companies. It has Update, a count with no
' criteria, whole and paged fills into xCompaniesDataSet, and a count, page and fill trio for one
' companyTypeID. A single company is loaded by companyID, either through FillByCompanyID, which
' returns a Boolean, or through Fill, which returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxCompaniesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCountByCompanyTypeID(ByVal companyTypeID As Long) As Integer
    Overloads Function FillPageByCompanyTypeID(ByVal dataSet As xCompaniesDataSet, ByVal companyTypeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByCompanyTypeID(ByVal dataSet As xCompaniesDataSet, ByVal companyTypeID As Long) As Integer
    Overloads Function FillByCompanyID(ByVal dataSet As xCompaniesDataSet, ByVal companyID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xCompaniesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xCompaniesDataSet, ByVal companyID As Long) As Integer

End Interface
