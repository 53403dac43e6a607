Imports System.Collections

''' <summary>
''' Typed DataSet of the xStatus table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xStatusDataSet
	Inherits DataSet

	''' <summary>
	''' Holds one table of statuses, each with a numeric key and a name of up to 50 characters. The
	''' DataSet builds its xStatusDataTable once and returns that same instance from xStatus. The
	''' table creates, adds, indexes and finds rows. Its two overrides make each row it creates an
	''' xStatusRow, which is what lets its casts succeed.
	''' </summary>
	Private tablexStatus As xStatusDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "xStatusDataSet"
		tablexStatus = New xStatusDataTable()
		Tables.Add(tablexStatus)
	End Sub

	Public ReadOnly Property xStatus() As xStatusDataTable
		Get
			Return tablexStatus
		End Get
	End Property

	<Serializable()> _
	Public Class xStatusDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xStatus")
			Dim column As DataColumn
			column = New DataColumn("StatusID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Status ID"
			column.AllowDBNull = False
			column.Unique = True
			column.AutoIncrement = True
			' A seed and step of -1 number locally created rows -1, -2, -3 and so on, so new keys
			' stay negative and apart from positive ones.
			column.AutoIncrementSeed = -1
			column.AutoIncrementStep = -1
			Columns.Add(column)
			column = New DataColumn("StatusName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Status Name"
			column.MaxLength = 50
			Columns.Add(column)
			' FindByStatusID searches this primary key, and adding a row whose StatusID already
			' exists throws a ConstraintException.
			PrimaryKey = New DataColumn() {Columns("StatusID")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xStatusRow
			Get
				' The index is a row position, not a StatusID; use FindByStatusID to look a row up
				' by its key.
				Return DirectCast(Rows(index), xStatusRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxStatusRow(ByVal row As xStatusRow)
			Rows.Add(row)
		End Sub

		Public Function NewxStatusRow() As xStatusRow
			' The new row is detached until it is passed to AddxStatusRow.
			Return DirectCast(NewRow, xStatusRow)
		End Function

		Public Function FindByStatusID(ByVal statusID As Long) As xStatusRow
			' Returns Nothing when no row has that key.
			Return DirectCast(Rows.Find(New Object() {statusID}), xStatusRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' This override and GetRowType make NewRow build xStatusRow objects, so the DirectCast
			' in NewxStatusRow and Item holds for rows made by this table.
			Return New xStatusRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xStatusRow)
		End Function
	End Class

	Public Class xStatusRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property StatusID() As Long
			Get
				Return DirectCast(Me("StatusID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StatusID") = value
			End Set
		End Property

		Public Property StatusName() As String
			Get
				' A null StatusName reads as DBNull.Value, which DirectCast cannot turn into a
				' String, so this getter throws InvalidCastException.
				Return DirectCast(Me("StatusName"), String)
			End Get
			Set(ByVal value As String)
				Me("StatusName") = value
			End Set
		End Property
	End Class

End Class
