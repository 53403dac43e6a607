Imports System.Collections

''' <summary>
''' Typed DataSet of the vwStage search over the ptStage table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwStageDataSet
	Inherits DataSet

	''' <summary>
	''' One table, created and added to Tables in the constructor, and returned unchanged by
	''' ptStage.
	''' </summary>
	Private tableptStage As ptStageDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwStageDataSet"
		tableptStage = New ptStageDataTable()
		Tables.Add(tableptStage)
	End Sub

	Public ReadOnly Property ptStage() As ptStageDataTable
		Get
			Return tableptStage
		End Get
	End Property

	<Serializable()> _
	Public Class ptStageDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptStage")
			Dim column As DataColumn
			column = New DataColumn("StageID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Stage ID"
			Columns.Add(column)
			' Columns go in the order StageID, StageDescription, StageIsActive, which sets their
			' ordinal positions.
			column = New DataColumn("StageDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Stage Description"
			' Stage descriptions may run to 250 characters. Longer values make the column throw
			' ArgumentException.
			column.MaxLength = 250
			Columns.Add(column)
			' A Boolean column. A new row holds DBNull here rather than False until it is
			' assigned.
			column = New DataColumn("StageIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Stage Is Active"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptStageRow
			Get
				' The index must be between 0 and Count - 1, or Rows throws
				' IndexOutOfRangeException.
				Return DirectCast(Rows(index), ptStageRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptStageRow(ByVal row As ptStageRow)
			' Rows.Add throws ArgumentException for a row that already belongs to a table.
			Rows.Add(row)
		End Sub

		Public Function NewptStageRow() As ptStageRow
			' The base NewRow builds the row through NewRowFromBuilder, so this cast cannot fail.
			Return DirectCast(NewRow, ptStageRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptStageRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' Reports ptStageRow as the row type, matching what NewRowFromBuilder builds.
			Return GetType(ptStageRow)
		End Function
	End Class

	Public Class ptStageRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property StageID() As Long
			Get
				Return DirectCast(Me("StageID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StageID") = value
			End Set
		End Property

		Public Property StageDescription() As String
			Get
				Return DirectCast(Me("StageDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("StageDescription") = value
			End Set
		End Property

		Public Property StageIsActive() As Boolean
			Get
				' Throws InvalidCastException while StageIsActive is DBNull, so check
				' IsNull("StageIsActive") on rows that may lack it.
				Return DirectCast(Me("StageIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("StageIsActive") = value
			End Set
		End Property
	End Class

End Class
