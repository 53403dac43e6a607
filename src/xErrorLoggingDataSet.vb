Imports System.Collections

''' <summary>
''' Typed DataSet of the xErrorLogging table, in the form of the generated ones (xStatesDataSet.g.vb).
''' </summary>
<Serializable()> _
Public Class xErrorLoggingDataSet
	Inherits DataSet

	''' <summary>
	''' The only table here. The xErrorLogging property returns this same instance, so every caller
	''' works on one shared row collection.
	''' </summary>
	Private tablexErrorLogging As xErrorLoggingDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "xErrorLoggingDataSet"
		tablexErrorLogging = New xErrorLoggingDataTable()
		' Adding the table binds it to this DataSet, and it cannot then be added to another
		' DataSet.
		Tables.Add(tablexErrorLogging)
	End Sub

	Public ReadOnly Property xErrorLogging() As xErrorLoggingDataTable
		Get
			Return tablexErrorLogging
		End Get
	End Property

	<Serializable()> _
	Public Class xErrorLoggingDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("xErrorLogging")
			Dim column As DataColumn
			column = New DataColumn("LogId", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Log Id"
			column.AllowDBNull = False
			column.Unique = True
			column.AutoIncrement = True
			column.AutoIncrementSeed = -1
			' Rows created here get LogId values of -1, -2, -3 and so on. In-memory entries
			' therefore stay apart from the non-negative IDs of loaded rows.
			column.AutoIncrementStep = -1
			Columns.Add(column)
			' LogDescription is stored as Int32, so the matching row property reads and writes an
			' Integer.
			column = New DataColumn("LogDescription", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Log Description"
			Columns.Add(column)
			column = New DataColumn("LogDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Log Date"
			Columns.Add(column)
			' UserID is a nullable Int64 column. No relation ties it to another table in this set.
			column = New DataColumn("UserID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "User ID"
			Columns.Add(column)
			' FindByLogId depends on this key, and Rows.Add rejects a second row with the same
			' LogId.
			PrimaryKey = New DataColumn() {Columns("LogId")}
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xErrorLoggingRow
			Get
				Return DirectCast(Rows(index), xErrorLoggingRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Enumeration runs over the raw row collection and yields Object items. Deleted rows
			' that are not yet accepted are included, and reading their values throws.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxErrorLoggingRow(ByVal row As xErrorLoggingRow)
			' This throws if the row is already in a table or repeats an existing LogId.
			Rows.Add(row)
		End Sub

		Public Function NewxErrorLoggingRow() As xErrorLoggingRow
			Return DirectCast(NewRow, xErrorLoggingRow)
		End Function

		Public Function FindByLogId(ByVal logId As Long) As xErrorLoggingRow
			' The boxed Long is matched against the single key column. The result is Nothing when
			' no row has it.
			Return DirectCast(Rows.Find(New Object() {logId}), xErrorLoggingRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' The table calls this for every row it builds, so each row in it is an
			' xErrorLoggingRow.
			Return New xErrorLoggingRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xErrorLoggingRow)
		End Function
	End Class

	Public Class xErrorLoggingRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property LogId() As Long
			Get
				Return DirectCast(Me("LogId"), Long)
			End Get
			Set(ByVal value As Long)
				Me("LogId") = value
			End Set
		End Property

		Public Property LogDescription() As Integer
			Get
				' The columns other than LogId allow nulls, so any of these getters throws
				' InvalidCastException on a value that was never set.
				Return DirectCast(Me("LogDescription"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("LogDescription") = value
			End Set
		End Property

		Public Property LogDate() As Date
			Get
				Return DirectCast(Me("LogDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("LogDate") = value
			End Set
		End Property

		Public Property UserID() As Long
			Get
				Return DirectCast(Me("UserID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("UserID") = value
			End Set
		End Property
	End Class

End Class
