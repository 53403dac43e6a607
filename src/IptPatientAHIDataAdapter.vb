''' <summary>
''' Patient AHI adapter contract: Update, an unfiltered count, a count by patient ID, and whole or
''' paged Fill overloads. Apart from Update and Fill(DataSet), every data-set parameter is a
''' ptPatientAHIDataSet.
''' </summary>
Public Interface IptPatientAHIDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptPatientAHIDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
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
	Function FillPageByPatientID(ByVal dataSet As ptPatientAHIDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByPatientID(ByVal dataSet As ptPatientAHIDataSet, ByVal patientID As Long) As Integer
	''' <summary>
	''' Returns Boolean where every other fill here returns Integer. Its parameters match
	''' Fill(ptPatientAHIDataSet, Long), and VB cannot overload on return type, so it needs a
	''' separate name.
	''' </summary>
	Function FillByPatientAHIID(ByVal dataSet As ptPatientAHIDataSet, ByVal patientAHIID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientAHIDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientAHIDataSet, ByVal patientAHIID As Long) As Integer
End Interface
