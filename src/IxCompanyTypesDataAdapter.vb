' Declares the read-and-write adapter contract for company types, keyed by a Long companyTypeID,
' the same key the companies adapter's ByCompanyTypeID members take. The set is Update,
' GetRecordCount, whole and paged fills, a Boolean FillByCompanyTypeID and an Integer Fill by ID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxCompanyTypesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xCompanyTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByCompanyTypeID(ByVal dataSet As xCompanyTypesDataSet, ByVal companyTypeID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xCompanyTypesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xCompanyTypesDataSet, ByVal companyTypeID As Long) As Integer

End Interface
