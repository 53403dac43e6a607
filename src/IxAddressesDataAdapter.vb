' Declares the read-and-write adapter contract for addresses, which relate to six other keys:
' company, country, suburb, state, address type and postcode. Each key has a trio of a count, a
' paged fill and a full fill into xAddressesDataSet, so a caller can count the addresses under one
' parent and then page through them. Update writes a DataSet back, and a single address is loaded
' through FillByAddressID or through Fill with addressID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxAddressesDataAdapter

    ''' <summary>
    ''' Accepts a plain DataSet rather than xAddressesDataSet and returns an Integer.
    ''' </summary>
    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    ''' <summary>
    ''' Takes no arguments, unlike the By-key counts below, which each take one Long ID.
    ''' </summary>
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xAddressesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    ''' <summary>
    ''' Every By-key trio has the same shape: GetRecordCountByX(id), FillPageByX(dataSet, id,
    ''' startRow, maxRows) and FillByX(dataSet, id), with the ID as a Long.
    ''' </summary>
    Overloads Function GetRecordCountByCompanyID(ByVal companyID As Long) As Integer
    Overloads Function FillPageByCompanyID(ByVal dataSet As xAddressesDataSet, ByVal companyID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByCompanyID(ByVal dataSet As xAddressesDataSet, ByVal companyID As Long) As Integer
    Overloads Function GetRecordCountByCountryID(ByVal countryID As Long) As Integer
    Overloads Function FillPageByCountryID(ByVal dataSet As xAddressesDataSet, ByVal countryID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByCountryID(ByVal dataSet As xAddressesDataSet, ByVal countryID As Long) As Integer
    Overloads Function GetRecordCountBySuburbID(ByVal suburbID As Long) As Integer
    Overloads Function FillPageBySuburbID(ByVal dataSet As xAddressesDataSet, ByVal suburbID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillBySuburbID(ByVal dataSet As xAddressesDataSet, ByVal suburbID As Long) As Integer
    Overloads Function GetRecordCountByStateID(ByVal stateID As Long) As Integer
    Overloads Function FillPageByStateID(ByVal dataSet As xAddressesDataSet, ByVal stateID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByStateID(ByVal dataSet As xAddressesDataSet, ByVal stateID As Long) As Integer
    Overloads Function GetRecordCountByAddressTypeID(ByVal addressTypeID As Long) As Integer
    Overloads Function FillPageByAddressTypeID(ByVal dataSet As xAddressesDataSet, ByVal addressTypeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    ''' <summary>
    ''' Returns an Integer here, whereas the member with the same name in the address-types adapter
    ''' returns a Boolean.
    ''' </summary>
    Overloads Function FillByAddressTypeID(ByVal dataSet As xAddressesDataSet, ByVal addressTypeID As Long) As Integer
    Overloads Function GetRecordCountByPostcodeID(ByVal postcodeID As Long) As Integer
    Overloads Function FillPageByPostcodeID(ByVal dataSet As xAddressesDataSet, ByVal postcodeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function FillByPostcodeID(ByVal dataSet As xAddressesDataSet, ByVal postcodeID As Long) As Integer
    ''' <summary>
    ''' This is the only member here that returns a Boolean; the Fill overload that takes addressID
    ''' returns an Integer instead.
    ''' </summary>
    Overloads Function FillByAddressID(ByVal dataSet As xAddressesDataSet, ByVal addressID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xAddressesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xAddressesDataSet, ByVal addressID As Long) As Integer

End Interface
