Imports System.Collections

''' <summary>
''' Typed DataSet of the vwcContacts search over the xContacts table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwcContactsDataSet
	Inherits DataSet

	''' <summary>
	''' The same instance that the constructor adds to Tables, so changes through either path are
	''' seen by both.
	''' </summary>
	Private tablexContacts As xContactsDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwcContactsDataSet"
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

		''' <summary>
		''' Four columns with no key or constraint, so duplicate contacts can be added. The table
		''' has no Find method.
		''' </summary>
		Public Sub New()
			MyBase.New("xContacts")
			Dim column As DataColumn
			column = New DataColumn("ContactID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Contact ID"
			Columns.Add(column)
			column = New DataColumn("ContactFirstName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact First Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ContactLastName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Contact Last Name"
			column.MaxLength = 50
			Columns.Add(column)
			' xContactsRow below has no property for this column, so read it as Me("CompanyID") on
			' the row.
			column = New DataColumn("CompanyID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xContactsRow
			Get
				Return DirectCast(Rows(index), xContactsRow)
			End Get
		End Property

		''' <summary>
		''' The enumerator yields rows typed as Object. A For Each loop with an xContactsRow loop
		''' variable casts each one.
		''' </summary>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxContactsRow(ByVal row As xContactsRow)
			' Rows.Add throws ArgumentException if the row is already in this table or belongs to
			' another table.
			Rows.Add(row)
		End Sub

		Public Function NewxContactsRow() As xContactsRow
			Return DirectCast(NewRow, xContactsRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable calls this whenever it creates a row, both through NewRow and when rows
			' are loaded into it, so every row in the table is an xContactsRow.
			Return New xContactsRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xContactsRow)
		End Function
	End Class

	Public Class xContactsRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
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

		Public Property ContactFirstName() As String
			Get
				' If the column holds DBNull, this DirectCast throws InvalidCastException.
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
	End Class

End Class
