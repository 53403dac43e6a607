''' <summary>
''' Site adapter contract: Update and a total count, plus Fill and FillPage overloads that take
''' either a plain DataSet or a ptSiteDataSet.
''' </summary>
Public Interface IptSiteDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptSiteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Has the same parameter types as Fill(ptSiteDataSet, Long), and VB cannot overload on return
	''' type, so this Boolean variant has its own name.
	''' </summary>
	Function FillBySiteID(ByVal dataSet As ptSiteDataSet, ByVal siteID As Long) As Boolean
	Function Fill(ByVal dataSet As ptSiteDataSet) As Integer
	Function Fill(ByVal dataSet As ptSiteDataSet, ByVal siteID As Long) As Integer
End Interface
