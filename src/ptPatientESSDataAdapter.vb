' Loads rows of the ptPatientESS table from SQL Server into a typed dataset and writes changed
' rows back. Each public Fill, FillPage or count method resets the shared state through
' InitializeMembers and points ptPatientESSSet at the caller's dataset. It then runs one of three
' scans, which builds the SQL, opens a reader and hands it to LoadDataPtpatientess to copy rows
' into the table, and a Finally block calls Cleanup. Update walks each changed row inside one
' transaction, captures its original values, then runs the insert, delete or update routine, each
' of which checks concurrency and raises the Updating and Updated events. The working row,
' RcdFound36, Gx_mode and the original-value fields carry state between these steps, so one
' instance must not run two calls at once.
Imports System
Imports System.Runtime.Serialization
Imports Deklarit.Data
Imports Deklarit.DataNotFoundException
Imports Deklarit.ForeignKeyNotFoundException
Imports Deklarit.DataLockedException
Imports Deklarit.DataChangedException
Imports Deklarit.RecordDuplicatedException

'------------------------------------------------------------------------
' DataAdapter for Table ptPatientESS 
'------------------------------------------------------------------------
Public Class ptPatientESSDataAdapter
	Implements IDataAdapter
    Implements IptPatientESSDataAdapter

#Region "Declarations" 'Regions can be nested.

	''' <summary>
	''' Dataset being filled or written; every public entry point first gets a fresh one from
	''' InitializeMembers and then replaces it with the caller's dataset.
	''' </summary>
	Private ptPatientESSSet As ptPatientESSDataSet
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Working row: while loading, a detached new row that each scan step fills before it is added;
	''' during Update, the row being written, or a copy of its original values when it is deleted.
	''' </summary>
	Private rowptPatientESS As ptPatientESSDataSet.ptPatientESSRow
	''' <summary>
	''' Created on first call to GetFillParameters; when the caller sets element 0's Value,
	''' Fill(dataSet) loads only that PatientESSID.
	''' </summary>
	Private fillDataParameters() As System.Data.Common.DbParameter

    ''' <summary>
    ''' Holds Gx_mode while it is changed temporarily, so it can be restored afterwards.
    ''' </summary>
    Private sMode36 As StatementType
    ''' <summary>
    ''' Column list shared by every scan query; ScanLoadPtpatientess reads the columns by ordinal 0
    ''' to 3, so this order must stay in step with it.
    ''' </summary>
    Private ReadOnly m_SelectString36 As String = "TM1.[PatientESSID], TM1.[ESS], TM1.[PatientESSDate], TM1.[PatientID]"
    ''' <summary>
    ''' Values captured by ReadRowPtpatientess before a write and compared with the database row by
    ''' CheckOptimisticConcurrencyPtpatientess.
    ''' </summary>
    Private m__ESSOriginal As Object
    Private m__PatientESSDateOriginal As Object
    Private m__PatientIDOriginal As Object

    ''' <summary>
    ''' Set to 1 when the last lookup or scan step read a row and 0 otherwise; the load loop stops
    ''' on 0 and FillByPatientESSID turns 0 into False.
    ''' </summary>
    Private RcdFound36 As Short ' 1 - May Exists, 0 - Never Exists
    Private IsModified As Short
    Private scmdbuf As String
    ''' <summary>
    ''' Result of the last COUNT(*) query.
    ''' </summary>
    Private recordCount As Integer

    ''' <summary>
    ''' Filter clause of the current scan, empty for the unfiltered scan; it decides whether paging
    ''' joins its NOT IN test with WHERE or AND.
    ''' </summary>
    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' Number of rows left for the requested page; zero ends a paged scan before any query is sent.
    ''' </summary>
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' True while Update handles a row whose RowState is Deleted.
    ''' </summary>
    Private _Gxremove As Boolean

    ''' <summary>
    ''' Read-write connection opened by Update with the current transaction; the concurrency check
    ''' runs on it too, so its row lock belongs to that transaction.
    ''' </summary>
    Private connDefault As ReadWriteConnection

    ''' <summary>
    ''' Data store rebuilt by every InitializeMembers and disposed by Cleanup, so each public call
    ''' works on its own store.
    ''' </summary>
    Private dsDefault As DataStore
    ''' <summary>
    ''' Slots for three queries: Select1 counts one patient's rows, Select2 counts the whole table,
    ''' and Select5 is the reader shared by all scans.
    ''' </summary>
    Private connptPatientESSSelect1 As ReadOnlyConnection
    Private cmptPatientESSSelect1 As ReadOnlyCommand
    Private ptPatientESSSelect1 As IDataReader
    Private connptPatientESSSelect2 As ReadOnlyConnection
    Private cmptPatientESSSelect2 As ReadOnlyCommand
    Private ptPatientESSSelect2 As IDataReader
    Private connptPatientESSSelect5 As ReadOnlyConnection
    Private cmptPatientESSSelect5 As ReadOnlyCommand
    Private ptPatientESSSelect5 As IDataReader

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ''' <summary>
    ''' Statement kind of the row being processed; it is passed in the Updating event and makes the
    ''' concurrency check skip inserts.
    ''' </summary>
    Private Gx_mode As StatementType

    ''' <summary>
    ''' Resets all per-call state and builds a new SqlClient data store from the configured
    ''' connection string; every public entry point calls this first.
    ''' </summary>
    Private Sub InitializeMembers()
        ptPatientESSSet = New ptPatientESSDataSet()

        ' Runs before the data store is built, so field resets and the transaction taken from the
        ' thread slot are in place first.
        Initialize()

        'Get default datastore
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)


    End Sub

    ''' <summary>
    ''' Passed to GetReadWriteConnection by Update; when it is unset or has no connection,
    ''' Initialize fills it from the thread's named data slot.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports Passthrough; the setter discards what it is given.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; the setter discards what it is given.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on each read, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Return New System.Data.Common.DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Does not query the database and ignores schemaType: it copies the dataset's existing tables
    ''' into an array, and a dataset with no tables gives an upper bound of -1, which makes an empty
    ''' array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim oData As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(oData, 0)
        Return oData
    End Function
    ''' <summary>
    ''' Reads the PatientESSID column of the record, converts it to Long and delegates to the key
    ''' overload.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As ptPatientESSDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CLng(dataRecord("PatientESSID")))
    End Function
    ''' <summary>
    ''' Same as the record overload, but reads the key from a DataRow.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As ptPatientESSDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CLng(dataRecord("PatientESSID")))
    End Function
    ''' <summary>
    ''' Loads the one row with this key and throws ptPatientESSNotFoundException when none exists;
    ''' the result is the change in row count, for example 3 rows before and 4 after gives 1.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As ptPatientESSDataSet, ByVal patientESSID As Long) As Integer Implements IptPatientESSDataAdapter.Fill

        ' Counted first so the result covers only rows added by this call, not rows the caller
        ' already had.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (Not FillByPatientESSID(dataSet, patientESSID)) Then
            'There is no data for the specified parameters
            Throw New ptPatientESSNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatientESS")))
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	''' <summary>
	''' Loads one row by the key in the fill parameter when a value was set, otherwise every row of
	''' the table.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As ptPatientESSDataSet) As Integer Implements IptPatientESSDataAdapter.Fill

        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Nothing is tested before indexing, so a caller who never called GetFillParameters falls
        ' through to the full load.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            ' The value goes through its text form, so it must be text that parses as a whole
            ' number, such as 42.
            Dim objPatientESSID As Long = Long.Parse(fillDataParameters(0).Value.ToString())

            ' The inner result is not used; the count is taken once at the end of this method.
            Fill(dataSet, objPatientESSID)
        Else
            Try
                'Initialize
                InitializeMembers()

                'Set the  DataSet
                ptPatientESSSet = dataSet

                ' Start row 0 with maxRows -1 selects the unpaged query, so every row is loaded.
                LoadChildPtpatientess(0, -1)

                ' Marks the loaded rows Unchanged, so a later Update does not treat them as new
                ' rows.
                dataSet.AcceptChanges()
            Finally
                'verifies that are no more references to the datastore and connections, close them if any reference is remaining
                Cleanup()
            End Try
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function
	''' <summary>
	''' Puts the key on a detached row so ScanByPatientESSID can read its parameter from it, loads
	''' any match and returns whether a row was found.
	''' </summary>
	Public Overridable Function FillByPatientESSID(ByVal dataSet As ptPatientESSDataSet, ByVal patientESSID As Long) As Boolean Implements IptPatientESSDataAdapter.FillByPatientESSID
        'Initialize
        InitializeMembers()

        'Set the table for the main adapter
        ptPatientESSSet = dataSet
        rowptPatientESS = ptPatientESSSet.ptPatientESS.NewptPatientESSRow()

		'Set the  PatientESSID on the row
        rowptPatientESS.PatientESSID = patientESSID

        Try

            LoadByPatientESSID(0, -1)

            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' After the load RcdFound36 is 1 only when at least one row was read.
        If (RcdFound36 = 0) Then
            Return False
        End If
        Return True
    End Function

	''' <summary>
	''' Loads every row for one patient, ordered by PatientESSID; no rows gives a result of 0, not
	''' an exception.
	''' </summary>
	Public Overridable Function FillByPatientID(ByVal dataSet As ptPatientESSDataSet, ByVal patientID As Long) As Integer Implements IptPatientESSDataAdapter.FillByPatientID
        'Initialize
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()

        'Set the table for the main adapter
        ptPatientESSSet = dataSet
        rowptPatientESS = ptPatientESSSet.ptPatientESS.NewptPatientESSRow()

		'Set the  PatientID on the row
        rowptPatientESS.PatientID = patientID

        Try

            LoadByPatientID(0, -1)

            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function
	''' <summary>
	''' Pages through one patient's rows: startRow is the zero-based number of rows to skip and
	''' maxRows the page size.
	''' </summary>
	Public Overridable Function FillPageByPatientID(ByVal dataSet As ptPatientESSDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientESSDataAdapter.FillPageByPatientID
        'Initialize
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()

        'Set the table for the main adapter
        ptPatientESSSet = dataSet
        rowptPatientESS = ptPatientESSSet.ptPatientESS.NewptPatientESSRow()

		'Set the  PatientID on the row
        rowptPatientESS.PatientID = patientID

        Try

            LoadByPatientID(startRow, maxRows)

            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function
	''' <summary>
	''' Counts one patient's rows on a data store of its own, which Cleanup disposes even when the
	''' query fails.
	''' </summary>
	Public Overridable Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer Implements IptPatientESSDataAdapter.GetRecordCountByPatientID
        Try
            'Initialize
            InitializeMembers()
            Return GetInternalRecordCountByPatientID(patientID)
        Finally
            Cleanup()
        End Try
    End Function
    ' In most cases we can group several select statements in a common table expression
	' making only one database roundtrip, but in this case we need to execute the select for counting
	' in a DataReader that is disposed inside the called method.
	Private Function GetInternalRecordCountByPatientID(ByVal patientID As Long) As Integer

        ' Also called by ScanByPatientID in the middle of a scan, which is why it uses the Select1
        ' slots and not the Select5 reader.
        connptPatientESSSelect1 = dsDefault.GetReadOnlyConnection()
        'Main statement 


        cmptPatientESSSelect1 = connptPatientESSSelect1.GetCommand("SELECT COUNT(*) FROM [ptPatientESS] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

		' Adds the parameter only when the command has none, so it is never added twice.
		If (cmptPatientESSSelect1.IDbCommand.Parameters.Count = 0) Then
			cmptPatientESSSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If

		' Index 0 is @PatientID, the only parameter of this statement.
		cmptPatientESSSelect1.SetParameter(0, patientID)


		ptPatientESSSelect1 = cmptPatientESSSelect1.FetchData()

        ' A NULL result is read as 0.
        If ptPatientESSSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptPatientESSSelect1.GetInt32(0)
        End If

        ptPatientESSSelect1.Close()

        dsDefault.CloseConnection(connptPatientESSSelect1)


        Return recordCount

    End Function
    ''' <summary>
    ''' A typed dataset goes straight to Fill(typed). Any other dataset is filled through a new
    ''' typed dataset that is then merged in, and the result is the number of rows loaded, not the
    ''' number the merge added.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill, IptPatientESSDataAdapter.Fill
        ptPatientESSSet = TryCast(dataSet, ptPatientESSDataSet)
        If (Not ptPatientESSSet Is Nothing) Then
            Return Fill(ptPatientESSSet)
        Else
            ptPatientESSSet = New ptPatientESSDataSet()
            Fill(ptPatientESSSet)
            dataSet.Merge(ptPatientESSSet)
            Return ptPatientESSSet.Tables(0).Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Pages through the whole table ordered by PatientESSID, with the same startRow and maxRows
    ''' meaning as FillPageByPatientID.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As ptPatientESSDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientESSDataAdapter.FillPage
        'Initialize
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()

        'Set the  DataSet
        ptPatientESSSet = dataSet

        Try

            LoadChildPtpatientess(startRow, maxRows)

            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function
    ''' <summary>
    ''' Counts every row of the table on a data store of its own.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IptPatientESSDataAdapter.GetRecordCount
        Try
            'Initialize
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function
    ''' <summary>
    ''' Uses the Select2 slots; the unfiltered and by-key scans also call it to bound a page.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer

        connptPatientESSSelect2 = dsDefault.GetReadOnlyConnection()

        cmptPatientESSSelect2 = connptPatientESSSelect2.GetCommand("SELECT COUNT(*) FROM [ptPatientESS] WITH (NOLOCK) ", False)

        ptPatientESSSelect2 = cmptPatientESSSelect2.FetchData()

        If ptPatientESSSelect2.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptPatientESSSelect2.GetInt32(0)
        End If

        ptPatientESSSelect2.Close()

        dsDefault.CloseConnection(connptPatientESSSelect2)

        Return recordCount

    End Function
    ''' <summary>
    ''' Builds one Int64 parameter named PatientESSID from the SqlClient factory on first call and
    ''' returns that same array afterwards, so a Value the caller sets is seen by Fill(dataSet).
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If (fillDataParameters Is Nothing) Then
            Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parm0 As System.Data.Common.DbParameter = factory.CreateParameter()
            parm0.ParameterName = "PatientESSID"
            parm0.DbType = DbType.Int64
            Me.fillDataParameters = New System.Data.Common.DbParameter() {parm0}
        End If
        Return fillDataParameters
    End Function
    ''' <summary>
    ''' Writes each changed row in table order inside one transaction; any exception rolls every
    ''' write back and is thrown again, and success commits and accepts all changes. The result is 0
    ''' whatever the number of rows written.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Update, IptPatientESSDataAdapter.Update
        'Initialize
        InitializeMembers()

        ' A DataSet of another type, or Nothing, leads to the ArgumentException below.
        ptPatientESSSet = TryCast(dataSet, ptPatientESSDataSet)
        ' The connection is taken before the dataset type is checked, and both branches end in
        ' Cleanup.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        Dim row As ptPatientESSDataSet.ptPatientESSRow
        If (Not ptPatientESSSet Is Nothing) Then
            Try
                connDefault.BeginTransaction()

                For Each row In ptPatientESSSet.ptPatientESS
                    rowptPatientESS = row
                    ' Only rows the helper reports as changed are written; the others are skipped.
                    If Deklarit.Data.Helpers.IsRowChanged(rowptPatientESS) Then
                        ' Must run before the branch below, because it sets _Gxremove, Gx_mode and
                        ' the original values that the concurrency check compares.
                        ReadRowPtpatientess()
                        ' Added rows are inserted, deleted rows removed, and every other changed
                        ' row updated.
                        If (rowptPatientESS.RowState = DataRowState.Added) Then
                            InsertPtpatientess()
                        ElseIf (_Gxremove) Then
                            Delete()
                        Else
                            UpdatePtpatientess()
                        End If
                    End If
                Next

                connDefault.Commit()
                ' Runs only after the commit, so rows keep their pending state when the
                ' transaction is rolled back and the caller can retry.
                dataSet.AcceptChanges()
            Catch ex As Exception
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return 0

    End Function
	''' <summary>
	''' Appends the filled working row to the table.
	''' </summary>
	Private Sub LoadRowPtpatientess()

		'Definition AddRow
		AddRowPtpatientess()

    End Sub
    ''' <summary>
    ''' Prepares the current row for writing: works out Gx_mode from its state, clears the time of
    ''' its date, captures the values to compare, and replaces a deleted row with a copy of its
    ''' original values.
    ''' </summary>
    Private Sub ReadRowPtpatientess()
		'BeforeValidate
		Gx_mode = DeKlarit.Utils.Mode.FromRowState(Me.rowptPatientESS.RowState)

        'Set dates time to 00:00:00, only in high level routine
        If (Me.rowptPatientESS.RowState <> DataRowState.Deleted) Then
			' Keeps only the date part, so 14:30 on a given day becomes 00:00 on that day; deleted
			' rows are skipped because their current values cannot be read or written.
			Me.rowptPatientESS("PatientESSDate") = DeKlarit.Utils.DateTimeUtil.ResetTimeObject(Me.rowptPatientESS("PatientESSDate"))
        End If
        ' Added rows have no Original version, so their current values are captured instead, and
        ' the fields never keep values from an earlier row.
        If (Me.rowptPatientESS.RowState <> DataRowState.Added) Then
			Me.m__ESSOriginal = Me.rowptPatientESS("ESS", DataRowVersion.Original)
			Me.m__PatientESSDateOriginal = Me.rowptPatientESS("PatientESSDate", DataRowVersion.Original)
			Me.m__PatientIDOriginal = Me.rowptPatientESS("PatientID", DataRowVersion.Original)
        Else
			Me.m__ESSOriginal = Me.rowptPatientESS("ESS")
			Me.m__PatientESSDateOriginal = Me.rowptPatientESS("PatientESSDate")
			Me.m__PatientIDOriginal = Me.rowptPatientESS("PatientID")
        End If

        Me._Gxremove = (Me.rowptPatientESS.RowState = DataRowState.Deleted)

        ' A deleted row's current version cannot be read, so the working row becomes a copy with
        ' its original values, from which Delete reads PatientESSID.
        If (Me._Gxremove) Then
            'We have to get the original row when removing Parent or Child records
            Me.rowptPatientESS = DirectCast(DeKlarit.Utils.DataSetUtil.CloneOriginalDataRow(Me.rowptPatientESS), ptPatientESSDataSet.ptPatientESSRow)
        End If

	End Sub
    ''' <summary>
    ''' Called after a statement reports a foreign key error. It looks up the parent ptPatient row
    ''' and throws ptPatientForeignKeyNotFoundException when it is missing, or the nested
    ''' ForeignKeyNotFoundException otherwise, so every path ends in an exception.
    ''' </summary>
    Private Sub CheckIntegrityErrorsPtpatientess()

        Dim fkcmd As ReadOnlyCommand 'Named cmd to denote that the connection is only for checking integrity
        Dim fkdr As IDataReader
        ' A separate read-only connection, closed before either exception is thrown.
        Dim fkConn As ReadOnlyConnection = dsDefault.GetReadOnlyConnection() 'Create a connection to perform the checks

        fkcmd = fkConn.GetCommand("SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
		If (fkcmd.IDbCommand.Parameters.Count = 0) Then
			fkcmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
		End If

		fkcmd.SetParameter(0, Me.rowptPatientESS("PatientID"))

		fkdr = fkcmd.FetchData()

		If Not fkcmd.HasMoreRows Then
			fkdr.Close()
			dsDefault.CloseConnection(fkConn) 'Close the connection
			Throw New ptPatientForeignKeyNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatient")))
		End If

        fkdr.Close()
        dsDefault.CloseConnection(fkConn) 'Close the connection
        Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
    End Sub
    ''' <summary>
    ''' Reads the row with the working row's PatientESSID into that row and sets RcdFound36 to 1
    ''' when it is found, 0 when not.
    ''' </summary>
    Private Sub GetByPrimaryKey()

        'Checks for a record with the requested Primary Key
        Dim fkcmd As ReadOnlyCommand 'Named cmd to denote that the connection is only for checking PK
        Dim fkdr As IDataReader
        Dim fkConn As ReadOnlyConnection = dsDefault.GetReadOnlyConnection() 'Create a connection to perform the checks

        fkcmd = fkConn.GetCommand("SELECT [PatientESSID], [ESS], [PatientESSDate], [PatientID] FROM [ptPatientESS] WITH (NOLOCK) WHERE [PatientESSID] = @PatientESSID ", False)
		If (fkcmd.IDbCommand.Parameters.Count = 0) Then
			fkcmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
		End If

		fkcmd.SetParameter(0, Me.rowptPatientESS("PatientESSID"))

		fkdr = fkcmd.FetchData()

		If fkcmd.HasMoreRows Then
            RcdFound36 = 1
			Me.rowptPatientESS("PatientESSID") = dsDefault.Db.GetInt64(fkdr, 0)
			Me.rowptPatientESS("ESS") = dsDefault.Db.GetDecimal(fkdr, 1)
			Me.rowptPatientESS("PatientESSDate") = dsDefault.Db.GetDateTime(fkdr, 2)
			Me.rowptPatientESS("PatientID") = dsDefault.Db.GetInt64(fkdr, 3)

            sMode36 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode36

        Else
            RcdFound36 = 0
        End If

        fkdr.Close()
        dsDefault.CloseConnection(fkConn) 'Close the connection

    End Sub
    ''' <summary>
    ''' For every mode but Insert, reads the row again under UPDLOCK inside the update transaction.
    ''' It throws the locked exception when the row is locked, and the changed exception when the
    ''' row is gone or its ESS, date or PatientID differs from the captured value.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyPtpatientess()

        Dim fkcmd As ReadWriteCommand
        Dim fkdr As IDataReader

        If (Gx_mode <> StatementType.Insert) Then 'No Data check for Insert

            ' UPDLOCK on the transaction's connection keeps the row locked until commit or
            ' rollback, so no one can change it between this check and the write.
            fkcmd = connDefault.GetCommand("SELECT [PatientESSID], [ESS], [PatientESSDate], [PatientID] FROM [ptPatientESS] WITH (UPDLOCK) WHERE [PatientESSID] = @PatientESSID ", False)
			If (fkcmd.IDbCommand.Parameters.Count = 0) Then
				fkcmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
			End If

			fkcmd.SetParameter(0, Me.rowptPatientESS("PatientESSID"))


			fkdr = fkcmd.FetchData()


			'Check for record locked
			If (fkcmd.Locked) Then
				fkdr.Close()
				Throw New ptPatientESSDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptPatientESS")))
			End If

			'Check for record updated
			If Not fkcmd.HasMoreRows OrElse (Not Me.m__ESSOriginal.Equals(dsDefault.Db.GetDecimal(fkdr, 1))) OrElse (Not DeKlarit.Utils.DateTimeUtil.ObjectDateEquals(Me.m__PatientESSDateOriginal, dsDefault.Db.GetDateTime(fkdr, 2))) OrElse (Not Me.m__PatientIDOriginal.Equals(dsDefault.Db.GetInt64(fkdr, 3))) Then
				fkdr.Close()
				Throw New ptPatientESSDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptPatientESS")))
			End If

			fkdr.Close()
        End If

    End Sub
    ''' <summary>
    ''' Inserts the working row: the concurrency check does nothing for Insert, the Updating event
    ''' is raised, and the identity the database assigns is written back to the row.
    ''' </summary>
    Private Sub InsertPtpatientess()

        CheckOptimisticConcurrencyPtpatientess()
        AfterConfirmPtpatientess()


        ' PatientESSID is not inserted; SCOPE_IDENTITY in the same batch returns the key the
        ' database generated for this insert.
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [ptPatientESS] ([ESS], [PatientESSDate], [PatientID]) VALUES (@ESS, @PatientESSDate, @PatientID); SELECT SCOPE_IDENTITY()", False)
        Dim reader As IDataReader
        If (cmd.IDbCommand.Parameters.Count = 0) Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ESS", DbType.Currency))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSDate", DbType.Date))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        ' These flags let the code below read ForeignKeyError and DupKey after the statement and
        ' handle each case itself.
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.ForeignKey
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.Duplicate


        cmd.SetParameter(0, Me.rowptPatientESS("ESS"))
        cmd.SetParameterDateObject(1, Me.rowptPatientESS("PatientESSDate"))
        cmd.SetParameter(2, Me.rowptPatientESS("PatientID"))
        reader = cmd.FetchData()

		If ((Not cmd.ForeignKeyError) AndAlso (Not cmd.DupKey)) Then
			' The identity arrives as a decimal and is converted to Int64, so a generated 42
			' becomes the row's PatientESSID of 42.
			Me.rowptPatientESS.PatientESSID = System.Convert.ToInt64(reader.GetDecimal(0))
			reader.Close()
		End If

		'Foreign Key Check
		If cmd.ForeignKeyError Then
			CheckIntegrityErrorsPtpatientess()
		End If

		' A duplicate key closes the reader and throws, which makes Update roll back the whole
		' batch.
		If cmd.DupKey Then
			reader.Close()
			Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
		End If

		' Raised only once the row holds its new key; Updating was raised before the SQL ran.
		OnptPatientESSUpdated(New ptPatientESSEventArgs(Me.rowptPatientESS, StatementType.Insert))
        EndLevelPtpatientess()

    End Sub
    ''' <summary>
    ''' Writes all three data columns with the key in the WHERE clause; the concurrency check just
    ''' before it has already confirmed and locked the row.
    ''' </summary>
    Private Sub UpdatePtpatientess()

        CheckOptimisticConcurrencyPtpatientess()
        AfterConfirmPtpatientess()

        Dim cmd As ReadWriteCommand = connDefault.GetCommand("UPDATE [ptPatientESS] SET [ESS]=@ESS, [PatientESSDate]=@PatientESSDate, [PatientID]=@PatientID  WHERE [PatientESSID] = @PatientESSID", False)
		If (cmd.IDbCommand.Parameters.Count = 0) Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ESS", DbType.Currency))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSDate", DbType.Date))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
		End If
		cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.ForeignKey

		cmd.SetParameter(0, Me.rowptPatientESS("ESS"))
		cmd.SetParameterDateObject(1, Me.rowptPatientESS("PatientESSDate"))
		cmd.SetParameter(2, Me.rowptPatientESS("PatientID"))
		cmd.SetParameter(3, Me.rowptPatientESS("PatientESSID"))
		cmd.ExecuteStmt()

		'Foreign Key Check
		If cmd.ForeignKeyError Then
			CheckIntegrityErrorsPtpatientess()
		End If

		OnptPatientESSUpdated(New ptPatientESSEventArgs(Me.rowptPatientESS, StatementType.Update))
        EndLevelPtpatientess()

    End Sub
    ''' <summary>
    ''' Gx_mode is set to Delete first, so the concurrency check runs and the Updating event reports
    ''' Delete.
    ''' </summary>
    Private Sub Delete()

        Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyPtpatientess()
        AfterConfirmPtpatientess()

        Dim cmd As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [ptPatientESS]  WHERE [PatientESSID] = @PatientESSID", False)
		If (cmd.IDbCommand.Parameters.Count = 0) Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
		End If
		cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.ForeignKey

		cmd.SetParameter(0, Me.rowptPatientESS("PatientESSID"))
		cmd.ExecuteStmt()

        OnptPatientESSUpdated(New ptPatientESSEventArgs(Me.rowptPatientESS, StatementType.Delete))

		' The working row here is the copy made by ReadRowPtpatientess, not the row in the
		' caller's table.
		Me.rowptPatientESS.Delete()
		' The mode is saved, set to Delete for EndLevelPtpatientess and then restored.
		Me.sMode36 = Gx_mode
        Gx_mode = StatementType.Delete

        EndLevelPtpatientess()
        Gx_mode = sMode36

    End Sub
    ''' <summary>
    ''' Clears IsModified once a row has been written.
    ''' </summary>
    Private Sub EndLevelPtpatientess()

        IsModified = 0

    End Sub
    ''' <summary>
    ''' Builds one of three queries: all matches when maxRows is negative, TOP maxRows when startRow
    ''' is 0, or a nested NOT IN query for a later page. For example, with startRow 10, maxRows 5
    ''' and 12 rows, m_TopRowCount is 2 and the query returns those 2 rows; with 8 rows it is 0 and
    ''' nothing is queried.
    ''' </summary>
    Private Sub ScanByPatientESSID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptPatientESSSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = " WHERE TM1.[PatientESSID] = @PatientESSID"

        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() & "  " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID]"
            Else
                ' m_WhereString is never empty here, so the NOT IN test is joined with AND.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                Dim rowCount As Integer = GetInternalRecordCount()

                m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))

                If m_TopRowCount = 0 Then
                    ' Returns before any query is sent; nothing is loaded.
                    Return
                End If

                scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientESSID] IN ( " + "SELECT TOP " + maxRows.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[PatientESSID] NOT IN ( SELECT TOP " + startRow.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID]"
            End If
        Else
            scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID] "
        End If

        cmptPatientESSSelect5 = connptPatientESSSelect5.GetCommand(scmdbuf, False)

        If (cmptPatientESSSelect5.IDbCommand.Parameters.Count = 0) Then
			cmptPatientESSSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
        End If

		' Parameter value comes from the working row on which FillByPatientESSID put the key.
		cmptPatientESSSelect5.SetParameter(0, rowptPatientESS("PatientESSID"))
        ptPatientESSSelect5 = cmptPatientESSSelect5.FetchData()

        ' RcdFound36 is cleared so ScanLoadPtpatientess sets it only when the reader has a first
        ' row; LoadDataPtpatientess then copies the rows.
        RcdFound36 = 0
        ScanLoadPtpatientess()
        LoadDataPtpatientess(maxRows)

    End Sub
    ''' <summary>
    ''' Same three query shapes as ScanByPatientESSID, filtered by PatientID, which is read from the
    ''' working row.
    ''' </summary>
    Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptPatientESSSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = " WHERE TM1.[PatientID] = @PatientID"

        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() & "  " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Counting only this patient's rows keeps the page bounds within that patient's
                ' rows.
                Dim rowCount As Integer = GetInternalRecordCountByPatientID(rowptPatientESS.PatientID)

                m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))

                If m_TopRowCount = 0 Then
                    Return
                End If

                scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientESSID] IN ( " + "SELECT TOP " + maxRows.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[PatientESSID] NOT IN ( SELECT TOP " + startRow.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID]"
            End If
        Else
            scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID] "
        End If

        cmptPatientESSSelect5 = connptPatientESSSelect5.GetCommand(scmdbuf, False)

        If (cmptPatientESSSelect5.IDbCommand.Parameters.Count = 0) Then
			cmptPatientESSSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If

		cmptPatientESSSelect5.SetParameter(0, rowptPatientESS("PatientID"))
        ptPatientESSSelect5 = cmptPatientESSSelect5.FetchData()

        RcdFound36 = 0
        ScanLoadPtpatientess()
        LoadDataPtpatientess(maxRows)

    End Sub
    ''' <summary>
    ''' Unfiltered scan of the whole table; it sends no parameters.
    ''' </summary>
    Private Sub ScanStartPtpatientess(ByVal startRow As Integer, ByVal maxRows As Integer)
		connptPatientESSSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = ""

        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() & "  " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID]"
            Else
                ' m_WhereString is empty here, so the separator comes out as WHERE; the paged
                ' query below writes its own WHERE.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                Dim rowCount As Integer = GetInternalRecordCount()

                m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))

                If m_TopRowCount = 0 Then
                    Return
                End If

                ' For startRow 20 and maxRows 10, the innermost query takes the first 20 keys and
                ' the middle one takes the next 10 keys not among them, so rows 21 to 30 are
                ' returned in key order.
                scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientESSID] IN ( " + "SELECT TOP " + maxRows.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + " WHERE TM1.[PatientESSID] NOT IN ( SELECT TOP " + startRow.ToString() & " TM1.[PatientESSID]  FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID])" + " ORDER BY TM1.[PatientESSID]"
            End If
        Else
            scmdbuf = "SELECT " + m_SelectString36 + " FROM [ptPatientESS] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PatientESSID] "
        End If

        cmptPatientESSSelect5 = connptPatientESSSelect5.GetCommand(scmdbuf, False)


        ptPatientESSSelect5 = cmptPatientESSSelect5.FetchData()


        RcdFound36 = 0
        ScanLoadPtpatientess()
		LoadDataPtpatientess(maxRows)

	End Sub
    ''' <summary>
    ''' Moves the reader to its next row and stores whether it found one; RcdFound36 goes back to 1
    ''' only when ScanLoadPtpatientess copies a row.
    ''' </summary>
    Private Sub ScanNextPtpatientess()
		cmptPatientESSSelect5.HasMoreRows = ptPatientESSSelect5.Read()
		RcdFound36 = 0
		ScanLoadPtpatientess()
	End Sub
    ''' <summary>
    ''' Copies the current reader row into the working row by column position; with no row left it
    ''' leaves RcdFound36 at 0.
    ''' </summary>
    Private Sub ScanLoadPtpatientess()
        Gx_mode = StatementType.Select
        If cmptPatientESSSelect5.HasMoreRows Then
            RcdFound36 = 1
			rowptPatientESS("PatientESSID") = dsDefault.Db.GetInt64(ptPatientESSSelect5, 0)
			rowptPatientESS("ESS") = dsDefault.Db.GetDecimal(ptPatientESSSelect5, 1)
			rowptPatientESS("PatientESSDate") = dsDefault.Db.GetDateTime(ptPatientESSSelect5, 2)
			rowptPatientESS("PatientID") = dsDefault.Db.GetInt64(ptPatientESSSelect5, 3)

		End If
	End Sub
    ''' <summary>
    ''' Closes the shared scan reader and its connection; LoadDataPtpatientess calls it after every
    ''' load.
    ''' </summary>
    Private Sub ScanEndPtpatientess()

        ptPatientESSSelect5.Close()
		dsDefault.CloseConnection(connptPatientESSSelect5)


	End Sub
#End Region

#Region "Afters & Befores"


    ''' <summary>
    ''' Raises Updating before each SQL statement with the row and Gx_mode; an exception from a
    ''' handler reaches Update, which rolls back.
    ''' </summary>
    Private Sub AfterConfirmPtpatientess()

		OnptPatientESSUpdating(New ptPatientESSEventArgs(Me.rowptPatientESS, gx_mode))

    End Sub

#End Region

#Region "Load Childs"


    Private Sub CreateNewRowPtpatientess()

        Me.rowptPatientESS = ptPatientESSSet.ptPatientESS.NewptPatientESSRow()

    End Sub
    ''' <summary>
    ''' Starts a full or paged load of the whole table on a fresh working row, with constraint
    ''' checks suspended during the load.
    ''' </summary>
    Private Sub LoadChildPtpatientess(ByVal startRow As Integer, ByVal maxRows As Integer)

		CreateNewRowPtpatientess()

        ' Saved and assigned back afterwards, so the dataset's EnforceConstraints setting ends as
        ' it started.
        Dim enforce As Boolean = ptPatientESSSet.EnforceConstraints
        ptPatientESSSet.ptPatientESS.BeginLoadData()

		ScanStartPtpatientess(startRow, maxRows)

		ptPatientESSSet.ptPatientESS.EndLoadData()
        ptPatientESSSet.EnforceConstraints = enforce

	End Sub
    ''' <summary>
    ''' Copies the scanned rows into the table: each pass adds the working row, starts a new one and
    ''' advances the reader. It stops when the reader is empty or maxRows rows are loaded, so
    ''' maxRows 5 with 7 rows left loads 5, and a negative maxRows never matches the count and
    ''' removes the limit.
    ''' </summary>
    Private Sub LoadDataPtpatientess(ByVal maxRows As Integer)

		Dim loadedRows As Integer = 0

		If (RcdFound36 <> 0) Then
			ScanLoadPtpatientess()
			While (Me.RcdFound36 <> 0) AndAlso (loadedRows <> maxRows)
				loadedRows += 1
				LoadRowPtpatientess()
				CreateNewRowPtpatientess()
				ScanNextPtpatientess()
			End While
		End If

		' Marks a find whenever any row was loaded, even though the last reader step found
		' nothing.
		If loadedRows > 0 Then
			Me.RcdFound36 = 1
		End If

		ScanEndPtpatientess()

        ' Leaves the working row on the table's last row.
        If ptPatientESSSet.ptPatientESS.Count > 0 Then
            Me.rowptPatientESS = ptPatientESSSet.ptPatientESS(ptPatientESSSet.ptPatientESS.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Loads the row matching the working row's PatientESSID with constraint checks suspended, then
    ''' points the working row at the table's last row.
    ''' </summary>
    Private Sub LoadByPatientESSID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforce As Boolean = ptPatientESSSet.EnforceConstraints
        ptPatientESSSet.ptPatientESS.BeginLoadData()

		ScanByPatientESSID(startRow, maxRows)

		ptPatientESSSet.ptPatientESS.EndLoadData()
        ptPatientESSSet.EnforceConstraints = enforce

        If ptPatientESSSet.ptPatientESS.Count > 0 Then
            Me.rowptPatientESS = ptPatientESSSet.ptPatientESS(ptPatientESSSet.ptPatientESS.Count - 1)
        End If

    End Sub
    ''' <summary>
    ''' Loads the rows matching the working row's PatientID in the same way as LoadByPatientESSID.
    ''' </summary>
    Private Sub LoadByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforce As Boolean = ptPatientESSSet.EnforceConstraints
        ptPatientESSSet.ptPatientESS.BeginLoadData()

		ScanByPatientID(startRow, maxRows)

		ptPatientESSSet.ptPatientESS.EndLoadData()
        ptPatientESSSet.EnforceConstraints = enforce

        If ptPatientESSSet.ptPatientESS.Count > 0 Then
            Me.rowptPatientESS = ptPatientESSSet.ptPatientESS(ptPatientESSSet.ptPatientESS.Count - 1)
        End If

    End Sub
    ''' <summary>
    ''' Adds the working row to the ptPatientESS table.
    ''' </summary>
    Private Sub AddRowPtpatientess()
		ptPatientESSSet.ptPatientESS.AddptPatientESSRow(rowptPatientESS)

	End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Handler shape shared by the Updating and Updated events.
    ''' </summary>
    Public Delegate Sub ptPatientESSUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientESSEventArgs)

    ''' <summary>
    ''' Raised after each insert, update or delete statement.
    ''' </summary>
    Public Event ptPatientESSUpdated As ptPatientESSUpdateEventHandler

    Private Sub OnptPatientESSUpdated(ByVal e As ptPatientESSEventArgs)
		If (Not ptPatientESSUpdatedEvent Is Nothing) Then
            RaiseEvent ptPatientESSUpdated(Me, e)
        End If
	End Sub

    ''' <summary>
    ''' Raised before each insert, update or delete statement, by AfterConfirmPtpatientess.
    ''' </summary>
    Public Event ptPatientESSUpdating As ptPatientESSUpdateEventHandler

    Private Sub OnptPatientESSUpdating(ByVal e As ptPatientESSEventArgs)
		If (Not ptPatientESSUpdatingEvent Is Nothing) Then
            RaiseEvent ptPatientESSUpdating(Me, e)
        End If
	End Sub
	''' <summary>
	''' Carries the row being written and the statement kind to event handlers; Row can be replaced
	''' by a handler.
	''' </summary>
	Public Class ptPatientESSEventArgs
        Inherits System.EventArgs

		Private m_statementType As System.Data.StatementType
		Private m_dataRow As ptPatientESSDataSet.ptPatientESSRow

		Public Sub New(ByVal row As ptPatientESSDataSet.ptPatientESSRow, ByVal statementType As StatementType)
			MyBase.New()
			m_dataRow = row
			m_statementType = statementType
		End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As ptPatientESSDataSet.ptPatientESSRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal value As ptPatientESSDataSet.ptPatientESSRow)
                m_dataRow = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Thrown by the key Fill overload when no row has the requested PatientESSID.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientESSNotFoundException _
        : Inherits Deklarit.DataNotFoundException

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
    ''' Thrown when a write fails its foreign key check and the parent ptPatient row does not exist.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientForeignKeyNotFoundException _
        : Inherits Deklarit.ForeignKeyNotFoundException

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
    ''' Declared inside this class, so unqualified uses of ForeignKeyNotFoundException here refer to
    ''' this type rather than the imported one.
    ''' </summary>
    <Serializable()> _
    Public Class ForeignKeyNotFoundException _
        : Inherits Deklarit.ForeignKeyNotFoundException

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
    ''' Thrown when the concurrency check finds the row locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientESSDataLockedException _
        : Inherits Deklarit.DataLockedException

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
    ''' Thrown when the row has been removed, or its values differ from those captured before the
    ''' write.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientESSDataChangedException _
        : Inherits Deklarit.DataChangedException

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

#Region "Cleanup"

    ''' <summary>
    ''' Disposes the data store; each public method calls it in Finally, and the next call builds a
    ''' new store in InitializeMembers.
    ''' </summary>
    Protected Sub Cleanup()

        dsDefault.Dispose()

    End Sub

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Resets the per-call fields and loads the resource managers that supply message texts and
    ''' table names.
    ''' </summary>
    Private Sub Initialize()

        ' Shared resources supply message formats such as inex and lock; the Tables resources
        ' supply the table names put into them.
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound36 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Each field starts as a new object, so none is Nothing before ReadRowPtpatientess sets
        ' it.
        m__ESSOriginal = New Object()
        m__PatientESSDateOriginal = New Object()
        m__PatientIDOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' Uses the transaction stored in the thread's named data slot when none is set or the
        ' current one has no connection.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

#End Region

End Class
