Imports System.Collections

''' <summary>
''' Typed DataSet of the vwHumidifierByHumidifierName search over the ptHumidifier table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwHumidifierByHumidifierNameDataSet
	Inherits DataSet

	''' <summary>
	''' Keeps the only table this DataSet holds, so ptHumidifier returns it directly.
	''' </summary>
	Private tableptHumidifier As ptHumidifierDataTable

	Public Sub New()
		MyBase.New
		' The DataSet name is the root element name when written as XML; the constructor adds one
		' empty ptHumidifier table.
		DataSetName = "vwHumidifierByHumidifierNameDataSet"
		tableptHumidifier = New ptHumidifierDataTable()
		Tables.Add(tableptHumidifier)
	End Sub

	Public ReadOnly Property ptHumidifier() As ptHumidifierDataTable
		Get
			Return tableptHumidifier
		End Get
	End Property

	<Serializable()> _
	Public Class ptHumidifierDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptHumidifier")
			Dim column As DataColumn
			' HumidifierID is the table's only column, so rows filled here carry no name or active
			' flag. The nested table and row types differ from the same-named ones in
			' vwHumidifierDataSet, so their rows cannot be added across the two.
			column = New DataColumn("HumidifierID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Humidifier ID"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides Count from designers; rows marked Deleted are counted until
		''' changes are accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptHumidifierRow
			Get
				' Every row is a ptHumidifierRow through NewRowFromBuilder, so the cast holds; an
				' out-of-range index throws.
				Return DirectCast(Rows(index), ptHumidifierRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptHumidifierRow(ByVal row As ptHumidifierRow)
			' Rows.Add throws ArgumentException for a row that belongs to another table or was
			' already added.
			Rows.Add(row)
		End Sub

		Public Function NewptHumidifierRow() As ptHumidifierRow
			Return DirectCast(NewRow, ptHumidifierRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptHumidifierRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptHumidifierRow)
		End Function
	End Class

	Public Class ptHumidifierRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property HumidifierID() As Long
			Get
				' A DBNull value makes the direct cast throw InvalidCastException; check
				' IsNull("HumidifierID") first.
				Return DirectCast(Me("HumidifierID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("HumidifierID") = value
			End Set
		End Property
	End Class

End Class
