Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientStage search over the ptPatientStage table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientStageDataSet
	Inherits DataSet

	''' <summary>
	''' The set's only table, made in the constructor. This property and Tables(0) return the same
	''' instance, and the adapter counts rows through Tables(0).
	''' </summary>
	Private tableptPatientStage As ptPatientStageDataTable

	''' <summary>
	''' A new set already has the empty ptPatientStage table with all 22 columns before the adapter
	''' fills it.
	''' </summary>
	Public Sub New()
		MyBase.New
		DataSetName = "vwPatientStageDataSet"
		tableptPatientStage = New ptPatientStageDataTable()
		Tables.Add(tableptPatientStage)
	End Sub

	Public ReadOnly Property ptPatientStage() As ptPatientStageDataTable
		Get
			Return tableptPatientStage
		End Get
	End Property

	''' <summary>
	''' Typed table whose rows are always ptPatientStageRow through the NewRowFromBuilder override,
	''' so the casts in Item and NewptPatientStageRow hold.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientStageDataTable
		Inherits DataTable
		Implements IEnumerable

		''' <summary>
		''' Columns follow the adapter's SelectList order, because the adapter copies each reader
		''' field into the column of the same ordinal: field 0 to PatientStageID, field 21 to
		''' SiteDescription. Inserting or moving a column here shifts later values into the wrong
		''' column or makes the type conversion fail.
		''' </summary>
		Public Sub New()
			MyBase.New("ptPatientStage")
			Dim column As DataColumn
			column = New DataColumn("PatientStageID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient Stage ID"
			Columns.Add(column)
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			column = New DataColumn("PatientFirstName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient First Name"
			' MaxLength is checked on assignment: a 51-character first name raises an
			' ArgumentException, whether set through the property or by the adapter's copy.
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
			column = New DataColumn("PatientSleepStudyDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Sleep Study Date"
			Columns.Add(column)
			' The four Decimal columns carry no MaxLength, which applies to strings only.
			column = New DataColumn("PatientBMI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient BMI"
			Columns.Add(column)
			column = New DataColumn("PatientAHI", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient AHI"
			Columns.Add(column)
			column = New DataColumn("PatientBerlinPos", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient Berlin Pos"
			Columns.Add(column)
			column = New DataColumn("PatientESS", GetType(System.Decimal), "", MappingType.Element)
			column.Caption = "Patient ESS"
			Columns.Add(column)
			column = New DataColumn("PatientStageDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Stage Date"
			Columns.Add(column)
			column = New DataColumn("PatientStageDueDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Stage Due Date"
			Columns.Add(column)
			column = New DataColumn("StageID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Stage ID"
			Columns.Add(column)
			column = New DataColumn("StageDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Stage Description"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("OutcomeID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Outcome ID"
			Columns.Add(column)
			column = New DataColumn("OutcomeDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Outcome Description"
			column.MaxLength = 250
			Columns.Add(column)
			column = New DataColumn("PatientStageNote", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Stage Note"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("SiteID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Site ID"
			Columns.Add(column)
			' The adapter compares this flag to @blnPatientIsActive, so every row of one fill
			' carries the same value here.
			column = New DataColumn("PatientIsActive", GetType(System.Boolean), "", MappingType.Element)
			column.Caption = "Patient Is Active"
			Columns.Add(column)
			column = New DataColumn("SiteDescription", GetType(System.String), "", MappingType.Element)
			column.Caption = "Site Description"
			' Narrower than the width 250 the adapter gives the site search argument. The limit
			' here only checks values stored in this column, e.g. a 151-character description is
			' rejected.
			column.MaxLength = 150
			Columns.Add(column)
		End Sub

		''' <summary>
		''' Equals Rows.Count and is hidden from designers by Browsable(False).
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Zero-based like Rows, so after a typed fill into an empty set, Item(0) is the row with
		''' the highest PatientStageID.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientStageRow
			Get
				Return DirectCast(Rows(index), ptPatientStageRow)
			End Get
		End Property

		''' <summary>
		''' Hands out the Rows enumerator, so For Each over the table yields each row typed as
		''' Object, needing a cast to ptPatientStageRow.
		''' </summary>
		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		''' <summary>
		''' The adapter calls this once per fetched row. The row must come from this table's
		''' NewptPatientStageRow and not be attached yet, or Rows.Add raises.
		''' </summary>
		Public Sub AddptPatientStageRow(ByVal row As ptPatientStageRow)
			Rows.Add(row)
		End Sub

		''' <summary>
		''' NewRow goes through NewRowFromBuilder, so the cast succeeds. The new row is detached and
		''' its columns hold DBNull until set.
		''' </summary>
		Public Function NewptPatientStageRow() As ptPatientStageRow
			Return DirectCast(NewRow, ptPatientStageRow)
		End Function

		''' <summary>
		''' The hook that NewRow and the DataTable's own row creation use, which keeps every row of
		''' this table typed.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptPatientStageRow(builder)
		End Function

		''' <summary>
		''' Tells the DataTable base which class its row arrays hold.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientStageRow)
		End Function
	End Class

	''' <summary>
	''' Row with one typed property per column, each reading and writing through the column name.
	''' </summary>
	Public Class ptPatientStageRow
		Inherits DataRow

		''' <summary>
		''' Friend, so code outside the assembly gets rows only from the table.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		''' <summary>
		''' Getters cast without a null check, so a DBNull value throws InvalidCastException. Test
		''' IsNull("PatientStageID") first on rows that may hold nulls.
		''' </summary>
		Public Property PatientStageID() As Long
			Get
				Return DirectCast(Me("PatientStageID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientStageID") = value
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

		''' <summary>
		''' String getters fail on DBNull the same way instead of returning Nothing.
		''' </summary>
		Public Property PatientFirstName() As String
			Get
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

		''' <summary>
		''' Date getters follow the same rule. The setter only takes a Date, so clearing the value
		''' needs the row indexer with DBNull.Value.
		''' </summary>
		Public Property PatientDOB() As Date
			Get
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

		Public Property PatientSleepStudyDate() As Date
			Get
				Return DirectCast(Me("PatientSleepStudyDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientSleepStudyDate") = value
			End Set
		End Property

		''' <summary>
		''' The column converts every assigned value to Decimal, so a non-null value read here is
		''' always a boxed Decimal and the direct cast matches.
		''' </summary>
		Public Property PatientBMI() As Decimal
			Get
				Return DirectCast(Me("PatientBMI"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientBMI") = value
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

		Public Property PatientBerlinPos() As Decimal
			Get
				Return DirectCast(Me("PatientBerlinPos"), Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me("PatientBerlinPos") = value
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

		Public Property PatientStageDate() As Date
			Get
				Return DirectCast(Me("PatientStageDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientStageDate") = value
			End Set
		End Property

		Public Property PatientStageDueDate() As Date
			Get
				Return DirectCast(Me("PatientStageDueDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientStageDueDate") = value
			End Set
		End Property

		Public Property StageID() As Long
			Get
				Return DirectCast(Me("StageID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("StageID") = value
			End Set
		End Property

		Public Property StageDescription() As String
			Get
				' Filled from the ptStage join by StageID, not from the stage row itself.
				Return DirectCast(Me("StageDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("StageDescription") = value
			End Set
		End Property

		Public Property OutcomeID() As Long
			Get
				Return DirectCast(Me("OutcomeID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("OutcomeID") = value
			End Set
		End Property

		Public Property OutcomeDescription() As String
			Get
				' Filled from the ptOutcome join by OutcomeID.
				Return DirectCast(Me("OutcomeDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("OutcomeDescription") = value
			End Set
		End Property

		Public Property PatientStageNote() As String
			Get
				Return DirectCast(Me("PatientStageNote"), String)
			End Get
			Set(ByVal value As String)
				Me("PatientStageNote") = value
			End Set
		End Property

		''' <summary>
		''' Taken from the patient row in the adapter's join (T4), not from ptPatientStage.
		''' </summary>
		Public Property SiteID() As Long
			Get
				Return DirectCast(Me("SiteID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SiteID") = value
			End Set
		End Property

		''' <summary>
		''' Boolean column, so the value is a boxed Boolean unless it is DBNull.
		''' </summary>
		Public Property PatientIsActive() As Boolean
			Get
				Return DirectCast(Me("PatientIsActive"), Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me("PatientIsActive") = value
			End Set
		End Property

		''' <summary>
		''' Comes from the ptSite join and is the field the adapter's site search matches. Setting
		''' more than 150 characters raises ArgumentException.
		''' </summary>
		Public Property SiteDescription() As String
			Get
				Return DirectCast(Me("SiteDescription"), String)
			End Get
			Set(ByVal value As String)
				Me("SiteDescription") = value
			End Set
		End Property
	End Class

End Class
