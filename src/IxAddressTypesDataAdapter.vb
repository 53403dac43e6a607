' Declares the read-and-write adapter contract for address types. Update sends a DataSet back and
' returns an Integer, GetRecordCount takes no criteria, and rows can be filled whole, by page or
' for one addressTypeID.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxAddressTypesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xAddressTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    ''' <summary>
    ''' Returns a Boolean, unlike the Fill overload that takes the same ID and returns an Integer.
    ''' </summary>
    Overloads Function FillByAddressTypeID(ByVal dataSet As xAddressTypesDataSet, ByVal addressTypeID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xAddressTypesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xAddressTypesDataSet, ByVal addressTypeID As Long) As Integer

End Interface
