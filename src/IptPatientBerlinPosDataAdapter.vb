''' <summary>
''' Declares how ptPatientBerlinPos records are loaded into a typed DataSet: all at once, by
''' patientID, by one record ID, or a page at a time, with each count method sizing its matching
''' paged fill, while Update accepts any DataSet.
''' </summary>
Public Interface IptPatientBerlinPosDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	''' <summary>
	''' GetRecordCount sizes the paging: for example, 45 records with maxRows 20 give three
	''' pages, since 45 / 20 rounds up to 3.
	''' </summary>
	Function FillPage(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	''' <summary>
	''' A variable declared only as DataSet resolves to this overload rather than to the typed Fill
	''' overloads below.
	''' </summary>
	Function Fill(ByVal dataSet As DataSet) As Integer
	Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer
	Function FillPageByPatientID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByPatientID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientID As Long) As Integer
	''' <summary>
	''' This returns Boolean, unlike the Fill overload that takes the same ID and returns Integer.
	''' </summary>
	Function FillByPatientBerlinPosID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientBerlinPosID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientBerlinPosID As Long) As Integer
End Interface
