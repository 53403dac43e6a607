''' <summary>
''' The fetches of vwSiteBySiteDescriptionConnection, each through a new
''' vwSiteBySiteDescriptionDataAdapter.
''' </summary>
Partial Public Class vwSiteBySiteDescriptionConnection
    Implements IvwSiteBySiteDescriptionConnection

    ''' <summary>
    ''' Each call builds a new DataSet and a new adapter, so rows never pile up across calls and the
    ''' caller owns the result.
    ''' </summary>
    Public Function Fetch_vwSiteBySiteDescription(ByVal strSiteDescription As String) As vwSiteBySiteDescriptionDataSet Implements IvwSiteBySiteDescriptionConnection.Fetch_vwSiteBySiteDescription
        Dim sites As New vwSiteBySiteDescriptionDataSet()
        Dim adapter As New vwSiteBySiteDescriptionDataAdapter()
        adapter.Fill(sites, strSiteDescription)
        Return sites
    End Function

    ''' <summary>
    ''' startRow and maxRows go to FillPage unchanged. The returned DataSet holds only what that
    ''' single page fill adds.
    ''' </summary>
    Public Function FetchPage_vwSiteBySiteDescription(ByVal strSiteDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As vwSiteBySiteDescriptionDataSet Implements IvwSiteBySiteDescriptionConnection.FetchPage_vwSiteBySiteDescription
        Dim sites As New vwSiteBySiteDescriptionDataSet()
        Dim adapter As New vwSiteBySiteDescriptionDataAdapter()
        adapter.FillPage(sites, strSiteDescription, startRow, maxRows)
        Return sites
    End Function

    Public Function GetRecordCount_vwSiteBySiteDescription(ByVal strSiteDescription As String) As Integer Implements IvwSiteBySiteDescriptionConnection.GetRecordCount_vwSiteBySiteDescription
        ' Gets the count through its own adapter without building a DataSet, so a pager can call
        ' it separately from FetchPage_vwSiteBySiteDescription.
        Dim adapter As New vwSiteBySiteDescriptionDataAdapter()
        Return adapter.GetRecordCount(strSiteDescription)
    End Function

End Class
