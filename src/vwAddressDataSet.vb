Imports System.Collections

''' <summary>
''' Typed DataSet of the vwAddress search over the xAddresses table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwAddressDataSet
	Inherits DataSet

	''' <summary>
	''' Set only in the constructor; the xAddresses property and Tables(0) refer to this same table.
	''' </summary>
	Private tablexAddresses As xAddressesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwAddressDataSet"
		tablexAddresses = New xAddressesDataTable()
		' Putting the table into Tables lets Merge, serialization and XML writing of the set
		' include it.
		Tables.Add(tablexAddresses)
	End Sub

	Public ReadOnly Property xAddresses() As xAddressesDataTable
		Get
			Return tablexAddresses
		End Get
	End Property

	<Serializable()> _
	Public Class xAddressesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xAddresses")
			Dim column As DataColumn
			column = New DataColumn("AddressID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Address ID"
			' AddressID has no key, uniqueness or auto-increment, so rows with equal or null IDs
			' are both kept, and Rows.Find cannot be used.
			Columns.Add(column)
			column = New DataColumn("AddressTypeName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Type Name"
			' AddressTypeName, AddressLine1, AddressLine2, SuburbName, PostcodeNumber and
			' StateName each reject values over 50 characters with an ArgumentException.
			' CountryName has no length cap.
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("AddressLine1", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Line1"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("AddressLine2", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Line2"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("SuburbName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Suburb Name"
			column.MaxLength = 50
			Columns.Add(column)
			' The postcode is held as a string, so a value such as 0800 keeps its leading zero.
			column = New DataColumn("PostcodeNumber", GetType(System.String), "", MappingType.Element)
			column.Caption = "Postcode Number"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("StateName", GetType(System.String), "", MappingType.Element)
			column.Caption = "State Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("CountryName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Country Name"
			Columns.Add(column)
			column = New DataColumn("AddressTypeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Address Type ID"
			Columns.Add(column)
			' Columns are added in this order, so their ordinals run from 0 for AddressID to 9 for
			' CompanyID. Code that reads or writes fields by position must follow this order.
			column = New DataColumn("CompanyID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				' Browsable(False) keeps Count out of property grids and designers; it simply
				' reports Rows.Count.
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xAddressesRow
			Get
				' NewRowFromBuilder makes every row an xAddressesRow, so the cast holds. An index
				' outside the rows throws.
				Return DirectCast(Rows(index), xAddressesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' The enumerator yields the rows in Rows order, each one an xAddressesRow.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxAddressesRow(ByVal row As xAddressesRow)
			Rows.Add(row)
		End Sub

		Public Function NewxAddressesRow() As xAddressesRow
			' NewRow calls NewRowFromBuilder, so the detached row it returns already has the typed
			' row class.
			Return DirectCast(NewRow, xAddressesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' This override is what gives each row of the table the typed accessors below.
			Return New xAddressesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' DataTable uses this type when it creates row arrays, for example from Select.
			Return GetType(xAddressesRow)
		End Function
	End Class

	Public Class xAddressesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property AddressID() As Long
			Get
				' No column of this table forbids nulls, and DirectCast of DBNull throws
				' InvalidCastException. Check IsNull before reading a field that may be unset.
				Return DirectCast(Me("AddressID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AddressID") = value
			End Set
		End Property

		Public Property AddressTypeName() As String
			Get
				Return DirectCast(Me("AddressTypeName"), String)
			End Get
			Set(ByVal value As String)
				Me("AddressTypeName") = value
			End Set
		End Property

		Public Property AddressLine1() As String
			Get
				Return DirectCast(Me("AddressLine1"), String)
			End Get
			Set(ByVal value As String)
				Me("AddressLine1") = value
			End Set
		End Property

		Public Property AddressLine2() As String
			Get
				Return DirectCast(Me("AddressLine2"), String)
			End Get
			Set(ByVal value As String)
				Me("AddressLine2") = value
			End Set
		End Property

		Public Property SuburbName() As String
			Get
				Return DirectCast(Me("SuburbName"), String)
			End Get
			Set(ByVal value As String)
				Me("SuburbName") = value
			End Set
		End Property

		Public Property PostcodeNumber() As String
			Get
				' The value is returned as stored, with no numeric conversion, because the column
				' is a string.
				Return DirectCast(Me("PostcodeNumber"), String)
			End Get
			Set(ByVal value As String)
				Me("PostcodeNumber") = value
			End Set
		End Property

		Public Property StateName() As String
			Get
				Return DirectCast(Me("StateName"), String)
			End Get
			Set(ByVal value As String)
				Me("StateName") = value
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

		Public Property AddressTypeID() As Long
			Get
				' AddressTypeID is an Int64 column, so an unset value is DBNull and this getter
				' throws rather than returning 0.
				Return DirectCast(Me("AddressTypeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AddressTypeID") = value
			End Set
		End Property
	End Class

End Class
