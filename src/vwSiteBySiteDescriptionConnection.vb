' Declares the calls for reading sites by a description string: a full fetch into a typed dataset,
' a paged fetch that takes a start row and a row limit, and a count of matching records.
Imports Deklarit.Data
Imports System
Imports System.Resources
Imports System.Data.SqlTypes
Imports System.Data.Common

Partial Public Interface IvwSiteBySiteDescriptionConnection

    Function Fetch_vwSiteBySiteDescription(ByVal strSiteDescription As String) As vwSiteBySiteDescriptionDataSet

    Function FetchPage_vwSiteBySiteDescription(ByVal strSiteDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As vwSiteBySiteDescriptionDataSet

    Function GetRecordCount_vwSiteBySiteDescription(ByVal strSiteDescription As String) As Integer

#Region " Convenience Fetch Functions "


#End Region

#Region " Convenience FetchPage Functions "


#End Region

End Interface

Partial Public Class vwSiteBySiteDescriptionConnection

End Class
