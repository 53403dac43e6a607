Imports System.Collections

''' <summary>
''' Typed DataSet of the vwUsers search over the xUsers table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwUsersDataSet
	Inherits DataSet

	''' <summary>
	''' The only table in this set. The constructor creates it and adds it to Tables, so this field
	''' and Tables("xUsers") are the same object.
	''' </summary>
	Private tablexUsers As xUsersDataTable

	Public Sub New()
		MyBase.New
		' When the set is written to or read from XML, this name is the root element.
		DataSetName = "vwUsersDataSet"
		tablexUsers = New xUsersDataTable()
		Tables.Add(tablexUsers)
	End Sub

	Public ReadOnly Property xUsers() As xUsersDataTable
		Get
			Return tablexUsers
		End Get
	End Property

	<Serializable()> _
	Public Class xUsersDataTable
		Inherits DataTable
		Implements IEnumerable

		''' <summary>
		''' No primary key, unique or non-null rule is set on any column. The table can therefore
		''' hold duplicate users and rows with empty fields, and it has no Find method.
		''' </summary>
		Public Sub New()
			MyBase.New("xUsers")
			Dim column As DataColumn
			column = New DataColumn("UserID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "User ID"
			Columns.Add(column)
			column = New DataColumn("UserName", GetType(System.String), "", MappingType.Element)
			column.Caption = "User Name"
			' In memory, assigning a string longer than 50 characters to this column throws
			' ArgumentException.
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("UserPassword", GetType(System.String), "", MappingType.Element)
			column.Caption = "User Password"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PrivilegeDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Privilege Description"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PrivilegeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Privilege ID"
			Columns.Add(column)
			column = New DataColumn("UserIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "User Is Active"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides Count from property grids and data binding lists; the value is
		''' always Rows.Count.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xUsersRow
			Get
				' An index outside 0 to Count - 1 throws IndexOutOfRangeException from the Rows
				' collection.
				Return DirectCast(Rows(index), xUsersRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxUsersRow(ByVal row As xUsersRow)
			Rows.Add(row)
		End Sub

		Public Function NewxUsersRow() As xUsersRow
			' DataTable.NewRow builds the row through the NewRowFromBuilder override below, which
			' is why this cast succeeds. The row stays detached until it is passed to
			' AddxUsersRow.
			Return DirectCast(NewRow, xUsersRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xUsersRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' Tells DataTable which row class it holds. It must name the same class that
			' NewRowFromBuilder creates.
			Return GetType(xUsersRow)
		End Function
	End Class

	Public Class xUsersRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property UserID() As Long
			Get
				' No column has a default value, so a new row holds DBNull until a value is
				' assigned. Reading it then makes DirectCast throw InvalidCastException. Check
				' IsNull("UserID") first when the value may be missing.
				Return DirectCast(Me("UserID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("UserID") = value
			End Set
		End Property

		Public Property UserName() As String
			Get
				Return DirectCast(Me("UserName"), String)
			End Get
			Set(ByVal value As String)
				Me("UserName") = value
			End Set
		End Property

		Public Property UserPassword() As String
			Get
				Return DirectCast(Me("UserPassword"), String)
			End Get
			Set(ByVal value As String)
				Me("UserPassword") = value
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

		Public Property PrivilegeID() As Long
			Get
				Return DirectCast(Me("PrivilegeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PrivilegeID") = value
			End Set
		End Property

		Public Property UserIsActive() As Boolean
			Get
				Return DirectCast(Me("UserIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("UserIsActive") = value
			End Set
		End Property
	End Class

End Class
