' Loads and saves rows of the ptPatientBerlinPos table between SQL Server and a typed
' ptPatientBerlinPosDataSet, through IDataAdapter and a typed interface. Each public Fill, count
' or Update call first runs InitializeMembers to build a new DataStore and reset per-call state,
' then ends with Cleanup to dispose it, so the fields hold the state of one operation at a time.
' Reads go through a Scan method that builds a SELECT, which can be paged. ScanLoad copies each
' reader record into a shared current row, and LoadData appends those rows until the reader ends
' or maxRows is reached. Update walks the changed rows inside one transaction and sends each to
' insert, update or delete. Before updates and deletes, a re-read under UPDLOCK compares the
' stored original values, and Updating and Updated events are raised around each statement.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.Common
Imports System.Math
Imports System.Globalization
Imports System.Resources
Imports System.Runtime.Serialization    'Exceptions
Imports Deklarit.Utils
Imports Deklarit.Data

Public Class ptPatientBerlinPosDataAdapter
	Implements IDataAdapter
	Implements IptPatientBerlinPosDataAdapter


#Region " Declarations "

	''' <summary>
	''' Dataset the current operation reads into or writes from; each public method replaces it with
	''' the caller's dataset after InitializeMembers creates a throwaway one.
	''' </summary>
	Private ptPatientBerlinPosSet As ptPatientBerlinPosDataSet

	Private daCurrentTransaction As IDbTransaction

	''' <summary>
	''' Current row shared by the scan, load and save steps: scans write reader columns into it,
	''' Update points it at each changed row, and the Load methods leave it on the table's last row.
	''' </summary>
	Private rowptPatientBerlinPos As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow

	''' <summary>
	''' Created lazily by GetFillParameters; when its single PatientBerlinPosID parameter has a
	''' Value, the one-argument typed Fill loads only that record.
	''' </summary>
	Private fillDataParameters() As DbParameter


	''' <summary>
	''' Column list whose order fixes the reader ordinals 0 to 3 used by ScanLoadPtpatientberlinpos;
	''' reordering it would put values into the wrong columns.
	''' </summary>
	Private ReadOnly m_SelectString35 As String = "TM1.[PatientBerlinPosID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate], TM1.[PatientID]"


	''' <summary>
	''' 1 when the last scan or lookup produced a record, 0 otherwise; FillByPatientBerlinPosID
	''' turns it into its Boolean result.
	''' </summary>
	Private RcdFound35 As Int16
	Private IsModified As Int16
	''' <summary>
	''' Also the value returned by both GetInternal count functions, which declare no local of their
	''' own.
	''' </summary>
	Private recordCount As Int32

	''' <summary>
	''' Rows the paged query would return, computed before the query is built; zero ends the scan
	''' early without querying.
	''' </summary>
	Private m_TopRowCount As Int32
	Private scmdbuf As String
	Private m_WhereString As String

	''' <summary>
	''' Joiner placed between the filter and the NOT IN clause of a paged query: " WHERE " when
	''' there is no filter, " AND " otherwise.
	''' </summary>
	Private sWhereSep As String

	''' <summary>
	''' True while the row being saved was deleted in the dataset; Update sends such rows to Delete.
	''' </summary>
	Private _Gxremove As Boolean
	Private dsDefault As Deklarit.Data.DataStore
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager

	''' <summary>
	''' Each numbered slot pairs a read-only connection, a command and a reader: 1 for the
	''' per-patient count, 2 for the table count, 5 for row scans, whose reader stays open from the
	''' Scan method until ScanEndPtpatientberlinpos.
	''' </summary>
	Private connptPatientBerlinPosSelect1 As ReadOnlyConnection
	Private cmptPatientBerlinPosSelect1 As ReadOnlyCommand
	Private ptPatientBerlinPosSelect1 As IDataReader

	Private connptPatientBerlinPosSelect2 As ReadOnlyConnection
	Private cmptPatientBerlinPosSelect2 As ReadOnlyCommand
	Private ptPatientBerlinPosSelect2 As IDataReader

	''' <summary>
	''' Read-write connection bound to the caller's or thread's transaction, used only during Update
	''' for the locking re-read and the write statements.
	''' </summary>
	Private connDefault As ReadWriteConnection
	Private connptPatientBerlinPosSelect5 As ReadOnlyConnection
	Private cmptPatientBerlinPosSelect5 As ReadOnlyCommand

	Private ptPatientBerlinPosSelect5 As IDataReader

	''' <summary>
	''' Statement kind for the row being processed; it decides whether the concurrency check runs
	''' and is passed to the Updating event.
	''' </summary>
	Private Gx_mode As StatementType
	Private sMode35 As StatementType
	''' <summary>
	''' Column values the row had when loaded, captured by ReadRowPtpatientberlinpos and compared
	''' with the locked database row before an update or delete.
	''' </summary>
	Private m__BerlinPosOriginal As Object
	Private m__PatientBerlinPosDateOriginal As Object
	Private m__PatientIDOriginal As Object

#End Region

#Region " Custom Exceptions "

	''' <summary>
	''' Thrown by Fill(dataSet, id) when no row has the requested ID. Like the other exception types
	''' here, it only forwards its constructors, including the protected one that Serializable types
	''' need for deserialization.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientBerlinPosNotFoundException
		Inherits Deklarit.DataNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by CheckIntegrityErrorsPtpatientberlinpos when the row's PatientID has no match in
	''' ptPatient.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by CheckIntegrityErrorsPtpatientberlinpos when the patient does exist, so the
	''' reference failure the database reported has some other cause.
	''' </summary>
	<Serializable()> _
	Public Class ForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException


		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when the UPDLOCK re-read in CheckOptimisticConcurrencyPtpatientberlinpos reports the
	''' row as locked.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientBerlinPosDataLockedException
		Inherits Deklarit.DataLockedException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when the row is gone from the database or any stored column differs from the values
	''' read at load time.
	''' </summary>
	<Serializable()> _
	Public Class ptPatientBerlinPosDataChangedException
		Inherits Deklarit.DataChangedException

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

#End Region

#Region " Instance Lifetime Management "

	''' <summary>
	''' Resets per-call state and creates a DataStore on the SqlClient provider, using the
	''' configured connection string and the thread slot where an ambient transaction may be kept.
	''' Cleanup disposes that store, so each call here must be matched by Cleanup before the next
	''' operation.
	''' </summary>
	Private Sub InitializeMembers()
		Me.ptPatientBerlinPosSet = New ptPatientBerlinPosDataSet

		Initialize()
		Me.dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	''' <summary>
	''' Does no setup; InitializeMembers runs at the start of each public operation instead.
	''' </summary>
	Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' External transaction for Update to join; when it is unset or its connection is gone,
	''' Initialize takes the one stored in the thread's named data slot.
	''' </summary>
	Public Property Transaction() As IDbTransaction
		Get
			Return Me.daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			Me.daCurrentTransaction = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Fixed at Passthrough; assignments are ignored.
	''' </summary>
	Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' Fixed at Ignore; assignments are ignored.
	''' </summary>
	Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' Returns a new empty collection on each call, so mappings added through it are not kept.
	''' </summary>
	ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Dim Mappings As New Common.DataTableMappingCollection

			Return Mappings
		End Get
	End Property

	''' <summary>
	''' Reports the dataset's existing tables without changing any schema; for a dataset with no
	''' tables the array bound is -1, which gives an empty array.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim alTables(dataSet.Tables.Count - 1) As DataTable

		dataSet.Tables.CopyTo(alTables, 0)
		Return alTables
	End Function

#Region " Fill Methods "

	''' <summary>
	''' Both record overloads read the key from the PatientBerlinPosID column; a value that cannot
	''' convert to Int64 makes CType throw.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal dataRecord As IDataRecord) As Int32
		Return Fill(dataSet, CType(dataRecord.Item("PatientBerlinPosID"), Int64))
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal dataRecord As DataRow) As Int32
		Return Fill(dataSet, CType(dataRecord.Item("PatientBerlinPosID"), Int64))
	End Function

#Region " Automatically Generated "
	''' <summary>
	''' Returns the number of rows added, e.g. 1 when the table held 3 rows before and 4 after; when
	''' nothing matches it throws instead of returning 0.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientBerlinPosID As Int64) As Int32 Implements IptPatientBerlinPosDataAdapter.Fill

		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not FillByPatientBerlinPosID(dataSet, patientBerlinPosID) Then
			Throw New ptPatientBerlinPosDataAdapter.ptPatientBerlinPosNotFoundException( _
			String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("inex"), Me.resourceManagerTables.GetString("ptPatientBerlinPos")))
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBerlinPosDataSet) As Int32 Implements IptPatientBerlinPosDataAdapter.Fill
		' Once GetFillParameters has created the parameter, Fill loads only the record whose
		' ID is in its Value. Without a Value, the whole table is loaded.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' The value goes through ToString and Long.Parse, so a non-numeric Value throws
		' FormatException.
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
		Else
			Try
				' The start row 0 and maxRows -1 load every row, because LoadData's counter never
				' reaches -1.
				InitializeMembers()
				Me.ptPatientBerlinPosSet = dataSet
				Me.LoadChildPtpatientberlinpos(0, -1)
				' AcceptChanges marks the loaded rows Unchanged, so a later Update does not insert
				' them again.
				dataSet.AcceptChanges()
			Finally
				Cleanup()
			End Try
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' The new row is never added to the table; it only carries the key that
	''' ScanByPatientBerlinPosID reads as its parameter. RcdFound35 after the scan says whether the
	''' ID exists.
	''' </summary>
	Public Overridable Function FillByPatientBerlinPosID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientBerlinPosID As Int64) As Boolean Implements IptPatientBerlinPosDataAdapter.FillByPatientBerlinPosID
		InitializeMembers()
		Me.ptPatientBerlinPosSet = dataSet
		rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.NewptPatientBerlinPosRow

		' Primary Key column
		rowptPatientBerlinPos.PatientBerlinPosID = patientBerlinPosID

		Try
			Me.LoadByPatientBerlinPosID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		If 0 = Me.RcdFound35 Then Return False
		Return True
	End Function

	''' <summary>
	''' Same pattern with PatientID as the filter: the detached row carries the parameter value, and
	''' the result is the number of rows appended.
	''' </summary>
	Public Overridable Function FillByPatientID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientID As Int64) As Integer Implements IptPatientBerlinPosDataAdapter.FillByPatientID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		InitializeMembers()

		Me.ptPatientBerlinPosSet = dataSet
		rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.NewptPatientBerlinPosRow

		rowptPatientBerlinPos.PatientID = patientID

		Try
			Me.LoadByPatientID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' startRow counts the matching rows to skip in PatientBerlinPosID order and maxRows caps the
	''' page; e.g. startRow 20 and maxRows 10 return the 21st to 30th matching rows.
	''' </summary>
	Public Overridable Function FillPageByPatientID(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal patientID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientBerlinPosDataAdapter.FillPageByPatientID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		InitializeMembers()

		Me.ptPatientBerlinPosSet = dataSet
		rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.NewptPatientBerlinPosRow

		rowptPatientBerlinPos.PatientID = patientID

		Try
			Me.LoadByPatientID(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function


	''' <summary>
	''' Wraps the count query in InitializeMembers and Cleanup so it can be called on its own.
	''' </summary>
	Public Overridable Function GetRecordCountByPatientID(ByVal patientID As Int64) As Integer Implements IptPatientBerlinPosDataAdapter.GetRecordCountByPatientID

		Dim recordCount As Integer

		Try
			Me.InitializeMembers()

			recordCount = Me.GetInternalRecordCountByPatientID(patientID)

		Finally
			Me.Cleanup()
		End Try

		Return recordCount

	End Function

	''' <summary>
	''' Used directly and by ScanByPatientID to size a page. The parameter is added only when the
	''' command has none yet, then its value is set by position 0.
	''' </summary>
	Private Function GetInternalRecordCountByPatientID(ByVal patientID As Int64) As Integer

		' Define connection and command variables
		Me.connptPatientBerlinPosSelect1 = Me.dsDefault.GetReadOnlyConnection()
		Me.cmptPatientBerlinPosSelect1 = Me.connptPatientBerlinPosSelect1.GetCommand("SELECT COUNT(*) FROM [ptPatientBerlinPos] WITH (NOLOCK) WHERE [PatientID] = @PatientID " _
		, False)
		If Me.cmptPatientBerlinPosSelect1.IDbCommand.Parameters.Count = 0 Then
		  Me.cmptPatientBerlinPosSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		Me.cmptPatientBerlinPosSelect1.SetParameter(0, patientID)

		' Fetch data
		Me.ptPatientBerlinPosSelect1 = Me.cmptPatientBerlinPosSelect1.FetchData()
		' A NULL count leaves 0 in the field that is returned.
		If Me.ptPatientBerlinPosSelect1.IsDBNull(0) Then
		  Me.recordCount = 0
		Else
		  recordCount = Me.ptPatientBerlinPosSelect1.GetInt32(0)
		End If
		Me.ptPatientBerlinPosSelect1.Close()

		Me.dsDefault.CloseConnection((Me.connptPatientBerlinPosSelect1))

		Return recordCount
	End Function

	''' <summary>
	''' This function starts from the base class Fill function. It makes the same assumption
	''' as the DataSet based overloading of the Update function.
	''' Look up the Update function for further information.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Int32 Implements IptPatientBerlinPosDataAdapter.Fill, System.Data.IDataAdapter.Fill

		' TryCast yields Nothing for any other DataSet type. Rows are then loaded into a new typed
		' dataset and merged in, and the count returned is the total loaded, not the number of
		' rows the caller's dataset gained.
		Me.ptPatientBerlinPosSet = TryCast(dataSet, ptPatientBerlinPosDataSet)
		If Not Me.ptPatientBerlinPosSet Is Nothing Then
			' Update typed dataset
			Return Fill(Me.ptPatientBerlinPosSet)
		Else
			' Create typed dataset
			Me.ptPatientBerlinPosSet = New ptPatientBerlinPosDataSet

			' Update typed dataset
			Fill(Me.ptPatientBerlinPosSet)

			' Copy data contained in typed dataset
			dataSet.Merge(Me.ptPatientBerlinPosSet)

			Return ptPatientBerlinPosSet.Tables(0).Rows.Count
		End If

	End Function
#End Region

	''' <summary>
	''' Pages over the whole table in PatientBerlinPosID order; ScanStartPtpatientberlinpos turns
	''' startRow and maxRows into SQL.
	''' </summary>
	Public Overridable Overloads Function FillPage(ByVal dataSet As ptPatientBerlinPosDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientBerlinPosDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()

		Me.ptPatientBerlinPosSet = dataSet
		Try
			Me.LoadChildPtpatientberlinpos(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function


	Public Overridable Function GetRecordCount() As Integer Implements IptPatientBerlinPosDataAdapter.GetRecordCount
		Dim recordCount As Integer

		Try
			Me.InitializeMembers()

			recordCount = Me.GetInternalRecordCount()

		Finally
			Me.Cleanup()
		End Try

		Return recordCount
	End Function

	''' <summary>
	''' Counts every row with NOLOCK. ScanStartPtpatientberlinpos and ScanByPatientBerlinPosID size
	''' their pages from this whole-table count.
	''' </summary>
	Private Function GetInternalRecordCount() As Integer

		' Define connection and command variables
		Me.connptPatientBerlinPosSelect2 = Me.dsDefault.GetReadOnlyConnection()
		Me.cmptPatientBerlinPosSelect2 = Me.connptPatientBerlinPosSelect2.GetCommand("SELECT COUNT(*) FROM [ptPatientBerlinPos] WITH (NOLOCK) " _
		, False)

		' Fetch data
		Me.ptPatientBerlinPosSelect2 = Me.cmptPatientBerlinPosSelect2.FetchData()
		If Me.ptPatientBerlinPosSelect2.IsDBNull(0) Then
		  Me.recordCount = 0
		Else
		  recordCount = Me.ptPatientBerlinPosSelect2.GetInt32(0)
		End If
		Me.ptPatientBerlinPosSelect2.Close()

		Me.dsDefault.CloseConnection((Me.connptPatientBerlinPosSelect2))

		Return recordCount
	End Function


	''' <summary>
	''' Creates the single Int64 PatientBerlinPosID parameter once and returns the same array on
	''' later calls, so a Value the caller sets is seen by the typed Fill(dataSet).
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters

		If fillDataParameters Is Nothing Then
			Dim objProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim fillParameterPatientBerlinPosID As DbParameter

			fillParameterPatientBerlinPosID = objProviderFactory.CreateParameter()
			fillParameterPatientBerlinPosID.ParameterName = "PatientBerlinPosID"
			fillParameterPatientBerlinPosID.DbType = System.Data.DbType.Int64

			fillDataParameters = New DbParameter() {fillParameterPatientBerlinPosID}

		End If

		Return fillDataParameters

	End Function
#End Region

#Region " Update Methods "
	''' <summary>
	''' This function starts from the base class Update function. It makes the assumption
	''' that is is applied to the dataset with which it was previously filled. The dataset's
	''' rowstate is used to pick up from the database rows that need to be deleted or updated
	''' instead of simply reinserted.
	''' </summary>
	Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Int32 Implements IptPatientBerlinPosDataAdapter.Update, System.Data.IDataAdapter.Update


		InitializeMembers()
		' A DataSet that is not a ptPatientBerlinPosDataSet, or Nothing, is rejected below with
		' ArgumentException.
		Me.ptPatientBerlinPosSet = TryCast(dataSet, ptPatientBerlinPosDataSet)

		Me.connDefault = Me.dsDefault.GetReadWriteConnection(daCurrentTransaction)
		If Not Me.ptPatientBerlinPosSet Is Nothing Then
			Try
				' All inserts, updates and deletes for the dataset share this transaction. Any
				' exception rolls back every row already written and is rethrown, and
				' AcceptChanges runs only after Commit, so after a failure the rows keep their
				' RowState.
				Me.connDefault.BeginTransaction()

				For Each currentRow As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow In Me.ptPatientBerlinPosSet.ptPatientBerlinPos
					Me.rowptPatientBerlinPos = currentRow
					' Unchanged rows are skipped.
					If Helpers.IsRowChanged(Me.rowptPatientBerlinPos) Then

						' Get all original values
						Me.ReadRowPtpatientberlinpos()

						' Added rows are inserted, rows that ReadRow flagged as deleted are
						' deleted, and all others are updated.
						If (Me.rowptPatientBerlinPos.RowState = DataRowState.Added) Then
							' Insert row
							Me.InsertPtpatientberlinpos()
						ElseIf (Me._Gxremove) Then
							' Delete row
							Me.Delete()
						Else
							' Update row
							Me.UpdatePtpatientberlinpos()
						End If
					End If
				Next currentRow

				Me.connDefault.Commit()

				dataSet.AcceptChanges()

			Catch ex As Exception
				Me.connDefault.Rollback()
				Throw ex
			Finally
				Me.Cleanup()
			End Try
		Else
			Cleanup()
			Throw New ArgumentException(Me.resourceManager.GetString("nulldset"))
		End If
		' Always returns 0, not the number of rows written.
		Return 0
	End Function


#Region " Automatically Generated "

	Private Sub LoadRowPtpatientberlinpos()
		AddRowPtpatientberlinpos()
	End Sub

	''' <summary>
	''' Prepares the current row for saving. The time of day is cleared from the date before
	''' writing, so only the date is stored. Rows loaded from the database take their originals from
	''' the Original version, and new rows, which have none, take current values. A deleted row's
	''' fields cannot be read, so it is replaced by a clone built from its original values.
	''' </summary>
	Private Sub ReadRowPtpatientberlinpos()
		Gx_mode = Mode.FromRowState(rowptPatientBerlinPos.RowState)
		If (rowptPatientBerlinPos.RowState <> DataRowState.Deleted) Then
			rowptPatientBerlinPos.Item("PatientBerlinPosDate") = DateTimeUtil.ResetTimeObject(rowptPatientBerlinPos.Item("PatientBerlinPosDate"))
		End If
		If (rowptPatientBerlinPos.RowState <> DataRowState.Added) Then
			m__BerlinPosOriginal = rowptPatientBerlinPos.Item("BerlinPos", DataRowVersion.Original)
			m__PatientBerlinPosDateOriginal = rowptPatientBerlinPos.Item("PatientBerlinPosDate", DataRowVersion.Original)
			m__PatientIDOriginal = rowptPatientBerlinPos.Item("PatientID", DataRowVersion.Original)
		Else
			m__BerlinPosOriginal = rowptPatientBerlinPos.Item("BerlinPos")
			m__PatientBerlinPosDateOriginal = rowptPatientBerlinPos.Item("PatientBerlinPosDate")
			m__PatientIDOriginal = rowptPatientBerlinPos.Item("PatientID")
		End If

		_Gxremove = (rowptPatientBerlinPos.RowState = DataRowState.Deleted)
		If _Gxremove Then
			rowptPatientBerlinPos = CType(DataSetUtil.CloneOriginalDataRow(rowptPatientBerlinPos), ptPatientBerlinPosDataSet.ptPatientBerlinPosRow)
		End If
	End Sub

	''' <summary>
	''' Runs only after a write reports a foreign key error, and it always ends by throwing:
	''' ptPatientForeignKeyNotFoundException when no ptPatient row has the PatientID, otherwise
	''' ForeignKeyNotFoundException. Both paths close the reader and connection first.
	''' </summary>
	Private Sub CheckIntegrityErrorsPtpatientberlinpos()
		Dim dR31 As ReadOnlyCommand
		Dim connR31 As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection()
		dR31 = connR31.GetCommand("SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID " _
		, False)
		If dR31.IDbCommand.Parameters.Count = 0 Then
			dR31.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		dR31.SetParameter(0, rowptPatientBerlinPos.Item("PatientID"))
		Dim dataReaderR31 As IDataReader
		dataReaderR31 = dR31.FetchData()
		If Not dR31.HasMoreRows Then
			dataReaderR31.Close()
			Me.dsDefault.CloseConnection(connR31)
			Throw New ptPatientBerlinPosDataAdapter.ptPatientForeignKeyNotFoundException( _
			  String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("inex"), Me.resourceManagerTables.GetString("ptPatient")))
		End If
		dataReaderR31.Close()
		Me.dsDefault.CloseConnection(connR31)

		Throw New ptPatientBerlinPosDataAdapter.ForeignKeyNotFoundException(Me.resourceManager.GetString("refinterror"))
	End Sub

	''' <summary>
	''' Reads one row by its key into the current row and sets RcdFound35 to 1 or 0; the save and
	''' restore of Gx_mode leaves the mode unchanged.
	''' </summary>
	Private Sub GetByPrimaryKey()
		Dim dr24_readonlycmd As ReadOnlyCommand
		Dim dr24_readonlyconn As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection()
		dr24_readonlycmd = dr24_readonlyconn.GetCommand("SELECT [PatientBerlinPosID], [BerlinPos], [PatientBerlinPosDate], [PatientID] FROM [ptPatientBerlinPos] WITH (NOLOCK) WHERE [PatientBerlinPosID] = @PatientBerlinPosID " _
		, False)
		If dr24_readonlycmd.IDbCommand.Parameters.Count = 0 Then
			dr24_readonlycmd.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBerlinPosID", DbType.Int64))
		End If
		dr24_readonlycmd.SetParameter(0, rowptPatientBerlinPos.Item("PatientBerlinPosID"))
		Dim dataReaderR31 As IDataReader
		dataReaderR31 = dr24_readonlycmd.FetchData()
		If dr24_readonlycmd.HasMoreRows Then
			RcdFound35 = 1
			rowptPatientBerlinPos.Item("PatientBerlinPosID") = Me.dsDefault.Db.GetInt64(dataReaderR31, 0)
			rowptPatientBerlinPos.Item("BerlinPos") = Me.dsDefault.Db.GetInt32(dataReaderR31, 1)
			rowptPatientBerlinPos.Item("PatientBerlinPosDate") = Me.dsDefault.Db.GetDateTime(dataReaderR31, 2)
			rowptPatientBerlinPos.Item("PatientID") = Me.dsDefault.Db.GetInt64(dataReaderR31, 3)
			sMode35 = Gx_mode
			Gx_mode = StatementType.Select
			Gx_mode = sMode35
		Else
			RcdFound35 = 0
		End If
		dataReaderR31.Close()
		Me.dsDefault.CloseConnection(dr24_readonlyconn)
	End Sub

	''' <summary>
	''' Skipped for inserts. For updates and deletes it re-reads the row with UPDLOCK on the
	''' transaction's connection, so the row stays locked until Commit or Rollback. It then compares
	''' BerlinPos, the date through ObjectDateEquals, and PatientID with the captured originals.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyPtpatientberlinpos()

		If Not (Gx_mode = StatementType.Insert) Then
			Dim cR31 As ReadWriteCommand
			cR31 = connDefault.GetCommand("SELECT [PatientBerlinPosID], [BerlinPos], [PatientBerlinPosDate], [PatientID] FROM [ptPatientBerlinPos] WITH (UPDLOCK) WHERE [PatientBerlinPosID] = @PatientBerlinPosID " _
			, False)
			If (cR31.IDbCommand.Parameters.Count = 0) Then
				cR31.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosID", DbType.Int64))
			End If

			cR31.SetParameter(0, rowptPatientBerlinPos.Item("PatientBerlinPosID"))
			Dim rR31 As IDataReader
			rR31 = cR31.FetchData()

			If (cR31.Locked) Then
				rR31.Close()
				Throw New ptPatientBerlinPosDataAdapter.ptPatientBerlinPosDataLockedException( _
				String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("lock"), Me.resourceManagerTables.GetString("ptPatientBerlinPos")))
			End If

			' A missing row counts as changed; OrElse stops at the first mismatch, so the later
			' reads are not run against an empty reader.
			If (Not cR31.HasMoreRows OrElse Not (Me.m__BerlinPosOriginal.Equals(Me.dsDefault.Db.GetInt32(rR31, 1))) OrElse Not (DateTimeUtil.ObjectDateEquals(Me.m__PatientBerlinPosDateOriginal, Me.dsDefault.Db.GetDateTime(rR31, 2))) OrElse Not (Me.m__PatientIDOriginal.Equals(Me.dsDefault.Db.GetInt64(rR31, 3)))) Then
				rR31.Close()
				Throw New ptPatientBerlinPosDataAdapter.ptPatientBerlinPosDataChangedException( _
				String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("waschg"), Me.resourceManagerTables.GetString("ptPatientBerlinPos")))
			End If
			rR31.Close()
		End If
	End Sub

	''' <summary>
	''' Raises Updating before the INSERT, then reads the new identity from SCOPE_IDENTITY in the
	''' same batch and writes it back into the row's key column.
	''' </summary>
	Private Sub InsertPtpatientberlinpos()
		Me.CheckOptimisticConcurrencyPtpatientberlinpos()
		Me.AfterConfirmPtpatientberlinpos()


		Dim c7 As ReadWriteCommand
		c7 = connDefault.GetCommand("INSERT INTO [ptPatientBerlinPos] ([BerlinPos], [PatientBerlinPosDate], [PatientID])" & _
		" VALUES (@BerlinPos, @PatientBerlinPosDate, @PatientID)" & _
		"; SELECT SCOPE_IDENTITY()", False)
		If (c7.IDbCommand.Parameters.Count = 0) Then
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@BerlinPos", DbType.Int32))
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosDate", DbType.Date))
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))

		End If

		' Arithmetic and null errors are masked on this command; duplicate key and foreign key
		' errors are checked through its flags below.
		c7.ErrorMask = c7.ErrorMask Or ErrorMask.IgnoreArithmeticError
		c7.ErrorMask = c7.ErrorMask Or ErrorMask.IgnoreNullError
		c7.SetParameter(0, rowptPatientBerlinPos.Item("BerlinPos"))

		c7.SetParameterDateObject(1, rowptPatientBerlinPos.Item("PatientBerlinPosDate"))

		c7.SetParameter(2, rowptPatientBerlinPos.Item("PatientID"))

		Dim r1 As IDataReader
		r1 = c7.FetchData()
		If (Not c7.ForeignKeyError AndAlso Not c7.DupKey) Then

			' SCOPE_IDENTITY comes back as a decimal, hence GetDecimal and the conversion; e.g.
			' 42.0 becomes 42.
			rowptPatientBerlinPos.PatientBerlinPosID = Convert.ToInt64(r1.GetDecimal(0))

			r1.Close()
		End If

		' A duplicate key ends the row with DuplicateKeyException, which Update's catch turns into
		' a rollback.
		If (c7.DupKey) Then
			r1.Close()
			Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
		End If

		' CheckIntegrityErrorsPtpatientberlinpos always throws, so the Updated event below is not
		' raised for this row.
		If (c7.ForeignKeyError) Then
			CheckIntegrityErrorsPtpatientberlinpos()
		End If

		OnptPatientBerlinPosUpdated(New ptPatientBerlinPosEventArgs(rowptPatientBerlinPos, StatementType.Insert))
		EndLevelPtpatientberlinpos()
	End Sub

	''' <summary>
	''' Writes the three data columns keyed by PatientBerlinPosID after the concurrency check; the
	''' parameters are bound by position in the order they were added, 0 to 3.
	''' </summary>
	Private Sub UpdatePtpatientberlinpos()
		Me.CheckOptimisticConcurrencyPtpatientberlinpos()
		Me.AfterConfirmPtpatientberlinpos()


		Dim c7 As ReadWriteCommand
		c7 = connDefault.GetCommand("UPDATE [ptPatientBerlinPos] SET" & _
		" [BerlinPos]=@BerlinPos, [PatientBerlinPosDate]=@PatientBerlinPosDate, [PatientID]=@PatientID " & _
		" WHERE [PatientBerlinPosID] = @PatientBerlinPosID", False)
		If (c7.IDbCommand.Parameters.Count = 0) Then
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@BerlinPos", DbType.Int32))
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosDate", DbType.Date))
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
			c7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosID", DbType.Int64))
		End If

		c7.ErrorMask = c7.ErrorMask Or ErrorMask.IgnoreArithmeticError
		c7.SetParameter(0, rowptPatientBerlinPos.Item("BerlinPos"))

		c7.SetParameterDateObject(1, rowptPatientBerlinPos.Item("PatientBerlinPosDate"))

		c7.SetParameter(2, rowptPatientBerlinPos.Item("PatientID"))

		c7.SetParameter(3, rowptPatientBerlinPos.Item("PatientBerlinPosID"))
		c7.ExecuteStmt()

		If (c7.ForeignKeyError) Then
			CheckIntegrityErrorsPtpatientberlinpos()
		End If

		OnptPatientBerlinPosUpdated(New ptPatientBerlinPosEventArgs(rowptPatientBerlinPos, StatementType.Update))
		EndLevelPtpatientberlinpos()
	End Sub

	''' <summary>
	''' Gx_mode is forced to Delete so the concurrency check runs against the original values. The
	''' row passed to the events and then deleted is the clone ReadRow made, not the row in the
	''' caller's dataset; Update's AcceptChanges removes that one.
	''' </summary>
	Private Sub Delete()
		Gx_mode = StatementType.Delete
		Me.CheckOptimisticConcurrencyPtpatientberlinpos()
		Me.AfterConfirmPtpatientberlinpos()


		Dim c8 As ReadWriteCommand
		c8 = connDefault.GetCommand("DELETE FROM [ptPatientBerlinPos] " & _
		" WHERE [PatientBerlinPosID] = @PatientBerlinPosID", False)
		If (c8.IDbCommand.Parameters.Count = 0) Then
			c8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosID", DbType.Int64))
		End If

		c8.ErrorMask = c8.ErrorMask Or ErrorMask.IgnoreArithmeticError

		c8.SetParameter(0, rowptPatientBerlinPos.Item("PatientBerlinPosID"))

		c8.ExecuteStmt()

		OnptPatientBerlinPosUpdated(New ptPatientBerlinPosEventArgs(rowptPatientBerlinPos, StatementType.Delete))
		rowptPatientBerlinPos.Delete()
		sMode35 = Gx_mode
		Gx_mode = StatementType.Delete
		EndLevelPtpatientberlinpos()
		Gx_mode = sMode35
	End Sub

	''' <summary>
	''' Marks the current row as no longer modified after each write.
	''' </summary>
	Private Sub EndLevelPtpatientberlinpos()

		IsModified = 0
	End Sub

	''' <summary>
	''' Opens the scan reader for rows matching the current row's key and loads them. maxRows -1
	''' selects every match and startRow 0 uses a plain TOP. Otherwise the page is the TOP maxRows
	''' keys not among the first startRow keys, all ordered by PatientBerlinPosID.
	''' </summary>
	Private Sub ScanByPatientBerlinPosID(ByVal startRow As Integer, ByVal maxRows As Integer)

		Me.connptPatientBerlinPosSelect5 = Me.dsDefault.GetReadOnlyConnection()
		Me.m_WhereString = " WHERE TM1.[PatientBerlinPosID] = @PatientBerlinPosID"

		If maxRows >= 0 Then

			If startRow = 0 Then
				Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]"
			Else
				' Comparing the trimmed filter with an empty string picks the joiner: WHERE when
				' there is no filter, AND when one exists, as here.
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				Dim recordCount As Integer = Me.GetInternalRecordCount()
				' E.g. with 25 counted rows: startRow 20 and maxRows 10 give 5; startRow 10 and
				' maxRows 10 give 10; startRow 30 gives 0, and the method returns before querying.
				Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
				If (Me.m_TopRowCount = 0) Then
					Return
				End If
				Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientBerlinPosID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & "" & Me.sWhereSep & "TM1.[PatientBerlinPosID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]"
			End If
		Else
			Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID] "
		End If
		Me.cmptPatientBerlinPosSelect5 = Me.connptPatientBerlinPosSelect5.GetCommand(Me.scmdbuf, False)
		If Me.cmptPatientBerlinPosSelect5.IDbCommand.Parameters.Count = 0 Then
			Me.cmptPatientBerlinPosSelect5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBerlinPosID", DbType.Int64))
		End If
		Me.cmptPatientBerlinPosSelect5.SetParameter(0, rowptPatientBerlinPos.Item("PatientBerlinPosID"))
		Me.ptPatientBerlinPosSelect5 = Me.cmptPatientBerlinPosSelect5.FetchData()

		' RcdFound35 is reset, then ScanLoad sets it to 1 if the reader has a row, which decides
		' whether LoadData enters its loop.
		Me.RcdFound35 = 0
		Me.ScanLoadPtpatientberlinpos()
		Me.LoadDataPtpatientberlinpos(maxRows)
	End Sub

	''' <summary>
	''' Same structure filtered on PatientID, with the page sized from the count of that patient's
	''' rows.
	''' </summary>
	Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)

		Me.connptPatientBerlinPosSelect5 = Me.dsDefault.GetReadOnlyConnection()
		Me.m_WhereString = " WHERE TM1.[PatientID] = @PatientID"

		If maxRows >= 0 Then

			If startRow = 0 Then
				Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]"
			Else
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				Dim recordCount As Integer = Me.GetInternalRecordCountByPatientID(rowptPatientBerlinPos.PatientID)
				Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
				If (Me.m_TopRowCount = 0) Then
					Return
				End If
				Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientBerlinPosID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & "" & Me.sWhereSep & "TM1.[PatientBerlinPosID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]"
			End If
		Else
			Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID] "
		End If
		Me.cmptPatientBerlinPosSelect5 = Me.connptPatientBerlinPosSelect5.GetCommand(Me.scmdbuf, False)
		If Me.cmptPatientBerlinPosSelect5.IDbCommand.Parameters.Count = 0 Then
			Me.cmptPatientBerlinPosSelect5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		Me.cmptPatientBerlinPosSelect5.SetParameter(0, rowptPatientBerlinPos.Item("PatientID"))
		Me.ptPatientBerlinPosSelect5 = Me.cmptPatientBerlinPosSelect5.FetchData()

		Me.RcdFound35 = 0
		Me.ScanLoadPtpatientberlinpos()
		Me.LoadDataPtpatientberlinpos(maxRows)
	End Sub


	''' <summary>
	''' Whole-table variant used by Fill and FillPage. With no filter the paged query writes its own
	''' WHERE before NOT IN, and no parameters are bound.
	''' </summary>
	Private Sub ScanStartPtpatientberlinpos(ByVal startRow As Integer, ByVal maxRows As Integer)

		Me.connptPatientBerlinPosSelect5 = Me.dsDefault.GetReadOnlyConnection()
		Me.m_WhereString = ""

		If maxRows >= 0 Then

			If startRow = 0 Then
				Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]"
			Else
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				Dim recordCount As Integer = Me.GetInternalRecordCount()
				Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
				If (Me.m_TopRowCount = 0) Then
					Return
				End If
				Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientBerlinPosID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientBerlinPosID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]) ORDER BY TM1.[PatientBerlinPosID]"
			End If
		Else
			Me.scmdbuf = "SELECT " & Me.m_SelectString35 & " FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientBerlinPosID] "
		End If
		Me.cmptPatientBerlinPosSelect5 = Me.connptPatientBerlinPosSelect5.GetCommand(Me.scmdbuf, False)
		Me.ptPatientBerlinPosSelect5 = Me.cmptPatientBerlinPosSelect5.FetchData()

		Me.RcdFound35 = 0
		Me.ScanLoadPtpatientberlinpos()
		Me.LoadDataPtpatientberlinpos(maxRows)
	End Sub

	''' <summary>
	''' Advances the reader, stores in HasMoreRows whether a record was read, and loads it through
	''' ScanLoad.
	''' </summary>
	Private Sub ScanNextPtpatientberlinpos()
		Me.cmptPatientBerlinPosSelect5.HasMoreRows = Me.ptPatientBerlinPosSelect5.Read()
		Me.RcdFound35 = 0
		Me.ScanLoadPtpatientberlinpos()
	End Sub

	''' <summary>
	''' Copies the reader's current record into the current row by ordinal when HasMoreRows is set;
	''' otherwise it leaves the row alone and RcdFound35 at 0.
	''' </summary>
	Private Sub ScanLoadPtpatientberlinpos()
		Gx_mode = StatementType.Select
		If Me.cmptPatientBerlinPosSelect5.HasMoreRows Then
			RcdFound35 = 1
			rowptPatientBerlinPos.Item("PatientBerlinPosID") = Me.dsDefault.Db.GetInt64(Me.ptPatientBerlinPosSelect5, 0)

			rowptPatientBerlinPos.Item("BerlinPos") = Me.dsDefault.Db.GetInt32(Me.ptPatientBerlinPosSelect5, 1)

			rowptPatientBerlinPos.Item("PatientBerlinPosDate") = Me.dsDefault.Db.GetDateTime(Me.ptPatientBerlinPosSelect5, 2)

			rowptPatientBerlinPos.Item("PatientID") = Me.dsDefault.Db.GetInt64(Me.ptPatientBerlinPosSelect5, 3)

		End If
	End Sub

	''' <summary>
	''' Closes the scan reader and its connection; LoadData calls it after the last row.
	''' </summary>
	Private Sub ScanEndPtpatientberlinpos()
		Me.ptPatientBerlinPosSelect5.Close()
		Me.dsDefault.CloseConnection(Me.connptPatientBerlinPosSelect5)
	End Sub

	''' <summary>
	''' Raises Updating with the row and mode before the write's parameters are read from the row,
	''' so values a handler changes are the ones written.
	''' </summary>
	Private Sub AfterConfirmPtpatientberlinpos()
		OnptPatientBerlinPosUpdating(New ptPatientBerlinPosEventArgs(rowptPatientBerlinPos, Gx_mode))
	End Sub

	''' <summary>
	''' Makes a detached row for the next ScanLoad to fill; it joins the table only through
	''' AddRowPtpatientberlinpos.
	''' </summary>
	Private Sub CreateNewRowPtpatientberlinpos()
		rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.NewptPatientBerlinPosRow
	End Sub

	''' <summary>
	''' BeginLoadData suspends notifications and constraints while rows stream in; EndLoadData
	''' checks them again and may throw on a violation, then EnforceConstraints is restored to its
	''' saved value.
	''' </summary>
	Private Sub LoadChildPtpatientberlinpos(ByVal startRow As Integer, ByVal maxRows As Integer)
		Me.CreateNewRowPtpatientberlinpos()

		' Disable constraints during load
		Dim constraintsEnabled As Boolean = Me.ptPatientBerlinPosSet.EnforceConstraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.BeginLoadData()

		' Fill data adapter
		Me.ScanStartPtpatientberlinpos(startRow, maxRows)

		' Enable constraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.EndLoadData()
		Me.ptPatientBerlinPosSet.EnforceConstraints = constraintsEnabled

	End Sub

	''' <summary>
	''' Appends rows until the reader runs out or maxRows rows have been added. Each pass adds the
	''' filled row, makes a fresh one and reads the next record; e.g. 3 records with maxRows 2 add
	''' two rows and stop.
	''' </summary>
	Private Sub LoadDataPtpatientberlinpos(ByVal maxRows As Int32)
		Dim nCount20 As Int32

		nCount20 = 0
		If Not (Me.RcdFound35 = 0) Then
			Me.ScanLoadPtpatientberlinpos()
			Do While (Not (Me.RcdFound35 = 0) AndAlso Not nCount20 = maxRows)
				nCount20 = nCount20 + 1
				Me.LoadRowPtpatientberlinpos()
				Me.CreateNewRowPtpatientberlinpos()
				Me.ScanNextPtpatientberlinpos()
			Loop
		End If
		' RcdFound35 ends at 1 when any row was added, which FillByPatientBerlinPosID relies on.
		If nCount20 > 0 Then
			Me.RcdFound35 = 1
		End If
		Me.ScanEndPtpatientberlinpos()
		' Leaves the current row on the table's last row, which may be from an earlier load if
		' nothing was read.
		If Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count > 0 Then
			rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Item(Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Same load wrapper as LoadChildPtpatientberlinpos but keyed on the current row's ID; it does
	''' not create that row, so the caller must set rowptPatientBerlinPos first.
	''' </summary>
	Private Sub LoadByPatientBerlinPosID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Disable constraints during load
		Dim constraintsEnabled As Boolean = Me.ptPatientBerlinPosSet.EnforceConstraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.BeginLoadData()

		' Fill data adapter
		Me.ScanByPatientBerlinPosID(startRow, maxRows)

		' Enable constraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.EndLoadData()
		Me.ptPatientBerlinPosSet.EnforceConstraints = constraintsEnabled
		If Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count > 0 Then
			rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Item(Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Same wrapper keyed on the current row's PatientID, which the caller must set before calling.
	''' </summary>
	Private Sub LoadByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)

		' Disable constraints during load
		Dim constraintsEnabled As Boolean = Me.ptPatientBerlinPosSet.EnforceConstraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.BeginLoadData()

		' Fill data adapter
		Me.ScanByPatientID(startRow, maxRows)

		' Enable constraints
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.EndLoadData()
		Me.ptPatientBerlinPosSet.EnforceConstraints = constraintsEnabled
		If Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count > 0 Then
			rowptPatientBerlinPos = Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Item(Me.ptPatientBerlinPosSet.ptPatientBerlinPos.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Adds the current detached row to the table; a row can be added only once, which is why
	''' LoadData creates a new row after each add.
	''' </summary>
	Private Sub AddRowPtpatientberlinpos()
		Me.ptPatientBerlinPosSet.ptPatientBerlinPos.AddptPatientBerlinPosRow(rowptPatientBerlinPos)
	End Sub

#End Region

#End Region

#Region " Event Handlers "

	Public Event ptPatientBerlinPosUpdated As ptPatientBerlinPosUpdateEventHandler

	''' <summary>
	''' Raised after each insert, update or delete statement, inside the transaction, with the row
	''' and statement type.
	''' </summary>
	Private Sub OnptPatientBerlinPosUpdated(ByVal e As ptPatientBerlinPosEventArgs)
		If Not (Me.ptPatientBerlinPosUpdatedEvent Is Nothing) Then
			RaiseEvent ptPatientBerlinPosUpdated(Me, e)
		End If
	End Sub

	Public Event ptPatientBerlinPosUpdating As ptPatientBerlinPosUpdateEventHandler

	Private Sub OnptPatientBerlinPosUpdating(ByVal e As ptPatientBerlinPosEventArgs)
		If Not (Me.ptPatientBerlinPosUpdatingEvent Is Nothing) Then
			RaiseEvent ptPatientBerlinPosUpdating(Me, e)
		End If
	End Sub

	Public Delegate Sub ptPatientBerlinPosUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientBerlinPosEventArgs)

	''' <summary>
	''' Carries the affected row and statement type to Updating and Updated handlers; Row can be
	''' replaced, but the adapter does not read the args after raising.
	''' </summary>
	Public Class ptPatientBerlinPosEventArgs
		Inherits EventArgs

		Public Sub New(ByVal row As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow, ByVal statementType As StatementType)
			MyBase.New()
			Me.m_dataRow = row
			Me.m_statementType = statementType
		End Sub

		Public ReadOnly Property StatementType() As StatementType
			Get
				Return Me.m_statementType
			End Get
		End Property

		Public Property Row() As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow
			Get
				Return Me.m_dataRow
			End Get
			Set(ByVal Value As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow)
				Me.m_dataRow = Value
			End Set
		End Property

		Private m_dataRow As ptPatientBerlinPosDataSet.ptPatientBerlinPosRow
		Private m_statementType As StatementType
	End Class

#End Region

#Region " Cleanup Methods "

	''' <summary>
	''' Disposes the DataStore made by InitializeMembers; no query can run again until the next
	''' InitializeMembers.
	''' </summary>
	Protected Sub Cleanup()
		Me.dsDefault.Dispose()
	End Sub

#End Region

#Region " Private Instance Methods "

	''' <summary>
	''' Called from InitializeMembers before the DataStore is created.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

		RcdFound35 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		' Fresh Objects as placeholders; ReadRowPtpatientberlinpos overwrites them before any
		' comparison.
		Me.m__BerlinPosOriginal = New Object
		Me.m__PatientBerlinPosDateOriginal = New Object
		Me.m__PatientIDOriginal = New Object
		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""

		m_TopRowCount = 0

		' The thread slot is expected to hold an IDbTransaction; CType throws if it holds another
		' type and yields Nothing when the slot is empty.
		If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
			Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

#End Region

End Class
