Imports System.Collections

''' <summary>
''' Typed DataSet of the xContacts table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xContactsDataSet
	Inherits DataSet

	''' <summary>
	''' The table created by the constructor and added to Tables. Both references point to the same
	''' object.
	''' </summary>
	Private tablexContacts As xContactsDataTable

	Public Sub New()
		MyBase.New
		' This name becomes the root element when the set is saved as XML.
		DataSetName = "xContactsDataSet"
		tablexContacts = New xContactsDataTable()
		Tables.Add(tablexContacts)
	End Sub

	Public ReadOnly Property xContacts() As xContactsDataTable
		Get
			Return tablexContacts
		End Get
	End Property

	<Serializable()> _
	Public Class xContactsDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xContacts")
			Dim column As DataColumn
			' The row key: never null, unique, and auto-numbered.
			column = New DataColumn("ContactID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Contact ID"
			column.AllowDBNull = False
			column.Unique = True
			column.AutoIncrement = True
			' New rows made in memory are numbered -1, -2, -3 and so on, which keeps them apart
			' from positive IDs already in the table.
			column.AutoIncrementSeed = -1
			column.AutoIncrementStep = -1
			Columns.Add(column)
			' All text columns from here to ContactNote are capped at 50 characters and may be
			' DBNull.
			column = New DataColumn("ContactCode", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Code"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactPosition", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Position"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactFirstName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact First Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactLastName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Last Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactInitials", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Initials"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactPhone1", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Phone1"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactPhone2", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Phone2"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactMobile", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Mobile"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactFax", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Fax"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactEmail", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Email"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactNote", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Note"
			column.MaxLength = 50
			Columns.Add(column)
			' ContactIsActive, SalutationID, CompanyID and DepartmentID reject DBNull and have no
			' default. Set all four on a new row before adding it, or Rows.Add throws
			' NoNullAllowedException.
			column = New DataColumn("ContactIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Contact Is Active"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("SalutationID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Salutation ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("CompanyID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("DepartmentID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Department ID"
			column.AllowDBNull = False
			Columns.Add(column)
			' A byte array column for the picture. It allows DBNull and has no length limit.
			column = New DataColumn("ContactPicture", GetType(Byte()), "", MappingType.Element)
			column.Caption = "Contact Picture"
			Columns.Add(column)
			' Makes ContactID the primary key, so Rows.Find can look contacts up by ID and
			' duplicate IDs are rejected. The table has no typed Find method.
			PrimaryKey = New DataColumn() {Columns("ContactID")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				' Counts all rows in Rows, including rows marked deleted that have not yet been
				' accepted.
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xContactsRow
			Get
				' Every row is an xContactsRow because NewRowFromBuilder creates it. A bad index
				' throws IndexOutOfRangeException.
				Return DirectCast(Rows(index), xContactsRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Yields each row as Object, including deleted ones. Reading a field of a deleted row
			' throws DeletedRowInaccessibleException.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxContactsRow(ByVal row As xContactsRow)
			' Checks the constraints at this point. A missing required value throws
			' NoNullAllowedException, and a ContactID already in the table throws
			' ConstraintException.
			Rows.Add(row)
		End Sub

		Public Function NewxContactsRow() As xContactsRow
			' ContactID is filled by auto-increment; every other column, including the required
			' ones, is DBNull until assigned.
			Return DirectCast(NewRow, xContactsRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable creates each of its rows through this override, so all rows are
			' xContactsRow.
			Return New xContactsRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' Must match the class built in NewRowFromBuilder.
			Return GetType(xContactsRow)
		End Function
	End Class

	Public Class xContactsRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			' Friend, so code outside this assembly obtains rows only through NewxContactsRow.
			MyBase.New(rb)
		End Sub

		Public Property ContactID() As Long
			Get
				Return DirectCast(Me("ContactID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("ContactID") = value
			End Set
		End Property

		Public Property ContactCode() As String
			Get
				' ContactCode and the other optional text columns hold DBNull until set. Reading
				' one then makes DirectCast throw InvalidCastException.
				Return DirectCast(Me("ContactCode"), String)
			End Get
			Set(ByVal value As String)
				' A string longer than 50 characters throws ArgumentException; the same applies to
				' every text setter in this class.
				Me("ContactCode") = value
			End Set
		End Property

		Public Property ContactPosition() As String
			Get
				Return DirectCast(Me("ContactPosition"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactPosition") = value
			End Set
		End Property

		Public Property ContactFirstName() As String
			Get
				Return DirectCast(Me("ContactFirstName"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactFirstName") = value
			End Set
		End Property

		Public Property ContactLastName() As String
			Get
				Return DirectCast(Me("ContactLastName"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactLastName") = value
			End Set
		End Property

		Public Property ContactInitials() As String
			Get
				Return DirectCast(Me("ContactInitials"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactInitials") = value
			End Set
		End Property

		Public Property ContactPhone1() As String
			Get
				Return DirectCast(Me("ContactPhone1"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactPhone1") = value
			End Set
		End Property

		Public Property ContactPhone2() As String
			Get
				Return DirectCast(Me("ContactPhone2"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactPhone2") = value
			End Set
		End Property

		Public Property ContactMobile() As String
			Get
				Return DirectCast(Me("ContactMobile"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactMobile") = value
			End Set
		End Property

		Public Property ContactFax() As String
			Get
				Return DirectCast(Me("ContactFax"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactFax") = value
			End Set
		End Property

		Public Property ContactEmail() As String
			Get
				Return DirectCast(Me("ContactEmail"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactEmail") = value
			End Set
		End Property

		Public Property ContactNote() As String
			Get
				Return DirectCast(Me("ContactNote"), String)
			End Get
			Set(ByVal value As String)
				Me("ContactNote") = value
			End Set
		End Property

		Public Property ContactIsActive() As Boolean
			Get
				' On a row that has been added this cannot be DBNull, but on a detached row it can
				' be, and the read throws.
				Return DirectCast(Me("ContactIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("ContactIsActive") = value
			End Set
		End Property

		Public Property SalutationID() As Long
			Get
				' SalutationID, CompanyID and DepartmentID read safely once the row has been
				' added, because their columns reject DBNull.
				Return DirectCast(Me("SalutationID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SalutationID") = value
			End Set
		End Property

		Public Property CompanyID() As Long
			Get
				Return DirectCast(Me("CompanyID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("CompanyID") = value
			End Set
		End Property

		Public Property DepartmentID() As Long
			Get
				Return DirectCast(Me("DepartmentID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("DepartmentID") = value
			End Set
		End Property

		Public Property ContactPicture() As Byte()
			Get
				' Returns the byte array stored in the row. A contact with no picture holds
				' DBNull, and this cast then throws InvalidCastException.
				Return DirectCast(Me("ContactPicture"), Byte())
			End Get
			Set(ByVal value As Byte())
				' Stores the given array in the ContactPicture column of this row.
				Me("ContactPicture") = value
			End Set
		End Property
	End Class

End Class
