Imports System.Collections

''' <summary>
''' Typed DataSet of the vwSalute search over the xSalutation table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwSaluteDataSet
	Inherits DataSet

	''' <summary>
	''' Set once by the constructor and never reassigned, so the xSalutation property always returns
	''' the table held in Tables.
	''' </summary>
	Private tablexSalutation As xSalutationDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwSaluteDataSet"
		tablexSalutation = New xSalutationDataTable()
		' Once the table is added to Tables it belongs to this DataSet, and trying to add it to a
		' second DataSet throws ArgumentException.
		Tables.Add(tablexSalutation)
	End Sub

	Public ReadOnly Property xSalutation() As xSalutationDataTable
		Get
			Return tablexSalutation
		End Get
	End Property

	<Serializable()> _
	Public Class xSalutationDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xSalutation")
			Dim column As DataColumn
			' Captions are display text only. The row properties look values up by column name.
			column = New DataColumn("SalutationID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Salutation ID"
			Columns.Add(column)
			column = New DataColumn("SalutationName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Salutation Name"
			' The column refuses SalutationName values longer than 50 characters with
			' ArgumentException.
			column.MaxLength = 50
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xSalutationRow
			Get
				Return DirectCast(Rows(index), xSalutationRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' For Each over the table walks Rows and yields each row as Object, which can then be
			' cast to xSalutationRow.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxSalutationRow(ByVal row As xSalutationRow)
			Rows.Add(row)
		End Sub

		Public Function NewxSalutationRow() As xSalutationRow
			' The base NewRow builds the row through NewxSalutationRow's override below, and the
			' row stays detached until AddxSalutationRow adds it.
			Return DirectCast(NewRow, xSalutationRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xSalutationRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xSalutationRow)
		End Function
	End Class

	Public Class xSalutationRow
		Inherits DataRow

		''' <summary>
		''' Friend, so code outside this assembly gets rows only through NewxSalutationRow or a
		''' fill, never by constructing them directly.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property SalutationID() As Long
			Get
				Return DirectCast(Me("SalutationID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SalutationID") = value
			End Set
		End Property

		Public Property SalutationName() As String
			Get
				' Returns the stored string, or throws InvalidCastException if the column holds
				' DBNull.
				Return DirectCast(Me("SalutationName"), String)
			End Get
			Set(ByVal value As String)
				Me("SalutationName") = value
			End Set
		End Property
	End Class

End Class
