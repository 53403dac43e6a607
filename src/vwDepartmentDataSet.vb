Imports System.Collections

''' <summary>
''' Typed DataSet of the vwDepartment search over the xDepartment table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwDepartmentDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the table made in the constructor so xDepartment returns it without looking it up in
	''' Tables.
	''' </summary>
	Private tablexDepartment As xDepartmentDataTable

	Public Sub New()
		MyBase.New
		' A new instance holds one empty xDepartment table of four columns, ready to fill or add
		' rows to.
		DataSetName = "vwDepartmentDataSet"
		tablexDepartment = New xDepartmentDataTable()
		Tables.Add(tablexDepartment)
	End Sub

	Public ReadOnly Property xDepartment() As xDepartmentDataTable
		Get
			Return tablexDepartment
		End Get
	End Property

	<Serializable()> _
	Public Class xDepartmentDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xDepartment")
			Dim column As DataColumn
			' Columns carry no non-null, unique or key rule, so duplicate DepartmentID values and
			' DBNull fields are accepted.
			column = New DataColumn("DepartmentID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Department ID"
			Columns.Add(column)
			column = New DataColumn("DepartmentCode", GetType(System.String), "", MappingType.Element)
			column.Caption = "Department Code"
			' A code or name longer than 50 characters throws ArgumentException at the moment it
			' is assigned to the row.
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("DepartmentName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Department Name"
			column.MaxLength = 50
			Columns.Add(column)
			' No default is set, so the flag is DBNull on a new row until assigned.
			column = New DataColumn("DepartmentIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Department Is Active"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Hidden from property grids by Browsable(False); the value includes rows marked Deleted
		''' until changes are accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xDepartmentRow
			Get
				' Safe to cast because NewRowFromBuilder gives this table only xDepartmentRow
				' rows; an out-of-range index throws.
				Return DirectCast(Rows(index), xDepartmentRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Rows come back as Object; declare the For Each variable as xDepartmentRow to reach
			' the typed properties.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxDepartmentRow(ByVal row As xDepartmentRow)
			' Rows.Add throws ArgumentException for a row from another table or one already in
			' this table.
			Rows.Add(row)
		End Sub

		Public Function NewxDepartmentRow() As xDepartmentRow
			' Returns a detached row with every column DBNull; it joins the table only once passed
			' to AddxDepartmentRow.
			Return DirectCast(NewRow, xDepartmentRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xDepartmentRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xDepartmentRow)
		End Function
	End Class

	Public Class xDepartmentRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property DepartmentID() As Long
			Get
				' The direct cast throws InvalidCastException on DBNull, so check IsNull before
				' reading.
				Return DirectCast(Me("DepartmentID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("DepartmentID") = value
			End Set
		End Property

		Public Property DepartmentCode() As String
			Get
				Return DirectCast(Me("DepartmentCode"), String)
			End Get
			Set(ByVal value As String)
				Me("DepartmentCode") = value
			End Set
		End Property

		Public Property DepartmentName() As String
			Get
				Return DirectCast(Me("DepartmentName"), String)
			End Get
			Set(ByVal value As String)
				Me("DepartmentName") = value
			End Set
		End Property

		Public Property DepartmentIsActive() As Boolean
			Get
				' Reading the flag of a new row before setting it throws, because the column
				' starts as DBNull.
				Return DirectCast(Me("DepartmentIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("DepartmentIsActive") = value
			End Set
		End Property
	End Class

End Class
