Imports System.Collections

''' <summary>
''' Typed DataSet of the vwStatus search over the xStatus table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwStatusDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the table added to Tables, and the xStatus property returns that instance.
	''' </summary>
	Private tablexStatus As xStatusDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwStatusDataSet"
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
			Columns.Add(column)
			' Unlike the other name columns, StatusName gets no MaxLength, so it keeps the default
			' of -1 and has no length limit.
			column = New DataColumn("StatusName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Status Name"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				' Returns Rows.Count and is hidden from designer grids by Browsable(False).
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As xStatusRow
			Get
				Return DirectCast(Rows(index), xStatusRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' For Each over the table enumerates Rows, with each item an xStatusRow typed as
			' Object.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddxStatusRow(ByVal row As xStatusRow)
			' Throws ArgumentException if the row already belongs to a table.
			Rows.Add(row)
		End Sub

		Public Function NewxStatusRow() As xStatusRow
			Return DirectCast(NewRow, xStatusRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' Every row creation, including rows from a fill, passes through here, so every row is
			' an xStatusRow.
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
				' Throws InvalidCastException when StatusID is DBNull.
				Return DirectCast(Me("StatusID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StatusID") = value
			End Set
		End Property

		Public Property StatusName() As String
			Get
				' Because the column has no length limit, the stored string comes back at whatever
				' length was set. DBNull throws InvalidCastException.
				Return DirectCast(Me("StatusName"), String)
			End Get
			Set(ByVal value As String)
				Me("StatusName") = value
			End Set
		End Property
	End Class

End Class
