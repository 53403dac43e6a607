Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientESS search over the ptPatientESS table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientESSDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the DataSet's one table; ptPatientESS hands back this reference.
	''' </summary>
	Private tableptPatientESS As ptPatientESSDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientESSDataSet"
		tableptPatientESS = New ptPatientESSDataTable()
		Tables.Add(tableptPatientESS)
	End Sub

	Public ReadOnly Property ptPatientESS() As ptPatientESSDataTable
		Get
			Return tableptPatientESS
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientESSDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatientESS")
			Dim column As DataColumn
			' PatientESSID and PatientID are Int64 and surface as Long; ESS and PatientESSDate
			' follow at indexes 2 and 3.
			column = New DataColumn("PatientESSID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ESSID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			' This column is Decimal, like the PatientESS column of vwPatientDataSet, so both
			' expose their values as Decimal.
			column = New DataColumn("ESS", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "ESS"
			Columns.Add(column)
			column = New DataColumn("PatientESSDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient ESS Date"
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides this from designers; it returns 0 for an empty table.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientESSRow
			Get
				' As the typed default property, table(i) gives the i-th ptPatientESSRow in Rows
				' order.
				Return DirectCast(Rows(index), ptPatientESSRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Enumeration walks Rows in index order, and the items arrive as Object.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientESSRow(ByVal row As ptPatientESSRow)
			Rows.Add(row)
		End Sub

		Public Function NewptPatientESSRow() As ptPatientESSRow
			' The cast works because NewRowFromBuilder returns a ptPatientESSRow. Add the row with
			' AddptPatientESSRow, or it stays detached.
			Return DirectCast(NewRow, ptPatientESSRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' DataTable calls this when it creates a row, including from NewRow.
			Return New ptPatientESSRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientESSRow)
		End Function
	End Class

	Public Class ptPatientESSRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientESSID() As Long
			Get
				Return DirectCast(Me("PatientESSID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientESSID") = value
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

		Public Property ESS() As Decimal
			Get
				' A DBNull in the ESS cell makes DirectCast throw an InvalidCastException;
				' IsNull("ESS") tests for it.
				Return DirectCast(Me("ESS"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("ESS") = value
			End Set
		End Property

		Public Property PatientESSDate() As Date
			Get
				Return DirectCast(Me("PatientESSDate"), Date)
			End Get
			Set(ByVal value As Date)
				' The setter writes straight into the row; the table sets no constraints, so any
				' Date is accepted.
				Me("PatientESSDate") = value
			End Set
		End Property
	End Class

End Class
