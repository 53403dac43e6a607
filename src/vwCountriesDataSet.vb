Imports System.Collections

''' <summary>
''' Typed DataSet of the vwCountries search over the xCountries table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwCountriesDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the single table that the constructor adds to Tables, so xCountries returns it without
	''' a lookup by name.
	''' </summary>
	Private tablexCountries As xCountriesDataTable

	Public Sub New()
		MyBase.New
		' The constructor leaves the DataSet with one empty xCountries table of three columns,
		' ready for Fill or AddxCountriesRow.
		DataSetName = "vwCountriesDataSet"
		tablexCountries = New xCountriesDataTable()
		Tables.Add(tablexCountries)
	End Sub

	Public ReadOnly Property xCountries() As xCountriesDataTable
		Get
			Return tablexCountries
		End Get
	End Property

	<Serializable()> _
	Public Class xCountriesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xCountries")
			Dim column As DataColumn
			' No key, unique or non-null rule is set, so two rows may share a CountryID and any
			' column may stay DBNull.
			column = New DataColumn("CountryID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Country ID"
			Columns.Add(column)
			' CountryCode and CountryName set no MaxLength, so it keeps its default of -1 and
			' strings of any length are accepted.
			column = New DataColumn("CountryCode", GetType(System.String), "", MappingType.Element)
			column.Caption = "Country Code"
			Columns.Add(column)
			column = New DataColumn("CountryName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Country Name"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Hidden from designers and property grids; the count includes rows marked Deleted until
		''' changes are accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xCountriesRow
			Get
				' Every row here is an xCountriesRow because of NewRowFromBuilder, so the cast
				' holds; an out-of-range index throws.
				Return DirectCast(Rows(index), xCountriesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		''' <summary>
		''' Rows.Add throws ArgumentException if the row belongs to another table or was already
		''' added.
		''' </summary>
		Public Sub AddxCountriesRow(ByVal row As xCountriesRow)
			Rows.Add(row)
		End Sub

		Public Function NewxCountriesRow() As xCountriesRow
			' The new row is detached with all three columns DBNull until they are set and the row
			' is added.
			Return DirectCast(NewRow, xCountriesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xCountriesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xCountriesRow)
		End Function
	End Class

	Public Class xCountriesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property CountryID() As Long
			Get
				' The direct cast throws InvalidCastException when the column is DBNull, so test
				' IsNull("CountryID") before reading.
				Return DirectCast(Me("CountryID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("CountryID") = value
			End Set
		End Property

		Public Property CountryCode() As String
			Get
				Return DirectCast(Me("CountryCode"), String)
			End Get
			Set(ByVal value As String)
				Me("CountryCode") = value
			End Set
		End Property

		Public Property CountryName() As String
			Get
				Return DirectCast(Me("CountryName"), String)
			End Get
			Set(ByVal value As String)
				Me("CountryName") = value
			End Set
		End Property
	End Class

End Class
