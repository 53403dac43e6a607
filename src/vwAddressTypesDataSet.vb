Imports System.Collections

''' <summary>
''' Typed DataSet of the vwAddressTypes search over the xAddressTypes table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwAddressTypesDataSet
	Inherits DataSet

	''' <summary>
	''' Created by the constructor; the xAddressTypes property returns it and it is the set's only
	''' table.
	''' </summary>
	Private tablexAddressTypes As xAddressTypesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwAddressTypesDataSet"
		tablexAddressTypes = New xAddressTypesDataTable()
		' Once added to Tables, the table is carried along by Merge and serialization of the set.
		Tables.Add(tablexAddressTypes)
	End Sub

	Public ReadOnly Property xAddressTypes() As xAddressTypesDataTable
		Get
			Return tablexAddressTypes
		End Get
	End Property

	<Serializable()> _
	Public Class xAddressTypesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xAddressTypes")
			Dim column As DataColumn
			column = New DataColumn("AddressTypeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Address Type ID"
			' AddressTypeID has no key, uniqueness or auto-increment, so nothing stops two rows
			' from sharing an ID.
			Columns.Add(column)
			column = New DataColumn("AddressTypeName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Type Name"
			' Assigning an AddressTypeName longer than 50 characters throws ArgumentException.
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("AddressTypeShow", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Address Type Show"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xAddressTypesRow
			Get
				' Rows are always xAddressTypesRow because of NewRowFromBuilder, so this cast
				' holds. An index outside 0 to Count - 1 throws.
				Return DirectCast(Rows(index), xAddressTypesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxAddressTypesRow(ByVal row As xAddressTypesRow)
			Rows.Add(row)
		End Sub

		Public Function NewxAddressTypesRow() As xAddressTypesRow
			' The returned row is detached until it is passed to AddxAddressTypesRow.
			Return DirectCast(NewRow, xAddressTypesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable.NewRow calls this, so every row of the table is an xAddressTypesRow.
			Return New xAddressTypesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xAddressTypesRow)
		End Function
	End Class

	Public Class xAddressTypesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property AddressTypeID() As Long
			Get
				' All three columns allow DBNull, and DirectCast of DBNull throws
				' InvalidCastException, so test IsNull before reading an unset field.
				Return DirectCast(Me("AddressTypeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AddressTypeID") = value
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

		Public Property AddressTypeShow() As Boolean
			Get
				' AddressTypeShow is a Boolean column, so an unset flag throws on read instead of
				' counting as False.
				Return DirectCast(Me("AddressTypeShow"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("AddressTypeShow") = value
			End Set
		End Property
	End Class

End Class
