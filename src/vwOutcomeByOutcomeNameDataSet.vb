Imports System.Collections

''' <summary>
''' Typed DataSet of the vwOutcomeByOutcomeName search over the ptOutcome table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwOutcomeByOutcomeNameDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the only table; the constructor creates it and the ptOutcome property returns this
	''' same instance.
	''' </summary>
	Private tableptOutcome As ptOutcomeDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwOutcomeByOutcomeNameDataSet"
		tableptOutcome = New ptOutcomeDataTable()
		Tables.Add(tableptOutcome)
	End Sub

	Public ReadOnly Property ptOutcome() As ptOutcomeDataTable
		Get
			Return tableptOutcome
		End Get
	End Property

	''' <summary>
	''' This is a nested type, so it is distinct from vwOutcomeDataSet.ptOutcomeDataTable despite
	''' the shared name; this one carries only the OutcomeID column.
	''' </summary>
	<Serializable()> _
	Public Class ptOutcomeDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptOutcome")
			Dim column As DataColumn
			column = New DataColumn("OutcomeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Outcome ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Rows(index) throws an IndexOutOfRangeException when index is outside 0 to Count - 1.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As ptOutcomeRow
			Get
				Return DirectCast(Rows(index), ptOutcomeRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptOutcomeRow(ByVal row As ptOutcomeRow)
			Rows.Add(row)
		End Sub

		Public Function NewptOutcomeRow() As ptOutcomeRow
			Return DirectCast(NewRow, ptOutcomeRow)
		End Function

		''' <summary>
		''' DataTable calls this to build its rows, so rows from NewRow and from loaded data come
		''' out as ptOutcomeRow.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptOutcomeRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptOutcomeRow)
		End Function
	End Class

	Public Class ptOutcomeRow
		Inherits DataRow

		''' <summary>
		''' Because the constructor is Friend, code outside this assembly gets rows only through the
		''' table, which builds them in NewRowFromBuilder.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property OutcomeID() As Long
			Get
				' DirectCast fails on a DBNull cell; test IsNull("OutcomeID") first.
				Return DirectCast(Me("OutcomeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("OutcomeID") = value
			End Set
		End Property
	End Class

End Class
