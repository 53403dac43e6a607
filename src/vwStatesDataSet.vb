Imports System.Collections

''' <summary>
''' Typed DataSet of the vwStates search over the xStates table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwStatesDataSet
	Inherits DataSet

	''' <summary>
	''' The field and Tables("xStates") are one table. It is set once in the constructor and never
	''' replaced.
	''' </summary>
	Private tablexStates As xStatesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwStatesDataSet"
		tablexStates = New xStatesDataTable()
		Tables.Add(tablexStates)
	End Sub

	Public ReadOnly Property xStates() As xStatesDataTable
		Get
			Return tablexStates
		End Get
	End Property

	<Serializable()> _
	Public Class xStatesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xStates")
			Dim column As DataColumn
			' StateID is Int64 to match the Long row property, because DirectCast needs the exact
			' boxed type.
			column = New DataColumn("StateID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "State ID"
			Columns.Add(column)
			column = New DataColumn("StateName", GetType(System.String), "", MappingType.Element)
			column.Caption = "State Name"
			' A state name over 50 characters is rejected by the column with ArgumentException.
			column.MaxLength = 50
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xStatesRow
			Get
				' Throws IndexOutOfRangeException outside 0 to Count - 1. Each row is an
				' xStatesRow because NewRowFromBuilder builds every row.
				Return DirectCast(Rows(index), xStatesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Lets For Each run over the table directly. Each item comes as Object and can be cast
			' to xStatesRow.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxStatesRow(ByVal row As xStatesRow)
			Rows.Add(row)
		End Sub

		Public Function NewxStatesRow() As xStatesRow
			' The new row is detached and all its columns are DBNull until they are assigned and
			' the row is added.
			Return DirectCast(NewRow, xStatesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xStatesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xStatesRow)
		End Function
	End Class

	Public Class xStatesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			' Friend, so rows are made only through the table's builder and never constructed
			' directly from outside the assembly.
			MyBase.New(rb)
		End Sub

		Public Property StateID() As Long
			Get
				Return DirectCast(Me("StateID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StateID") = value
			End Set
		End Property

		Public Property StateName() As String
			Get
				' Throws InvalidCastException if StateName is DBNull.
				Return DirectCast(Me("StateName"), String)
			End Get
			Set(ByVal value As String)
				Me("StateName") = value
			End Set
		End Property
	End Class

End Class
