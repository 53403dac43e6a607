Imports System.Collections

''' <summary>
''' Typed DataSet of the vwLicenses search over the xLicenses table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwLicensesDataSet
	Inherits DataSet

	''' <summary>
	''' Keeps the single table added in the constructor, so xLicenses returns it directly.
	''' </summary>
	Private tablexLicenses As xLicensesDataTable

	Public Sub New()
		MyBase.New
		' The constructor leaves one empty xLicenses table of two columns in the DataSet.
		DataSetName = "vwLicensesDataSet"
		tablexLicenses = New xLicensesDataTable()
		Tables.Add(tablexLicenses)
	End Sub

	Public ReadOnly Property xLicenses() As xLicensesDataTable
		Get
			Return tablexLicenses
		End Get
	End Property

	<Serializable()> _
	Public Class xLicensesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xLicenses")
			Dim column As DataColumn
			' LicenseKey accepts up to 250 characters; a longer value throws ArgumentException on
			' assignment. No unique constraint is set, so two rows may share a key.
			column = New DataColumn("LicenseKey", GetType(System.String), "", MappingType.Element)
			column.Caption = "License Key"
			column.MaxLength = 250
			Columns.Add(column)
			' LicenseValue sets no MaxLength, so it keeps the default of -1 and any length is
			' accepted.
			column = New DataColumn("LicenseValue", GetType(System.String), "", MappingType.Element)
			column.Caption = "License Value"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides Count from designers; rows marked Deleted are counted until
		''' changes are accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xLicensesRow
			Get
				' The cast relies on NewRowFromBuilder giving only xLicensesRow rows; an
				' out-of-range index throws.
				Return DirectCast(Rows(index), xLicensesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxLicensesRow(ByVal row As xLicensesRow)
			' Rows.Add throws ArgumentException if the row is from another table or already added
			' here.
			Rows.Add(row)
		End Sub

		Public Function NewxLicensesRow() As xLicensesRow
			' Returns a detached row with both columns DBNull until they are set and the row is
			' added.
			Return DirectCast(NewRow, xLicensesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xLicensesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xLicensesRow)
		End Function
	End Class

	Public Class xLicensesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property LicenseKey() As String
			Get
				' A DBNull value makes the direct cast throw InvalidCastException; check IsNull
				' first.
				Return DirectCast(Me("LicenseKey"), String)
			End Get
			Set(ByVal value As String)
				Me("LicenseKey") = value
			End Set
		End Property

		Public Property LicenseValue() As String
			Get
				Return DirectCast(Me("LicenseValue"), String)
			End Get
			Set(ByVal value As String)
				Me("LicenseValue") = value
			End Set
		End Property
	End Class

End Class
