Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientBMI search over the ptPatientBMI table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientBMIDataSet
	Inherits DataSet

	''' <summary>
	''' The only table of this DataSet; the field is set once in the constructor and read through
	''' ptPatientBMI.
	''' </summary>
	Private tableptPatientBMI As ptPatientBMIDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientBMIDataSet"
		tableptPatientBMI = New ptPatientBMIDataTable()
		Tables.Add(tableptPatientBMI)
	End Sub

	Public ReadOnly Property ptPatientBMI() As ptPatientBMIDataTable
		Get
			Return tableptPatientBMI
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientBMIDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatientBMI")
			Dim column As DataColumn
			' The order of addition fixes the positions: PatientBMIID is 0, PatientID 1, BMI 2 and
			' PatientBMIDate 3. The empty expression argument keeps each column stored, not
			' computed.
			column = New DataColumn("PatientBMIID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient BMIID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			' This is a Decimal column; the row's BMI property reads and writes it as Decimal with
			' no conversion.
			column = New DataColumn("BMI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "BMI"
			Columns.Add(column)
			column = New DataColumn("PatientBMIDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient BMI Date"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Rows(index) raises an IndexOutOfRangeException for an index below 0 or at or above
		''' Count.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientBMIRow
			Get
				Return DirectCast(Rows(index), ptPatientBMIRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' This returns the base Rows enumerator, whose items are Object and need a cast to
			' ptPatientBMIRow.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientBMIRow(ByVal row As ptPatientBMIRow)
			' Rows.Add refuses, with an ArgumentException, a row already in this table or a row
			' belonging to another table.
			Rows.Add(row)
		End Sub

		Public Function NewptPatientBMIRow() As ptPatientBMIRow
			Return DirectCast(NewRow, ptPatientBMIRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' The table creates its rows here, which is what makes the casts in Item and
			' NewptPatientBMIRow hold.
			Return New ptPatientBMIRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientBMIRow)
		End Function
	End Class

	Public Class ptPatientBMIRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientBMIID() As Long
			Get
				Return DirectCast(Me("PatientBMIID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientBMIID") = value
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

		Public Property BMI() As Decimal
			Get
				' A blank BMI is DBNull.Value and makes this cast throw; call IsNull("BMI") first.
				Return DirectCast(Me("BMI"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("BMI") = value
			End Set
		End Property

		Public Property PatientBMIDate() As Date
			Get
				Return DirectCast(Me("PatientBMIDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientBMIDate") = value
			End Set
		End Property
	End Class

End Class
