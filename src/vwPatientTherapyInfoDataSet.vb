Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientTherapyInfo search over the ptPatientTherapyInfo table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientTherapyInfoDataSet
	Inherits DataSet

	''' <summary>
	''' The set's single table, created once in the constructor. The property and Tables(0) both
	''' return this instance.
	''' </summary>
	Private tableptPatientTherapyInfo As ptPatientTherapyInfoDataTable

	''' <summary>
	''' A new set therefore already holds the empty ptPatientTherapyInfo table with its 22 columns,
	''' ready to be filled or merged into.
	''' </summary>
	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientTherapyInfoDataSet"
		tableptPatientTherapyInfo = New ptPatientTherapyInfoDataTable()
		Tables.Add(tableptPatientTherapyInfo)
	End Sub

	Public ReadOnly Property ptPatientTherapyInfo() As ptPatientTherapyInfoDataTable
		Get
			Return tableptPatientTherapyInfo
		End Get
	End Property

	''' <summary>
	''' Typed table: every row is a ptPatientTherapyInfoRow because NewRowFromBuilder is overridden,
	''' which the casts in Item and NewptPatientTherapyInfoRow depend on.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientTherapyInfoDataTable
		Inherits DataTable
		Implements IEnumerable

		''' <summary>
		''' Column order fixes each field's ordinal, from 0 for PatientTherapyInfoID to 21 for
		''' PatientTherapyReviewingClinician, so code reading or writing by index depends on it.
		''' Caption is only display text; ColumnName is what the row properties use. No column
		''' disallows nulls, so DBNull values are accepted on load.
		''' </summary>
		Public Sub New()
			MyBase.New("ptPatientTherapyInfo")
			Dim column As DataColumn
			column = New DataColumn("PatientTherapyInfoID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient Therapy Info ID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Date"
			Columns.Add(column)
			' Int32 columns, read back as Integer by their properties. Values assigned from
			' another type are converted by the column and raise an exception if they do not fit.
			column = New DataColumn("PatientTherapyInfoESS", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Patient Therapy Info ESS"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoAHI", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Patient Therapy Info AHI"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyBloodPressure", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Blood Pressure"
			' The shortest text limit in the set: a PatientTherapyBloodPressure value of 26
			' characters raises an ArgumentException on assignment.
			column.MaxLength = 25
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoPressure", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Pressure"
			column.MaxLength = 50
			Columns.Add(column)
			' The only Decimal column. Stored values are converted to Decimal, so the property's
			' direct cast matches.
			column = New DataColumn("PatientTherapyPercentNights", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient Therapy Percent Nights"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoCompliance", GetType(System.Int32), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Compliance"
			Columns.Add(column)
			' Boolean column. Its property returns a plain Boolean, so a DBNull value cannot be
			' read through it.
			column = New DataColumn("PatientTherapyInfoProblemLeak", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Problem Leak"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoSymptomReport", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Symptom Report"
			' The free-text columns share a limit of 500 characters, checked when a value is
			' assigned.
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyCPAPSideEffects", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy CPAP Side Effects"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyTechnicalComment", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Technical Comment"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyPrescribedPressure", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Prescribed Pressure"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientTherapyMask", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Mask"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyChinstrap", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Chinstrap"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("MachineID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Machine ID"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyMachineSerial", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Machine Serial"
			column.MaxLength = 50
			Columns.Add(column)
			' A DateTime column like PatientTherapyInfoDate. Both are read back as Date, and the
			' time part is kept.
			column = New DataColumn("PatientTherapyEquipmentDueDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Therapy Equipment Due Date"
			Columns.Add(column)
			column = New DataColumn("HumidifierID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Humidifier ID"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyOutcome", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Outcome"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyReviewingClinician", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Reviewing Clinician"
			column.MaxLength = 250
			' Last column, ordinal 21, limited to 250 characters.
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Same as Rows.Count. Browsable(False) hides it from designers.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Zero-based typed access. An index from 0 to Count - 1 is valid, and any other raises
		''' from the Rows collection.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientTherapyInfoRow
			Get
				Return DirectCast(Rows(index), ptPatientTherapyInfoRow)
			End Get
		End Property

		''' <summary>
		''' For Each over the table walks Rows, giving each typed row as Object.
		''' </summary>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		''' <summary>
		''' Accepts only a detached row made by this table's NewptPatientTherapyInfoRow; Rows.Add
		''' raises for a row that belongs elsewhere. The added row stays in the Added state until
		''' AcceptChanges.
		''' </summary>
		Public Sub AddptPatientTherapyInfoRow(ByVal row As ptPatientTherapyInfoRow)
			Rows.Add(row)
		End Sub

		''' <summary>
		''' The returned row is detached with every column DBNull, so reading any typed field before
		''' setting it throws.
		''' </summary>
		Public Function NewptPatientTherapyInfoRow() As ptPatientTherapyInfoRow
			Return DirectCast(NewRow, ptPatientTherapyInfoRow)
		End Function

		''' <summary>
		''' Called by NewRow and by the DataTable's own row creation, keeping every row of this
		''' table typed.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptPatientTherapyInfoRow(builder)
		End Function

		''' <summary>
		''' Tells the base class which row type its arrays hold.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientTherapyInfoRow)
		End Function
	End Class

	''' <summary>
	''' One typed property per column, each reading and writing its column by name.
	''' </summary>
	Public Class ptPatientTherapyInfoRow
		Inherits DataRow

		''' <summary>
		''' Friend, so code outside the assembly gets rows only from the table.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		''' <summary>
		''' Getters cast the stored object directly, so a DBNull value raises InvalidCastException.
		''' Check IsNull with the column name before reading a field that may be empty.
		''' </summary>
		Public Property PatientTherapyInfoID() As Long
			Get
				Return DirectCast(Me("PatientTherapyInfoID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientTherapyInfoID") = value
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

		Public Property PatientTherapyInfoDate() As Date
			Get
				Return DirectCast(Me("PatientTherapyInfoDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientTherapyInfoDate") = value
			End Set
		End Property

		''' <summary>
		''' The column stores Int32, which is exactly Integer, so the cast matches every non-null
		''' value.
		''' </summary>
		Public Property PatientTherapyInfoESS() As Integer
			Get
				Return DirectCast(Me("PatientTherapyInfoESS"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("PatientTherapyInfoESS") = value
			End Set
		End Property

		Public Property PatientTherapyInfoAHI() As Integer
			Get
				Return DirectCast(Me("PatientTherapyInfoAHI"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("PatientTherapyInfoAHI") = value
			End Set
		End Property

		''' <summary>
		''' A string getter on a DBNull value throws rather than returning Nothing.
		''' </summary>
		Public Property PatientTherapyBloodPressure() As String
			Get
				Return DirectCast(Me("PatientTherapyBloodPressure"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyBloodPressure") = value
			End Set
		End Property

		Public Property PatientTherapyInfoPressure() As String
			Get
				Return DirectCast(Me("PatientTherapyInfoPressure"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyInfoPressure") = value
			End Set
		End Property

		''' <summary>
		''' A Decimal read back unchanged. A DBNull percentage throws here like every other getter.
		''' </summary>
		Public Property PatientTherapyPercentNights() As Decimal
			Get
				Return DirectCast(Me("PatientTherapyPercentNights"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientTherapyPercentNights") = value
			End Set
		End Property

		Public Property PatientTherapyInfoCompliance() As Integer
			Get
				Return DirectCast(Me("PatientTherapyInfoCompliance"), Integer)
			End Get
			Set(ByVal value As Integer)
				Me("PatientTherapyInfoCompliance") = value
			End Set
		End Property

		''' <summary>
		''' Setters take the plain type, so DBNull.Value can only be written through the row
		''' indexer, e.g. Me("PatientTherapyInfoProblemLeak") = DBNull.Value.
		''' </summary>
		Public Property PatientTherapyInfoProblemLeak() As Boolean
			Get
				Return DirectCast(Me("PatientTherapyInfoProblemLeak"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("PatientTherapyInfoProblemLeak") = value
			End Set
		End Property

		Public Property PatientTherapyInfoSymptomReport() As String
			Get
				Return DirectCast(Me("PatientTherapyInfoSymptomReport"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyInfoSymptomReport") = value
			End Set
		End Property

		Public Property PatientTherapyCPAPSideEffects() As String
			Get
				Return DirectCast(Me("PatientTherapyCPAPSideEffects"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyCPAPSideEffects") = value
			End Set
		End Property

		Public Property PatientTherapyTechnicalComment() As String
			Get
				Return DirectCast(Me("PatientTherapyTechnicalComment"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyTechnicalComment") = value
			End Set
		End Property

		Public Property PatientTherapyPrescribedPressure() As String
			Get
				Return DirectCast(Me("PatientTherapyPrescribedPressure"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyPrescribedPressure") = value
			End Set
		End Property

		Public Property PatientTherapyMask() As String
			Get
				Return DirectCast(Me("PatientTherapyMask"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyMask") = value
			End Set
		End Property

		Public Property PatientTherapyChinstrap() As String
			Get
				Return DirectCast(Me("PatientTherapyChinstrap"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyChinstrap") = value
			End Set
		End Property

		''' <summary>
		''' MachineID and HumidifierID are Int64 columns, read and written as Long.
		''' </summary>
		Public Property MachineID() As Long
			Get
				Return DirectCast(Me("MachineID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("MachineID") = value
			End Set
		End Property

		Public Property PatientTherapyMachineSerial() As String
			Get
				Return DirectCast(Me("PatientTherapyMachineSerial"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyMachineSerial") = value
			End Set
		End Property

		''' <summary>
		''' A Date setter cannot clear the value; use the row indexer with DBNull.Value instead.
		''' </summary>
		Public Property PatientTherapyEquipmentDueDate() As Date
			Get
				Return DirectCast(Me("PatientTherapyEquipmentDueDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientTherapyEquipmentDueDate") = value
			End Set
		End Property

		Public Property HumidifierID() As Long
			Get
				Return DirectCast(Me("HumidifierID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("HumidifierID") = value
			End Set
		End Property

		Public Property PatientTherapyOutcome() As String
			Get
				Return DirectCast(Me("PatientTherapyOutcome"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyOutcome") = value
			End Set
		End Property

		''' <summary>
		''' Assigning a string of more than 250 characters here raises ArgumentException from the
		''' column's MaxLength.
		''' </summary>
		Public Property PatientTherapyReviewingClinician() As String
			Get
				Return DirectCast(Me("PatientTherapyReviewingClinician"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyReviewingClinician") = value
			End Set
		End Property
	End Class

End Class
