''' <summary>
''' Patient therapy info adapter contract: Update and an unfiltered count, followed by three Long
''' keys (machine, humidifier and patient ID), each with its own count, paged fill and whole fill.
''' It also declares a Boolean fill by patientTherapyInfoID and plain Fill overloads. Apart from
''' Update and Fill(DataSet), every data-set parameter is a ptPatientTherapyInfoDataSet.
''' </summary>
Public Interface IptPatientTherapyInfoDataAdapter
	Function Update(ByVal dataSet As DataSet) As Integer
	Function GetRecordCount() As Integer
	Function FillPage(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer
	''' <summary>
	''' Each GetRecordCountBy* member here takes only its Long key, which is the same value the
	''' matching FillPageBy* and FillBy* calls take.
	''' </summary>
	Function GetRecordCountByMachineID(ByVal machineID As Long) As Integer
	''' <summary>
	''' Every paged fill here takes its arguments in the order data set, key, startRow, maxRows.
	''' startRow and maxRows share the Integer type, so a call with them swapped still compiles.
	''' </summary>
	Function FillPageByMachineID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal machineID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByMachineID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal machineID As Long) As Integer
	Function GetRecordCountByHumidifierID(ByVal humidifierID As Long) As Integer
	''' <summary>
	''' Same layout as FillPageByMachineID, but keyed by humidifierID.
	''' </summary>
	Function FillPageByHumidifierID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal humidifierID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByHumidifierID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal humidifierID As Long) As Integer
	Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer
	''' <summary>
	''' Same layout again, keyed by patientID.
	''' </summary>
	Function FillPageByPatientID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function FillByPatientID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientID As Long) As Integer
	''' <summary>
	''' Returns Boolean where the other fills return Integer. Its parameters match
	''' Fill(ptPatientTherapyInfoDataSet, Long), and VB cannot overload on return type, so it needs
	''' a separate name.
	''' </summary>
	Function FillByPatientTherapyInfoID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientTherapyInfoID As Long) As Boolean
	Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet) As Integer
	Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientTherapyInfoID As Long) As Integer
End Interface
