' Moves rows of the ptMachine table between a typed ptMachineDataSet and SQL Server through a
' DataStore. The read paths (Fill, FillPage, FillByMachineID) follow one pattern:
' InitializeMembers, point ptMachineSet at the caller's set, scan with a built SELECT, copy each
' reader row into rowptMachine and add it, accept changes, then Cleanup disposes the store. Update
' runs inside one read-write transaction and visits each changed row. It picks insert, delete or
' update from the row state, re-reads the row under UPDLOCK to compare it with the original
' values, and raises ptMachineUpdating and ptMachineUpdated around each statement. The current
' row, mode, found flag, readers and connections are instance fields, so calls on one instance
' must not overlap.
Imports System.Data.Common
Imports System.Globalization
Imports System.Runtime.Serialization
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class ptMachineDataAdapter
    Implements IDataAdapter, IptMachineDataAdapter

#Region " Generated Code "

	''' <summary>
	''' Typed set for the running operation; each Fill, FillPage, FillByMachineID and Update
	''' repoints it at the caller's dataset after InitializeMembers has replaced it with an empty
	''' one.
	''' </summary>
	Dim ptMachineSet As ptMachineDataSet
#End Region

#Region " Object Members "

	''' <summary>
	''' Caller's transaction. When it is Nothing or has no connection, Initialize takes one from the
	''' thread's named data slot. Update passes it to GetReadWriteConnection so the writes can join
	''' it.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Working row shared by every scan and save step. On reads it is a detached buffer that
	''' ScanLoadPtmachine fills before AddRowPtmachine attaches it. On Update it is the dataset row
	''' being saved, or a clone of its original values when the row is deleted.
	''' </summary>
	Private rowptMachine As ptMachineDataSet.ptMachineRow
	''' <summary>
	''' Built lazily by GetFillParameters. Once a caller sets the first parameter's Value,
	''' Fill(dataSet) loads only that MachineID instead of the whole table.
	''' </summary>
	Private fillDataParameters() As DbParameter

#End Region

#Region " Initializers "

	''' <summary>
	''' Every public entry point calls this first. Cleanup disposes dsDefault at the end of each
	''' operation, so a fresh DataStore is built here each time. Initialize runs before the store is
	''' created so that the ambient transaction, if any, is resolved first.
	''' </summary>
	Private Sub InitializeMembers()
		ptMachineSet = New ptMachineDataSet
		Initialize()
		' Uses the SqlClient provider with the configured connection string. The slot name is the
		' same one Initialize reads the thread transaction from.
		dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

#End Region

#Region " Method-Level Variables "

	' Select Strings
	Private ReadOnly m_SelectString40 As String = "TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive]"

#End Region

#Region " Properties "

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

	''' <summary>
	''' Always Passthrough; the setter discards any value assigned.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' Always Ignore; the setter discards any value assigned.
	''' </summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' A new, empty collection is built on every read; the adapter applies no table mappings of its
	''' own.
	''' </summary>
	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Dim mappings As New DataTableMappingCollection
			Return mappings
		End Get
	End Property

    ''' <summary>
    ''' Does not query the database and ignores schemaType; it only copies the dataset's existing
    ''' tables into an array. An empty dataset gives Count - 1 = -1, which yields a zero-length
    ''' array.
    ''' </summary>
    Public Overloads Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

#End Region

#Region " Overloaded Methods "

    ''' <summary>
    ''' Reads MachineID from the record, converts it to Int64 and defers to the key overload, so a
    ''' key with no matching row throws ptMachineNotFoundException.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ptMachineDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CType(dataRecord("MachineID"), Int64))
    End Function

    Public Overloads Overridable Function Fill(ByVal dataSet As ptMachineDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CType(dataRecord("MachineID"), Int64))
    End Function

    ''' <summary>
    ''' Returns rows added, not rows in the table. For example, 3 rows before and 4 after gives 1.
    ''' Loading an existing key again can give 0, because a row with the same key may be merged
    ''' rather than added.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As ptMachineDataSet, ByVal machineID As Int64) As Integer Implements IptMachineDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not Me.FillByMachineID(dataSet, machineID) Then
            ' The message template comes from the shared resources, and the table's display name
            ' comes from the Tables resource.
            Throw New ptMachineNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptMachine")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overloads Overridable Function Fill(ByVal dataSet As ptMachineDataSet) As Integer Implements IptMachineDataAdapter.Fill
        ' Once GetFillParameters has been called and a value set, Fill loads a single machine. The first
        ' parameter's value must parse as Int64, or Int64.Parse throws.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            ' The inner Fill's own count is discarded; the count is taken once, after the branch.
            Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                InitializeMembers()
                ptMachineSet = dataSet
                ' startRow 0 with maxRows -1 means no TOP clause and no row limit, so the whole
                ' table is loaded in MachineID order.
                LoadChildPtmachine(0, -1)
                ' Marks the loaded rows Unchanged so a later Update does not treat them as
                ' additions.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Returns whether the key exists, from RcdFound40, instead of throwing; the Fill overloads
    ''' turn False into ptMachineNotFoundException.
    ''' </summary>
    Public Overloads Overridable Function FillByMachineID(ByVal dataSet As ptMachineDataSet, ByVal machineID As Int64) As Boolean Implements IptMachineDataAdapter.FillByMachineID
        InitializeMembers()
        ptMachineSet = dataSet
        ' Detached row that holds only the key. ScanByMachineID binds @MachineID from it, and
        ' LoadDataPtmachine overwrites it with the fetched columns and adds it.
        rowptMachine = ptMachineSet.ptMachine.NewptMachineRow
        rowptMachine.MachineID = machineID
        Try
            LoadByMachineID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' RcdFound40 is 1 only if the scan read at least one row; an empty result leaves it 0.
        If RcdFound40 = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A typed set is filled in place. Any other DataSet is filled through a temporary typed set
    ''' that is then merged into it.
    ''' </summary>
    Public Overloads Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IptMachineDataAdapter.Fill
        ptMachineSet = TryCast(dataSet, ptMachineDataSet)
        If ptMachineSet IsNot Nothing Then
            Return Me.Fill(ptMachineSet)
        Else
            ptMachineSet = New ptMachineDataSet
            Me.Fill(ptMachineSet)
            dataSet.Merge(ptMachineSet)
            ' This is the number of rows loaded into the temporary set, not the target table's
            ' size after the merge.
            Return ptMachineSet.Tables(0).Rows.Count
        End If
    End Function

	''' <summary>
	''' startRow is a zero-based offset and maxRows the page size, both in MachineID order. For
	''' example, startRow 20 with maxRows 10 loads the 21st to 30th machines.
	''' </summary>
	Public Overloads Overridable Function FillPage(ByVal dataSet As ptMachineDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptMachineDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		ptMachineSet = dataSet
		Try
			LoadChildPtmachine(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Counts the whole table with COUNT(*), independent of any fill parameter.
	''' </summary>
	Public Overloads Overridable Function GetRecordCount() As Integer Implements IptMachineDataAdapter.GetRecordCount
		Try
			InitializeMembers()
			Return GetInternalRecordCount()
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Opens and closes its own connection and reader. The scans call it mid-page, before they open
	''' their own reader on connptMachineSelect4.
	''' </summary>
	Private Function GetInternalRecordCount() As Integer
		' EnterpriseSqlGen
		connptMachineSelect1 = dsDefault.GetReadOnlyConnection
		cmptMachineSelect1 = connptMachineSelect1.GetCommand(GXSC0, False)
		ptMachineSelect1 = cmptMachineSelect1.FetchData
		' A NULL result is treated as zero rows.
		If ptMachineSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = ptMachineSelect1.GetInt32(0)
		End If
		ptMachineSelect1.Close()
		dsDefault.CloseConnection(connptMachineSelect1)
		Return recordCount
	End Function

	''' <summary>
	''' The parameter is created once, through the SqlClient provider factory, and the same array is
	''' returned every time. A Value set on it by the caller is therefore what Fill(dataSet) reads.
	''' </summary>
	Public Overloads Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
            Dim dbProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim paramMachineID As DbParameter = dbProviderFactory.CreateParameter
            paramMachineID.ParameterName = "MachineID"
            paramMachineID.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {paramMachineID}
        End If
        Return fillDataParameters
    End Function

#End Region

#Region " Hierarchy Walker Methods "

    ''' <summary>
    ''' Saves every changed row in a single transaction; any failure rolls back all rows written
    ''' before it. Returns 0 whatever the number of rows saved.
    ''' </summary>
    Public Overloads Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IptMachineDataAdapter.Update
        'setup
        InitializeMembers()
        ptMachineSet = TryCast(dataSet, ptMachineDataSet)
        ' Joins the caller's or the thread's transaction when one was resolved in Initialize.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        If Not ptMachineSet Is Nothing Then
            Try
                connDefault.BeginTransaction()
                For Each row As ptMachineDataSet.ptMachineRow In ptMachineSet.ptMachine
                    Me.rowptMachine = row
                    ' Unchanged rows are skipped, so their values are never compared or written.
                    If Helpers.IsRowChanged(rowptMachine) Then
                        ' Must run before the branch. It sets Gx_mode, captures the original
                        ' values the concurrency check compares against, and sets _Gxremove for
                        ' deleted rows.
                        ReadRowPtmachine()
                        If rowptMachine.RowState = DataRowState.Added Then
                            InsertPtmachine()
                        ElseIf _Gxremove Then
                            Delete()
                        Else
                            UpdatePtmachine()
                        End If
                    End If
                Next
                ' Changes are accepted only after the commit succeeds, so a rollback leaves the
                ' dataset's pending changes in place for a retry.
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch e As System.Exception
                connDefault.Rollback()
                Throw e
            Finally
                'cleanup
                Cleanup()
            End Try
        Else
            ' Without a typed set nothing is written; the store is disposed before the
            ' ArgumentException is thrown.
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If
        Return 0
    End Function

#End Region

#Region " Transaction Walker "

	Private Sub LoadRowPtmachine()
		AddRowPtmachine()
	End Sub

    ''' <summary>
    ''' Added rows have no original version, so their current values stand in as the originals; the
    ''' concurrency check is skipped for inserts anyway.
    ''' </summary>
    Private Sub ReadRowPtmachine()
        Gx_mode = Mode.FromRowState(rowptMachine.RowState)
        If rowptMachine.RowState <> DataRowState.Added Then
            m__MachineNameOriginal = rowptMachine("MachineName", DataRowVersion.Original)
            m__MachineActiveOriginal = rowptMachine("MachineActive", DataRowVersion.Original)
        Else
            m__MachineNameOriginal = rowptMachine("MachineName")
            m__MachineActiveOriginal = rowptMachine("MachineActive")
        End If
        ' A deleted DataRow's current values cannot be read, so the row is swapped for a clone of
        ' its original values. This gives Delete and CheckDeleteErrorsPtmachine a readable
        ' MachineID.
        _Gxremove = rowptMachine.RowState = DataRowState.Deleted
        If _Gxremove Then
            rowptMachine = DataSetUtil.CloneOriginalDataRow(rowptMachine)
        End If
    End Sub

#End Region

#Region " Helpers "

	''' <summary>
	''' Looks up one machine by rowptMachine's MachineID and overwrites that row's columns. It sets
	''' RcdFound40 to 1 when the row exists and to 0 when it does not.
	''' </summary>
	Private Sub GetByPrimaryKey()
		' EnterpriseSqlGen
		Dim connReadOnly As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmd As ReadOnlyCommand
		cmd = connReadOnly.GetCommand(GXSC1, False)
		' The parameter is added only when the command has none yet, so it is never added twice to
		' the same command.
		If cmd.IDbCommand.Parameters.Count = 0 Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		cmd.SetParameter(0, rowptMachine.Item("MachineID"))
		Dim dr As IDataReader = cmd.FetchData()
		If cmd.HasMoreRows Then
			RcdFound40 = 1
			rowptMachine.Item("MachineID") = dsDefault.Db.GetInt64(dr, 0)
			rowptMachine.Item("MachineName") = dsDefault.Db.GetString(dr, 1)
			rowptMachine.Item("MachineActive") = dsDefault.Db.GetBoolean(dr, 2)
			sMode40 = Gx_mode
			Gx_mode = StatementType.Select
			Gx_mode = sMode40
		Else
			RcdFound40 = 0
		End If
		dr.Close()
		dsDefault.CloseConnection(connReadOnly)
	End Sub

	''' <summary>
	''' Inserts skip the check. For other modes the row is re-read on the write connection with
	''' UPDLOCK, which locks it within the transaction until commit. The write fails if the row is
	''' gone or either non-key column differs from the original. Example: loaded with MachineName
	''' "A" and changed by someone else to "B" gives ptMachineDataChangedException, and Update rolls
	''' back.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyPtmachine()
		' EnterpriseSqlGen
		If Gx_mode <> StatementType.Insert Then
			Dim cmd As ReadWriteCommand
			cmd = connDefault.GetCommand(GXSC2, False)
			If cmd.IDbCommand.Parameters.Count = 0 Then
				cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
			End If
			cmd.SetParameter(0, rowptMachine.Item("MachineID"))
			Dim dr As IDataReader = cmd.FetchData()
			' The reader is closed before throwing so the connection is not left with an open
			' reader.
			If cmd.Locked Then
				dr.Close()
				Throw New ptMachineDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptMachine")))
			End If
			' Columns are read by ordinal to match GXSC2's order: 1 is MachineName and 2 is
			' MachineActive.
			If Not (cmd.HasMoreRows AndAlso _
				StringUtil.ObjectStringEquals(Me.m__MachineNameOriginal, dsDefault.Db.GetString(dr, 1)) AndAlso _
				m__MachineActiveOriginal.Equals(dsDefault.Db.GetBoolean(dr, 2))) Then
				dr.Close()
				Throw New ptMachineDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptMachine")))
			End If
			dr.Close()
		End If
	End Sub
#End Region

#Region " Save Levels "

	''' <summary>
	''' The Updating event is raised before the INSERT, so a handler that throws stops the insert
	''' and Update rolls back.
	''' </summary>
	Private Sub InsertPtmachine()
        ' Before
        CheckOptimisticConcurrencyPtmachine()
        AfterConfirmPtmachine()
		' EnterpriseSqlGen
		Dim cmd As ReadWriteCommand
		cmd = Me.connDefault.GetCommand(GXSC3, False)
		If cmd.IDbCommand.Parameters.Count = 0 Then
			' MachineName is sent as a non-Unicode string of size 50.
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineName", DbType.AnsiString, 50))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineActive", DbType.Boolean))
		End If
		cmd.ErrorMask = cmd.ErrorMask Or Deklarit.Data.ErrorMask.GetAutoincrementValue
		cmd.SetParameter(0, rowptMachine.Item("MachineName"))
		cmd.SetParameter(1, rowptMachine.Item("MachineActive"))
		Dim dr As IDataReader = cmd.FetchData()
		' SCOPE_IDENTITY returns a decimal, so it is read with GetDecimal and converted. The
		' generated key is written back into the row, and the Updated event already sees it.
		rowptMachine.MachineID = Convert.ToInt64(dr.GetDecimal(0))
		dr.Close()
		OnptMachineUpdated(New ptMachineEventArgs(rowptMachine, StatementType.Insert))
        ' After
        EndLevelPtmachine()
    End Sub

	Private Sub UpdatePtmachine()
        ' Before
        CheckOptimisticConcurrencyPtmachine()
        AfterConfirmPtmachine()
		' EnterpriseSqlGen
		Dim cmd As ReadWriteCommand
		cmd = Me.connDefault.GetCommand(GXSC4, False)
		If cmd.IDbCommand.Parameters.Count = 0 Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineName", DbType.AnsiString, 50))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineActive", DbType.Boolean))
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		' Positions follow GXSC4's placeholders: name, active, then the key for the WHERE clause.
		cmd.SetParameter(0, rowptMachine.Item("MachineName"))
		cmd.SetParameter(1, rowptMachine.Item("MachineActive"))
		cmd.SetParameter(2, rowptMachine.Item("MachineID"))
		cmd.ExecuteStmt()
		OnptMachineUpdated(New ptMachineEventArgs(rowptMachine, StatementType.Update))
        ' After
        EndLevelPtmachine()
    End Sub

	''' <summary>
	''' Sets the mode first so the concurrency check runs and the Updating event reports Delete.
	''' </summary>
	Private Sub Delete()
        Gx_mode = StatementType.Delete
		' Before
		CheckOptimisticConcurrencyPtmachine()
		AfterConfirmPtmachine()
		' EnterpriseSqlGen
		Dim cmd As ReadWriteCommand
		cmd = Me.connDefault.GetCommand(GXSC5, False)
		If cmd.IDbCommand.Parameters.Count = 0 Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		cmd.ErrorMask = cmd.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyError
		cmd.SetParameter(0, rowptMachine.Item("MachineID"))
		cmd.ExecuteStmt()
		' When the DELETE reports a foreign-key error, the referencing table is checked so the
		' caller gets a specific invalid-delete exception.
		If cmd.ForeignKeyError Then
			CheckDeleteErrorsPtmachine()
		End If
		OnptMachineUpdated(New ptMachineEventArgs(rowptMachine, StatementType.Delete))
        rowptMachine.Delete()
		' Gx_mode is saved and restored around EndLevelPtmachine, so it leaves this method with
		' the same value it had before.
		sMode40 = Gx_mode
        Gx_mode = StatementType.Delete
		' After
		EndLevelPtmachine()
        Gx_mode = sMode40
    End Sub

	''' <summary>
	''' Looks for any ptPatientTherapyInfo row that still points at this machine; TOP 1 is enough to
	''' decide. If none is found it returns without throwing.
	''' </summary>
	Private Sub CheckDeleteErrorsPtmachine()
		' EnterpriseSqlGen
		Dim connReadOnly As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmd As ReadOnlyCommand
		cmd = connReadOnly.GetCommand(GXSC6, False)
		If cmd.IDbCommand.Parameters.Count = 0 Then
			cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		End If
		cmd.SetParameter(0, rowptMachine.Item("MachineID"))
		Dim dr As IDataReader = cmd.FetchData()
		If cmd.HasMoreRows Then
			dr.Close()
			dsDefault.CloseConnection(connReadOnly)
			Throw New ptPatientTherapyInfoInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientTherapyInfo"))
		End If
		dr.Close()
		dsDefault.CloseConnection(connReadOnly)
	End Sub

	''' <summary>
	''' Only resets IsModified after each insert, update or delete.
	''' </summary>
	Private Sub EndLevelPtmachine()
		IsModified = 0

	End Sub

#End Region

#Region " Scan Methods "

	''' <summary>
	''' Loads the row matching rowptMachine's MachineID. maxRows below 0 means no TOP clause;
	''' startRow 0 uses TOP maxRows; any other offset uses the nested NOT IN query. Both scans leave
	''' their reader open for LoadDataPtmachine, which closes it through ScanEndPtmachine.
	''' </summary>
	Private Sub ScanByMachineID(ByVal startRow As Integer, ByVal maxRows As Integer)
		' EnterpriseSqlGen
        connptMachineSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[MachineID] = @MachineID"
		If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString40 + " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[MachineID]"
			Else
				' Starting in the middle of the cursor
                If String.Compare(m_WhereString.TrimEnd(" "c), String.Empty.TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
				Dim iNumRows As Integer
                iNumRows = GetInternalRecordCount()
                ' Clamps the page to the table's total count. For example, 25 rows, startRow 20
                ' and maxRows 10 gives 5. With 15 rows, 15 is below 20, so the result is 0.
                m_TopRowCount = CType(IIf(iNumRows >= startRow + maxRows, maxRows, IIf(iNumRows >= startRow, iNumRows - startRow, 0)), Integer)
                If m_TopRowCount = 0 Then
                    ' An empty page returns before any reader is opened. LoadDataPtmachine and
                    ' ScanEndPtmachine do not run, and RcdFound40 keeps the 0 set by Initialize.
                    Return
                End If
                ' Skips the first startRow IDs, takes the next maxRows and returns them in
                ' MachineID order. For example, startRow 20 with maxRows 10 excludes the TOP 20
                ' IDs and keeps the TOP 10 of the rest. m_TopRowCount only decides the early
                ' return; the SQL uses maxRows.
                scmdbuf = "SELECT " & m_SelectString40 & " FROM [ptMachine] TM1 WITH (NOLOCK) WHERE TM1.[MachineID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[MachineID] " & " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[MachineID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[MachineID] " & " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[MachineID]) ORDER BY TM1.[MachineID]) ORDER BY TM1.[MachineID]"
			End If
		Else
            scmdbuf = "SELECT " & m_SelectString40 & " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[MachineID] "
        End If
        cmptMachineSelect4 = connptMachineSelect4.GetCommand(scmdbuf, False)
        If cmptMachineSelect4.IDbCommand.Parameters.Count = 0 Then
            cmptMachineSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
        End If
        ' The key comes from the detached row FillByMachineID prepared.
        cmptMachineSelect4.SetParameter(0, rowptMachine.Item("MachineID"))
        ptMachineSelect4 = cmptMachineSelect4.FetchData()
		' The flag is cleared so ScanLoadPtmachine alone decides whether a first row exists.
		RcdFound40 = 0
		ScanLoadPtmachine()
		LoadDataPtmachine(maxRows)
	End Sub

	Private Sub ScanStartPtmachine(ByVal startRow As Integer, ByVal maxRows As Integer)
		' EnterpriseSqlGen
		connptMachineSelect4 = dsDefault.GetReadOnlyConnection
        m_WhereString = ""
		If maxRows >= 0 Then
			If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString40 + " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[MachineID]"
			Else
				' Starting in the middle of the cursor
                If String.Compare(m_WhereString.TrimEnd(" "c), String.Empty.TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
				Dim iNumRows As Integer
                iNumRows = GetInternalRecordCount()
                ' Same clamp as in ScanByMachineID, against the total row count.
                m_TopRowCount = CType(IIf(iNumRows >= startRow + maxRows, maxRows, IIf(iNumRows >= startRow, iNumRows - startRow, 0)), Integer)
                If m_TopRowCount = 0 Then
                    Return
                End If
                scmdbuf = "SELECT " & m_SelectString40 & " FROM [ptMachine] TM1 WITH (NOLOCK) WHERE TM1.[MachineID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[MachineID] " & " FROM [ptMachine] TM1 WITH (NOLOCK)" & " WHERE TM1.[MachineID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[MachineID] " & " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[MachineID]) ORDER BY TM1.[MachineID]) ORDER BY TM1.[MachineID]"

			End If
		Else
            scmdbuf = "SELECT " & m_SelectString40 & " FROM [ptMachine] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[MachineID] "
        End If
		cmptMachineSelect4 = connptMachineSelect4.GetCommand(scmdbuf, False)
		ptMachineSelect4 = cmptMachineSelect4.FetchData
		RcdFound40 = 0
		ScanLoadPtmachine()
		LoadDataPtmachine(maxRows)
	End Sub

	''' <summary>
	''' Advances the reader and stores whether a row was read. The flag is reset so
	''' ScanLoadPtmachine sets it back to 1 only on a real row.
	''' </summary>
	Private Sub ScanNextPtmachine()
		cmptMachineSelect4.HasMoreRows = ptMachineSelect4.Read()
		RcdFound40 = 0
		ScanLoadPtmachine()
	End Sub

    ''' <summary>
    ''' Copies the reader's current row into the buffer by ordinal. Ordinals 0 to 2 match the column
    ''' order of m_SelectString40.
    ''' </summary>
    Private Sub ScanLoadPtmachine()
        Gx_mode = StatementType.Select
        If cmptMachineSelect4.HasMoreRows Then
            RcdFound40 = 1
            rowptMachine.Item("MachineID") = dsDefault.Db.GetInt64(ptMachineSelect4, 0)
            rowptMachine.Item("MachineName") = dsDefault.Db.GetString(ptMachineSelect4, 1)
            rowptMachine.Item("MachineActive") = dsDefault.Db.GetBoolean(ptMachineSelect4, 2)
        End If
    End Sub

	''' <summary>
	''' Closes the scan reader and returns its connection to the store.
	''' </summary>
	Private Sub ScanEndPtmachine()
		ptMachineSelect4.Close()
		dsDefault.CloseConnection(connptMachineSelect4)
	End Sub

#End Region

#Region " After/Before "

	''' <summary>
	''' Raised with the current Gx_mode before each write. An exception thrown by a handler reaches
	''' Update's Catch and rolls back the transaction.
	''' </summary>
	Private Sub AfterConfirmPtmachine()
		OnptMachineUpdating(New ptMachineEventArgs(rowptMachine, Gx_mode))
	End Sub

#End Region

#Region " Create Children "

	Private Sub CreateNewRowPtmachine()
		rowptMachine = ptMachineSet.ptMachine.NewptMachineRow
	End Sub

	''' <summary>
	''' A fresh buffer is needed before the scan because ScanLoadPtmachine writes into rowptMachine.
	''' BeginLoadData suspends notifications, index upkeep and constraint checks during the load,
	''' and EnforceConstraints is restored afterwards.
	''' </summary>
	Private Sub LoadChildPtmachine(ByVal startRow As Integer, ByVal maxRows As Integer)
		CreateNewRowPtmachine()
		Dim EnforceConstraints As Boolean = ptMachineSet.EnforceConstraints
		ptMachineSet.ptMachine.BeginLoadData()
		ScanStartPtmachine(startRow, maxRows)
		ptMachineSet.ptMachine.EndLoadData()
		ptMachineSet.EnforceConstraints = EnforceConstraints

	End Sub

	Private Sub LoadDataPtmachine(ByVal maxRows As Integer)
		Dim rowsRead As Integer = 0
		If RcdFound40 <> 0 Then
			' Re-copies the row already positioned by the scan into the buffer.
			ScanLoadPtmachine()
			' maxRows -1 never equals rowsRead, so there is no limit; maxRows 0 reads nothing.
			' With 25 rows and maxRows 10, the loop stops after the 10th add.
			Do While (RcdFound40 <> 0) AndAlso (rowsRead <> maxRows)
				rowsRead += 1
				LoadRowPtmachine()
				CreateNewRowPtmachine()
				ScanNextPtmachine()
			Loop
		End If
		' Reports found when at least one row was added, even though the final ScanNextPtmachine
		' has cleared the flag.
		If rowsRead > 0 Then
			RcdFound40 = 1
		End If
		ScanEndPtmachine()
		' Points rowptMachine at the last table row instead of the leftover unused buffer.
		If ptMachineSet.ptMachine.Count > 0 Then
			rowptMachine = ptMachineSet.ptMachine.Item(ptMachineSet.ptMachine.Count - 1)
		End If
	End Sub

	''' <summary>
	''' No new row is created here, because the caller already placed the key in rowptMachine for
	''' ScanByMachineID.
	''' </summary>
	Private Sub LoadByMachineID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim EnforceConstraints As Boolean = ptMachineSet.EnforceConstraints
		ptMachineSet.ptMachine.BeginLoadData()
		ScanByMachineID(startRow, maxRows)
		ptMachineSet.ptMachine.EndLoadData()
		ptMachineSet.EnforceConstraints = EnforceConstraints
		If ptMachineSet.ptMachine.Count > 0 Then
			rowptMachine = ptMachineSet.ptMachine.Item(ptMachineSet.ptMachine.Count - 1)
		End If
	End Sub

	Private Sub AddRowPtmachine()
		ptMachineSet.ptMachine.AddptMachineRow(rowptMachine)
	End Sub

#End Region

#Region " ptMachine "
#Region " Events "

	Public Delegate Sub ptMachineUpdateEventHandler(ByVal sender As Object, ByVal e As ptMachineEventArgs)

	''' <summary>
	''' Raised after each insert, update or delete statement runs, inside the open transaction.
	''' </summary>
	Public Event ptMachineUpdated As ptMachineUpdateEventHandler


	''' <summary>
	''' ptMachineUpdatedEvent is the backing field Visual Basic creates for the event; it is Nothing
	''' when no handler is attached.
	''' </summary>
	Private Sub OnptMachineUpdated(ByVal e As ptMachineEventArgs)
		If Not ptMachineUpdatedEvent Is Nothing Then
			RaiseEvent ptMachineUpdated(Me, e)
		End If
	End Sub

	''' <summary>
	''' Raised before each write, with the row and the statement type about to run.
	''' </summary>
	Public Event ptMachineUpdating As ptMachineUpdateEventHandler

	Private Sub OnptMachineUpdating(ByVal e As ptMachineEventArgs)
		If Not ptMachineUpdatingEvent Is Nothing Then
			RaiseEvent ptMachineUpdating(Me, e)
		End If
	End Sub

	''' <summary>
	''' Carries the row and statement type to event handlers. The adapter keeps its own reference to
	''' the row, so assigning Row in a handler does not change which row is saved.
	''' </summary>
	Public Class ptMachineEventArgs
		Inherits EventArgs

		Private m_statementType As StatementType
		Private m_dataRow As ptMachineDataSet.ptMachineRow
		Public Sub New(ByVal row As ptMachineDataSet.ptMachineRow, ByVal statementType As StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub

		Public ReadOnly Property StatementType() As StatementType
			Get
				Return m_statementType
			End Get
		End Property

		Public Property Row() As ptMachineDataSet.ptMachineRow
			Get
				Return m_dataRow
			End Get
			Set(ByVal Value As ptMachineDataSet.ptMachineRow)
				m_dataRow = Value
			End Set
		End Property
	End Class
#End Region
#Region " Exceptions "
	''' <summary>
	''' Thrown by the Fill overloads that take a key when no ptMachine row matches.
	''' </summary>
	<Serializable()> _
	Public Class ptMachineNotFoundException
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
	''' Thrown by the concurrency check when the UPDLOCK read reports the row as locked.
	''' </summary>
	<Serializable()> _
	Public Class ptMachineDataLockedException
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
	''' Thrown when the row has disappeared or its stored values differ from the originals captured
	''' by ReadRowPtmachine.
	''' </summary>
	<Serializable()> _
   Public Class ptMachineDataChangedException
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

	''' <summary>
	''' Thrown when a delete is refused because ptPatientTherapyInfo rows still reference the
	''' machine.
	''' </summary>
	<Serializable()> _
   Public Class ptPatientTherapyInfoInvalidDeleteException
		Inherits Deklarit.InvalidDeleteException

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
#End Region

#Region " Method-Level Variables For Transactions "

    ''' <summary>
    ''' 1 when the last scan or key lookup found a row, 0 otherwise; FillByMachineID's result is
    ''' read from it.
    ''' </summary>
    Private RcdFound40 As Short
    Private IsModified As Short
    Dim recordCount As Integer
    Dim m_TopRowCount As Integer
    Dim scmdbuf As String
    Dim m_WhereString As String
    Dim sWhereSep As String
    ''' <summary>
    ''' True while Update is handling a deleted row; it is set by ReadRowPtmachine.
    ''' </summary>
    Dim _Gxremove As Boolean
    ''' <summary>
    ''' Statement type of the current step. Insert makes the concurrency check skip, and the value
    ''' is passed to the Updating event.
    ''' </summary>
    Dim Gx_mode As StatementType
    Dim sMode40 As StatementType

#End Region

#Region " Transaction Support "

	Private resourceManager As System.Resources.ResourceManager
	''' <summary>
	''' Supplies the table's display name for exception messages, loaded from the "Tables" resource
	''' in the executing assembly.
	''' </summary>
	Private resourceManagerTables As System.Resources.ResourceManager
	Dim dsDefault As DataStore
	''' <summary>
	''' Set only by Update; the insert, update, delete and concurrency steps all run on this
	''' transactional connection.
	''' </summary>
	Dim connDefault As ReadWriteConnection
    ''' <summary>
    ''' Values of the row as loaded, captured by ReadRowPtmachine and compared by
    ''' CheckOptimisticConcurrencyPtmachine against the database.
    ''' </summary>
    Dim m__MachineNameOriginal As Object
    Dim m__MachineActiveOriginal As Object

#End Region

#Region " Method-Level Select Commands "

	''' <summary>
	''' Reader and connection used only by GetInternalRecordCount.
	''' </summary>
	Dim connptMachineSelect1 As ReadOnlyConnection
	Dim cmptMachineSelect1 As ReadOnlyCommand
	Dim ptMachineSelect1 As IDataReader
	''' <summary>
	''' Reader, command and connection shared across ScanStart, ScanByMachineID, ScanNext, ScanLoad
	''' and ScanEnd for the life of one scan.
	''' </summary>
	Dim connptMachineSelect4 As ReadOnlyConnection
	Dim cmptMachineSelect4 As ReadOnlyCommand
	Dim ptMachineSelect4 As IDataReader

#End Region

#Region " Method-Level Constant Strings "
    ''' <summary>
    ''' Reads use NOLOCK, which may return rows from uncommitted transactions.
    ''' </summary>
    Private Const GXSC0 As String = "SELECT COUNT(*) FROM [ptMachine] WITH (NOLOCK) "
    Private Const GXSC1 As String = "SELECT [MachineID], [MachineName], [MachineActive] FROM [ptMachine] WITH (NOLOCK) WHERE [MachineID] = @MachineID "
    ''' <summary>
    ''' UPDLOCK keeps the re-read row locked until the transaction ends, so no other writer can
    ''' change it between the check and the write.
    ''' </summary>
    Private Const GXSC2 As String = "SELECT [MachineID], [MachineName], [MachineActive] FROM [ptMachine] WITH (UPDLOCK) WHERE [MachineID] = @MachineID "
    ''' <summary>
    ''' Returns the new identity value in the same round trip as the insert.
    ''' </summary>
    Private Const GXSC3 As String = "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES (@MachineName, @MachineActive); SELECT SCOPE_IDENTITY()"
    Private Const GXSC4 As String = "UPDATE [ptMachine] SET [MachineName]=@MachineName, [MachineActive]=@MachineActive  WHERE [MachineID] = @MachineID"
    Private Const GXSC5 As String = "DELETE FROM [ptMachine]  WHERE [MachineID] = @MachineID"
    Private Const GXSC6 As String = "SELECT TOP 1 [PatientTherapyInfoID] FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [MachineID] = @MachineID "

#End Region

#Region " Constructor / Initializer "

    ''' <summary>
    ''' Resets the per-operation state so no flag, original value or SQL text carries over from an
    ''' earlier call.
    ''' </summary>
    Private Sub Initialize()
        ' Method-Level variables initializing
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
        RcdFound40 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__MachineNameOriginal = New Object
        m__MachineActiveOriginal = New Object
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0

        ' Transaction variables initializing
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' Picks up a transaction that other code stored in the thread's named data slot, so
            ' this adapter's writes can share it.
            Transaction = DirectCast(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If

    End Sub

	''' <summary>
	''' Disposes the DataStore built by InitializeMembers; each public method calls it in Finally,
	''' or before throwing.
	''' </summary>
	Protected Sub Cleanup()

		dsDefault.Dispose()

	End Sub

#End Region

End Class
