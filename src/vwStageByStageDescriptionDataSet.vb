Imports System.Collections

''' <summary>
''' Typed DataSet of the vwStageByStageDescription search over the ptStage table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwStageByStageDescriptionDataSet
	Inherits DataSet

	''' <summary>
	''' Refers to the table added to Tables in the constructor. This ptStageDataTable is a separate
	''' type from the one nested in vwStageDataSet.
	''' </summary>
	Private tableptStage As ptStageDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwStageByStageDescriptionDataSet"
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
			' StageID is the only column, so this DataSet carries stage IDs and no description or
			' active flag.
			column = New DataColumn("StageID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Stage ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				' Mirrors Rows.Count. Browsable(False) keeps it out of designer grids.
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptStageRow
			Get
				' Throws IndexOutOfRangeException outside 0 to Count - 1. The cast holds because
				' NewRowFromBuilder makes each row a ptStageRow.
				Return DirectCast(Rows(index), ptStageRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptStageRow(ByVal row As ptStageRow)
			Rows.Add(row)
		End Sub

		Public Function NewptStageRow() As ptStageRow
			' The row is detached until AddptStageRow, and its StageID is DBNull until it is set.
			Return DirectCast(NewRow, ptStageRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptStageRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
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
				' DirectCast throws InvalidCastException on DBNull.
				Return DirectCast(Me("StageID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StageID") = value
			End Set
		End Property
	End Class

End Class
