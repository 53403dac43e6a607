' Attachment view adapter contract: a settable Filter string, Fill and FillPage for either
' vwAttachmentDataSet or a plain DataSet, and a count, paged fill and whole fill keyed by an
' Integer attachment ID.
Imports System.Data

Public Interface IvwAttachmentDataAdapter

#Region "Properties"

	''' <summary>
	''' Has no ReadOnly or WriteOnly modifier, so implementers must provide both Get and Set.
	''' </summary>
	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As vwAttachmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAttachmentDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By AttachmentID Methods"

	Function GetRecordCount(ByVal intAttachmentID As Integer) As Integer

	''' <summary>
	''' The attachment ID, startRow and maxRows are all Integer, so a misordered call still
	''' compiles. The argument count alone sets this overload apart from FillPage(ds, startRow,
	''' maxRows).
	''' </summary>
	Function FillPage(ByVal dataSet As vwAttachmentDataSet, ByVal intAttachmentID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As vwAttachmentDataSet, ByVal intAttachmentID As Integer) As Integer

#End Region

End Interface
