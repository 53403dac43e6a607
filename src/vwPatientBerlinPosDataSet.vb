Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientBerlinPos search over the ptPatientBerlinPos table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientBerlinPosDataSet
	Inherits DataSet

	''' <summary>
	''' The single table; the constructor creates it and adds it to Tables, and ptPatientBerlinPos
	''' returns this instance.
	''' </summary>
	Private tableptPatientBerlinPos As ptPatientBerlinPosDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientBerlinPosDataSet"
		tableptPatientBerlinPos = New ptPatientBerlinPosDataTable()
		Tables.Add(tableptPatientBerlinPos)
	End Sub

	Public ReadOnly Property ptPatientBerlinPos() As ptPatientBerlinPosDataTable
		Get
			Return tableptPatientBerlinPos
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientBerlinPosDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatientBerlinPos")
			Dim column As DataColumn
			' Columns land at indexes 0 to 3 in the order they are added. The Caption strings are
			' display text only; lookups use the column names.
			column = New DataColumn("PatientBerlinPosID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient Berlin Pos ID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			' This column is Int32, unlike the Decimal PatientBerlinPos column in
			' vwPatientDataSet, so BerlinPos here is read and written as Integer.
			column = New DataColumn("BerlinPos", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Berlin Pos"
			Columns.Add(column)
			column = New DataColumn("PatientBerlinPosDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Berlin Pos Date"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientBerlinPosRow
			Get
				' This casts to the typed row; an index outside 0 to Count - 1 makes Rows throw
				' before the cast.
				Return DirectCast(Rows(index), ptPatientBerlinPosRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientBerlinPosRow(ByVal row As ptPatientBerlinPosRow)
			' A row created by another table, or one already added, is refused with an
			' ArgumentException.
			Rows.Add(row)
		End Sub

		Public Function NewptPatientBerlinPosRow() As ptPatientBerlinPosRow
			' The new row starts with every cell DBNull and stays outside Rows until it is added.
			Return DirectCast(NewRow, ptPatientBerlinPosRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptPatientBerlinPosRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' The base DataTable uses this type to build typed row arrays, for example for Select.
			Return GetType(ptPatientBerlinPosRow)
		End Function
	End Class

	Public Class ptPatientBerlinPosRow
		Inherits DataRow

		''' <summary>
		''' With a Friend constructor, code outside this assembly gets rows only through
		''' NewptPatientBerlinPosRow.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientBerlinPosID() As Long
			Get
				Return DirectCast(Me("PatientBerlinPosID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientBerlinPosID") = value
			End Set
		End Property

		Public Property PatientID() As Long
			Get
				Return DirectCast(Me("PatientID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientID") = value
			End Set
		End Property

		Public Property BerlinPos() As Integer
			Get
				' An unset BerlinPos is DBNull.Value, not 0, and fails this cast with an
				' InvalidCastException.
				Return DirectCast(Me("BerlinPos"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("BerlinPos") = value
			End Set
		End Property

		Public Property PatientBerlinPosDate() As Date
			Get
				' Date cells follow the same rule; IsNull("PatientBerlinPosDate") guards the read.
				Return DirectCast(Me("PatientBerlinPosDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientBerlinPosDate") = value
			End Set
		End Property
	End Class

End Class
