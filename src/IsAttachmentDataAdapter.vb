' Attachment adapter contract: a settable Filter string, Fill and FillPage for either
' sAttachmentDataSet or a plain DataSet, and a count, paged fill and whole fill keyed by an
' Integer foreign ID. It declares no Update.
Imports System.Data

Public Interface IsAttachmentDataAdapter

#Region "Properties"

	''' <summary>
	''' Has no ReadOnly or WriteOnly modifier, so implementers must supply both Get and Set.
	''' </summary>
	Property Filter() As String

#End Region

#Region "Fill Methods"

	Function FillPage(ByVal dataSet As sAttachmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sAttachmentDataSet) As Integer
	Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As DataSet) As Integer

#End Region

#Region "Fill By Foreign ID Methods"

	Function GetRecordCount(ByVal intForeignID As Integer) As Integer

	''' <summary>
	''' The foreign ID, startRow and maxRows are all Integer, so a misordered call still compiles.
	''' The argument count alone separates this overload from the two-Integer FillPage.
	''' </summary>
	Function FillPage(ByVal dataSet As sAttachmentDataSet, ByVal intForeignID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer
	Function Fill(ByVal dataSet As sAttachmentDataSet, ByVal intForeignID As Integer) As Integer

#End Region

End Interface
