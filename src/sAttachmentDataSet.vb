Imports System.Collections

''' <summary>
''' Typed DataSet of the sAttachment search over the xAttachment table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class sAttachmentDataSet
	Inherits DataSet

	''' <summary>
	''' The one table of this set, built in the constructor and returned by the xAttachment
	''' property.
	''' </summary>
	Private tablexAttachment As xAttachmentDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "sAttachmentDataSet"
		tablexAttachment = New xAttachmentDataTable()
		Tables.Add(tablexAttachment)
	End Sub

	Public ReadOnly Property xAttachment() As xAttachmentDataTable
		Get
			Return tablexAttachment
		End Get
	End Property

	<Serializable()> _
	Public Class xAttachmentDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xAttachment")
			Dim column As DataColumn
			column = New DataColumn("AttachmentID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Attachment ID"
			' No key, uniqueness or auto-increment is set on AttachmentID. Duplicate and null IDs
			' are accepted, and Rows.Find throws MissingPrimaryKeyException on this table.
			Columns.Add(column)
			column = New DataColumn("AttachmentFileName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Attachment File Name"
			' Assigning an AttachmentFileName longer than 250 characters throws ArgumentException.
			' AttachmentTypeDescription has no such cap.
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("AttachmentTypeDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Attachment Type Description"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xAttachmentRow
			Get
				' The cast cannot fail for rows of this table, since NewRowFromBuilder makes each
				' one an xAttachmentRow. An index past Count - 1 throws.
				Return DirectCast(Rows(index), xAttachmentRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' The enumerator walks Rows, whose items are all xAttachmentRow, so For Each can
			' declare its variable as that type.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxAttachmentRow(ByVal row As xAttachmentRow)
			Rows.Add(row)
		End Sub

		Public Function NewxAttachmentRow() As xAttachmentRow
			' The new row is detached and all its fields are DBNull until they are set and the row
			' is added.
			Return DirectCast(NewRow, xAttachmentRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xAttachmentRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' DataTable uses this type when it builds row arrays, such as those returned by
			' Select.
			Return GetType(xAttachmentRow)
		End Function
	End Class

	Public Class xAttachmentRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property AttachmentID() As Long
			Get
				' Every column here allows nulls, and DirectCast of DBNull throws
				' InvalidCastException, so a field left unset cannot be read through these
				' properties.
				Return DirectCast(Me("AttachmentID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AttachmentID") = value
			End Set
		End Property

		Public Property AttachmentFileName() As String
			Get
				Return DirectCast(Me("AttachmentFileName"), String)
			End Get
			Set(ByVal value As String)
				Me("AttachmentFileName") = value
			End Set
		End Property

		Public Property AttachmentTypeDescription() As String
			Get
				Return DirectCast(Me("AttachmentTypeDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("AttachmentTypeDescription") = value
			End Set
		End Property
	End Class

End Class
