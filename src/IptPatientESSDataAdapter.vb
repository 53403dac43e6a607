''' <summary>
''' Patient ESS adapter contract: Update, an unfiltered count, a count by patient ID, and whole or
''' paged Fill overloads. Apart from Update and Fill(DataSet), every data-set parameter is a
''' ptPatientESSDataSet.
''' </summary>
Public Interface IptPatientESSDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptPatientESSDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Takes the same Long patientID as FillPageByPatientID and FillByPatientID, so one ID value
	''' drives the count and both fills.
	''' </summary>
	Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer
	''' <summary>
	''' startRow and maxRows are both Integer, so a call with the two swapped still compiles; named
	''' arguments keep the order explicit.
	''' </summary>
	Function FillPageByPatientID(ByVal dataSet As ptPatientESSDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByPatientID(ByVal dataSet As ptPatientESSDataSet, ByVal patientID As Long) As Integer
	''' <summary>
	''' Returns Boolean where every other fill here returns Integer. Its parameters match
	''' Fill(ptPatientESSDataSet, Long), and VB cannot overload on return type, so it needs a
	''' separate name.
	''' </summary>
	Function FillByPatientESSID(ByVal dataSet As ptPatientESSDataSet, ByVal patientESSID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientESSDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientESSDataSet, ByVal patientESSID As Long) As Integer
End Interface
