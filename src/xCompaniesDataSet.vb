Imports System.Collections

''' <summary>
''' Typed DataSet of the xCompanies table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xCompaniesDataSet
	Inherits DataSet

	Private tablexCompanies As xCompaniesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "xCompaniesDataSet"
		tablexCompanies = New xCompaniesDataTable()
		Tables.Add(tablexCompanies)
	End Sub

	Public ReadOnly Property xCompanies() As xCompaniesDataTable
		Get
			Return tablexCompanies
		End Get
	End Property

	<Serializable()> _
	Public Class xCompaniesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xCompanies")
			Dim column As DataColumn
			column = New DataColumn("CompanyID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company ID"
			' CompanyID is the only constrained column: it is never null, unique, and
			' auto-numbered.
			column.AllowDBNull = False
			column.Unique = True
			column.AutoIncrement = True
			' With seed -1 and step -1, companies created in memory are numbered -1, -2, -3. These
			' cannot match positive IDs already loaded into the table.
			column.AutoIncrementSeed = -1
			column.AutoIncrementStep = -1
			Columns.Add(column)
			column = New DataColumn("CompanyCode", GetType(System.String), "", MappingType.Element)
			column.Caption = "Company Code"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("CompanyName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Company Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("CompanyABN", GetType(System.String), "", MappingType.Element)
			column.Caption = "Company ABN"
			column.MaxLength = 50
			Columns.Add(column)
			' A DateTime column, read back through the Date-typed CompanyDate property.
			column = New DataColumn("CompanyDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Company Date"
			Columns.Add(column)
			column = New DataColumn("CompanyIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Company Is Active"
			Columns.Add(column)
			column = New DataColumn("CompanyNote", GetType(System.String), "", MappingType.Element)
			column.Caption = "Company Note"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("CompanyWebsite", GetType(System.String), "", MappingType.Element)
			column.Caption = "Company Website"
			' The website may hold up to 250 characters; every other text column here is capped at
			' 50.
			column.MaxLength = 250
			Columns.Add(column)
			' A Long foreign key that, unlike the ID, may be DBNull.
			column = New DataColumn("CompanyTypeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company Type ID"
			Columns.Add(column)
			' A unique key on CompanyID that Rows.Find can use. There is no typed Find method.
			PrimaryKey = New DataColumn() {Columns("CompanyID")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xCompaniesRow
			Get
				' The cast holds for every row because NewRowFromBuilder creates them all. An
				' index outside 0 to Count - 1 throws IndexOutOfRangeException.
				Return DirectCast(Rows(index), xCompaniesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxCompaniesRow(ByVal row As xCompaniesRow)
			' Adding a row whose CompanyID is already in the table throws ConstraintException.
			' Adding a row that is already in a table throws ArgumentException.
			Rows.Add(row)
		End Sub

		Public Function NewxCompaniesRow() As xCompaniesRow
			' Fills CompanyID by auto-increment and leaves all other columns DBNull, so set what
			' you need before AddxCompaniesRow.
			Return DirectCast(NewRow, xCompaniesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable creates every row through this override, so every row in the table is an
			' xCompaniesRow.
			Return New xCompaniesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xCompaniesRow)
		End Function
	End Class

	Public Class xCompaniesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property CompanyID() As Long
			Get
				' Never DBNull, because the column disallows nulls and is filled by
				' auto-increment.
				Return DirectCast(Me("CompanyID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("CompanyID") = value
			End Set
		End Property

		Public Property CompanyCode() As String
			Get
				' CompanyCode and every other column after CompanyID may be DBNull. Their getters
				' then throw InvalidCastException, so test IsNull first.
				Return DirectCast(Me("CompanyCode"), String)
			End Get
			Set(ByVal value As String)
				' Strings longer than the column's MaxLength throw ArgumentException here.
				Me("CompanyCode") = value
			End Set
		End Property

		Public Property CompanyName() As String
			Get
				Return DirectCast(Me("CompanyName"), String)
			End Get
			Set(ByVal value As String)
				Me("CompanyName") = value
			End Set
		End Property

		Public Property CompanyABN() As String
			Get
				Return DirectCast(Me("CompanyABN"), String)
			End Get
			Set(ByVal value As String)
				Me("CompanyABN") = value
			End Set
		End Property

		Public Property CompanyDate() As Date
			Get
				' DirectCast to Date works because the column stores DateTime values. DBNull
				' throws.
				Return DirectCast(Me("CompanyDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("CompanyDate") = value
			End Set
		End Property

		Public Property CompanyIsActive() As Boolean
			Get
				Return DirectCast(Me("CompanyIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("CompanyIsActive") = value
			End Set
		End Property

		Public Property CompanyNote() As String
			Get
				Return DirectCast(Me("CompanyNote"), String)
			End Get
			Set(ByVal value As String)
				Me("CompanyNote") = value
			End Set
		End Property

		Public Property CompanyWebsite() As String
			Get
				Return DirectCast(Me("CompanyWebsite"), String)
			End Get
			Set(ByVal value As String)
				Me("CompanyWebsite") = value
			End Set
		End Property

		Public Property CompanyTypeID() As Long
			Get
				' A company with no type set holds DBNull here, and reading it throws.
				Return DirectCast(Me("CompanyTypeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("CompanyTypeID") = value
			End Set
		End Property
	End Class

End Class
