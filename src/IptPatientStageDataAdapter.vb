''' <summary>
''' Patient stage adapter contract: Update and an unfiltered count, followed by three Long keys
''' (stage, outcome and patient ID), each with its own count, paged fill and whole fill. It also
''' declares a Boolean fill by patientStageID and plain Fill overloads. Apart from Update and
''' Fill(DataSet), every data-set parameter is a ptPatientStageDataSet.
''' </summary>
Public Interface IptPatientStageDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptPatientStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Each GetRecordCountBy* member here takes only its key, which is the same Long value passed
	''' to the matching FillPageBy* and FillBy* calls.
	''' </summary>
	Function GetRecordCountByStageID(ByVal stageID As Long) As Integer
	''' <summary>
	''' Every paged fill here takes its arguments in the order data set, key, startRow, maxRows. The
	''' last two share the Integer type, so the compiler cannot catch them swapped.
	''' </summary>
	Function FillPageByStageID(ByVal dataSet As ptPatientStageDataSet, ByVal stageID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByStageID(ByVal dataSet As ptPatientStageDataSet, ByVal stageID As Long) As Integer
	Function GetRecordCountByOutcomeID(ByVal outcomeID As Long) As Integer
	''' <summary>
	''' Same layout as FillPageByStageID, but keyed by outcomeID.
	''' </summary>
	Function FillPageByOutcomeID(ByVal dataSet As ptPatientStageDataSet, ByVal outcomeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByOutcomeID(ByVal dataSet As ptPatientStageDataSet, ByVal outcomeID As Long) As Integer
	Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer
	''' <summary>
	''' Same layout again, keyed by patientID.
	''' </summary>
	Function FillPageByPatientID(ByVal dataSet As ptPatientStageDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByPatientID(ByVal dataSet As ptPatientStageDataSet, ByVal patientID As Long) As Integer
	''' <summary>
	''' Returns Boolean where the other fills return Integer. Its parameters match
	''' Fill(ptPatientStageDataSet, Long), and VB cannot overload on return type, so it needs a
	''' separate name.
	''' </summary>
	Function FillByPatientStageID(ByVal dataSet As ptPatientStageDataSet, ByVal patientStageID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientStageDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientStageDataSet, ByVal patientStageID As Long) As Integer
End Interface
