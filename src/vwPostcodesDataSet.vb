Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPostcodes search over the xPostcodes table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPostcodesDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the same xPostcodesDataTable instance that the constructor places in Tables, so the
	''' typed property and Tables("xPostcodes") both reach one table.
	''' </summary>
	Private tablexPostcodes As xPostcodesDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPostcodesDataSet"
		' The table gets its columns in its own constructor before it joins Tables, so the DataSet
		' never exposes it without a schema.
		tablexPostcodes = New xPostcodesDataTable()
		Tables.Add(tablexPostcodes)
	End Sub

	Public ReadOnly Property xPostcodes() As xPostcodesDataTable
		Get
			Return tablexPostcodes
		End Get
	End Property

	<Serializable()> _
	Public Class xPostcodesDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xPostcodes")
			Dim column As DataColumn
			' PostcodeID is Int64 so that the row property can unbox it straight to Long. The
			' empty expression string keeps it a stored column rather than a computed one.
			column = New DataColumn("PostcodeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Postcode ID"
			Columns.Add(column)
			column = New DataColumn("PostcodeNumber", GetType(System.String), "", MappingType.Element)
			column.Caption = "Postcode Number"
			' Assigning a PostcodeNumber longer than 50 characters makes the column throw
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

		Public Default ReadOnly Property Item(ByVal index As Integer) As xPostcodesRow
			Get
				Return DirectCast(Rows(index), xPostcodesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxPostcodesRow(ByVal row As xPostcodesRow)
			Rows.Add(row)
		End Sub

		Public Function NewxPostcodesRow() As xPostcodesRow
			' The base NewRow goes through NewRowFromBuilder below, which is why this cast cannot
			' fail. The new row stays detached until AddxPostcodesRow adds it.
			Return DirectCast(NewRow, xPostcodesRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' Every row this table creates comes from here, including rows added during a fill, so
			' the casts in Item and in the row properties hold.
			Return New xPostcodesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xPostcodesRow)
		End Function
	End Class

	Public Class xPostcodesRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PostcodeID() As Long
			Get
				' DirectCast throws InvalidCastException when the value is DBNull, for example in
				' a new row whose PostcodeID was never set.
				Return DirectCast(Me("PostcodeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PostcodeID") = value
			End Set
		End Property

		Public Property PostcodeNumber() As String
			Get
				Return DirectCast(Me("PostcodeNumber"), String)
			End Get
			Set(ByVal value As String)
				Me("PostcodeNumber") = value
			End Set
		End Property
	End Class

End Class
