' Declares the read-and-write adapter contract for contacts, which relate to three keys:
' department, salutation and company. Each key has a count, a paged fill and a full fill into
' xContactsDataSet, all taking the ID as a Long, so a caller can count one parent's contacts and
' then page through them. Update writes a DataSet back, and a single contact is loaded by
' contactID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxContactsDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    ''' <summary>
    ''' For example, if GetRecordCountByDepartmentID returns 45 and maxRows is 20,
    ''' FillPageByDepartmentID needs three calls, at startRow values the caller chooses.
    ''' </summary>
    Overloads Function GetRecordCountByDepartmentID(ByVal departmentID As Long) As Integer
    Overloads Function FillPageByDepartmentID(ByVal dataSet As xContactsDataSet, ByVal departmentID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByDepartmentID(ByVal dataSet As xContactsDataSet, ByVal departmentID As Long) As Integer
    Overloads Function GetRecordCountBySalutationID(ByVal salutationID As Long) As Integer
    Overloads Function FillPageBySalutationID(ByVal dataSet As xContactsDataSet, ByVal salutationID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillBySalutationID(ByVal dataSet As xContactsDataSet, ByVal salutationID As Long) As Integer
    Overloads Function GetRecordCountByCompanyID(ByVal companyID As Long) As Integer
    Overloads Function FillPageByCompanyID(ByVal dataSet As xContactsDataSet, ByVal companyID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByCompanyID(ByVal dataSet As xContactsDataSet, ByVal companyID As Long) As Integer
    ''' <summary>
    ''' The only member here that returns a Boolean; Fill with contactID returns an Integer for the
    ''' same key.
    ''' </summary>
    Overloads Function FillByContactID(ByVal dataSet As xContactsDataSet, ByVal contactID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xContactsDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xContactsDataSet, ByVal contactID As Long) As Integer

End Interface
