' Reads and writes rows of the ptPatientTherapyInfo SQL Server table through a typed
' ptPatientTherapyInfoDataSet, and serves as the IDataAdapter for that set. Every public fill,
' count and update call first runs InitializeMembers, which resets per-call state and builds a
' fresh DataStore, and ends in Cleanup, which disposes that store. No connection is kept between
' calls. Reads put a filter key into the shared working row, build a SELECT with optional TOP /
' NOT IN paging, and copy each reader record into a detached row that is then added to the table.
' Update visits the changed rows inside one transaction. For each row it snapshots the original
' values, re-reads the stored row under UPDLOCK to detect concurrent edits, runs INSERT, UPDATE or
' DELETE, and raises the Updating and Updated events around the write. The steps pass state
' through instance fields rather than parameters, so the order of calls within one operation
' matters.
Imports System.Globalization
Imports System.Data.Common

Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Represents a class for doing CRUD operations and basic SELECTs on the [ptPatientTherapyInfo] table
''' </summary>
Public Class ptPatientTherapyInfoDataAdapter

	Implements IDataAdapter, IptPatientTherapyInfoDataAdapter

	' DataSet instance for retrieving and dernier update
	Private ptPatientTherapyInfoSet As ptPatientTherapyInfoDataSet

	''' <summary>
	''' Transaction handed to GetReadWriteConnection in Update. When it is Nothing or has no
	''' Connection, Initialize replaces it with whatever IDbTransaction is stored in the thread's
	''' named data slot DeklaritTransaction.TransactionSlotName.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction

	''' <summary>
	''' Working row shared by the load and save steps. Fill methods put the filter key in it before
	''' scanning, and the scan copies each reader record into it. During Update it points at the row
	''' being saved, or at a clone of a deleted row's original values.
	''' </summary>
	Private rowptPatientTherapyInfo As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow

	' DbParameter array for retrieving row
	Private fillDataParameters As DbParameter() = Nothing

	''' <summary>
	''' A string for the dynamically created SELECT command.
	''' </summary>
	Private ReadOnly m_SelectString38 As String = "TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID]"

	''' <summary>
	''' 1 when a scan has a current record and 0 when it has none. The copy loop in
	''' LoadDataPtpatienttherapyinfo runs only while it is non-zero, and FillByPatientTherapyInfoID
	''' reports False when the lookup leaves it at 0.
	''' </summary>
	Private RcdFound38 As Short
	Private IsModified As Short
	''' <summary>
	''' Result of the last COUNT(*) query; each count helper overwrites it and also returns it.
	''' </summary>
	Private recordCount As Integer
	''' <summary>
	''' Rows a paged scan can still return after skipping startRow; the scans only test it for zero,
	''' to skip the query entirely.
	''' </summary>
	Private m_TopRowCount As Integer
	''' <summary>
	''' SQL text assembled by the current scan before it is handed to GetCommand.
	''' </summary>
	Private scmdbuf As String
	Private m_WhereString As String
	''' <summary>
	''' Joiner placed between m_WhereString and the NOT IN condition in paged queries: " AND " when
	''' a filter exists, " WHERE " when it does not.
	''' </summary>
	Private sWhereSep As String
	''' <summary>
	''' True while the row being saved was in Deleted state. Update reads it right after
	''' ReadRowPtpatienttherapyinfo to choose Delete over UpdatePtpatienttherapyinfo.
	''' </summary>
	Private _Gxremove As Boolean
	''' <summary>
	''' Carries the outcome of the column comparison in
	''' CheckOptimisticConcurrencyPtpatienttherapyinfo across its chained If blocks; once True,
	''' every later block short-circuits to True.
	''' </summary>
	Private _Condition As Boolean
	''' <summary>
	''' Created anew by every InitializeMembers call and disposed by Cleanup. Every connection,
	''' parameter and typed reader helper here comes from it, so no query may run before
	''' InitializeMembers or after Cleanup.
	''' </summary>
	Private dsDefault As Deklarit.Data.DataStore
	''' <summary>
	''' Source of the message templates, looked up by key, that are formatted into every exception
	''' this class throws.
	''' </summary>
	Private resourceManager As System.Resources.ResourceManager
	''' <summary>
	''' Reads table display names from the "Tables" resources of the executing assembly; these names
	''' fill the templates from resourceManager.
	''' </summary>
	Private resourceManagerTables As System.Resources.ResourceManager

	'Connections and Commands
	Private connptPatientTherapyInfoSelect1 As ReadOnlyConnection
	''' <summary>
	''' Command and reader for the PatientID count. Sets 1 to 4 each belong to one count helper, so
	''' a paged scan can call a count without overwriting the connection its own set 7 already
	''' holds.
	''' </summary>
	Private cmptPatientTherapyInfoSelect1 As ReadOnlyCommand
	Private ptPatientTherapyInfoSelect1 As IDataReader
	Private connptPatientTherapyInfoSelect2 As ReadOnlyConnection
	Private cmptPatientTherapyInfoSelect2 As ReadOnlyCommand
	Private ptPatientTherapyInfoSelect2 As IDataReader
	Private connptPatientTherapyInfoSelect3 As ReadOnlyConnection
	Private cmptPatientTherapyInfoSelect3 As ReadOnlyCommand
	Private ptPatientTherapyInfoSelect3 As IDataReader
	Private connptPatientTherapyInfoSelect4 As ReadOnlyConnection
	Private cmptPatientTherapyInfoSelect4 As ReadOnlyCommand
	Private ptPatientTherapyInfoSelect4 As IDataReader
	''' <summary>
	''' Read-write connection opened by Update with the current transaction. The UPDLOCK concurrency
	''' read, the INSERT, the UPDATE and the DELETE all run on it, so they share that one
	''' transaction.
	''' </summary>
	Private connDefault As ReadWriteConnection
	''' <summary>
	''' Connection, command and reader of the current table scan. A Scan* method opens them,
	''' ScanNextPtpatienttherapyinfo advances the reader, and ScanEndPtpatienttherapyinfo closes
	''' them.
	''' </summary>
	Private connptPatientTherapyInfoSelect7 As ReadOnlyConnection
	Private cmptPatientTherapyInfoSelect7 As ReadOnlyCommand
	Private ptPatientTherapyInfoSelect7 As IDataReader

	''' <summary>
	''' Statement kind of the current step. ReadRowPtpatienttherapyinfo derives it from the row
	''' state, the concurrency check skips its query when it is Insert, and the Updating event
	''' receives it.
	''' </summary>
	Private Gx_mode As StatementType
	''' <summary>
	''' Holds Gx_mode while the mode is briefly overwritten, so the previous value can be put back
	''' afterwards.
	''' </summary>
	Private sMode38 As StatementType

	''' <summary>
	''' Column values as they were when the row was read, kept as boxed objects so the concurrency
	''' check can compare them with what the database holds now. For Added rows they hold the
	''' current values instead, since such rows have no Original version.
	''' </summary>
	Private m__PatientTherapyInfoDateOriginal As Object
	Private m__PatientTherapyInfoESSOriginal As Object
	Private m__PatientTherapyInfoAHIOriginal As Object
	Private m__PatientTherapyBloodPressureOriginal As Object
	Private m__PatientTherapyInfoPressureOriginal As Object
	Private m__PatientTherapyInfoComplianceOriginal As Object
	Private m__PatientTherapyInfoProblemLeakOriginal As Object
	Private m__PatientTherapyInfoSymptomReportOriginal As Object
	Private m__PatientTherapyCPAPSideEffectsOriginal As Object
	Private m__PatientTherapyTechnicalCommentOriginal As Object
	Private m__PatientTherapyPrescribedPressureOriginal As Object
	Private m__PatientTherapyMaskOriginal As Object
	Private m__PatientTherapyChinstrapOriginal As Object
	Private m__PatientTherapyMachineSerialOriginal As Object
	Private m__PatientTherapyEquipmentDueDateOriginal As Object
	Private m__PatientTherapyPercentNightsOriginal As Object
	Private m__PatientTherapyOutcomeOriginal As Object
	Private m__PatientTherapyReviewingClinicianOriginal As Object
	Private m__PatientIDOriginal As Object
	Private m__HumidifierIDOriginal As Object
	Private m__MachineIDOriginal As Object

	''' <summary>
	''' Initializes the members of this object
	''' </summary>
	Private Sub InitializeMembers()
		' A fresh empty set is assigned here. Every caller that works on its own dataset
		' overwrites this field right after the call, so this set only survives when nothing
		' replaces it.
		ptPatientTherapyInfoSet = New ptPatientTherapyInfoDataSet
		' Initialize runs before the DataStore is built. It resets all scan and comparison state,
		' and may adopt a transaction from the thread slot.
		Initialize()

		' One SQL Server DataStore per public call, using Configuration.ConnectionString and the
		' same thread-slot name as Initialize. Cleanup disposes it at the end of the call.
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	''' <summary>
	''' Gets or sets the <see cref="IDbTransaction" /> used when updating the database
	''' </summary>
	''' <value>A transaction</value>
	Public Property Transaction() As IDbTransaction
		Get
			' Return value
			Return daCurrentTransaction
		End Get
		Set(ByVal value As IDbTransaction)
			' Setting value
			daCurrentTransaction = value
		End Set
	End Property

	''' <summary>
	''' The mapping settings of IDataAdapter are fixed: the getter always answers Passthrough and
	''' the setter discards what it is given.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' Always answers Ignore; assignments are discarded, so callers cannot change how missing
	''' schema is treated.
	''' </summary>
	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' A new, empty DataTableMappingCollection is built on each read, so mappings added to it are
	''' lost and never affect loading.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			Dim temp As New DataTableMappingCollection()
			Return temp
		End Get
	End Property

	''' <summary>
	''' Does not query the database and ignores schemaType; it only returns the tables the dataset
	''' already has, as an array.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim dataTables As DataTable()
		' ReDim to Count - 1 gives exactly Count slots. With no tables the upper bound is -1,
		' which yields an empty array that CopyTo leaves empty.
		ReDim dataTables(dataSet.Tables.Count - 1)
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

	''' <summary>
	''' Loads a row and all its children from a DataRecord
	''' </summary>
	''' <param name="dataSet">The DataSet to load the record into</param>
	''' <param name="dataRecord">The DataRecord to load the record from</param>
	Public Overridable Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal dataRecord As IDataRecord) As Integer
		' The record's PatientTherapyInfoID goes through CLng, and the key lookup runs in
		' Fill(dataSet, Long). A DBNull key makes CLng throw InvalidCastException before any query
		' runs.
		Return Fill(dataSet, CLng(dataRecord("PatientTherapyInfoID")))
	End Function
	''' <summary>
	''' Loads a row and all its children from a DataRecord
	''' </summary>
	''' <param name="dataSet">The DataSet to load the record into</param>
	''' <param name="dataRecord">The DataRecord to load the record from</param>
	Public Overridable Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal dataRecord As DataRow) As Integer
		' Same path as the IDataRecord overload, but the key is read from a DataRow column, so a
		' row from any table with a PatientTherapyInfoID column works.
		Return Fill(dataSet, CLng(dataRecord("PatientTherapyInfoID")))
	End Function
	''' <summary>
	''' Loads a row and all its children from its primary key
	''' </summary>
	''' <param name="dataSet">The DataSet to load the record into</param>
	''' <param name="patientTherapyInfoID">Value of the primary key</param>
	Public Overridable Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientTherapyInfoID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.Fill
		' Rows already in the first table are counted first, so only the newly added ones are
		' returned; Tables(0) is taken to be the ptPatientTherapyInfo table.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' A missing key becomes ptPatientTherapyInfoNotFoundException, whose message is the "inex"
		' template filled with the table's display name; a count is returned only after a row was
		' found.
		If Not (FillByPatientTherapyInfoID(dataSet, patientTherapyInfoID)) Then
			Throw New ptPatientTherapyInfoNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatientTherapyInfo")))
		End If
		' Returns the number of rows loaded.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' This method loads the [ptPatientTherapyInfo] table and all its children
	''' </summary>
	''' <param name="dataSet">The dataSet to load the table into</param>
	Public Overridable Function Fill(ByVal dataSet As ptPatientTherapyInfoDataSet) As Integer Implements IptPatientTherapyInfoDataAdapter.Fill

		' Once GetFillParameters has made its parameter array and a Value is set, this overload no longer loads
		' every row: it loads only the row whose key is in the first parameter's Value and
		' throws if that row is missing.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Worked example: after GetFillParameters()(0).Value = 42, Value.ToString gives "42" and
		' Long.Parse turns it into 42 for the keyed Fill. A value that is not an integer string
		' makes Long.Parse throw FormatException.
		If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
			' The keyed Fill does its own InitializeMembers and Cleanup, so nothing more needs
			' tidying before returning.
			Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
			Return dataSet.Tables(0).Rows.Count - rowsBefore
		End If
		' InitializeMembers sits inside the Try, so Cleanup runs even when building the store or
		' scanning fails.
		Try
			' Initializing fields
			InitializeMembers()

			' The caller's set replaces the one InitializeMembers created.
			' LoadChildPtpatienttherapyinfo creates its working row from this field, so the
			' assignment must come first.
			Me.ptPatientTherapyInfoSet = dataSet

			' startRow 0 and maxRows -1 select the unpaged branch of ScanStartPtpatienttherapyinfo
			' and an unbounded copy loop, so every table row is loaded.
			LoadChildPtpatienttherapyinfo(0, -1)
			' AcceptChanges turns the freshly added rows from Added into Unchanged, so a later
			' Update does not try to insert them again.
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' Fills the row passed with the primary key information
	''' </summary>
	''' <param name="dataSet">The row to fill</param>
	''' <param name="patientTherapyInfoID">Value of the primary key</param>
	Public Overridable Function FillByPatientTherapyInfoID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientTherapyInfoID As Long) As Boolean Implements IptPatientTherapyInfoDataAdapter.FillByPatientTherapyInfoID
		' Initializing fields
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet
		' A detached row is created to carry the key, because ScanByPatientTherapyInfoID reads
		' @PatientTherapyInfoID from the working row. When a match exists, this same row object is
		' filled from the reader and becomes the first row added to the table.
		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()

		' The key must be set before LoadByPatientTherapyInfoID, which adds no working row of its
		' own.
		Me.rowptPatientTherapyInfo.PatientTherapyInfoID = patientTherapyInfoID
		' The scan gets startRow 0 and maxRows -1, so every row matching the key is copied, with
		' no TOP.
		Try
			' Query the database for the row to be fill
			LoadByPatientTherapyInfoID(0, -1)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try
		' RcdFound38 stays 0 only when the scan matched nothing; LoadDataPtpatienttherapyinfo sets
		' it to 1 after adding at least one row.
		If (Me.RcdFound38 = 0) Then
			Return False
		End If
		Return True
	End Function
	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [PatientID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="patientID">Key to filter with</param>
	Public Overridable Function FillByPatientID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.FillByPatientID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' rowsBefore is taken before InitializeMembers, so the count is based on the caller's
		' table as passed in.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		' Seed row for the filter. ScanByPatientID reads @PatientID from it, and it also receives
		' the first matching record from the reader.
		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' Worked example: FillByPatientID(ds, 7) puts 7 here, the scan binds @PatientID = 7, and
		' each matching row is added in PatientTherapyInfoID order.
		Me.rowptPatientTherapyInfo.PatientID = patientID
		Try
			' Query the database for the rows to be filled
			LoadByPatientID(0, -1)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			' The store is disposed even when the scan or AcceptChanges throws; rows added before
			' the failure stay in the caller's table.
			Cleanup()
		End Try

		' Returns the number of rows loaded.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [PatientID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="patientID">Key to filter with</param>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxrows">Maximum rows to retrieve</param>
	Public Overridable Function FillPageByPatientID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientTherapyInfoDataAdapter.FillPageByPatientID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Same sequence as FillByPatientID; only the window passed to the scan differs.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' The key goes into the seed row before LoadByPatientID, which reads it both for the count
		' and for the query parameter.
		Me.rowptPatientTherapyInfo.PatientID = patientID
		' Worked example: startRow 20 and maxRows 10 skip the first 20 matching rows by
		' PatientTherapyInfoID and load up to the next 10. startRow 0 and maxRows 10 become SELECT
		' TOP 10. maxRows 0 loads nothing.
		Try
			' Query the database for the rows to be filled
			LoadByPatientID(startRow, maxRows)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try

		' The count returned is what this page actually added, which may be fewer than maxRows
		' near the end of the data.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [PatientID] value
	''' </summary>
	''' <param name="patientID">Filtering key</param>
	''' <returns>The total records count</returns>
	Public Overridable Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.GetRecordCountByPatientID
		Dim temp As Integer
		Try
			' InitializeMembers is inside the Try, so the DataStore is disposed even when the
			' count query fails.
			InitializeMembers()
			' The count uses the store just built, and Cleanup below disposes it.
			temp = GetInternalRecordCountByPatientID(patientID)
		Finally
			Cleanup()
		End Try
		Return temp
	End Function


	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [PatientID] value
	''' </summary>
	''' <param name="patientID">Filtering key</param>
	''' <returns>The total records count</returns>
	Private Function GetInternalRecordCountByPatientID(ByVal patientID As Long) As Integer
		' Needs the dsDefault from InitializeMembers. It is also called mid-load by
		' ScanByPatientID, and uses its own Select1 fields so the scan's Select7 connection is
		' left untouched.
		Me.connptPatientTherapyInfoSelect1 = dsDefault.GetReadOnlyConnection
		' NOLOCK reads without shared locks, so the count can include rows of transactions that
		' are not yet committed.
		Me.cmptPatientTherapyInfoSelect1 = Me.connptPatientTherapyInfoSelect1.GetCommand("SELECT COUNT(*) FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
		' Parameters are added only when the command has none, so a command returned by GetCommand
		' that already carries its parameter is reused and just rebound.
		If (Me.cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		' The key is bound by position 0, matching the single @PatientID placeholder.
		Me.cmptPatientTherapyInfoSelect1.SetParameter(0, patientID)
		Me.ptPatientTherapyInfoSelect1 = Me.cmptPatientTherapyInfoSelect1.FetchData
		' The value is read from column 0 with no Read call here. A NULL result is treated as 0.
		If (Me.ptPatientTherapyInfoSelect1.IsDBNull(0)) Then
			recordCount = 0
		Else
			' COUNT(*) yields an int in SQL Server, so GetInt32 matches the column type.
			recordCount = Me.ptPatientTherapyInfoSelect1.GetInt32(0)
		End If
		' Reader and connection are released before returning, because a paged scan calling this
		' still has its own connection open.
		Me.ptPatientTherapyInfoSelect1.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect1)
		Return recordCount
	End Function

	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [HumidifierID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="humidifierID">Key to filter with</param>
	Public Overridable Function FillByHumidifierID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal humidifierID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.FillByHumidifierID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' As in FillByPatientID, the rows already present are counted before state is reset.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' Seed row for the HumidifierID filter. ScanByHumidifierID binds @HumidifierID from it and
		' also uses it for the paging count.
		Me.rowptPatientTherapyInfo.HumidifierID = humidifierID
		Try
			' Query the database for the rows to be filled
			LoadByHumidifierID(0, -1)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [HumidifierID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="humidifierID">Key to filter with</param>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxrows">Maximum rows to retrieve</param>
	Public Overridable Function FillPageByHumidifierID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal humidifierID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientTherapyInfoDataAdapter.FillPageByHumidifierID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Same pattern as FillByHumidifierID with a paging window passed through.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' Example: HumidifierID 3 with startRow 5 and maxRows 5 loads the 6th to 10th rows for
		' humidifier 3 by PatientTherapyInfoID.
		Me.rowptPatientTherapyInfo.HumidifierID = humidifierID
		Try
			' Query the database for the rows to be filled
			LoadByHumidifierID(startRow, maxRows)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [HumidifierID] value
	''' </summary>
	''' <param name="humidifierID">Filtering key</param>
	''' <returns>The total records count</returns>
	Public Overridable Function GetRecordCountByHumidifierID(ByVal humidifierID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.GetRecordCountByHumidifierID
		Dim temp As Integer
		Try
			' Store creation happens inside the Try so Cleanup always disposes it.
			InitializeMembers()
			temp = GetInternalRecordCountByHumidifierID(humidifierID)
		Finally
			Cleanup()
		End Try
		Return temp
	End Function


	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [HumidifierID] value
	''' </summary>
	''' <param name="humidifierID">Filtering key</param>
	''' <returns>The total records count</returns>
	Private Function GetInternalRecordCountByHumidifierID(ByVal humidifierID As Long) As Integer
		' Uses the Select2 fields so it can run while a scan's Select7 connection is open.
		Me.connptPatientTherapyInfoSelect2 = dsDefault.GetReadOnlyConnection
		' Counted under NOLOCK like the other counts, so uncommitted rows may be included.
		Me.cmptPatientTherapyInfoSelect2 = Me.connptPatientTherapyInfoSelect2.GetCommand("SELECT COUNT(*) FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [HumidifierID] = @HumidifierID ", False)
		If (Me.cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
		End If
		Me.cmptPatientTherapyInfoSelect2.SetParameter(0, humidifierID)
		Me.ptPatientTherapyInfoSelect2 = Me.cmptPatientTherapyInfoSelect2.FetchData
		' A NULL count is treated as 0; otherwise the int from column 0 is returned.
		If (Me.ptPatientTherapyInfoSelect2.IsDBNull(0)) Then
			recordCount = 0
		Else
			recordCount = Me.ptPatientTherapyInfoSelect2.GetInt32(0)
		End If
		' Reader and pooled connection are given back before returning.
		Me.ptPatientTherapyInfoSelect2.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect2)
		Return recordCount
	End Function

	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [MachineID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="machineID">Key to filter with</param>
	Public Overridable Function FillByMachineID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal machineID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.FillByMachineID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' rowsBefore is captured first, so the return value counts only rows this call adds.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' Seed row carrying MachineID. ScanByMachineID binds @MachineID from it and, for paged
		' calls, counts by it.
		Me.rowptPatientTherapyInfo.MachineID = machineID
		Try
			' Query the database for the rows to be filled
			LoadByMachineID(0, -1)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' Selects rows from the [ptPatientTherapyInfo] table and all their children, it filters the results using the [MachineID] key
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	''' <param name="machineID">Key to filter with</param>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxrows">Maximum rows to retrieve</param>
	Public Overridable Function FillPageByMachineID(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal machineID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientTherapyInfoDataAdapter.FillPageByMachineID
		' Initializing fields
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Same pattern as FillByMachineID with a paging window.
		InitializeMembers()
		' set the dataSet for the DataAdapter
		Me.ptPatientTherapyInfoSet = dataSet

		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
		' The filter must be set before LoadByMachineID, which reads it from the working row.
		Me.rowptPatientTherapyInfo.MachineID = machineID
		Try
			' Query the database for the rows to be filled
			LoadByMachineID(startRow, maxRows)
			' Accept changes
			dataSet.AcceptChanges()

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [MachineID] value
	''' </summary>
	''' <param name="machineID">Filtering key</param>
	''' <returns>The total records count</returns>
	Public Overridable Function GetRecordCountByMachineID(ByVal machineID As Long) As Integer Implements IptPatientTherapyInfoDataAdapter.GetRecordCountByMachineID
		Dim temp As Integer
		Try
			' Store creation is inside the Try so Cleanup always runs.
			InitializeMembers()
			temp = GetInternalRecordCountByMachineID(machineID)
		Finally
			Cleanup()
		End Try
		Return temp
	End Function


	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo] with the same [MachineID] value
	''' </summary>
	''' <param name="machineID">Filtering key</param>
	''' <returns>The total records count</returns>
	Private Function GetInternalRecordCountByMachineID(ByVal machineID As Long) As Integer
		' Uses the Select3 fields so a paged ScanByMachineID can call it while its own connection
		' is open.
		Me.connptPatientTherapyInfoSelect3 = dsDefault.GetReadOnlyConnection
		' NOLOCK count of rows with the given MachineID.
		Me.cmptPatientTherapyInfoSelect3 = Me.connptPatientTherapyInfoSelect3.GetCommand("SELECT COUNT(*) FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [MachineID] = @MachineID ", False)
		If (Me.cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		Me.cmptPatientTherapyInfoSelect3.SetParameter(0, machineID)
		Me.ptPatientTherapyInfoSelect3 = Me.cmptPatientTherapyInfoSelect3.FetchData
		' NULL becomes 0; otherwise the int in column 0.
		If (Me.ptPatientTherapyInfoSelect3.IsDBNull(0)) Then
			recordCount = 0
		Else
			recordCount = Me.ptPatientTherapyInfoSelect3.GetInt32(0)
		End If
		' Both reader and connection are released here.
		Me.ptPatientTherapyInfoSelect3.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect3)
		Return recordCount
	End Function

	''' <summary>
	''' Loads a single table or more tables. If the dataset is typed and strongly-typed to a ptPatientTherapyInfoDataSet, only the corresponding table will be loaded otherwise all tables will be created and loaded.
	''' When loading single tables only parent keys are considered in the where clause.
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the DataTable</param>
	Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IptPatientTherapyInfoDataAdapter.Fill, IDataAdapter.Fill

		' TryCast yields Nothing for any other DataSet type, which sends control to the merge path
		' below.
		ptPatientTherapyInfoSet = TryCast(dataSet, ptPatientTherapyInfoDataSet)

		' Checking the dataset type
		If Not (ptPatientTherapyInfoSet Is Nothing) Then
			' A typed set goes to the typed overload, which honours a value set through
			' GetFillParameters.
			Return Fill(ptPatientTherapyInfoSet)
		End If

		' Loading all tables
		ptPatientTherapyInfoSet = New ptPatientTherapyInfoDataSet
		Fill(ptPatientTherapyInfoSet)
		dataSet.Merge(ptPatientTherapyInfoSet)
		' The temporary set started empty, so its row count is exactly what was loaded,
		' independent of rows already in the caller's set.
		Return ptPatientTherapyInfoSet.Tables(0).Rows.Count

	End Function
	''' <summary>
	''' This method retrieve a subset of the total records in the [ptPatientTherapyInfo] table and all its children. It will return maxRows records starting from the startRow index
	''' </summary>
	''' <param name="dataSet">The DataSet to load with the records</param>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxrows">The maximum records to retrieve</param>
	Public Overridable Overloads Function FillPage(ByVal dataSet As ptPatientTherapyInfoDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientTherapyInfoDataAdapter.FillPage
		' Rows already present are counted first; the return value is the page size actually
		' added.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' InitializeMembers runs before the Try, so a failure while building the store skips
		' Cleanup here.
		InitializeMembers()
		ptPatientTherapyInfoSet = dataSet
		Try
			' No filter is applied. Example: startRow 0 and maxRows 25 runs SELECT TOP 25 ordered
			' by PatientTherapyInfoID, and startRow 50 with maxRows 25 returns the 51st to 75th
			' rows.
			LoadChildPtpatienttherapyinfo(startRow, maxRows)
			' New rows become Unchanged so a later Update leaves them alone.
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo]
	''' </summary>
	''' <returns>The total records count</returns>
	Public Overridable Overloads Function GetRecordCount() As Integer Implements IptPatientTherapyInfoDataAdapter.GetRecordCount
		Dim temp As Integer
		Try
			' Building the store is inside the Try, so the DataStore is disposed in every case.
			InitializeMembers()
			temp = GetInternalRecordCount()
		Finally
			Cleanup()
		End Try
		Return temp
	End Function

	''' <summary>
	''' Return the total number of rows in the [ptPatientTherapyInfo]
	''' </summary>
	''' <returns>The total records count</returns>
	Private Overloads Function GetInternalRecordCount() As Integer
		' Uses the Select4 fields. ScanStartPtpatienttherapyinfo and ScanByPatientTherapyInfoID
		' call it while their own connection is open.
		Me.connptPatientTherapyInfoSelect4 = dsDefault.GetReadOnlyConnection
		' No WHERE and no parameters: the whole table is counted, under NOLOCK.
		Me.cmptPatientTherapyInfoSelect4 = Me.connptPatientTherapyInfoSelect4.GetCommand("SELECT COUNT(*) FROM [ptPatientTherapyInfo] WITH (NOLOCK) ", False)
		Me.ptPatientTherapyInfoSelect4 = Me.cmptPatientTherapyInfoSelect4.FetchData
		' NULL becomes 0, otherwise the int from column 0.
		If (Me.ptPatientTherapyInfoSelect4.IsDBNull(0)) Then
			recordCount = 0
		Else
			recordCount = Me.ptPatientTherapyInfoSelect4.GetInt32(0)
		End If
		Me.ptPatientTherapyInfoSelect4.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect4)
		Return recordCount
	End Function
	''' <summary>
	''' Returns the parameters used to fill the DataSet
	''' </summary>
	''' <returns>Array of parameters used in Fill method</returns>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		' Built once per instance. The same array is returned on every call, so a Value the caller
		' sets persists and switches Fill(ptPatientTherapyInfoDataSet) to a single-row load.
		If (fillDataParameters Is Nothing) Then
			Dim factory As DbProviderFactory

			' GetFactory needs the SqlClient provider to be registered with DbProviderFactories;
			' otherwise it throws ArgumentException.
			factory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim tempParameter As DbParameter

			tempParameter = factory.CreateParameter
			' The name carries no @ prefix and is never bound to SQL; Fill only reads the
			' parameter's Value.
			tempParameter.ParameterName = "PatientTherapyInfoID"
			' The Int64 type matches the Long.Parse that Fill applies to the Value.
			tempParameter.DbType = DbType.Int64
			fillDataParameters = New DbParameter() {tempParameter}
		End If
		Return fillDataParameters
	End Function

	''' <summary>
	''' Saves each data row in this data table, intentionally processing Deleted rows first,
	''' Then Updated Rows and Added rows last since a delete may fail
	''' and then effectively remove the row from DataTable, 
	''' as well as new rows added if a key may be needed by the update.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IptPatientTherapyInfoDataAdapter.Update, IDataAdapter.Update
		' Unlike the load paths, Update calls InitializeMembers outside any Try, so a failure
		' there reaches the caller before a connection is requested.
		Dim rowIt As IEnumerator

		'Initialize Objects
		Call InitializeMembers()


		' A DataSet that is not a ptPatientTherapyInfoDataSet, or Nothing, reaches the
		' ArgumentException below.
		Me.ptPatientTherapyInfoSet = TryCast(dataSet, ptPatientTherapyInfoDataSet)

		' The read-write connection is obtained before the type check, using whatever transaction
		' Initialize settled on from the property or the thread slot.
		Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

		' Only a typed set is written. Any other DataSet, or Nothing, goes to the Else branch.
		If Not (Me.ptPatientTherapyInfoSet Is Nothing) Then
			Try
				' Every statement for every row runs in this one transaction, so any exception
				' rolls all of them back together.
				Me.connDefault.BeginTransaction()

				Try
					' The table's row enumeration also yields rows in Deleted state; that is how
					' deletions reach the Delete branch.
					rowIt = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.GetEnumerator()
					Dim Current As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow

					' Rows are visited once, in the table's enumeration order, and each picks
					' insert, delete or update from its own state.
					While rowIt.MoveNext()
						Current = CType(rowIt.Current, ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow)
						Me.rowptPatientTherapyInfo = Current

						' Only rows that Deklarit.Data.Helpers.IsRowChanged reports as changed are
						' sent to the database.
						If Deklarit.Data.Helpers.IsRowChanged(rowptPatientTherapyInfo) Then
							' Must run before the branch: it sets Gx_mode, _Gxremove and the
							' original-value snapshot, and for a deleted row it swaps in a
							' readable clone.
							Call ReadRowPtpatienttherapyinfo()
							' Added rows are inserted. Their new identity value is written back
							' into the same row by InsertPtpatienttherapyinfo.
							If Me.rowptPatientTherapyInfo.RowState = DataRowState.Added Then
								Me.InsertPtpatienttherapyinfo()

							Else
								' _Gxremove was set from the Deleted state by
								' ReadRowPtpatienttherapyinfo; the remaining changed rows are
								' updated by key.
								If Me._Gxremove Then
									Me.Delete()

								Else
									Me.UpdatePtpatienttherapyinfo()

								End If
							End If
						End If
					End While ' rowIt.MoveNext()

				Finally
					' The enumerator is disposed if it supports IDisposable, even when a row
					' throws.
					If TypeOf rowIt Is IDisposable Then
						CType(rowIt, IDisposable).Dispose()
					End If
				End Try
				' Accept changes before commit
				dataSet.AcceptChanges()

				' AcceptChanges ran just above, before Commit. Added and modified rows become
				' Unchanged with inserted keys kept, and deleted rows are removed from the table.
				Me.connDefault.Commit()

			Catch e As Exception
				' Any failure from any row, handler or the commit itself rolls back the whole
				' batch before the exception is rethrown.
				Me.connDefault.Rollback()
				Throw e
			Finally
				' Cleanup disposes the DataStore whether the batch committed or failed.
				Call Me.Cleanup()
			End Try
		Else
			' Nothing or another DataSet type raises ArgumentException with the "nulldset" message.
			Cleanup()
			' The message comes from the "nulldset" resource key.
			Throw New ArgumentException(resourceManager.GetString("nulldset"))
		End If
		' The result is 0 on every path that returns, whatever number of rows was written.
		Return 0
	End Function
	''' <summary>
	''' Adds the working row to the table. It stays Added until the calling Fill runs AcceptChanges,
	''' and LoadDataPtpatienttherapyinfo then gives the scan a new detached row.
	''' </summary>
	Private Sub LoadRowPtpatienttherapyinfo()

		' mark the row as unchanged, since the row shouldn't be updated to be saved
		Call Me.AddRowPtpatienttherapyinfo()
	End Sub
	''' <summary>
	''' Prepares the working row for saving. It records the statement kind, normalises the two
	''' dates, snapshots the values for the concurrency check, and flags deletion.
	''' </summary>
	Private Sub ReadRowPtpatienttherapyinfo()
		' Reading data for row
		' read Date fields
		Me.Gx_mode = Mode.FromRowState(rowptPatientTherapyInfo.RowState)
		' Fields of a Deleted row cannot be written, so the date normalisation is done only for
		' rows that still have current values.
		If Not (rowptPatientTherapyInfo.RowState = DataRowState.Deleted) Then
			' Both date columns are passed through DateTimeUtil.ResetTimeObject and written back
			' before the values are snapshotted and bound as DbType.Date parameters.
			rowptPatientTherapyInfo("PatientTherapyInfoDate") = DateTimeUtil.ResetTimeObject(rowptPatientTherapyInfo("PatientTherapyInfoDate"))
			rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate") = DateTimeUtil.ResetTimeObject(rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate"))
		End If

		' Reading the Original version of an Added row throws, so new rows snapshot their current
		' values instead; the concurrency check does not use them for an insert.
		If Not (rowptPatientTherapyInfo.RowState = DataRowState.Added) Then
			' Original values are what the concurrency check compares against the database. Those
			' of a modified row reflect the data as it was loaded, not the edits.
			Me.m__PatientTherapyInfoDateOriginal = rowptPatientTherapyInfo("PatientTherapyInfoDate", DataRowVersion.Original)
			Me.m__PatientTherapyInfoESSOriginal = rowptPatientTherapyInfo("PatientTherapyInfoESS", DataRowVersion.Original)
			Me.m__PatientTherapyInfoAHIOriginal = rowptPatientTherapyInfo("PatientTherapyInfoAHI", DataRowVersion.Original)
			Me.m__PatientTherapyBloodPressureOriginal = rowptPatientTherapyInfo("PatientTherapyBloodPressure", DataRowVersion.Original)
			Me.m__PatientTherapyInfoPressureOriginal = rowptPatientTherapyInfo("PatientTherapyInfoPressure", DataRowVersion.Original)
			Me.m__PatientTherapyInfoComplianceOriginal = rowptPatientTherapyInfo("PatientTherapyInfoCompliance", DataRowVersion.Original)
			Me.m__PatientTherapyInfoProblemLeakOriginal = rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak", DataRowVersion.Original)
			Me.m__PatientTherapyInfoSymptomReportOriginal = rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport", DataRowVersion.Original)
			Me.m__PatientTherapyCPAPSideEffectsOriginal = rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects", DataRowVersion.Original)
			Me.m__PatientTherapyTechnicalCommentOriginal = rowptPatientTherapyInfo("PatientTherapyTechnicalComment", DataRowVersion.Original)
			Me.m__PatientTherapyPrescribedPressureOriginal = rowptPatientTherapyInfo("PatientTherapyPrescribedPressure", DataRowVersion.Original)
			Me.m__PatientTherapyMaskOriginal = rowptPatientTherapyInfo("PatientTherapyMask", DataRowVersion.Original)
			Me.m__PatientTherapyChinstrapOriginal = rowptPatientTherapyInfo("PatientTherapyChinstrap", DataRowVersion.Original)
			Me.m__PatientTherapyMachineSerialOriginal = rowptPatientTherapyInfo("PatientTherapyMachineSerial", DataRowVersion.Original)
			Me.m__PatientTherapyEquipmentDueDateOriginal = rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate", DataRowVersion.Original)
			Me.m__PatientTherapyPercentNightsOriginal = rowptPatientTherapyInfo("PatientTherapyPercentNights", DataRowVersion.Original)
			Me.m__PatientTherapyOutcomeOriginal = rowptPatientTherapyInfo("PatientTherapyOutcome", DataRowVersion.Original)
			Me.m__PatientTherapyReviewingClinicianOriginal = rowptPatientTherapyInfo("PatientTherapyReviewingClinician", DataRowVersion.Original)
			Me.m__PatientIDOriginal = rowptPatientTherapyInfo("PatientID", DataRowVersion.Original)
			Me.m__HumidifierIDOriginal = rowptPatientTherapyInfo("HumidifierID", DataRowVersion.Original)
			Me.m__MachineIDOriginal = rowptPatientTherapyInfo("MachineID", DataRowVersion.Original)
		Else
			' For an Added row these are the values about to be inserted.
			Me.m__PatientTherapyInfoDateOriginal = rowptPatientTherapyInfo("PatientTherapyInfoDate")
			Me.m__PatientTherapyInfoESSOriginal = rowptPatientTherapyInfo("PatientTherapyInfoESS")
			Me.m__PatientTherapyInfoAHIOriginal = rowptPatientTherapyInfo("PatientTherapyInfoAHI")
			Me.m__PatientTherapyBloodPressureOriginal = rowptPatientTherapyInfo("PatientTherapyBloodPressure")
			Me.m__PatientTherapyInfoPressureOriginal = rowptPatientTherapyInfo("PatientTherapyInfoPressure")
			Me.m__PatientTherapyInfoComplianceOriginal = rowptPatientTherapyInfo("PatientTherapyInfoCompliance")
			Me.m__PatientTherapyInfoProblemLeakOriginal = rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak")
			Me.m__PatientTherapyInfoSymptomReportOriginal = rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport")
			Me.m__PatientTherapyCPAPSideEffectsOriginal = rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects")
			Me.m__PatientTherapyTechnicalCommentOriginal = rowptPatientTherapyInfo("PatientTherapyTechnicalComment")
			Me.m__PatientTherapyPrescribedPressureOriginal = rowptPatientTherapyInfo("PatientTherapyPrescribedPressure")
			Me.m__PatientTherapyMaskOriginal = rowptPatientTherapyInfo("PatientTherapyMask")
			Me.m__PatientTherapyChinstrapOriginal = rowptPatientTherapyInfo("PatientTherapyChinstrap")
			Me.m__PatientTherapyMachineSerialOriginal = rowptPatientTherapyInfo("PatientTherapyMachineSerial")
			Me.m__PatientTherapyEquipmentDueDateOriginal = rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate")
			Me.m__PatientTherapyPercentNightsOriginal = rowptPatientTherapyInfo("PatientTherapyPercentNights")
			Me.m__PatientTherapyOutcomeOriginal = rowptPatientTherapyInfo("PatientTherapyOutcome")
			Me.m__PatientTherapyReviewingClinicianOriginal = rowptPatientTherapyInfo("PatientTherapyReviewingClinician")
			Me.m__PatientIDOriginal = rowptPatientTherapyInfo("PatientID")
			Me.m__HumidifierIDOriginal = rowptPatientTherapyInfo("HumidifierID")
			Me.m__MachineIDOriginal = rowptPatientTherapyInfo("MachineID")
		End If

		' Set after the snapshot, because the deleted row's Original values must still be read
		' first.
		Me._Gxremove = (rowptPatientTherapyInfo.RowState = DataRowState.Deleted)

		If Me._Gxremove Then
			' A Deleted row's current values cannot be read, so a copy holding its original values
			' becomes the working row. Delete takes the key from it and the events receive it.
			rowptPatientTherapyInfo = DirectCast(DataSetUtil.CloneOriginalDataRow(rowptPatientTherapyInfo), ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow)
		End If

	End Sub

	''' <summary>
	''' Runs only after an INSERT or UPDATE reports a foreign-key error, to name the missing parent.
	''' It probes ptPatient, then ptMachine, then ptHumidifier, and throws the exception of the
	''' first one not found. If all three exist it throws the generic ForeignKeyNotFoundException,
	''' so it never returns normally.
	''' </summary>
	Private Sub CheckIntegrityErrorsPtpatienttherapyinfo()
		' The probes use separate read-only connections under NOLOCK, outside the write
		' transaction.
		Dim connptPatientTherapyInfoSelect5 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
		Dim cmptPatientTherapyInfoSelect5 As ReadOnlyCommand = connptPatientTherapyInfoSelect5.GetCommand("SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
		Dim ptPatientTherapyInfoSelect5 As IDataReader
		If (cmptPatientTherapyInfoSelect5.IDbCommand.Parameters.Count = 0) Then
			cmptPatientTherapyInfoSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		' The value bound is the working row's current PatientID, the one the failed statement
		' tried to write.
		cmptPatientTherapyInfoSelect5.SetParameter(0, rowptPatientTherapyInfo("PatientID"))
		ptPatientTherapyInfoSelect5 = cmptPatientTherapyInfoSelect5.FetchData
		' No row back from ptPatient means the referenced patient does not exist. Reader and
		' connection are released before the typed exception is thrown.
		If Not (cmptPatientTherapyInfoSelect5.HasMoreRows) Then
			ptPatientTherapyInfoSelect5.Close()
			dsDefault.CloseConnection(connptPatientTherapyInfoSelect5)
			Throw New ptPatientForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatient")))
		End If
		' The patient exists, so this probe's reader and connection are released and the machine
		' is checked next.
		ptPatientTherapyInfoSelect5.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect5)
		' Same probe against ptMachine using the row's MachineID.
		Dim connptPatientTherapyInfoSelect6 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
		Dim cmptPatientTherapyInfoSelect6 As ReadOnlyCommand = connptPatientTherapyInfoSelect6.GetCommand("SELECT [MachineID] FROM [ptMachine] WITH (NOLOCK) WHERE [MachineID] = @MachineID ", False)
		Dim ptPatientTherapyInfoSelect6 As IDataReader
		If (cmptPatientTherapyInfoSelect6.IDbCommand.Parameters.Count = 0) Then
			cmptPatientTherapyInfoSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		cmptPatientTherapyInfoSelect6.SetParameter(0, rowptPatientTherapyInfo("MachineID"))
		ptPatientTherapyInfoSelect6 = cmptPatientTherapyInfoSelect6.FetchData
		' A missing machine raises ptMachineForeignKeyNotFoundException with the "inex" template
		' and the ptMachine display name.
		If Not (cmptPatientTherapyInfoSelect6.HasMoreRows) Then
			ptPatientTherapyInfoSelect6.Close()
			dsDefault.CloseConnection(connptPatientTherapyInfoSelect6)
			Throw New ptMachineForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptMachine")))
		End If
		ptPatientTherapyInfoSelect6.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect6)
		' Last probe, against ptHumidifier with the row's HumidifierID.
		Dim connptPatientTherapyInfoSelect10 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
		Dim cmptPatientTherapyInfoSelect10 As ReadOnlyCommand = connptPatientTherapyInfoSelect10.GetCommand("SELECT [HumidifierID] FROM [ptHumidifier] WITH (NOLOCK) WHERE [HumidifierID] = @HumidifierID ", False)
		Dim ptPatientTherapyInfoSelect10 As IDataReader
		If (cmptPatientTherapyInfoSelect10.IDbCommand.Parameters.Count = 0) Then
			cmptPatientTherapyInfoSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
		End If
		cmptPatientTherapyInfoSelect10.SetParameter(0, rowptPatientTherapyInfo("HumidifierID"))
		ptPatientTherapyInfoSelect10 = cmptPatientTherapyInfoSelect10.FetchData
		' A missing humidifier raises ptHumidifierForeignKeyNotFoundException after releasing its
		' reader and connection.
		If Not (cmptPatientTherapyInfoSelect10.HasMoreRows) Then
			ptPatientTherapyInfoSelect10.Close()
			dsDefault.CloseConnection(connptPatientTherapyInfoSelect10)
			Throw New ptHumidifierForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptHumidifier")))
		End If
		' All three parents exist, so control falls through to the generic "refinterror"
		' exception.
		ptPatientTherapyInfoSelect10.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect10)

		' Default foreign key integrity error
		' I should never get to this point
		' This means that some other foreign key integrity error occurred and
		' the DBMS couldn't handle it properly
		Throw New ptPatientTherapyInfoDataAdapter.ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))

	End Sub

	Private Sub GetByPrimaryKey()
		Dim connptPatientTherapyInfoSelect8 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
		Dim cmptPatientTherapyInfoSelect8 As ReadOnlyCommand = connptPatientTherapyInfoSelect8.GetCommand("SELECT [PatientTherapyInfoID], [PatientTherapyInfoDate], [PatientTherapyInfoESS], [PatientTherapyInfoAHI], [PatientTherapyBloodPressure], [PatientTherapyInfoPressure], [PatientTherapyInfoCompliance], [PatientTherapyInfoProblemLeak], [PatientTherapyInfoSymptomReport], [PatientTherapyCPAPSideEffects], [PatientTherapyTechnicalComment], [PatientTherapyPrescribedPressure], [PatientTherapyMask], [PatientTherapyChinstrap], [PatientTherapyMachineSerial], [PatientTherapyEquipmentDueDate], [PatientTherapyPercentNights], [PatientTherapyOutcome], [PatientTherapyReviewingClinician], [PatientID], [HumidifierID], [MachineID] FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [PatientTherapyInfoID] = @PatientTherapyInfoID ", False)
		Dim ptPatientTherapyInfoSelect8 As IDataReader

		If (cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Count = 0) Then
			cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
		End If
		cmptPatientTherapyInfoSelect8.SetParameter(0, rowptPatientTherapyInfo("PatientTherapyInfoID"))
		ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.FetchData
		If (cmptPatientTherapyInfoSelect8.HasMoreRows) Then
			Me.RcdFound38 = 1
			Me.rowptPatientTherapyInfo("PatientTherapyInfoID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect8, 0)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoDate") = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect8, 1)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoESS") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect8, 2)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoAHI") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect8, 3)
			Me.rowptPatientTherapyInfo("PatientTherapyBloodPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 4)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 5)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoCompliance") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect8, 6)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak") = dsDefault.Db.GetBoolean(ptPatientTherapyInfoSelect8, 7)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 8)
			Me.rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 9)
			Me.rowptPatientTherapyInfo("PatientTherapyTechnicalComment") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 10)
			Me.rowptPatientTherapyInfo("PatientTherapyPrescribedPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 11)
			Me.rowptPatientTherapyInfo("PatientTherapyMask") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 12)
			Me.rowptPatientTherapyInfo("PatientTherapyChinstrap") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 13)
			Me.rowptPatientTherapyInfo("PatientTherapyMachineSerial") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 14)
			Me.rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate") = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect8, 15)
			Me.rowptPatientTherapyInfo("PatientTherapyPercentNights") = dsDefault.Db.GetDecimal(ptPatientTherapyInfoSelect8, 16)
			Me.rowptPatientTherapyInfo("PatientTherapyOutcome") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 17)
			Me.rowptPatientTherapyInfo("PatientTherapyReviewingClinician") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect8, 18)
			Me.rowptPatientTherapyInfo("PatientID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect8, 19)
			Me.rowptPatientTherapyInfo("HumidifierID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect8, 20)
			Me.rowptPatientTherapyInfo("MachineID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect8, 21)
			Me.sMode38 = Me.Gx_mode
			Me.Gx_mode = StatementType.Select
			Me.Gx_mode = Me.sMode38
		Else
			Me.RcdFound38 = 0
		End If
		ptPatientTherapyInfoSelect8.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect8)

	End Sub

	''' <summary>
	''' Checks if the row was changed by another user
	''' </summary>
	Private Sub CheckOptimisticConcurrencyPtpatienttherapyinfo()
		' Confirms the stored row still matches the snapshot taken by ReadRowPtpatienttherapyinfo
		' before it is updated or deleted.
		Dim cmptPatientTherapyInfoSelect9 As ReadWriteCommand
		Dim ptPatientTherapyInfoSelect9 As IDataReader
		' Inserts have no stored row to compare, so the check runs only when Gx_mode is not
		' Insert.
		If Not (Me.Gx_mode = StatementType.Insert) Then
			' The read runs on connDefault, inside the write transaction. UPDLOCK keeps the row
			' update-locked until commit or rollback, so no other writer can change it between
			' this check and the write.
			cmptPatientTherapyInfoSelect9 = Me.connDefault.GetCommand("SELECT [PatientTherapyInfoID], [PatientTherapyInfoDate], [PatientTherapyInfoESS], [PatientTherapyInfoAHI], [PatientTherapyBloodPressure], [PatientTherapyInfoPressure], [PatientTherapyInfoCompliance], [PatientTherapyInfoProblemLeak], [PatientTherapyInfoSymptomReport], [PatientTherapyCPAPSideEffects], [PatientTherapyTechnicalComment], [PatientTherapyPrescribedPressure], [PatientTherapyMask], [PatientTherapyChinstrap], [PatientTherapyMachineSerial], [PatientTherapyEquipmentDueDate], [PatientTherapyPercentNights], [PatientTherapyOutcome], [PatientTherapyReviewingClinician], [PatientID], [HumidifierID], [MachineID] FROM [ptPatientTherapyInfo] WITH (UPDLOCK) WHERE [PatientTherapyInfoID] = @PatientTherapyInfoID ", False)

			' Parameter added only when the command has none; the key is bound by position 0.
			If (cmptPatientTherapyInfoSelect9.IDbCommand.Parameters.Count = 0) Then
				cmptPatientTherapyInfoSelect9.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
			End If
			' For a deleted row this key comes from the clone of its original values.
			cmptPatientTherapyInfoSelect9.SetParameter(0, rowptPatientTherapyInfo("PatientTherapyInfoID"))
			ptPatientTherapyInfoSelect9 = cmptPatientTherapyInfoSelect9.FetchData

			' If the row is held by another transaction, ptPatientTherapyInfoDataLockedException
			' is raised with the "lock" template.
			If (cmptPatientTherapyInfoSelect9.Locked) Then
				ptPatientTherapyInfoSelect9.Close()
				Throw New ptPatientTherapyInfoDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptPatientTherapyInfo")))
			End If

			' Reset here because the field survives from the previous row in the same Update.
			Me._Condition = False

			' If the row no longer exists, HasMoreRows is False and the OrElse chain stops before
			' any column is read. _Condition then short-circuits every later block too, so the
			' data-changed exception follows without reading from an empty reader.
			If (Not cmptPatientTherapyInfoSelect9.HasMoreRows _
				 OrElse Not DateTimeUtil.ObjectDateEquals(Me.m__PatientTherapyInfoDateOriginal, dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect9, 1)) _
				 OrElse Not Me.m__PatientTherapyInfoESSOriginal.Equals(dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect9, 2)) _
				 OrElse Not Me.m__PatientTherapyInfoAHIOriginal.Equals(dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect9, 3)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyBloodPressureOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 4)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoPressureOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 5))) Then
				Me._Condition = True
			End If
			' Second group of columns. Example: stored compliance 80 against an original of 75
			' makes Equals False, so _Condition becomes True.
			If (Me._Condition _
				 OrElse Not Me.m__PatientTherapyInfoComplianceOriginal.Equals(dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect9, 6)) _
				 OrElse Not Me.m__PatientTherapyInfoProblemLeakOriginal.Equals(dsDefault.Db.GetBoolean(ptPatientTherapyInfoSelect9, 7)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoSymptomReportOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 8)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyCPAPSideEffectsOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 9)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyTechnicalCommentOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 10))) Then
				Me._Condition = True
			End If
			' Strings go through StringUtil.ObjectStringEquals and dates through
			' DateTimeUtil.ObjectDateEquals, rather than boxed Equals.
			If (Me._Condition _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyPrescribedPressureOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 11)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyMaskOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 12)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyChinstrapOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 13)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyMachineSerialOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 14)) _
				 OrElse Not DateTimeUtil.ObjectDateEquals(Me.m__PatientTherapyEquipmentDueDateOriginal, dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect9, 15))) Then
				Me._Condition = True
			End If
			' PercentNights is compared as Decimal, and PatientID and HumidifierID as Int64.
			If (Me._Condition _
				 OrElse Not Me.m__PatientTherapyPercentNightsOriginal.Equals(dsDefault.Db.GetDecimal(ptPatientTherapyInfoSelect9, 16)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyOutcomeOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 17)) _
				 OrElse Not StringUtil.ObjectStringEquals(Me.m__PatientTherapyReviewingClinicianOriginal, dsDefault.Db.GetString(ptPatientTherapyInfoSelect9, 18)) _
				 OrElse Not Me.m__PatientIDOriginal.Equals(dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect9, 19)) _
				 OrElse Not Me.m__HumidifierIDOriginal.Equals(dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect9, 20))) Then
				Me._Condition = True
			End If
			' The final test adds MachineID. Any mismatch found in any block, or a vanished row,
			' raises ptPatientTherapyInfoDataChangedException with the "waschg" template; the
			' exception leaves Update, which rolls back.
			If (Me._Condition _
				 OrElse Not Me.m__MachineIDOriginal.Equals(dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect9, 21))) Then
				ptPatientTherapyInfoSelect9.Close()
				Throw New ptPatientTherapyInfoDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptPatientTherapyInfo")))
			End If
			' The reader is closed, but the row lock lasts until the transaction ends.
			ptPatientTherapyInfoSelect9.Close()
		End If
	End Sub
	''' <summary>
	''' Inserts a new row in the [ptPatientTherapyInfo]
	''' </summary>
	Private Sub InsertPtpatienttherapyinfo()
		' Check concurrency
		Call CheckOptimisticConcurrencyPtpatienttherapyinfo()

		' Updating handlers run before any SQL. An exception from a handler aborts the whole
		' Update and rolls back.
		Call AfterConfirmPtpatienttherapyinfo()

		' Insert record
		Dim cmptPatientTherapyInfoInsert As ReadWriteCommand = Me.connDefault.GetCommand("INSERT INTO [ptPatientTherapyInfo] ([PatientTherapyInfoDate], [PatientTherapyInfoESS], [PatientTherapyInfoAHI], [PatientTherapyBloodPressure], [PatientTherapyInfoPressure], [PatientTherapyInfoCompliance], [PatientTherapyInfoProblemLeak], [PatientTherapyInfoSymptomReport], [PatientTherapyCPAPSideEffects], [PatientTherapyTechnicalComment], [PatientTherapyPrescribedPressure], [PatientTherapyMask], [PatientTherapyChinstrap], [PatientTherapyMachineSerial], [PatientTherapyEquipmentDueDate], [PatientTherapyPercentNights], [PatientTherapyOutcome], [PatientTherapyReviewingClinician], [PatientID], [HumidifierID], [MachineID]) VALUES (@PatientTherapyInfoDate, @PatientTherapyInfoESS, @PatientTherapyInfoAHI, @PatientTherapyBloodPressure, @PatientTherapyInfoPressure, @PatientTherapyInfoCompliance, @PatientTherapyInfoProblemLeak, @PatientTherapyInfoSymptomReport, @PatientTherapyCPAPSideEffects, @PatientTherapyTechnicalComment, @PatientTherapyPrescribedPressure, @PatientTherapyMask, @PatientTherapyChinstrap, @PatientTherapyMachineSerial, @PatientTherapyEquipmentDueDate, @PatientTherapyPercentNights, @PatientTherapyOutcome, @PatientTherapyReviewingClinician, @PatientID, @HumidifierID, @MachineID); SELECT SCOPE_IDENTITY()", False)
		Dim lastInsertedKeys As IDataReader
		' The Add order must match the SetParameter indices 0 to 20 and the VALUES list, since
		' values are bound by position.
		If cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Count = 0 Then
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoDate", DbType.Date))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoESS", DbType.Int32))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoAHI", DbType.Int32))
			' AnsiString parameters carry the sizes given here, for example 25 for blood pressure
			' and 250 for the clinician.
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyBloodPressure", DbType.AnsiString, 25))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoPressure", DbType.AnsiString, 50))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoCompliance", DbType.Int32))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoProblemLeak", DbType.Boolean))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoSymptomReport", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyCPAPSideEffects", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyTechnicalComment", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyPrescribedPressure", DbType.AnsiString, 50))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyMask", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyChinstrap", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyMachineSerial", DbType.AnsiString, 50))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyEquipmentDueDate", DbType.Date))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyPercentNights", DbType.Currency))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyOutcome", DbType.AnsiString, 500))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyReviewingClinician", DbType.AnsiString, 250))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
			cmptPatientTherapyInfoInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		' These ErrorMask bits go with reading the ForeignKeyError and DupKey flags after
		' FetchData, below.
		cmptPatientTherapyInfoInsert.ErrorMask = cmptPatientTherapyInfoInsert.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyError
		cmptPatientTherapyInfoInsert.ErrorMask = cmptPatientTherapyInfoInsert.ErrorMask Or Deklarit.Data.ErrorMask.DupKeyError
		' The two date columns use SetParameterDateObject, after ReadRowPtpatienttherapyinfo
		' already passed them through ResetTimeObject.
		cmptPatientTherapyInfoInsert.SetParameterDateObject(0, rowptPatientTherapyInfo("PatientTherapyInfoDate"))
		cmptPatientTherapyInfoInsert.SetParameter(1, rowptPatientTherapyInfo("PatientTherapyInfoESS"))
		cmptPatientTherapyInfoInsert.SetParameter(2, rowptPatientTherapyInfo("PatientTherapyInfoAHI"))
		cmptPatientTherapyInfoInsert.SetParameter(3, rowptPatientTherapyInfo("PatientTherapyBloodPressure"))
		cmptPatientTherapyInfoInsert.SetParameter(4, rowptPatientTherapyInfo("PatientTherapyInfoPressure"))
		cmptPatientTherapyInfoInsert.SetParameter(5, rowptPatientTherapyInfo("PatientTherapyInfoCompliance"))
		cmptPatientTherapyInfoInsert.SetParameter(6, rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak"))
		cmptPatientTherapyInfoInsert.SetParameter(7, rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport"))
		cmptPatientTherapyInfoInsert.SetParameter(8, rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects"))
		cmptPatientTherapyInfoInsert.SetParameter(9, rowptPatientTherapyInfo("PatientTherapyTechnicalComment"))
		cmptPatientTherapyInfoInsert.SetParameter(10, rowptPatientTherapyInfo("PatientTherapyPrescribedPressure"))
		cmptPatientTherapyInfoInsert.SetParameter(11, rowptPatientTherapyInfo("PatientTherapyMask"))
		cmptPatientTherapyInfoInsert.SetParameter(12, rowptPatientTherapyInfo("PatientTherapyChinstrap"))
		cmptPatientTherapyInfoInsert.SetParameter(13, rowptPatientTherapyInfo("PatientTherapyMachineSerial"))
		cmptPatientTherapyInfoInsert.SetParameterDateObject(14, rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate"))
		cmptPatientTherapyInfoInsert.SetParameter(15, rowptPatientTherapyInfo("PatientTherapyPercentNights"))
		cmptPatientTherapyInfoInsert.SetParameter(16, rowptPatientTherapyInfo("PatientTherapyOutcome"))
		cmptPatientTherapyInfoInsert.SetParameter(17, rowptPatientTherapyInfo("PatientTherapyReviewingClinician"))
		cmptPatientTherapyInfoInsert.SetParameter(18, rowptPatientTherapyInfo("PatientID"))
		cmptPatientTherapyInfoInsert.SetParameter(19, rowptPatientTherapyInfo("HumidifierID"))
		cmptPatientTherapyInfoInsert.SetParameter(20, rowptPatientTherapyInfo("MachineID"))
		' FetchData runs both statements. The reader's result is the SELECT SCOPE_IDENTITY() value
		' for the row just inserted in this scope.
		lastInsertedKeys = cmptPatientTherapyInfoInsert.FetchData
		If Not (cmptPatientTherapyInfoInsert.ForeignKeyError OrElse cmptPatientTherapyInfoInsert.DupKey) Then
			' SCOPE_IDENTITY() returns a numeric, so it is read as Decimal and converted. For
			' example 1057D becomes 1057L in the row's key, which Updated handlers see and
			' AcceptChanges keeps.
			rowptPatientTherapyInfo.PatientTherapyInfoID = Convert.ToInt64(lastInsertedKeys.GetDecimal(0))
			lastInsertedKeys.Close()
		End If

		' A duplicate key raises Deklarit.DuplicateKeyException with the "noupdate" message.
		If cmptPatientTherapyInfoInsert.DupKey Then
			Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
		End If
		' CheckIntegrityErrorsPtpatienttherapyinfo always throws, so the Updated event below is
		' reached only after a successful insert.
		If cmptPatientTherapyInfoInsert.ForeignKeyError Then
			Me.CheckIntegrityErrorsPtpatienttherapyinfo()
		End If
		' Updated handlers get the row with its new identity key and StatementType.Insert.
		Me.OnptPatientTherapyInfoUpdated(New ptPatientTherapyInfoEventArgs(Me.rowptPatientTherapyInfo, StatementType.Insert))
		Call EndLevelPtpatienttherapyinfo()

	End Sub

	''' <summary>
	''' Updates the [ptPatientTherapyInfo]
	''' </summary>
	Private Sub UpdatePtpatienttherapyinfo()
		' Check concurrency
		Call CheckOptimisticConcurrencyPtpatienttherapyinfo()

		' Updating handlers run after the concurrency check and before the UPDATE.
		Call AfterConfirmPtpatienttherapyinfo()
		' Updating single record
		Dim cmptPatientTherapyInfoUpdate As ReadWriteCommand = Me.connDefault.GetCommand("UPDATE [ptPatientTherapyInfo] SET [PatientTherapyInfoDate]=@PatientTherapyInfoDate, [PatientTherapyInfoESS]=@PatientTherapyInfoESS, [PatientTherapyInfoAHI]=@PatientTherapyInfoAHI, [PatientTherapyBloodPressure]=@PatientTherapyBloodPressure, [PatientTherapyInfoPressure]=@PatientTherapyInfoPressure, [PatientTherapyInfoCompliance]=@PatientTherapyInfoCompliance, [PatientTherapyInfoProblemLeak]=@PatientTherapyInfoProblemLeak, [PatientTherapyInfoSymptomReport]=@PatientTherapyInfoSymptomReport, [PatientTherapyCPAPSideEffects]=@PatientTherapyCPAPSideEffects, [PatientTherapyTechnicalComment]=@PatientTherapyTechnicalComment, [PatientTherapyPrescribedPressure]=@PatientTherapyPrescribedPressure, [PatientTherapyMask]=@PatientTherapyMask, [PatientTherapyChinstrap]=@PatientTherapyChinstrap, [PatientTherapyMachineSerial]=@PatientTherapyMachineSerial, [PatientTherapyEquipmentDueDate]=@PatientTherapyEquipmentDueDate, [PatientTherapyPercentNights]=@PatientTherapyPercentNights, [PatientTherapyOutcome]=@PatientTherapyOutcome, [PatientTherapyReviewingClinician]=@PatientTherapyReviewingClinician, [PatientID]=@PatientID, [HumidifierID]=@HumidifierID, [MachineID]=@MachineID  WHERE [PatientTherapyInfoID] = @PatientTherapyInfoID", False)
		' The first 21 parameters follow the SET list. The key comes last to match index 21 and
		' the WHERE clause, so the order of these Add calls must match the SetParameter indices.
		If cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Count = 0 Then
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoDate", DbType.Date))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoESS", DbType.Int32))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoAHI", DbType.Int32))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyBloodPressure", DbType.AnsiString, 25))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoPressure", DbType.AnsiString, 50))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoCompliance", DbType.Int32))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoProblemLeak", DbType.Boolean))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoSymptomReport", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyCPAPSideEffects", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyTechnicalComment", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyPrescribedPressure", DbType.AnsiString, 50))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyMask", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyChinstrap", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyMachineSerial", DbType.AnsiString, 50))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyEquipmentDueDate", DbType.Date))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyPercentNights", DbType.Currency))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyOutcome", DbType.AnsiString, 500))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyReviewingClinician", DbType.AnsiString, 250))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
			cmptPatientTherapyInfoUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
		End If
		' Only foreign-key errors are routed to a flag here.
		cmptPatientTherapyInfoUpdate.ErrorMask = cmptPatientTherapyInfoUpdate.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyError
		cmptPatientTherapyInfoUpdate.SetParameterDateObject(0, rowptPatientTherapyInfo("PatientTherapyInfoDate"))
		cmptPatientTherapyInfoUpdate.SetParameter(1, rowptPatientTherapyInfo("PatientTherapyInfoESS"))
		cmptPatientTherapyInfoUpdate.SetParameter(2, rowptPatientTherapyInfo("PatientTherapyInfoAHI"))
		cmptPatientTherapyInfoUpdate.SetParameter(3, rowptPatientTherapyInfo("PatientTherapyBloodPressure"))
		cmptPatientTherapyInfoUpdate.SetParameter(4, rowptPatientTherapyInfo("PatientTherapyInfoPressure"))
		cmptPatientTherapyInfoUpdate.SetParameter(5, rowptPatientTherapyInfo("PatientTherapyInfoCompliance"))
		cmptPatientTherapyInfoUpdate.SetParameter(6, rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak"))
		cmptPatientTherapyInfoUpdate.SetParameter(7, rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport"))
		cmptPatientTherapyInfoUpdate.SetParameter(8, rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects"))
		cmptPatientTherapyInfoUpdate.SetParameter(9, rowptPatientTherapyInfo("PatientTherapyTechnicalComment"))
		cmptPatientTherapyInfoUpdate.SetParameter(10, rowptPatientTherapyInfo("PatientTherapyPrescribedPressure"))
		cmptPatientTherapyInfoUpdate.SetParameter(11, rowptPatientTherapyInfo("PatientTherapyMask"))
		cmptPatientTherapyInfoUpdate.SetParameter(12, rowptPatientTherapyInfo("PatientTherapyChinstrap"))
		cmptPatientTherapyInfoUpdate.SetParameter(13, rowptPatientTherapyInfo("PatientTherapyMachineSerial"))
		cmptPatientTherapyInfoUpdate.SetParameterDateObject(14, rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate"))
		cmptPatientTherapyInfoUpdate.SetParameter(15, rowptPatientTherapyInfo("PatientTherapyPercentNights"))
		cmptPatientTherapyInfoUpdate.SetParameter(16, rowptPatientTherapyInfo("PatientTherapyOutcome"))
		cmptPatientTherapyInfoUpdate.SetParameter(17, rowptPatientTherapyInfo("PatientTherapyReviewingClinician"))
		cmptPatientTherapyInfoUpdate.SetParameter(18, rowptPatientTherapyInfo("PatientID"))
		cmptPatientTherapyInfoUpdate.SetParameter(19, rowptPatientTherapyInfo("HumidifierID"))
		cmptPatientTherapyInfoUpdate.SetParameter(20, rowptPatientTherapyInfo("MachineID"))
		' The key binds to the WHERE clause, so only this row is rewritten; every column is sent,
		' changed or not.
		cmptPatientTherapyInfoUpdate.SetParameter(21, rowptPatientTherapyInfo("PatientTherapyInfoID"))
		' ExecuteStmt returns no reader. The earlier UPDLOCK read already confirmed the row exists
		' with unchanged values.
		cmptPatientTherapyInfoUpdate.ExecuteStmt()
		' A foreign-key failure is turned by CheckIntegrityErrorsPtpatienttherapyinfo into an
		' exception naming the missing parent.
		If cmptPatientTherapyInfoUpdate.ForeignKeyError Then
			Me.CheckIntegrityErrorsPtpatienttherapyinfo()
		End If
		' Reached only on success; handlers get the row with StatementType.Update.
		Me.OnptPatientTherapyInfoUpdated(New ptPatientTherapyInfoEventArgs(Me.rowptPatientTherapyInfo, StatementType.Update))
		Call EndLevelPtpatienttherapyinfo()

	End Sub

	''' <summary>
	''' Deletes a [ptPatientTherapyInfo] record and all its children
	''' </summary>
	Private Sub Delete()
		' Set explicitly so the concurrency check runs and the Updating event reports Delete.
		Me.Gx_mode = StatementType.Delete
		Call CheckOptimisticConcurrencyPtpatienttherapyinfo()
		' Updating handlers receive the clone of the original values, before any SQL.
		Call AfterConfirmPtpatienttherapyinfo()

		' Deleting single record
		Dim cmptPatientTherapyInfoDelete As ReadWriteCommand = Me.connDefault.GetCommand("DELETE FROM [ptPatientTherapyInfo]  WHERE [PatientTherapyInfoID] = @PatientTherapyInfoID", False)
		If (cmptPatientTherapyInfoDelete.IDbCommand.Parameters.Count = 0) Then
			cmptPatientTherapyInfoDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
		End If
		cmptPatientTherapyInfoDelete.ErrorMask = cmptPatientTherapyInfoDelete.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyError
		' The key comes from the working row, which here is the clone built by
		' ReadRowPtpatienttherapyinfo.
		cmptPatientTherapyInfoDelete.SetParameter(0, rowptPatientTherapyInfo("PatientTherapyInfoID"))
		cmptPatientTherapyInfoDelete.ExecuteStmt()
		' Updated handlers receive the clone with StatementType.Delete.
		Me.OnptPatientTherapyInfoUpdated(New ptPatientTherapyInfoEventArgs(Me.rowptPatientTherapyInfo, StatementType.Delete))
		' Delete acts on the working clone, not on the table's own row. That row is already
		' Deleted and leaves the table when Update calls AcceptChanges.
		Me.rowptPatientTherapyInfo.Delete()
		' Gx_mode is saved, forced to Delete around EndLevelPtpatienttherapyinfo, and then
		' restored.
		Me.sMode38 = Me.Gx_mode
		Me.Gx_mode = StatementType.Delete
		Call EndLevelPtpatienttherapyinfo()
		Me.Gx_mode = Me.sMode38
	End Sub

	''' <summary>
	''' Finalizes the insert, update or delete operation
	''' </summary>
	Private Sub EndLevelPtpatienttherapyinfo()
		Me.IsModified = 0
	End Sub
	''' <summary>
	''' Creates a sequential read operation for the [ptPatientTherapyInfo] table
	''' </summary>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxRows">The maximum rows to retrieve</param>
	Private Sub ScanByPatientTherapyInfoID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' The connection stays open through the whole scan until ScanEndPtpatienttherapyinfo
		' closes it.
		Me.connptPatientTherapyInfoSelect7 = dsDefault.GetReadOnlyConnection
		' The key filter goes into every part of the paged query, so the skip and the take both
		' see only rows with this key.
		Me.m_WhereString = " WHERE TM1.[PatientTherapyInfoID] = @PatientTherapyInfoID"

		' A negative maxRows, -1 from the non-paged callers, takes the Else branch: no TOP and no
		' skip.
		If (maxRows >= 0) Then
			If (startRow = 0) Then
				' startRow 0 needs no skip, so a plain TOP maxRows ordered by key is enough.
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]"
			Else
				' With a filter present, m_WhereString is not empty, so the joiner becomes " AND
				' ".
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				' The window is sized against a count of the whole table, not only the rows with
				' this key.
				Dim allRecordsCount As Integer = CInt(Me.GetInternalRecordCount)
				' Example: count 12, startRow 10, maxRows 5 gives 12 >= 15 false and 12 >= 10
				' true, so 2. Count 8 with startRow 10 gives 0.
				Me.m_TopRowCount = CInt(IIf(allRecordsCount >= startRow + maxRows, maxRows, IIf(allRecordsCount >= startRow, allRecordsCount - startRow, 0)))
				If Me.m_TopRowCount = 0 Then
					' With nothing past startRow, the query is skipped and no rows are added.
					Return
				End If
				' The innermost TOP startRow collects the keys to skip. The middle TOP maxRows
				' takes the next keys after them, and the outer SELECT fetches full rows for those
				' keys. Example: startRow 20 and maxRows 10 return the 21st to 30th keys in order.
				Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]"

			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID] "
		End If

		Me.cmptPatientTherapyInfoSelect7 = Me.connptPatientTherapyInfoSelect7.GetCommand(Me.scmdbuf, False)
		' The single parameter serves every occurrence of @PatientTherapyInfoID in the composed
		' SQL.
		If (Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
		End If
		' The key is read from the working row that FillByPatientTherapyInfoID seeded.
		Me.cmptPatientTherapyInfoSelect7.SetParameter(0, rowptPatientTherapyInfo("PatientTherapyInfoID"))
		Me.ptPatientTherapyInfoSelect7 = Me.cmptPatientTherapyInfoSelect7.FetchData
		' Reset before ScanLoadPtpatienttherapyinfo, which sets it back to 1 only when the reader
		' has a record.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
		' The copy loop starts from the record already in the working row and stops at maxRows or
		' at the end of the reader.
		Me.LoadDataPtpatienttherapyinfo(maxRows)

	End Sub
	''' <summary>
	''' Creates a sequential read operation for the [ptPatientTherapyInfo] table
	''' </summary>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxRows">The maximum rows to retrieve</param>
	Private Sub ScanByMachineID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Me.connptPatientTherapyInfoSelect7 = dsDefault.GetReadOnlyConnection
		' Filter by MachineID; the composed query orders by PatientTherapyInfoID.
		Me.m_WhereString = " WHERE TM1.[MachineID] = @MachineID"

		If (maxRows >= 0) Then
			If (startRow = 0) Then
				' First page: plain TOP maxRows with the MachineID filter.
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]"
			Else
				' The filter is not empty, so the NOT IN condition is joined with " AND ".
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				' Paging is sized against the count of rows with this MachineID, read from the
				' seeded working row.
				Dim allRecordsCount As Integer = CInt(Me.GetInternalRecordCountByMachineID(rowptPatientTherapyInfo.MachineID))
				' Example: 7 rows for the machine, startRow 5, maxRows 5 gives 7 >= 10 false and 7
				' >= 5 true, so 2 rows remain.
				Me.m_TopRowCount = CInt(IIf(allRecordsCount >= startRow + maxRows, maxRows, IIf(allRecordsCount >= startRow, allRecordsCount - startRow, 0)))
				If Me.m_TopRowCount = 0 Then
					' No rows past startRow: the query is skipped.
					Return
				End If
				' Same TOP / NOT IN window as the key scan, with the MachineID filter repeated
				' inside both subqueries.
				Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]"

			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID] "
		End If

		Me.cmptPatientTherapyInfoSelect7 = Me.connptPatientTherapyInfoSelect7.GetCommand(Me.scmdbuf, False)
		If (Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		' @MachineID is bound from the working row seeded by FillByMachineID or
		' FillPageByMachineID.
		Me.cmptPatientTherapyInfoSelect7.SetParameter(0, rowptPatientTherapyInfo("MachineID"))
		Me.ptPatientTherapyInfoSelect7 = Me.cmptPatientTherapyInfoSelect7.FetchData
		' Cleared so that only a record actually read sets it to 1.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
		' Rows are copied up to maxRows, or all of them when maxRows is -1.
		Me.LoadDataPtpatienttherapyinfo(maxRows)

	End Sub
	''' <summary>
	''' Creates a sequential read operation for the [ptPatientTherapyInfo] table
	''' </summary>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxRows">The maximum rows to retrieve</param>
	Private Sub ScanByHumidifierID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Me.connptPatientTherapyInfoSelect7 = dsDefault.GetReadOnlyConnection
		' Filter by HumidifierID; the result order is still PatientTherapyInfoID.
		Me.m_WhereString = " WHERE TM1.[HumidifierID] = @HumidifierID"

		If (maxRows >= 0) Then
			If (startRow = 0) Then
				' First page: TOP maxRows with the HumidifierID filter.
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]"
			Else
				' A non-empty filter makes the joiner " AND ".
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				' The window is sized against the count of rows with this HumidifierID.
				Dim allRecordsCount As Integer = CInt(Me.GetInternalRecordCountByHumidifierID(rowptPatientTherapyInfo.HumidifierID))
				' Example: 30 rows, startRow 10, maxRows 10 gives 30 >= 20, so a full 10.
				Me.m_TopRowCount = CInt(IIf(allRecordsCount >= startRow + maxRows, maxRows, IIf(allRecordsCount >= startRow, allRecordsCount - startRow, 0)))
				If Me.m_TopRowCount = 0 Then
					' No rows remain past startRow, so no query runs.
					Return
				End If
				' Same TOP / NOT IN window, with the HumidifierID filter repeated in every level.
				Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]"

			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID] "
		End If

		Me.cmptPatientTherapyInfoSelect7 = Me.connptPatientTherapyInfoSelect7.GetCommand(Me.scmdbuf, False)
		If (Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
		End If
		' @HumidifierID is bound from the seeded working row.
		Me.cmptPatientTherapyInfoSelect7.SetParameter(0, rowptPatientTherapyInfo("HumidifierID"))
		Me.ptPatientTherapyInfoSelect7 = Me.cmptPatientTherapyInfoSelect7.FetchData
		' Cleared before the first record is copied; ScanLoadPtpatienttherapyinfo sets it to 1 if
		' one exists.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
		' The copy loop honours maxRows; -1 means no limit.
		Me.LoadDataPtpatienttherapyinfo(maxRows)

	End Sub
	''' <summary>
	''' Creates a sequential read operation for the [ptPatientTherapyInfo] table
	''' </summary>
	''' <param name="startRow">The starting index</param>
	''' <param name="maxRows">The maximum rows to retrieve</param>
	Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Me.connptPatientTherapyInfoSelect7 = dsDefault.GetReadOnlyConnection
		' Filter by PatientID; rows come back in PatientTherapyInfoID order.
		Me.m_WhereString = " WHERE TM1.[PatientID] = @PatientID"

		If (maxRows >= 0) Then
			If (startRow = 0) Then
				' First page: TOP maxRows with the PatientID filter.
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]"
			Else
				' The filter is not empty, so the joiner is " AND ".
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				' Paging is sized against the count of rows for this PatientID, taken from the
				' seeded working row.
				Dim allRecordsCount As Integer = CInt(Me.GetInternalRecordCountByPatientID(rowptPatientTherapyInfo.PatientID))
				' Example: 4 rows for the patient with startRow 4 gives 4 >= 4 true and 4 - 4, so
				' 0, and the scan returns early.
				Me.m_TopRowCount = CInt(IIf(allRecordsCount >= startRow + maxRows, maxRows, IIf(allRecordsCount >= startRow, allRecordsCount - startRow, 0)))
				If Me.m_TopRowCount = 0 Then
					' Nothing to load beyond startRow; the query is skipped.
					Return
				End If
				' Same TOP / NOT IN window, with the PatientID filter inside both subqueries.
				Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]"

			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID] "
		End If

		Me.cmptPatientTherapyInfoSelect7 = Me.connptPatientTherapyInfoSelect7.GetCommand(Me.scmdbuf, False)
		If (Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Count = 0) Then
			Me.cmptPatientTherapyInfoSelect7.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If
		' @PatientID is bound from the working row seeded by FillByPatientID or
		' FillPageByPatientID.
		Me.cmptPatientTherapyInfoSelect7.SetParameter(0, rowptPatientTherapyInfo("PatientID"))
		Me.ptPatientTherapyInfoSelect7 = Me.cmptPatientTherapyInfoSelect7.FetchData
		' Cleared so that only an actual record sets it to 1.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
		' Copies rows up to maxRows, or every row when maxRows is -1.
		Me.LoadDataPtpatienttherapyinfo(maxRows)

	End Sub

	''' <summary>
	''' Creates a sequential read operation for the [ptPatientTherapyInfo] table
	''' </summary>
	''' <param name="startRow">The start row index</param>
	''' <param name="maxRows">Maximum number of rows to retrieve</param>
	Private Sub ScanStartPtpatienttherapyinfo(ByVal startRow As Integer, ByVal maxRows As Integer)
		Me.connptPatientTherapyInfoSelect7 = dsDefault.GetReadOnlyConnection
		' No filter: the whole table is scanned in PatientTherapyInfoID order.
		Me.m_WhereString = ""

		If (maxRows >= 0) Then
			If (startRow = 0) Then
				' With an empty filter this is SELECT TOP maxRows over the whole table.
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]"
			Else
				' The empty filter makes sWhereSep " WHERE ". The paged text below writes its own
				' WHERE before NOT IN and does not use sWhereSep.
				If (String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
					Me.sWhereSep = " WHERE "
				Else
					Me.sWhereSep = " AND "
				End If
				' Whole-table count, to size the window.
				Dim allRecordsCount As Integer = CInt(Me.GetInternalRecordCount)
				Me.m_TopRowCount = CInt(IIf(allRecordsCount >= startRow + maxRows, maxRows, IIf(allRecordsCount >= startRow, allRecordsCount - startRow, 0)))
				' A startRow at or past the table size skips the query.
				If Me.m_TopRowCount = 0 Then
					Return
				End If
				' Skip the first startRow keys and take the next maxRows, then fetch those full
				' rows.
				Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) WHERE TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID] " + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]) ORDER BY TM1.[PatientTherapyInfoID]"

			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString38 + " FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientTherapyInfoID] "
		End If

		' This query has no parameters, so none are added or bound.
		Me.cmptPatientTherapyInfoSelect7 = Me.connptPatientTherapyInfoSelect7.GetCommand(Me.scmdbuf, False)
		Me.ptPatientTherapyInfoSelect7 = Me.cmptPatientTherapyInfoSelect7.FetchData
		' Cleared before the first record is copied.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
		' Copies rows into the table, bounded by maxRows.
		Me.LoadDataPtpatienttherapyinfo(maxRows)
	End Sub

	''' <summary>
	''' Creates a scan next operation for the [ptPatientTherapyInfo] table
	''' </summary>
	Private Sub ScanNextPtpatienttherapyinfo()
		' Read advances the reader, and its result becomes HasMoreRows, which
		' ScanLoadPtpatienttherapyinfo tests.
		Me.cmptPatientTherapyInfoSelect7.HasMoreRows = Me.ptPatientTherapyInfoSelect7.Read
		' Cleared so that reaching the end of the reader stops the copy loop.
		Me.RcdFound38 = 0
		Me.ScanLoadPtpatienttherapyinfo()
	End Sub

	''' <summary>
	''' Creates a read operation into row for the [ptPatientTherapyInfo] table
	''' </summary>
	Private Sub ScanLoadPtpatienttherapyinfo()
		' The mode becomes Select, since the working row is being filled from the database rather
		' than saved.
		Me.Gx_mode = StatementType.Select
		' When no record is current, the working row is left as it was and RcdFound38 stays 0.
		If Me.cmptPatientTherapyInfoSelect7.HasMoreRows Then
			Me.RcdFound38 = 1
			' Ordinals 0 to 21 follow the column order of m_SelectString38. Adding a column means
			' changing that list, this block, the write statements and the concurrency check
			' together.
			Me.rowptPatientTherapyInfo("PatientTherapyInfoID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect7, 0)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoDate") = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect7, 1)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoESS") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect7, 2)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoAHI") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect7, 3)
			Me.rowptPatientTherapyInfo("PatientTherapyBloodPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 4)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 5)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoCompliance") = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect7, 6)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoProblemLeak") = dsDefault.Db.GetBoolean(ptPatientTherapyInfoSelect7, 7)
			Me.rowptPatientTherapyInfo("PatientTherapyInfoSymptomReport") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 8)
			Me.rowptPatientTherapyInfo("PatientTherapyCPAPSideEffects") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 9)
			Me.rowptPatientTherapyInfo("PatientTherapyTechnicalComment") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 10)
			Me.rowptPatientTherapyInfo("PatientTherapyPrescribedPressure") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 11)
			Me.rowptPatientTherapyInfo("PatientTherapyMask") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 12)
			Me.rowptPatientTherapyInfo("PatientTherapyChinstrap") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 13)
			Me.rowptPatientTherapyInfo("PatientTherapyMachineSerial") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 14)
			Me.rowptPatientTherapyInfo("PatientTherapyEquipmentDueDate") = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect7, 15)
			Me.rowptPatientTherapyInfo("PatientTherapyPercentNights") = dsDefault.Db.GetDecimal(ptPatientTherapyInfoSelect7, 16)
			Me.rowptPatientTherapyInfo("PatientTherapyOutcome") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 17)
			Me.rowptPatientTherapyInfo("PatientTherapyReviewingClinician") = dsDefault.Db.GetString(ptPatientTherapyInfoSelect7, 18)
			Me.rowptPatientTherapyInfo("PatientID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect7, 19)
			Me.rowptPatientTherapyInfo("HumidifierID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect7, 20)
			Me.rowptPatientTherapyInfo("MachineID") = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect7, 21)
		End If
	End Sub
	''' <summary>
	''' Closes the [ptPatientTherapyInfo] table scan operation
	''' </summary>
	Private Sub ScanEndPtpatienttherapyinfo()
		' Releases the scan's reader and connection; LoadDataPtpatienttherapyinfo calls it whether
		' or not any row was found.
		Me.ptPatientTherapyInfoSelect7.Close()
		dsDefault.CloseConnection(connptPatientTherapyInfoSelect7)
	End Sub


	''' <summary>
	''' Get the standard error message and fire the [Updating] event
	''' </summary>
	Private Sub AfterConfirmPtpatienttherapyinfo()
		' Raises Updating with the working row and the current Gx_mode. A handler exception
		' propagates into Update, which rolls back.
		Me.OnptPatientTherapyInfoUpdating(New ptPatientTherapyInfoEventArgs(Me.rowptPatientTherapyInfo, Gx_mode))
	End Sub



	''' <summary>
	''' Creates a new child row
	''' </summary>
	Private Sub CreateNewRowPtpatienttherapyinfo()
		' A detached row from the typed table. ScanLoadPtpatienttherapyinfo fills it, and
		' AddRowPtpatienttherapyinfo attaches it.
		Me.rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
	End Sub
	''' <summary>
	''' Loads the ptPatientTherapyInfo table
	''' </summary>
	''' <param name="startRow">An Integer that specifies the starting row</param>
	''' <param name="maxRows">An Integer that specifies the number of rows to retrieve</param>
	Private Sub LoadChildPtpatienttherapyinfo(ByVal startRow As Integer, ByVal maxRows As Integer)
		' ScanStartPtpatienttherapyinfo writes the first record into the working row, so a fresh
		' detached row must exist first.
		Me.CreateNewRowPtpatienttherapyinfo()
		' The set's EnforceConstraints is saved and restored around the load.
		Dim enforceConstraints As Boolean = Me.ptPatientTherapyInfoSet.EnforceConstraints
		' Sql Server Select Statement for table 'ptPatientTherapyInfo'
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.BeginLoadData()
		' Sql Server Select Statement for table 'ptPatientTherapyInfo'
		Me.ScanStartPtpatienttherapyinfo(startRow, maxRows)
		' EndLoadData turns constraints and index maintenance back on for the table; violations
		' among the loaded rows raise ConstraintException here.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.EndLoadData()
		' Restores the saved EnforceConstraints value.
		Me.ptPatientTherapyInfoSet.EnforceConstraints = enforceConstraints
	End Sub

	''' <summary>
	''' This loads rows into the ptPatientTherapyInfo table
	''' </summary>
	''' <param name="maxRows">Maximum rows to retrieve</param>
	''' <remarks>Data will be loaded from the current scan position</remarks>
	Private Sub LoadDataPtpatienttherapyinfo(ByVal maxRows As Integer)
		' Counts rows copied in this call, for the maxRows limit.
		Dim retrievedRows As Integer = 0
		' Only entered when the scan's first fetch produced a record.
		If Me.RcdFound38 <> 0 Then
			' Copies the current reader record into the working row again before the loop starts.
			ScanLoadPtpatienttherapyinfo()
			' Example: maxRows 3 with 5 matching records adds 3 rows and stops when the count
			' equals 3. maxRows -1 never equals the count, so the loop runs until the reader is
			' exhausted. maxRows 0 adds nothing.
			Do While RcdFound38 <> 0 AndAlso retrievedRows <> maxRows
				retrievedRows = retrievedRows + 1
				' Attaches the filled working row to the table.
				Me.LoadRowPtpatienttherapyinfo()
				' A new detached row receives the next record, so the row just added is not
				' overwritten.
				Me.CreateNewRowPtpatienttherapyinfo()
				' Advances the reader, fills the new working row, and updates RcdFound38 for the
				' loop test.
				Me.ScanNextPtpatienttherapyinfo()
			Loop
		End If

		' After the loop RcdFound38 is 0, because the reader ran out or the loop stopped; it is
		' set back to 1 when anything was loaded, so callers can tell a match occurred.
		If retrievedRows > 0 Then
			RcdFound38 = 1
		End If

		' The reader and connection are closed on every path through this method.
		Me.ScanEndPtpatienttherapyinfo()
		If Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count > 0 Then
			' The working row ends on the table's last row, which may be a row that was already
			' there when nothing new was loaded.
			rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo(Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Selects an existing row
	''' </summary>
	''' <param name="startRow">An Integer that specifies the starting row</param>
	''' <param name="maxRows">An Integer that specifies the number of rows to retrieve</param>
	Private Overloads Sub LoadByPatientTherapyInfoID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Unlike LoadChildPtpatienttherapyinfo, no working row is created here; the caller must
		' already have seeded it with the key.
		Dim enforceConstraints As Boolean = Me.ptPatientTherapyInfoSet.EnforceConstraints
		'This is for table: ptPatientTherapyInfo
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.BeginLoadData()
		'This is for table: ptPatientTherapyInfo
		Me.ScanByPatientTherapyInfoID(startRow, maxRows)
		' Constraints are checked again when loading ends; a violation raises ConstraintException.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.EndLoadData()
		Me.ptPatientTherapyInfoSet.EnforceConstraints = enforceConstraints
		' Leaves the working row on the table's last row once loading has ended.
		If Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count > 0 Then
			rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo(Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count - 1)
		End If
	End Sub
	''' <summary>
	''' Selects an existing row
	''' </summary>
	''' <param name="startRow">An Integer that specifies the starting row</param>
	''' <param name="maxRows">An Integer that specifies the number of rows to retrieve</param>
	Private Overloads Sub LoadByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Relies on the caller having put PatientID into the working row, which the scan binds and
		' counts by.
		Dim enforceConstraints As Boolean = Me.ptPatientTherapyInfoSet.EnforceConstraints
		'This is for table: ptPatientTherapyInfo
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.BeginLoadData()
		'This is for table: ptPatientTherapyInfo
		Me.ScanByPatientID(startRow, maxRows)
		' Re-enables constraint checking for the rows just loaded.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.EndLoadData()
		Me.ptPatientTherapyInfoSet.EnforceConstraints = enforceConstraints
		If Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count > 0 Then
			rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo(Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count - 1)
		End If
	End Sub
	''' <summary>
	''' Selects an existing row
	''' </summary>
	''' <param name="startRow">An Integer that specifies the starting row</param>
	''' <param name="maxRows">An Integer that specifies the number of rows to retrieve</param>
	Private Overloads Sub LoadByHumidifierID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Relies on the HumidifierID seeded into the working row by the calling Fill method.
		Dim enforceConstraints As Boolean = Me.ptPatientTherapyInfoSet.EnforceConstraints
		'This is for table: ptPatientTherapyInfo
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.BeginLoadData()
		'This is for table: ptPatientTherapyInfo
		Me.ScanByHumidifierID(startRow, maxRows)
		' Ends bulk loading; constraint violations surface here.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.EndLoadData()
		Me.ptPatientTherapyInfoSet.EnforceConstraints = enforceConstraints
		If Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count > 0 Then
			rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo(Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count - 1)
		End If
	End Sub
	''' <summary>
	''' Selects an existing row
	''' </summary>
	''' <param name="startRow">An Integer that specifies the starting row</param>
	''' <param name="maxRows">An Integer that specifies the number of rows to retrieve</param>
	Private Overloads Sub LoadByMachineID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Relies on the MachineID seeded into the working row by the calling Fill method.
		Dim enforceConstraints As Boolean = Me.ptPatientTherapyInfoSet.EnforceConstraints
		'This is for table: ptPatientTherapyInfo
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.BeginLoadData()
		'This is for table: ptPatientTherapyInfo
		Me.ScanByMachineID(startRow, maxRows)
		' Ends bulk loading and re-checks constraints.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.EndLoadData()
		Me.ptPatientTherapyInfoSet.EnforceConstraints = enforceConstraints
		If Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count > 0 Then
			rowptPatientTherapyInfo = Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo(Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Adds a row into the ptPatientTherapyInfo table
	''' </summary>
	Private Sub AddRowPtpatienttherapyinfo()
		' Attaches the detached working row; it is in Added state until the calling Fill runs
		' AcceptChanges.
		Me.ptPatientTherapyInfoSet.ptPatientTherapyInfo.AddptPatientTherapyInfoRow(Me.rowptPatientTherapyInfo)
	End Sub

	''' <summary>
	''' Raised after each successful insert, update or delete inside Update, before the transaction
	''' commits.
	''' </summary>
	Public Event ptPatientTherapyInfoUpdated As ptPatientTherapyInfoUpdateEventHandler
	''' <summary>
	''' Sends the event with this adapter as sender.
	''' </summary>
	Private Overloads Sub OnptPatientTherapyInfoUpdated(ByVal e As ptPatientTherapyInfoEventArgs)
		RaiseEvent ptPatientTherapyInfoUpdated(Me, e)
	End Sub
	''' <summary>
	''' Raised before each insert, update or delete; an exception from a handler aborts the whole
	''' Update.
	''' </summary>
	Public Event ptPatientTherapyInfoUpdating As ptPatientTherapyInfoUpdateEventHandler
	''' <summary>
	''' Sends the event with this adapter as sender.
	''' </summary>
	Private Overloads Sub OnptPatientTherapyInfoUpdating(ByVal e As ptPatientTherapyInfoEventArgs)
		RaiseEvent ptPatientTherapyInfoUpdating(Me, e)
	End Sub

	''' <summary>
	''' Disposes the DataStore built by InitializeMembers; the next operation must go through
	''' InitializeMembers again before any query.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	Private Sub Initialize()

		' Shared message source; the templates are looked up by key when exceptions are built.
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		' A new ResourceManager over the assembly's "Tables" resources is created on every call.
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

		' Reset so a lookup that finds nothing reports not-found rather than a stale earlier
		' result.
		Me.RcdFound38 = 0

		Me.scmdbuf = ""
		Me.recordCount = 0
		Me._Gxremove = False

		' Each original starts as a distinct new Object that equals no database value, until
		' ReadRowPtpatienttherapyinfo overwrites it.
		Me.m__PatientTherapyInfoDateOriginal = New Object
		Me.m__PatientTherapyInfoESSOriginal = New Object
		Me.m__PatientTherapyInfoAHIOriginal = New Object
		Me.m__PatientTherapyBloodPressureOriginal = New Object
		Me.m__PatientTherapyInfoPressureOriginal = New Object
		Me.m__PatientTherapyInfoComplianceOriginal = New Object
		Me.m__PatientTherapyInfoProblemLeakOriginal = New Object
		Me.m__PatientTherapyInfoSymptomReportOriginal = New Object
		Me.m__PatientTherapyCPAPSideEffectsOriginal = New Object
		Me.m__PatientTherapyTechnicalCommentOriginal = New Object
		Me.m__PatientTherapyPrescribedPressureOriginal = New Object
		Me.m__PatientTherapyMaskOriginal = New Object
		Me.m__PatientTherapyChinstrapOriginal = New Object
		Me.m__PatientTherapyMachineSerialOriginal = New Object
		Me.m__PatientTherapyEquipmentDueDateOriginal = New Object
		Me.m__PatientTherapyPercentNightsOriginal = New Object
		Me.m__PatientTherapyOutcomeOriginal = New Object
		Me.m__PatientTherapyReviewingClinicianOriginal = New Object
		Me.m__PatientIDOriginal = New Object
		Me.m__HumidifierIDOriginal = New Object
		Me.m__MachineIDOriginal = New Object
		Me._Condition = False
		Me.IsModified = 0

		Me.m_WhereString = ""
		Me.sWhereSep = ""
		Me.m_TopRowCount = 0

		' Only an empty transaction, or one whose Connection is gone, is replaced; a live
		' transaction set through the property is kept.
		If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
			' The named data slot is per thread, so only a transaction stored by the calling
			' thread is picked up.
			Me.Transaction = DirectCast(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

	''' <summary>
	''' Event data for the Updating and Updated events: the row involved and the kind of statement.
	''' </summary>
	Public Class ptPatientTherapyInfoEventArgs : Inherits System.EventArgs
		Private m_statementType As StatementType
		Private m_dataRow As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow

		''' <summary>
		''' For a delete, the row passed in is the clone of the original values, not the table's
		''' row.
		''' </summary>
		Public Sub New(ByVal row As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow, ByVal statementType As StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub

		''' <summary>
		''' Insert, Update or Delete for a write; Updating passes the current Gx_mode.
		''' </summary>
		Public ReadOnly Property StatementType() As StatementType
			Get
				Return m_statementType
			End Get
		End Property

		''' <summary>
		''' The adapter does not read Row back after raising an event, so replacing it in a handler
		''' does not change what is written.
		''' </summary>
		Public Property Row() As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow
			Get
				Return m_dataRow
			End Get
			Set(ByVal Value As ptPatientTherapyInfoDataSet.ptPatientTherapyInfoRow)
				m_dataRow = Value
			End Set
		End Property
	End Class 'ptPatientTherapyInfoEventArgs

	''' <summary>
	''' Thrown by Fill(dataSet, Long) when no row has the requested PatientTherapyInfoID.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptPatientTherapyInfoNotFoundException : Inherits Deklarit.DataNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		''' <summary>
		''' Serialization constructor; the Serializable attribute lets the exception cross remoting
		''' or serialization boundaries.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptPatientTherapyInfoNotFoundException

	''' <summary>
	''' Thrown when a foreign-key failure is traced to a PatientID missing from ptPatient.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptPatientForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptPatientForeignKeyNotFoundException

	''' <summary>
	''' Thrown when a foreign-key failure is traced to a MachineID missing from ptMachine.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptMachineForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptMachineForeignKeyNotFoundException

	''' <summary>
	''' Thrown when a foreign-key failure is traced to a HumidifierID missing from ptHumidifier.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptHumidifierForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptHumidifierForeignKeyNotFoundException

	''' <summary>
	''' Thrown when a foreign-key failure occurs although all three referenced parents exist.
	''' </summary>
	<System.SerializableAttribute()> Public Class ForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ForeignKeyNotFoundException

	''' <summary>
	''' Thrown when the UPDLOCK read finds the row held by another transaction.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptPatientTherapyInfoDataLockedException : Inherits Deklarit.DataLockedException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptPatientTherapyInfoDataLockedException

	''' <summary>
	''' Thrown when the stored row is gone or differs from the snapshot taken when the row was read.
	''' </summary>
	<System.SerializableAttribute()> Public Class ptPatientTherapyInfoDataChangedException : Inherits Deklarit.DataChangedException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class 'ptPatientTherapyInfoDataChangedException

	''' <summary>
	''' Signature shared by the Updating and Updated events: this adapter as sender, plus the row
	''' and statement kind.
	''' </summary>
	Public Delegate Sub ptPatientTherapyInfoUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientTherapyInfoEventArgs)

End Class
