Imports System.Collections

''' <summary>
''' Typed DataSet of the vwAttachmentType search over the xAttachmentType table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwAttachmentTypeDataSet
	Inherits DataSet

	''' <summary>
	''' Built in the constructor and returned by the xAttachmentType property; the set holds no
	''' other table.
	''' </summary>
	Private tablexAttachmentType As xAttachmentTypeDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwAttachmentTypeDataSet"
		tablexAttachmentType = New xAttachmentTypeDataTable()
		' Adding the table to Tables makes it travel with the set through Merge and serialization.
		Tables.Add(tablexAttachmentType)
	End Sub

	Public ReadOnly Property xAttachmentType() As xAttachmentTypeDataTable
		Get
			Return tablexAttachmentType
		End Get
	End Property

	<Serializable()> _
	Public Class xAttachmentTypeDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xAttachmentType")
			Dim column As DataColumn
			column = New DataColumn("AttachmentTypeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Attachment Type ID"
			' No key, uniqueness or auto-increment is set on AttachmentTypeID, so duplicates are
			' kept and Rows.Find is not available.
			Columns.Add(column)
			column = New DataColumn("AttachmentTypeDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Attachment Type Description"
			' No MaxLength is set, so descriptions of any length are accepted.
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xAttachmentTypeRow
			Get
				' The cast cannot fail for this table's rows, which NewRowFromBuilder makes as
				' xAttachmentTypeRow. A bad index throws.
				Return DirectCast(Rows(index), xAttachmentTypeRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' The enumerator yields each row of Rows in order, all typed as xAttachmentTypeRow.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxAttachmentTypeRow(ByVal row As xAttachmentTypeRow)
			Rows.Add(row)
		End Sub

		Public Function NewxAttachmentTypeRow() As xAttachmentTypeRow
			Return DirectCast(NewRow, xAttachmentTypeRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable.NewRow calls this, giving each row the typed accessors below.
			Return New xAttachmentTypeRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xAttachmentTypeRow)
		End Function
	End Class

	Public Class xAttachmentTypeRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property AttachmentTypeID() As Long
			Get
				' Both columns allow DBNull, and DirectCast of DBNull throws InvalidCastException,
				' so a row must have both fields set before they are read through these
				' properties.
				Return DirectCast(Me("AttachmentTypeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AttachmentTypeID") = value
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
