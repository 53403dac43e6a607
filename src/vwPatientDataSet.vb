Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatient search over the ptPatient table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientDataSet
	Inherits DataSet

	''' <summary>
	''' The only table in this DataSet. The constructor creates and registers it, and the ptPatient
	''' property returns this same object, so rows added through either reference are the same rows.
	''' </summary>
	Private tableptPatient As ptPatientDataTable

	Public Sub New()
		MyBase.New
		' DataSetName is the root element name used when the DataSet is written to or read from
		' XML.
		DataSetName = "vwPatientDataSet"
		tableptPatient = New ptPatientDataTable()
		Tables.Add(tableptPatient)
	End Sub

	Public ReadOnly Property ptPatient() As ptPatientDataTable
		Get
			Return tableptPatient
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatient")
			Dim column As DataColumn
			' Nineteen columns are added in the order shown, so PatientID is at index 0 and
			' PatientTherapyInfoMachineSerial at index 18; any code that reads by position depends
			' on this order.
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			column = New DataColumn("PatientFirstName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient First Name"
			' MaxLength makes the table reject, with an ArgumentException, any first name over 50
			' characters. The other string columns carry their own limits of 50, 150, 250 or 500.
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientLastName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Last Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientDOB", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient DOB"
			Columns.Add(column)
			column = New DataColumn("PatientSex", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Sex"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientReferralDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Referral Date"
			Columns.Add(column)
			column = New DataColumn("SiteDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Site Description"
			column.MaxLength = 150
			Columns.Add(column)
			column = New DataColumn("PatientSleepStudyDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Sleep Study Date"
			Columns.Add(column)
			' BMI, ESS, Berlin Pos and AHI are all Decimal here, including PatientBerlinPos.
			' vwPatientBerlinPosDataSet stores BerlinPos as Int32 instead, so the two accessors
			' return different types.
			column = New DataColumn("PatientBMI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient BMI"
			Columns.Add(column)
			column = New DataColumn("PatientESS", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient ESS"
			Columns.Add(column)
			column = New DataColumn("PatientBerlinPos", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient Berlin Pos"
			Columns.Add(column)
			column = New DataColumn("PatientAHI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient AHI"
			Columns.Add(column)
			column = New DataColumn("PatientCurrentStage", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Current Stage"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("PatientCurrentStageOutcome", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Current Stage Outcome"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("PatientNotes", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Notes"
			column.MaxLength = 500
			Columns.Add(column)
			' PatientIsActive is the only Boolean column in this table.
			column = New DataColumn("PatientIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Patient Is Active"
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoSymptoms", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Symptoms"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoMachineName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Machine Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientTherapyInfoMachineSerial", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Machine Serial"
			column.MaxLength = 50
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Browsable(False) hides Count from designer property grids; it simply returns Rows.Count,
		''' which is zero for an empty table.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientRow
			Get
				' As the default property, table(i) yields a typed row; the index must lie in 0 to
				' Count - 1 or Rows throws an IndexOutOfRangeException.
				Return DirectCast(Rows(index), ptPatientRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' Items come out as Object from the base Rows enumerator. A For Each that declares
			' ptPatientRow casts each item, which works because the table builds its rows through
			' NewRowFromBuilder.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientRow(ByVal row As ptPatientRow)
			' This throws an ArgumentException if the row is already in this table or belongs to
			' another table.
			Rows.Add(row)
		End Sub

		Public Function NewptPatientRow() As ptPatientRow
			' The returned row is detached, with every cell DBNull until it is set; it joins the
			' table only through AddptPatientRow.
			Return DirectCast(NewRow, ptPatientRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' Hooking row creation here is what makes NewRow, Rows.Add with a value array, and
			' loaded data all produce ptPatientRow instances.
			Return New ptPatientRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			' Reporting the row type lets the base class create typed arrays, such as those
			' returned by Select.
			Return GetType(ptPatientRow)
		End Function
	End Class

	Public Class ptPatientRow
		Inherits DataRow

		''' <summary>
		''' The constructor is Friend, so code outside this assembly gets rows only from the table's
		''' NewptPatientRow.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientID() As Long
			Get
				Return DirectCast(Me("PatientID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientID") = value
			End Set
		End Property

		Public Property PatientFirstName() As String
			Get
				' A DBNull cell, such as a patient stored without a first name, throws an
				' InvalidCastException here, so test IsNull first.
				Return DirectCast(Me("PatientFirstName"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientFirstName") = value
			End Set
		End Property

		Public Property PatientLastName() As String
			Get
				Return DirectCast(Me("PatientLastName"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientLastName") = value
			End Set
		End Property

		Public Property PatientDOB() As Date
			Get
				' Unset dates are DBNull, not Date.MinValue, and fail this cast.
				Return DirectCast(Me("PatientDOB"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientDOB") = value
			End Set
		End Property

		Public Property PatientSex() As String
			Get
				Return DirectCast(Me("PatientSex"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientSex") = value
			End Set
		End Property

		Public Property PatientReferralDate() As Date
			Get
				Return DirectCast(Me("PatientReferralDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientReferralDate") = value
			End Set
		End Property

		Public Property SiteDescription() As String
			Get
				Return DirectCast(Me("SiteDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("SiteDescription") = value
			End Set
		End Property

		Public Property PatientSleepStudyDate() As Date
			Get
				Return DirectCast(Me("PatientSleepStudyDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientSleepStudyDate") = value
			End Set
		End Property

		Public Property PatientBMI() As Decimal
			Get
				Return DirectCast(Me("PatientBMI"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientBMI") = value
			End Set
		End Property

		Public Property PatientESS() As Decimal
			Get
				Return DirectCast(Me("PatientESS"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientESS") = value
			End Set
		End Property

		Public Property PatientBerlinPos() As Decimal
			Get
				' This returns Decimal even when the stored score is a whole number.
				Return DirectCast(Me("PatientBerlinPos"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientBerlinPos") = value
			End Set
		End Property

		Public Property PatientAHI() As Decimal
			Get
				Return DirectCast(Me("PatientAHI"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientAHI") = value
			End Set
		End Property

		Public Property PatientCurrentStage() As String
			Get
				Return DirectCast(Me("PatientCurrentStage"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientCurrentStage") = value
			End Set
		End Property

		Public Property PatientCurrentStageOutcome() As String
			Get
				Return DirectCast(Me("PatientCurrentStageOutcome"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientCurrentStageOutcome") = value
			End Set
		End Property

		Public Property PatientNotes() As String
			Get
				' PatientNotes may hold up to 500 characters; setting a longer value throws an
				' ArgumentException.
				Return DirectCast(Me("PatientNotes"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientNotes") = value
			End Set
		End Property

		Public Property PatientIsActive() As Boolean
			Get
				' An unset Boolean is DBNull, not False; the cast throws rather than returning a
				' default.
				Return DirectCast(Me("PatientIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("PatientIsActive") = value
			End Set
		End Property

		Public Property PatientTherapyInfoSymptoms() As String
			Get
				Return DirectCast(Me("PatientTherapyInfoSymptoms"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyInfoSymptoms") = value
			End Set
		End Property

		Public Property PatientTherapyInfoMachineName() As String
			Get
				Return DirectCast(Me("PatientTherapyInfoMachineName"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyInfoMachineName") = value
			End Set
		End Property

		Public Property PatientTherapyInfoMachineSerial() As String
			Get
				' This is the last column, at index 18. The name string must match the
				' constructor's ColumnName exactly, or the indexer throws an ArgumentException.
				Return DirectCast(Me("PatientTherapyInfoMachineSerial"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientTherapyInfoMachineSerial") = value
			End Set
		End Property
	End Class

End Class
