' Attachment type view adapter contract: a settable Filter string, Fill and FillPage for either
' vwAttachmentTypeDataSet or a plain DataSet, and a count, paged fill and whole fill that take a
' description string and an active flag.
Imports System.Data

Public Interface IvwAttachmentTypeDataAdapter

#Region "Properties"

	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwAttachmentTypeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAttachmentTypeDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By AttachmentType And IsActive Methods"

	''' <summary>
	''' Takes the description and the flag in the same order as the FillPage and Fill overloads
	''' below, so one pair of values serves all three calls.
	''' </summary>
	Function GetRecordCount(ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As Integer

	''' <summary>
	''' The Integer paging pair follows the two filters. startRow and maxRows share a type, so the
	''' compiler does not check their order.
	''' </summary>
	Function FillPage(ByVal dataSet As vwAttachmentTypeDataSet, ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAttachmentTypeDataSet, ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As Integer

#End Region

End Interface
