Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientAHI search over the ptPatientAHI table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientAHIDataSet
	Inherits DataSet

	''' <summary>
	''' The DataSet's single table; it is built in the constructor and returned unchanged by
	''' ptPatientAHI, so all callers see the same rows.
	''' </summary>
	Private tableptPatientAHI As ptPatientAHIDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientAHIDataSet"
		tableptPatientAHI = New ptPatientAHIDataTable()
		Tables.Add(tableptPatientAHI)
	End Sub

	Public ReadOnly Property ptPatientAHI() As ptPatientAHIDataTable
		Get
			Return tableptPatientAHI
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientAHIDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatientAHI")
			Dim column As DataColumn
			' Columns go in as PatientAHIID, PatientID, AHI and PatientAHIDate, at indexes 0 to 3.
			' No key or uniqueness constraint is set, so duplicate ID values are accepted.
			column = New DataColumn("PatientAHIID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient AHIID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			' A Decimal column holds the value in base ten, so a figure such as 12.3 is stored
			' without binary rounding.
			column = New DataColumn("AHI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "AHI"
			Columns.Add(column)
			column = New DataColumn("PatientAHIDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient AHI Date"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' As the default property, table(i) returns the i-th row already cast; an out-of-range
		''' index throws an IndexOutOfRangeException.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientAHIRow
			Get
				Return DirectCast(Rows(index), ptPatientAHIRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientAHIRow(ByVal row As ptPatientAHIRow)
			Rows.Add(row)
		End Sub

		Public Function NewptPatientAHIRow() As ptPatientAHIRow
			' The cast succeeds because NewRowFromBuilder supplies a ptPatientAHIRow. The new row
			' is detached, with every cell DBNull, until it is filled and passed to
			' AddptPatientAHIRow.
			Return DirectCast(NewRow, ptPatientAHIRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptPatientAHIRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientAHIRow)
		End Function
	End Class

	Public Class ptPatientAHIRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientAHIID() As Long
			Get
				Return DirectCast(Me("PatientAHIID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientAHIID") = value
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

		Public Property AHI() As Decimal
			Get
				' DirectCast throws an InvalidCastException on a DBNull cell, so check
				' IsNull("AHI") before reading a value that may be unset.
				Return DirectCast(Me("AHI"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("AHI") = value
			End Set
		End Property

		Public Property PatientAHIDate() As Date
			Get
				Return DirectCast(Me("PatientAHIDate"), Date)
			End Get
			Set(ByVal value As Date)
				' The Date is stored as given in the DateTime column, including its time of day.
				Me("PatientAHIDate") = value
			End Set
		End Property
	End Class

End Class
