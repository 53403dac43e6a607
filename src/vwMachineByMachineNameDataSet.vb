Imports System.Collections

''' <summary>
''' Typed DataSet of the vwMachineByMachineName search over the ptMachine table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwMachineByMachineNameDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the only table of this DataSet, so ptMachine returns it without a lookup by name.
	''' </summary>
	Private tableptMachine As ptMachineDataTable

	Public Sub New()
		MyBase.New
		' The constructor adds one empty ptMachine table that has a single column.
		DataSetName = "vwMachineByMachineNameDataSet"
		tableptMachine = New ptMachineDataTable()
		Tables.Add(tableptMachine)
	End Sub

	Public ReadOnly Property ptMachine() As ptMachineDataTable
		Get
			Return tableptMachine
		End Get
	End Property

	<Serializable()> _
	Public Class ptMachineDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptMachine")
			Dim column As DataColumn
			' MachineID is the only column, with no key or non-null rule, so duplicate IDs and
			' DBNull are accepted.
			column = New DataColumn("MachineID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Machine ID"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Hidden from property grids; the count includes rows marked Deleted until changes are
		''' accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptMachineRow
			Get
				' Every row is a ptMachineRow through NewRowFromBuilder, so the cast holds; an
				' out-of-range index throws.
				Return DirectCast(Rows(index), ptMachineRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptMachineRow(ByVal row As ptMachineRow)
			' Rows.Add throws ArgumentException for a row of another table or one already added.
			Rows.Add(row)
		End Sub

		Public Function NewptMachineRow() As ptMachineRow
			' The new row is detached with MachineID as DBNull until it is set.
			Return DirectCast(NewRow, ptMachineRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptMachineRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptMachineRow)
		End Function
	End Class

	Public Class ptMachineRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property MachineID() As Long
			Get
				' The direct cast throws InvalidCastException when MachineID is DBNull, so test
				' IsNull("MachineID") before reading.
				Return DirectCast(Me("MachineID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("MachineID") = value
			End Set
		End Property
	End Class

End Class
