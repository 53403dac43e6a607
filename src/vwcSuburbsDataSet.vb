Imports System.Collections

''' <summary>
''' Typed DataSet of the vwcSuburbs search over the xSuburbs table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwcSuburbsDataSet
	Inherits DataSet

	''' <summary>
	''' The set's only table; the constructor fills this field and registers the same object in
	''' Tables.
	''' </summary>
	Private tablexSuburbs As xSuburbsDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwcSuburbsDataSet"
		tablexSuburbs = New xSuburbsDataTable()
		Tables.Add(tablexSuburbs)
	End Sub

	Public ReadOnly Property xSuburbs() As xSuburbsDataTable
		Get
			Return tablexSuburbs
		End Get
	End Property

	<Serializable()> _
	Public Class xSuburbsDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xSuburbs")
			Dim column As DataColumn
			' The only column, with no key, so a search result here is a plain list of IDs that
			' may repeat.
			column = New DataColumn("SuburbID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Suburb ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xSuburbsRow
			Get
				' Rows are always xSuburbsRow because NewRowFromBuilder creates them, so this cast
				' only fails on a bad index.
				Return DirectCast(Rows(index), xSuburbsRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxSuburbsRow(ByVal row As xSuburbsRow)
			Rows.Add(row)
		End Sub

		Public Function NewxSuburbsRow() As xSuburbsRow
			' Returns a detached row whose SuburbID is DBNull until it is set. Add it with
			' AddxSuburbsRow.
			Return DirectCast(NewRow, xSuburbsRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xSuburbsRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xSuburbsRow)
		End Function
	End Class

	Public Class xSuburbsRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property SuburbID() As Long
			Get
				' Throws InvalidCastException when the value is DBNull.
				Return DirectCast(Me("SuburbID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SuburbID") = value
			End Set
		End Property
	End Class

End Class
