Imports System.Collections

''' <summary>
''' Typed DataSet of the vwConfigurations search over the xConfigurations table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwConfigurationsDataSet
	Inherits DataSet

	''' <summary>
	''' Sole table of this DataSet, created once in the constructor and returned unchanged by the
	''' xConfigurations property.
	''' </summary>
	Private tablexConfigurations As xConfigurationsDataTable

	''' <summary>
	''' Adding the table to Tables makes it reachable as Tables(0) or Tables("xConfigurations"), as
	''' well as through the typed property.
	''' </summary>
	Public Sub New()
		MyBase.New
		DataSetName = "vwConfigurationsDataSet"
		tablexConfigurations = New xConfigurationsDataTable()
		Tables.Add(tablexConfigurations)
	End Sub

	Public ReadOnly Property xConfigurations() As xConfigurationsDataTable
		Get
			Return tablexConfigurations
		End Get
	End Property

	''' <summary>
	''' Same typed-table pattern as the other DataSets: NewRowFromBuilder and GetRowType make NewRow
	''' produce xConfigurationsRow objects, so the indexer's DirectCast holds.
	''' </summary>
	<Serializable()> _
	Public Class xConfigurationsDataTable
		Inherits DataTable
		Implements IEnumerable

		''' <summary>
		''' ConfigurationValue allows up to 250 characters, while the key and PC columns allow 50.
		''' Assigning a longer string to any of them throws ArgumentException.
		''' </summary>
		Public Sub New()
			MyBase.New("xConfigurations")
			Dim column As DataColumn
			column = New DataColumn("ConfigurationKey", GetType(System.String), "", MappingType.Element)
			column.Caption = "Configuration Key"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("ConfigurationValue", GetType(System.String), "", MappingType.Element)
			column.Caption = "Configuration Value"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("ConfigurationPC", GetType(System.String), "", MappingType.Element)
			column.Caption = "Configuration PC"
			column.MaxLength = 50
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Throws from the Rows collection for an index outside 0 to Count - 1.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As xConfigurationsRow
			Get
				Return DirectCast(Rows(index), xConfigurationsRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxConfigurationsRow(ByVal row As xConfigurationsRow)
			Rows.Add(row)
		End Sub

		Public Function NewxConfigurationsRow() As xConfigurationsRow
			Return DirectCast(NewRow, xConfigurationsRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xConfigurationsRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xConfigurationsRow)
		End Function
	End Class

	''' <summary>
	''' The getters unbox with DirectCast, so reading a column that holds DBNull throws
	''' InvalidCastException. Test IsNull first where a value may be absent.
	''' </summary>
	Public Class xConfigurationsRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property ConfigurationKey() As String
			Get
				Return DirectCast(Me("ConfigurationKey"), String)
			End Get
			Set(ByVal value As String)
				Me("ConfigurationKey") = value
			End Set
		End Property

		Public Property ConfigurationValue() As String
			Get
				Return DirectCast(Me("ConfigurationValue"), String)
			End Get
			Set(ByVal value As String)
				Me("ConfigurationValue") = value
			End Set
		End Property

		Public Property ConfigurationPC() As String
			Get
				Return DirectCast(Me("ConfigurationPC"), String)
			End Get
			Set(ByVal value As String)
				Me("ConfigurationPC") = value
			End Set
		End Property
	End Class

End Class
