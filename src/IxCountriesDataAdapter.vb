' Declares the read-and-write adapter contract for countries: Update, a count with no criteria,
' whole and paged fills into xCountriesDataSet, and loads by countryID, a Long that the addresses
' adapter's ByCountryID members also take. FillByCountryID returns a Boolean, and Fill by ID
' returns an Integer.
Imports System
Imports DeKlarit.Data
Imports System.Data
Imports DeKlarit.Common
Imports System.Data.SqlClient

Public Interface IxCountriesDataAdapter

    Overloads Function Update(ByVal dataSet As DataSet) As Integer
    Overloads Function GetRecordCount() As Integer
    Overloads Function FillPage(ByVal dataSet As xCountriesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
    Overloads Function Fill(ByVal dataSet As DataSet) As Integer
    Overloads Function FillByCountryID(ByVal dataSet As xCountriesDataSet, ByVal countryID As Long) As Boolean
    Overloads Function Fill(ByVal dataSet As xCountriesDataSet) As Integer
    Overloads Function Fill(ByVal dataSet As xCountriesDataSet, ByVal countryID As Long) As Integer

End Interface
