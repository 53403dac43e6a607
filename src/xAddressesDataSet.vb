Imports System.Collections

''' <summary>
''' Typed DataSet of the xAddresses table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xAddressesDataSet
	Inherits DataSet

	Private tablexAddresses As xAddressesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "xAddressesDataSet"
		tablexAddresses = New xAddressesDataTable()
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
			' This is the key column. It is never null, unique, and auto-numbered.
			column = New DataColumn("AddressID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Address ID"
			column.AllowDBNull = False
			column.Unique = True
			column.AutoIncrement = True
			' Rows created in memory get -1, -2, -3 and so on, so they stay apart from positive
			' IDs loaded into the table.
			column.AutoIncrementSeed = -1
			column.AutoIncrementStep = -1
			Columns.Add(column)
			column = New DataColumn("AddressLine1", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Line1"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("AddressLine2", GetType(System.String), "", MappingType.Element)
			column.Caption = "Address Line2"
			column.MaxLength = 50
			Columns.Add(column)
			' This column and the five after it reject DBNull and have no default value. Each must
			' be set between NewxAddressesRow and AddxAddressesRow, or adding the row throws
			' NoNullAllowedException.
			column = New DataColumn("SuburbID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Suburb ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("StateID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "State ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("AddressTypeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Address Type ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("PostcodeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Postcode ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("CountryID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Country ID"
			column.AllowDBNull = False
			Columns.Add(column)
			column = New DataColumn("CompanyID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Company ID"
			column.AllowDBNull = False
			Columns.Add(column)
			' The table has a primary key but no typed Find method, so look up a row by AddressID
			' through Rows.Find.
			PrimaryKey = New DataColumn() {Columns("AddressID")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xAddressesRow
			Get
				' The cast holds because NewRowFromBuilder builds every row. An index outside 0 to
				' Count - 1 throws IndexOutOfRangeException.
				Return DirectCast(Rows(index), xAddressesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxAddressesRow(ByVal row As xAddressesRow)
			' This is where the non-null and unique rules are checked. A missing SuburbID, or an
			' AddressID already in the table, throws here and leaves the table unchanged.
			Rows.Add(row)
		End Sub

		Public Function NewxAddressesRow() As xAddressesRow
			' Only AddressID is filled, by auto-increment; every other column starts as DBNull.
			Return DirectCast(NewRow, xAddressesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable calls this for each row it creates, so every row in the table is an
			' xAddressesRow.
			Return New xAddressesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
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
				Return DirectCast(Me("AddressID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AddressID") = value
			End Set
		End Property

		Public Property AddressLine1() As String
			Get
				' AddressLine1 and AddressLine2 allow DBNull, so their getters throw
				' InvalidCastException on a row where they were never set.
				Return DirectCast(Me("AddressLine1"), String)
			End Get
			Set(ByVal value As String)
				' A string longer than 50 characters throws ArgumentException.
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

		Public Property SuburbID() As Long
			Get
				' Once the row has been added this cannot be DBNull, but on a detached row it can
				' be.
				Return DirectCast(Me("SuburbID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SuburbID") = value
			End Set
		End Property

		Public Property StateID() As Long
			Get
				Return DirectCast(Me("StateID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StateID") = value
			End Set
		End Property

		Public Property AddressTypeID() As Long
			Get
				Return DirectCast(Me("AddressTypeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("AddressTypeID") = value
			End Set
		End Property

		Public Property PostcodeID() As Long
			Get
				Return DirectCast(Me("PostcodeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PostcodeID") = value
			End Set
		End Property

		Public Property CountryID() As Long
			Get
				Return DirectCast(Me("CountryID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("CountryID") = value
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
	End Class

End Class
