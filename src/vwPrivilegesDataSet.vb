Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPrivileges search over the xPrivileges table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPrivilegesDataSet
	Inherits DataSet

	''' <summary>
	''' The field and Tables("xPrivileges") refer to one table, added once in the constructor. The
	''' property below hands out that instance, not a copy.
	''' </summary>
	Private tablexPrivileges As xPrivilegesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPrivilegesDataSet"
		tablexPrivileges = New xPrivilegesDataTable()
		Tables.Add(tablexPrivileges)
	End Sub

	Public ReadOnly Property xPrivileges() As xPrivilegesDataTable
		Get
			Return tablexPrivileges
		End Get
	End Property

	<Serializable()> _
	Public Class xPrivilegesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xPrivileges")
			Dim column As DataColumn
			' Columns are added in the order PrivilegeID, PrivilegeLevel, PrivilegeDescription,
			' and that order gives their ordinal positions when a row is read by index.
			column = New DataColumn("PrivilegeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Privilege ID"
			Columns.Add(column)
			' Int32 here, not Int64 like the ID, to match the Integer row property. DirectCast
			' there needs the boxed value to be exactly an Int32.
			column = New DataColumn("PrivilegeLevel", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Privilege Level"
			Columns.Add(column)
			column = New DataColumn("PrivilegeDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Privilege Description"
			' A description longer than 50 characters is refused by the column with
			' ArgumentException.
			column.MaxLength = 50
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Hidden from designer property grids. It only mirrors Rows.Count, so an empty table
		''' reports 0.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xPrivilegesRow
			Get
				' Rows(index) throws IndexOutOfRangeException outside 0 to Count - 1. The cast
				' holds because NewRowFromBuilder makes every row an xPrivilegesRow.
				Return DirectCast(Rows(index), xPrivilegesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxPrivilegesRow(ByVal row As xPrivilegesRow)
			' Rows.Add throws ArgumentException if the row already belongs to a table, this one
			' included.
			Rows.Add(row)
		End Sub

		Public Function NewxPrivilegesRow() As xPrivilegesRow
			Return DirectCast(NewRow, xPrivilegesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xPrivilegesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xPrivilegesRow)
		End Function
	End Class

	Public Class xPrivilegesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PrivilegeID() As Long
			Get
				Return DirectCast(Me("PrivilegeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PrivilegeID") = value
			End Set
		End Property

		Public Property PrivilegeLevel() As Integer
			Get
				' Throws InvalidCastException while PrivilegeLevel is DBNull, so call
				' IsNull("PrivilegeLevel") first when the value may be missing.
				Return DirectCast(Me("PrivilegeLevel"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("PrivilegeLevel") = value
			End Set
		End Property

		Public Property PrivilegeDescription() As String
			Get
				Return DirectCast(Me("PrivilegeDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("PrivilegeDescription") = value
			End Set
		End Property
	End Class

End Class
