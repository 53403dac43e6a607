Imports System.Collections

''' <summary>
''' Typed DataSet of the vwPatientLostEquipment search over the ptPatientTherapyInfo table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwPatientLostEquipmentDataSet
	Inherits DataSet

	''' <summary>
	''' Despite the DataSet's name, the single table it holds is called ptPatientTherapyInfo. The
	''' constructor creates it, and the property returns it.
	''' </summary>
	Private tableptPatientTherapyInfo As ptPatientTherapyInfoDataTable

	Public Sub New()
		MyBase.New
		' DataSetName names the XML root, while the table keeps its own name,
		' ptPatientTherapyInfo.
		DataSetName = "vwPatientLostEquipmentDataSet"
		tableptPatientTherapyInfo = New ptPatientTherapyInfoDataTable()
		Tables.Add(tableptPatientTherapyInfo)
	End Sub

	Public ReadOnly Property ptPatientTherapyInfo() As ptPatientTherapyInfoDataTable
		Get
			Return tableptPatientTherapyInfo
		End Get
	End Property

	<Serializable()> _
	Public Class ptPatientTherapyInfoDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptPatientTherapyInfo")
			Dim column As DataColumn
			' There are eight columns, mixing patient fields (ID, names, DOB) with machine and
			' therapy fields. The order of adding sets indexes 0 to 7, with PatientID at 0.
			column = New DataColumn("PatientID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Patient ID"
			Columns.Add(column)
			column = New DataColumn("PatientFirstName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient First Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientLastName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Last Name"
			column.MaxLength = 50
			Columns.Add(column)
			column = New DataColumn("PatientDOB", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient DOB"
			Columns.Add(column)
			' This has the same 50-character limit as the MachineName column in vwMachineDataSet;
			' longer strings are refused with an ArgumentException.
			column = New DataColumn("MachineName", GetType(System.String), "", MappingType.Element)
			column.Caption = "Machine Name"
			column.MaxLength = 50
			Columns.Add(column)
			' Mask text and chinstrap text allow up to 500 characters each.
			column = New DataColumn("PatientTherapyMask", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Mask"
			column.MaxLength = 500
			Columns.Add(column)
			column = New DataColumn("PatientTherapyChinstrap", GetType(System.String), "", MappingType.Element)
			column.Caption = "Patient Therapy Chinstrap"
			column.MaxLength = 500
			Columns.Add(column)
			' This date column is last, at index 7, and the row exposes it as Date.
			column = New DataColumn("PatientTherapyInfoDate", GetType(System.DateTime), "", MappingType.Element)
			column.Caption = "Patient Therapy Info Date"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientTherapyInfoRow
			Get
				Return DirectCast(Rows(index), ptPatientTherapyInfoRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			' The enumerator yields every row as Object; cast each one to ptPatientTherapyInfoRow
			' in the loop.
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptPatientTherapyInfoRow(ByVal row As ptPatientTherapyInfoRow)
			' Adding the same row twice, or a row from another table, throws an ArgumentException.
			Rows.Add(row)
		End Sub

		Public Function NewptPatientTherapyInfoRow() As ptPatientTherapyInfoRow
			' The cast holds because NewRowFromBuilder returns a ptPatientTherapyInfoRow.
			Return DirectCast(NewRow, ptPatientTherapyInfoRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New ptPatientTherapyInfoRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptPatientTherapyInfoRow)
		End Function
	End Class

	Public Class ptPatientTherapyInfoRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property PatientID() As Long
			Get
				' PatientID has no key or uniqueness constraint here, so several rows may share
				' one patient.
				Return DirectCast(Me("PatientID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("PatientID") = value
			End Set
		End Property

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

		Public Property PatientDOB() As Date
			Get
				Return DirectCast(Me("PatientDOB"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientDOB") = value
			End Set
		End Property

		Public Property MachineName() As String
			Get
				' A DBNull machine name fails this cast; check IsNull("MachineName") first.
				Return DirectCast(Me("MachineName"), String)
			End Get
			Set(ByVal value As String)
				Me("MachineName") = value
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

		Public Property PatientTherapyInfoDate() As Date
			Get
				' The same DBNull rule applies: an unset date throws an InvalidCastException
				' instead of returning a default Date.
				Return DirectCast(Me("PatientTherapyInfoDate"), Date)
			End Get
			Set(ByVal value As Date)
				Me("PatientTherapyInfoDate") = value
			End Set
		End Property
	End Class

End Class
