Imports System.Collections

''' <summary>
''' Typed DataSet of the xLicenseServer table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xLicenseServerDataSet
	Inherits DataSet

	''' <summary>
	''' The single table of this set. It is built in the constructor and returned as-is by the
	''' xLicenseServer property.
	''' </summary>
	Private tablexLicenseServer As xLicenseServerDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "xLicenseServerDataSet"
		tablexLicenseServer = New xLicenseServerDataTable()
		' The DataSet takes ownership of the table here, and a table can belong to only one
		' DataSet.
		Tables.Add(tablexLicenseServer)
	End Sub

	Public ReadOnly Property xLicenseServer() As xLicenseServerDataTable
		Get
			Return tablexLicenseServer
		End Get
	End Property

	<Serializable()> _
	Public Class xLicenseServerDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xLicenseServer")
			Dim column As DataColumn
			' The string key has no auto-increment, so the caller must supply it. Because nulls
			' are not allowed, adding a row with the key unset throws.
			column = New DataColumn("LicenseServerKey", GetType(System.String), "", MappingType.Element)
			column.Caption = "License Server Key"
			column.AllowDBNull = False
			column.Unique = True
			' Key and value both allow up to 250 characters. Assigning a longer string throws.
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("LicenseServerValue", GetType(System.String), "", MappingType.Element)
			column.Caption = "License Server Value"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("LicenseServerDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "License Server Date"
			Columns.Add(column)
			' Key matching follows the table's CaseSensitive setting, which is false by default.
			' So "abc" and "ABC" count as the same key, for the unique check and for
			' FindByLicenseServerKey alike.
			PrimaryKey = New DataColumn() {Columns("LicenseServerKey")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xLicenseServerRow
			Get
				Return DirectCast(Rows(index), xLicenseServerRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' This yields the raw rows as Object, including rows that are deleted but not yet
			' accepted.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxLicenseServerRow(ByVal row As xLicenseServerRow)
			' This throws if the key is missing, if it repeats an existing key, or if the row is
			' already in a table.
			Rows.Add(row)
		End Sub

		Public Function NewxLicenseServerRow() As xLicenseServerRow
			Return DirectCast(NewRow, xLicenseServerRow)
		End Function

		Public Function FindByLicenseServerKey(ByVal licenseServerKey As String) As xLicenseServerRow
			' The result is Nothing when no row matches. Matching ignores case unless
			' CaseSensitive is turned on.
			Return DirectCast(Rows.Find(New Object() {licenseServerKey}), xLicenseServerRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' Every row the table creates passes through here, which is why the casts in Item and
			' NewxLicenseServerRow hold.
			Return New xLicenseServerRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xLicenseServerRow)
		End Function
	End Class

	Public Class xLicenseServerRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property LicenseServerKey() As String
			Get
				Return DirectCast(Me("LicenseServerKey"), String)
			End Get
			Set(ByVal value As String)
				Me("LicenseServerKey") = value
			End Set
		End Property

		Public Property LicenseServerValue() As String
			Get
				Return DirectCast(Me("LicenseServerValue"), String)
			End Get
			Set(ByVal value As String)
				Me("LicenseServerValue") = value
			End Set
		End Property

		Public Property LicenseServerDate() As Date
			Get
				' LicenseServerDate allows nulls, so reading it before it is set throws
				' InvalidCastException on DBNull.
				Return DirectCast(Me("LicenseServerDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("LicenseServerDate") = value
			End Set
		End Property
	End Class

End Class
