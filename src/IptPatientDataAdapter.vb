''' <summary>
''' Patient adapter contract: Update, an unfiltered count, a count by site ID, and whole or paged
''' Fill overloads. Apart from Update and Fill(DataSet), every data-set parameter is a
''' ptPatientDataSet.
''' </summary>
Public Interface IptPatientDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptPatientDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Takes the same Long siteID as FillPageBySiteID and FillBySiteID, so one ID value drives the
	''' count and both fills.
	''' </summary>
	Function GetRecordCountBySiteID(ByVal siteID As Long) As Integer
	''' <summary>
	''' startRow and maxRows are both Integer, so a call with the two swapped still compiles; named
	''' arguments keep the order explicit.
	''' </summary>
	Function FillPageBySiteID(ByVal dataSet As ptPatientDataSet, ByVal siteID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillBySiteID(ByVal dataSet As ptPatientDataSet, ByVal siteID As Long) As Integer
	''' <summary>
	''' Takes a patientID rather than a siteID and returns Boolean. Its parameters match
	''' Fill(ptPatientDataSet, Long), and VB cannot overload on return type, so it needs a separate
	''' name.
	''' </summary>
	Function FillByPatientID(ByVal dataSet As ptPatientDataSet, ByVal patientID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientDataSet, ByVal patientID As Long) As Integer
End Interface
