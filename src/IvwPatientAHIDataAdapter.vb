''' <summary>
''' Patient AHI view adapter contract: a settable Filter string, Fill and FillPage for either
''' vwPatientAHIDataSet or a plain DataSet, and a count, paged fill and whole fill keyed by a Long
''' patient ID.
''' </summary>
Public Interface IvwPatientAHIDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwPatientAHIDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwPatientAHIDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By PatientID Methods"

	''' <summary>
	''' Takes a Long, so an Integer patient ID widens to it implicitly. The same longPatientID is
	''' passed to the FillPage and Fill overloads below.
	''' </summary>
	Function GetRecordCount(ByVal longPatientID As Long) As Integer

	''' <summary>
	''' Takes the ID, then the Integer paging pair; this four-argument form differs from
	''' FillPage(ds, startRow, maxRows) by arity.
	''' </summary>
	Function FillPage(ByVal dataSet As vwPatientAHIDataSet, ByVal longPatientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwPatientAHIDataSet, ByVal longPatientID As Long) As Integer

#End Region

End Interface
