Imports System.Collections

''' <summary>
''' Typed DataSet of the vwDefaults search over the xDefaults table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwDefaultsDataSet
	Inherits DataSet

	''' <summary>
	''' Keeps the one table that the constructor registers, so xDefaults can return it directly.
	''' </summary>
	Private tablexDefaults As xDefaultsDataTable

	Public Sub New()
		MyBase.New
		' After construction the DataSet has an empty xDefaults table of three columns, ready for
		' Fill or AddxDefaultsRow.
		DataSetName = "vwDefaultsDataSet"
		tablexDefaults = New xDefaultsDataTable()
		Tables.Add(tablexDefaults)
	End Sub

	Public ReadOnly Property xDefaults() As xDefaultsDataTable
		Get
			Return tablexDefaults
		End Get
	End Property

	<Serializable()> _
	Public Class xDefaultsDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xDefaults")
			Dim column As DataColumn
			' No primary key or unique constraint is set, so duplicate DefaultID or DefaultKey
			' values are accepted and nulls are allowed.
			column = New DataColumn("DefaultID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Default ID"
			Columns.Add(column)
			' Neither DefaultKey nor DefaultValue sets MaxLength, so both keep the default of -1
			' and accept text of any length.
			column = New DataColumn("DefaultKey", GetType(System.String), "", MappingType.Element)
			column.Caption = "Default Key"
			Columns.Add(column)
			column = New DataColumn("DefaultValue", GetType(System.String), "", MappingType.Element)
			column.Caption = "Default Value"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides Count from designers. Rows marked Deleted are still counted until
		''' changes are accepted.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xDefaultsRow
			Get
				' The cast relies on NewRowFromBuilder producing only xDefaultsRow instances; an
				' index outside 0 to Count-1 throws.
				Return DirectCast(Rows(index), xDefaultsRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxDefaultsRow(ByVal row As xDefaultsRow)
			' Accepts only a row made by NewxDefaultsRow on this table that has not been added
			' yet; otherwise Rows.Add throws ArgumentException.
			Rows.Add(row)
		End Sub

		Public Function NewxDefaultsRow() As xDefaultsRow
			' NewRow calls NewRowFromBuilder, giving a detached typed row whose columns are DBNull
			' until assigned.
			Return DirectCast(NewRow, xDefaultsRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xDefaultsRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xDefaultsRow)
		End Function
	End Class

	Public Class xDefaultsRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property DefaultID() As Long
			Get
				' Reading a DBNull column throws InvalidCastException because of the direct cast;
				' check IsNull first.
				Return DirectCast(Me("DefaultID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("DefaultID") = value
			End Set
		End Property

		Public Property DefaultKey() As String
			Get
				Return DirectCast(Me("DefaultKey"), String)
			End Get
			Set(ByVal value As String)
				Me("DefaultKey") = value
			End Set
		End Property

		Public Property DefaultValue() As String
			Get
				Return DirectCast(Me("DefaultValue"), String)
			End Get
			Set(ByVal value As String)
				Me("DefaultValue") = value
			End Set
		End Property
	End Class

End Class
