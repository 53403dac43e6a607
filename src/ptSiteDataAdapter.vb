' Loads rows of the ptSite table into a typed ptSiteDataSet and writes the dataset's changes back
' to SQL Server, implementing IDataAdapter on top of a Deklarit DataStore. Each public operation
' calls InitializeMembers to build a fresh DataStore and reset the shared state, then calls
' Cleanup to dispose it, usually in a Finally block, so the fields only hold meaning during one
' call. Reads go through a scan chain: ScanStartPtsite or ScanBySiteID runs the query,
' ScanLoadPtsite copies the current reader row into rowptSite, and LoadDataPtsite adds rows and
' advances with ScanNextPtsite until the reader or the page runs out. Update walks the changed
' rows inside one transaction, compares each with the database's current values, and raises
' ptSiteUpdating before and ptSiteUpdated after each write.
Imports System.Data.Common
Imports System.Globalization
Imports Deklarit
Imports Deklarit.Data

''' <summary>
''' The current row, mode, reader and connection all live in fields that each call overwrites, so
''' one instance cannot serve two calls at the same time.
''' </summary>
Public Class ptSiteDataAdapter
    Implements IDataAdapter
    Implements IptSiteDataAdapter

    ''' <summary>
    ''' Dataset the current call reads into or writes from. InitializeMembers replaces it with an
    ''' empty set, so each public method assigns it only after calling InitializeMembers.
    ''' </summary>
    Private ptSiteSet As ptSiteDataSet
    ''' <summary>
    ''' Transaction supplied by the caller. When it is absent or has no connection, Initialize
    ''' replaces it with the transaction stored in the thread's named data slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Row currently being filled or written. Scans fill a detached new row and then add it to the
    ''' table. Update points it at each changed row, or at a copy of the original values for a
    ''' deleted row.
    ''' </summary>
    Private rowptSite As ptSiteDataSet.ptSiteRow
    ''' <summary>
    ''' Created lazily by GetFillParameters. When its single SiteID parameter has a Value,
    ''' Fill(ptSiteDataSet) loads only that site.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    ''' <summary>
    ''' Column list shared by both scans. Its order (SiteID, SiteDescription, SiteIsActive) must
    ''' match the ordinals 0, 1 and 2 read in ScanLoadPtsite.
    ''' </summary>
    Private ReadOnly m_SelectString32 As String

    Public Sub New()
        MyBase.New()
        m_SelectString32 = "TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive]"
    End Sub

    ''' <summary>
    ''' Resets per-call state and opens a new DataStore, and each public method pairs it with
    ''' Cleanup. Initialize runs first so that the thread's transaction is resolved before the store
    ''' is created.
    ''' </summary>
    Private Sub InitializeMembers()
        ptSiteSet = New ptSiteDataSet()
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    ''' <summary>
    ''' Passed to GetReadWriteConnection in Update, so a value set here before Update is what that
    ''' connection receives.
    ''' </summary>
    Public Property Transaction() As IDbTransaction

        Get
            Return daCurrentTransaction
        End Get

        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set

    End Property

    '
    ' MissingMappingAction
    '
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction

        Get
            ' Fixed value; the setter below keeps nothing.
            Return System.Data.MissingMappingAction.Passthrough
        End Get

        Set(ByVal Value As System.Data.MissingMappingAction)

        End Set

    End Property

    '
    ' MissingSchemaAction
    '
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction

        Get
            ' Fixed value; assignments are discarded.
            Return System.Data.MissingSchemaAction.Ignore
        End Get

        Set(ByVal Value As System.Data.MissingSchemaAction)

        End Set

    End Property


    '
    ' TableMappings
    '
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements IDataAdapter.TableMappings

        Get
            Dim oTableMappings As DataTableMappingCollection

            ' A new empty collection is built on each read, so any mappings a caller adds are not
            ' kept.
            oTableMappings = New DataTableMappingCollection()
            Return oTableMappings
        End Get

    End Property

    '
    ' FillSchema
    '
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements IDataAdapter.FillSchema
        ' No schema is read from the database; the dataset's existing tables are copied into an
        ' array. An empty dataset gives a zero-length array, because the upper bound is Count - 1
        ' = -1.
        Dim arrayDataTables(dataSet.Tables.Count - 1) As DataTable

        dataSet.Tables.CopyTo(arrayDataTables, 0)
        Return arrayDataTables

    End Function

    '
    ' Fill
    '
    Public Overridable Function Fill(ByVal dataSet As ptSiteDataSet, ByVal dataRecord As IDataRecord) As Integer
        ' The record's SiteID value must convert to Long. Only that one site is loaded, and an
        ' absent site throws.
        Return Fill(dataSet, CType(dataRecord.Item("SiteID"), Long))
    End Function

    Public Overridable Function Fill(ByVal dataSet As ptSiteDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CType(dataRecord.Item("SiteID"), Long))
    End Function

    ''' <summary>
    ''' Returns how many rows this call added to the first table, by comparing the row count before
    ''' and after. Throws ptSiteNotFoundException when no row has the key, so callers never get a
    ''' silent zero.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As ptSiteDataSet, ByVal siteID As Long) As Integer Implements IptSiteDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Dim found As Boolean
        '
        found = Me.FillBySiteID(dataSet, siteID)
        If Not found Then
            Throw New ptSiteNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptSite")))
        End If
        '
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    Public Overridable Function Fill(ByVal dataSet As ptSiteDataSet) As Integer Implements IptSiteDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' The parameter path delegates to the single-site Fill and inherits its throw on a missing
        ' site; otherwise all rows are read. Example: with 3 rows already present and 5 loaded,
        ' the result is 8 - 3 = 5.
        If Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing Then
            ' A SiteID parameter obtained from GetFillParameters restricts Fill to that one site.
            ' Its Value, when set, must parse as a Long.
            Me.Fill(dataSet, Long.Parse((Me.fillDataParameters(0).Value.ToString)))
        Else

            Try
                InitializeMembers()
                ptSiteSet = dataSet
                ' startRow 0 with maxRows -1 means no paging. The query gets no TOP clause, and
                ' LoadDataPtsite's counter never equals -1, so every row is loaded.
                LoadChildPtsite(0, -1)
                ' Marks the loaded rows Unchanged so that a later Update does not try to insert
                ' them again.
                dataSet.AcceptChanges()

            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    '
    ' FillBySiteID
    '
    Public Overridable Function FillBySiteID(ByVal dataSet As ptSiteDataSet, ByVal siteID As Long) As Boolean Implements IptSiteDataAdapter.FillBySiteID

        ' Returns True when a row with the key was loaded. The key goes on a detached new row
        ' because ScanBySiteID binds @SiteID from rowptSite. The scan then fills that same row and
        ' adds it to the table.
        InitializeMembers()
        ptSiteSet = dataSet
        rowptSite = ptSiteSet.ptSite.NewptSiteRow()
        rowptSite.SiteID = siteID
        Try
            LoadBySiteID(0, -1)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try

        ' LoadDataPtsite leaves RcdFound32 at 1 when at least one row was added.
        If RcdFound32 = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IptSiteDataAdapter.Fill
        ' A typed dataset is filled in place. Any other DataSet gets a temporary ptSiteDataSet
        ' that is filled and merged into it, and the result is that temporary set's row count
        ' rather than a before/after difference.
        ptSiteSet = TryCast(dataSet, ptSiteDataSet)
        If Not ptSiteSet Is Nothing Then
            Return Fill(ptSiteSet)
        Else
            ptSiteSet = New ptSiteDataSet()
            Fill(ptSiteSet)
            dataSet.Merge(ptSiteSet)
            Return ptSiteSet.Tables(0).Rows.Count
        End If
    End Function

    '
    ' FillPage
    '
    Public Overridable Function FillPage(ByVal dataSet As ptSiteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptSiteDataAdapter.FillPage
        ' Loads up to maxRows rows after skipping startRow rows in SiteID order. A negative
        ' maxRows loads everything, and maxRows 0 loads nothing (TOP 0, or a zero page size).
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        ptSiteSet = dataSet
        Try
            LoadChildPtsite(startRow, maxRows)
            dataSet.AcceptChanges()


        Finally
            Cleanup()
        End Try
        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    Public Overridable Function GetRecordCount() As Integer Implements IptSiteDataAdapter.GetRecordCount

        Dim count As Integer

        Try
            InitializeMembers()
            ' Counts the rows of ptSite without loading them into any dataset.
            count = GetInternalRecordCount()

        Finally
            Cleanup()
        End Try

        Return count

    End Function


    Private recordCount As Integer
    Private connptSiteSelect1 As ReadOnlyConnection
    Private cmptSiteSelect1 As ReadOnlyCommand
    Private ptSiteSelect1 As IDataReader

    '
    ' Get the record count.
    '
    Private Function GetInternalRecordCount() As Integer
        Dim cmdbuf As String

        connptSiteSelect1 = dsDefault.GetReadOnlyConnection()
        '
        cmdbuf = "SELECT COUNT(*) FROM [ptSite] WITH (NOLOCK) "

        cmptSiteSelect1 = connptSiteSelect1.GetCommand(cmdbuf, False)

        ptSiteSelect1 = cmptSiteSelect1.FetchData()

        If ptSiteSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptSiteSelect1.GetInt32(0)
        End If

        ptSiteSelect1.Close()
        dsDefault.CloseConnection(connptSiteSelect1)

        Return recordCount
    End Function

    '
    ' GetFillParameters
    '

    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters


        ' The array is created once and cached. A caller sets Value on the returned parameter, and
        ' the next Fill(ptSiteDataSet) reads that same object.
        If (Me.fillDataParameters Is Nothing) Then
            ' The factory is looked up by provider invariant name, so the SqlClient provider must
            ' be registered.
            Dim factory As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim dbParameterSiteID As DbParameter = factory.CreateParameter()
            dbParameterSiteID.ParameterName = "SiteID"
            dbParameterSiteID.DbType = DbType.Int64
            '
            Me.fillDataParameters = New DbParameter() {dbParameterSiteID}
        End If
        '
        Return Me.fillDataParameters

    End Function

    '
    ' Update
    '

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IptSiteDataAdapter.Update

        InitializeMembers()
        ptSiteSet = TryCast(dataSet, ptSiteDataSet)
        ' Every read and write of the batch below runs on this connection, which receives
        ' Transaction as Initialize left it.
        connDefault = dsDefault.GetReadWriteConnection(Transaction)

        If Not ptSiteSet Is Nothing Then
            Try
                ' Every row is written in one transaction. Any exception, including one thrown by
                ' a ptSiteUpdating or ptSiteUpdated handler, rolls back the rows written so far
                ' and is rethrown.
                connDefault.BeginTransaction()
                For Each row As ptSiteDataSet.ptSiteRow In ptSiteSet.ptSite
                    rowptSite = row
                    ' Rows that Helpers.IsRowChanged does not report as changed are skipped.
                    If Not Helpers.IsRowChanged(rowptSite) Then
                        Continue For
                    End If
                    ' Must run before the branch below. It captures the original values for the
                    ' concurrency check and sets _Gxremove for deleted rows.
                    Call ReadRowPtsite()
                    If rowptSite.RowState = DataRowState.Added Then
                        Call InsertPtsite()
                    Else
                        If _Gxremove Then
                            Call Delete()
                        Else
                            Call UpdatePtsite()
                        End If
                    End If
                Next
                connDefault.Commit()
                ' AcceptChanges runs only after Commit, so a failed batch leaves the row states in
                ' place for another attempt.
                dataSet.AcceptChanges()
            Catch ex As Exception
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else

            ' A dataset that is not a ptSiteDataSet is rejected after the store opened above is
            ' disposed.
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))

        End If
        Return 0
    End Function

    '
    ' LoadRowPtsite
    '
    Private Sub LoadRowPtsite()
        Call AddRowPtsite()
    End Sub

    '
    ' ReadRow
    '
    Private Sub ReadRowPtsite()
        ' Gx_mode follows the row state; Delete later sets it to Delete explicitly.
        Gx_mode = Utils.Mode.FromRowState(Me.rowptSite.RowState)
        ' Added rows have no Original version, so their current values are captured. For other
        ' rows, the Original values are what the database should still hold if nobody else changed
        ' the row.
        If Not rowptSite.RowState = DataRowState.Added Then
            m__SiteDescriptionOriginal = rowptSite.Item("SiteDescription", DataRowVersion.Original)
        Else
            m__SiteDescriptionOriginal = rowptSite.Item("SiteDescription")
        End If
        If Not rowptSite.RowState = DataRowState.Added Then
            m__SiteIsActiveOriginal = rowptSite.Item("SiteIsActive", DataRowVersion.Original)
        Else
            m__SiteIsActiveOriginal = rowptSite.Item("SiteIsActive")
        End If
        _Gxremove = (rowptSite.RowState = DataRowState.Deleted)
        If _Gxremove Then
            ' A deleted row's current values cannot be read, so a copy carrying the original
            ' values is used for the delete statement and the events.
            rowptSite = CType(Utils.DataSetUtil.CloneOriginalDataRow(Me.rowptSite), ptSiteDataSet.ptSiteRow)
        End If
    End Sub

    '
    ' GetByPrimaryKey
    '
    Private Sub GetByPrimaryKey()
        ' Reads the row whose SiteID equals rowptSite's SiteID into rowptSite, and sets RcdFound32
        ' to 1 when found or 0 when not.
        Dim cmdbuf As String
        Dim connptSiteSelect2 As ReadOnlyConnection
        Dim cmptSiteSelect2 As ReadOnlyCommand
        Dim ptSiteSelect2 As IDataReader
        connptSiteSelect2 = dsDefault.GetReadOnlyConnection()
        cmdbuf = "SELECT [SiteID], [SiteDescription], [SiteIsActive] FROM [ptSite] WITH (NOLOCK) WHERE [SiteID] = @SiteID "

        cmptSiteSelect2 = connptSiteSelect2.GetCommand(cmdbuf, False)
        ' Parameters are added only when the command has none, so a command that comes back with
        ' its list already built keeps it.
        If cmptSiteSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteSelect2.SetParameter(0, rowptSite.Item("SiteID"))
        ptSiteSelect2 = cmptSiteSelect2.FetchData()

        If cmptSiteSelect2.HasMoreRows Then
            RcdFound32 = 1
            rowptSite.Item("SiteID") = dsDefault.Db.GetInt64(ptSiteSelect2, 0)
            rowptSite.Item("SiteDescription") = dsDefault.Db.GetString(ptSiteSelect2, 1)
            rowptSite.Item("SiteIsActive") = dsDefault.Db.GetBoolean(ptSiteSelect2, 2)
            sMode32 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode32
        Else
            RcdFound32 = 0
        End If
        ptSiteSelect2.Close()
        dsDefault.CloseConnection(connptSiteSelect2)
    End Sub

    '
    ' CheckOptimisticConcurrency
    '
    Private Sub CheckOptimisticConcurrencyPtsite()
        Dim cmdbuf As String
        Dim cmptSiteSelect3 As ReadWriteCommand
        Dim ptSiteSelect3 As IDataReader
        ' An insert has no earlier row to compare, so only updates and deletes are checked. The
        ' UPDLOCK read runs inside the write transaction, so the lock lasts until commit or
        ' rollback.
        If Not Gx_mode = StatementType.Insert Then
            cmdbuf = "SELECT [SiteID], [SiteDescription], [SiteIsActive] FROM [ptSite] WITH (UPDLOCK) WHERE [SiteID] = @SiteID "
            cmptSiteSelect3 = connDefault.GetCommand(cmdbuf, False)
            If cmptSiteSelect3.IDbCommand.Parameters.Count = 0 Then
                cmptSiteSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
            End If
            cmptSiteSelect3.SetParameter(0, rowptSite.Item("SiteID"))
            ptSiteSelect3 = cmptSiteSelect3.FetchData()
            ' When the command reports the row as locked, the reader is closed before the
            ' exception is thrown.
            If cmptSiteSelect3.Locked Then
                ptSiteSelect3.Close()
                Throw New ptSiteDataLockedException(String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("lock"), resourceManagerTables.GetString("ptSite")))
            End If
            ' Throws when the row is gone, or when either non-key column differs from the value
            ' ReadRowPtsite captured. Example: a row loaded with description North that another
            ' user changed to South fails here, and Update rolls back the whole batch.
            If ((cmptSiteSelect3.HasMoreRows = False) OrElse Not ((Utils.StringUtil.ObjectStringEquals(m__SiteDescriptionOriginal, dsDefault.Db.GetString(ptSiteSelect3, 1)) AndAlso m__SiteIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(ptSiteSelect3, 2))))) Then
                ptSiteSelect3.Close()
                Throw New ptSiteDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptSite")))
            End If
            ptSiteSelect3.Close()
        End If

    End Sub

    '
    ' Insert
    '
    Private Sub InsertPtsite()
        ' The concurrency check returns at once in Insert mode. AfterConfirmPtsite raises
        ' ptSiteUpdating before the statement runs.
        CheckOptimisticConcurrencyPtsite()
        Call AfterConfirmPtsite()
        Dim cmdbuf As String
        Dim cmptSiteInsert As ReadWriteCommand
        Dim ptSiteInsert As IDataReader

        ' SiteID is not inserted; SCOPE_IDENTITY returns the key generated by this insert in the
        ' same batch.
        cmdbuf = "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES (@SiteDescription, @SiteIsActive); SELECT SCOPE_IDENTITY()"
        cmptSiteInsert = connDefault.GetCommand(cmdbuf, False)
        If cmptSiteInsert.IDbCommand.Parameters.Count = 0 Then
            cmptSiteInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteDescription", DbType.AnsiString, 150))
            cmptSiteInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteIsActive", DbType.Boolean))
        End If
        cmptSiteInsert.ErrorMask = cmptSiteInsert.ErrorMask Or ErrorMask.DuplicateKeyError
        cmptSiteInsert.SetParameter(0, rowptSite.Item("SiteDescription"))
        cmptSiteInsert.SetParameter(1, rowptSite.Item("SiteIsActive"))
        ptSiteInsert = cmptSiteInsert.FetchData()
        ' SCOPE_IDENTITY comes back as a decimal, so it is converted to Long and written into the
        ' row, which gives the caller the new key.
        rowptSite.SiteID = Convert.ToInt64(ptSiteInsert.GetDecimal(0))
        ptSiteInsert.Close()
        OnptSiteUpdated(New ptSiteEventArgs(rowptSite, StatementType.Insert))
        Call EndLevelPtsite()
    End Sub

    '
    ' Update
    '
    Private Sub UpdatePtsite()
        CheckOptimisticConcurrencyPtsite()
        Call AfterConfirmPtsite()
        Dim cmdbuf As String
        Dim cmptSiteUpdate As ReadWriteCommand
        ' The WHERE clause matches on SiteID only; stale data is caught by the concurrency check
        ' run just before.
        cmdbuf = "UPDATE [ptSite] SET [SiteDescription]=@SiteDescription, [SiteIsActive]=@SiteIsActive  WHERE [SiteID] = @SiteID"
        cmptSiteUpdate = connDefault.GetCommand(cmdbuf, False)
        If cmptSiteUpdate.IDbCommand.Parameters.Count = 0 Then
            cmptSiteUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteDescription", DbType.AnsiString, 150))
            cmptSiteUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteIsActive", DbType.Boolean))
            cmptSiteUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteUpdate.SetParameter(0, rowptSite.Item("SiteDescription"))
        cmptSiteUpdate.SetParameter(1, rowptSite.Item("SiteIsActive"))
        cmptSiteUpdate.SetParameter(2, rowptSite.Item("SiteID"))
        cmptSiteUpdate.ExecuteStmt()
        OnptSiteUpdated(New ptSiteEventArgs(rowptSite, StatementType.Update))
        Call EndLevelPtsite()
    End Sub

    '
    ' Delete
    '
    Private Sub Delete()
        ' The mode is set to Delete so that the concurrency check and the ptSiteUpdating event
        ' both see a delete.
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyPtsite()
        Call AfterConfirmPtsite()
        Dim cmdbuf As String
        Dim cmptSiteDelete As ReadWriteCommand
        cmdbuf = "DELETE FROM [ptSite]  WHERE [SiteID] = @SiteID"
        cmptSiteDelete = connDefault.GetCommand(cmdbuf, False)
        If cmptSiteDelete.IDbCommand.Parameters.Count = 0 Then
            cmptSiteDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteDelete.ErrorMask = cmptSiteDelete.ErrorMask Or ErrorMask.NoRecordError
        cmptSiteDelete.SetParameter(0, rowptSite.Item("SiteID"))
        cmptSiteDelete.ExecuteStmt()
        ' A foreign-key failure becomes ptPatientInvalidDeleteException when a ptPatient row still
        ' references this SiteID.
        If cmptSiteDelete.ForeignKeyError Then
            CheckDeleteErrorsPtsite()
        End If
        OnptSiteUpdated(New ptSiteEventArgs(rowptSite, StatementType.Delete))
        rowptSite.Delete()
        sMode32 = Gx_mode
        Gx_mode = StatementType.Delete
        Call EndLevelPtsite()
        Gx_mode = sMode32
    End Sub

    '
    ' Check Errors
    '
    Private Sub CheckDeleteErrorsPtsite()
        ' Looks for any ptPatient row with this SiteID, using a separate read-only connection.
        ' Finding one throws after closing that connection; otherwise the method returns and the
        ' delete continues.
        Dim cmdbuf As String
        Dim connptSiteSelect4 As ReadOnlyConnection
        Dim cmptSiteSelect4 As ReadOnlyCommand
        Dim ptSiteSelect4 As IDataReader
        connptSiteSelect4 = dsDefault.GetReadOnlyConnection()
        cmdbuf = "SELECT TOP 1 [PatientID] " & _
            "FROM [ptPatient] WITH (NOLOCK) WHERE [SiteID] = @SiteID "
        cmptSiteSelect4 = connptSiteSelect4.GetCommand(cmdbuf, False)
        If cmptSiteSelect4.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteSelect4.SetParameter(0, rowptSite.Item("SiteID"))
        ptSiteSelect4 = cmptSiteSelect4.FetchData()
        If cmptSiteSelect4.HasMoreRows Then
            ptSiteSelect4.Close()
            dsDefault.CloseConnection(connptSiteSelect4)
            Throw New ptPatientInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatient"))
        End If

        ptSiteSelect4.Close()
        dsDefault.CloseConnection(connptSiteSelect4)
    End Sub

    Private Sub EndLevelPtsite()
        ' Cleared after each written row.
        IsModified = 0
    End Sub

    '
    ' ScanStart
    '
    Private Sub ScanBySiteID(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Builds the query the same way ScanStartPtsite does, but filtered by @SiteID bound from
        ' rowptSite's SiteID, so the caller must set that key first.
        connptSiteSelect4 = dsDefault.GetReadOnlyConnection()
        Me.m_WhereString = " WHERE TM1.[SiteID] = @SiteID"
        '
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID]"
            Else
                ' An empty filter needs WHERE before the NOT IN clause, while a present filter
                ' needs AND.
                If String.Compare(Me.m_WhereString.TrimEnd(CChar(" ")), "".TrimEnd(CChar(" ")), False, CultureInfo.CurrentCulture) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                Dim Count As Integer = GetInternalRecordCount()
                ' Rows left for the page. With Count 12, startRow 10 and maxRows 5: 12 >= 15
                ' fails, 12 >= 10 holds, so the page has 12 - 10 = 2 rows. With startRow 20 it is
                ' 0.
                m_TopRowCount = CType(IIf(Count >= startRow + maxRows, maxRows, IIf(Count >= startRow, Count - startRow, 0)), Integer)

                ' An empty page returns here before any query runs, so no rows are loaded.
                If m_TopRowCount = 0 Then Exit Sub
                ' Pages by nested TOP. The innermost query takes the first startRow keys, the
                ' middle query takes the next maxRows keys not among them, and the outer query
                ' reads those rows in SiteID order.
                scmdbuf = "SELECT " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK) WHERE TM1.[SiteID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[SiteID]  FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & Me.sWhereSep & "TM1.[SiteID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[SiteID]  FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID]) ORDER BY TM1.[SiteID]) ORDER BY TM1.[SiteID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID] "
        End If
        cmptSiteSelect4 = connptSiteSelect4.GetCommand(scmdbuf, False)
        If cmptSiteSelect4.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteSelect4.SetParameter(0, rowptSite.Item("SiteID"))
        ptSiteSelect4 = cmptSiteSelect4.FetchData()
        RcdFound32 = 0
        ScanLoadPtsite()
        LoadDataPtsite(maxRows)
    End Sub

    ''' <summary>
    ''' Scan state shared by ScanStart/ScanBySiteID, ScanNext, ScanLoad and ScanEnd. The reader and
    ''' connection stay open across those calls until ScanEndPtsite closes them.
    ''' </summary>
    Private m_TopRowCount As Integer
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private connptSiteSelect4 As ReadOnlyConnection
    Private cmptSiteSelect4 As ReadOnlyCommand
    Private ptSiteSelect4 As IDataReader
    '
    ' ScanStart
    '
    Private Sub ScanStartPtsite(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Opens a reader over the whole table for Fill and FillPage. Example: startRow 0 and
        ' maxRows 10 give SELECT TOP 10 over all columns, ordered by SiteID.
        connptSiteSelect4 = dsDefault.GetReadOnlyConnection()
        Me.m_WhereString = ""
        '
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID]"
            Else
                If String.Compare(Me.m_WhereString.TrimEnd(CChar(" ")), "".TrimEnd(CChar(" ")), False, CultureInfo.CurrentCulture) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                Dim Count As Integer = GetInternalRecordCount()
                m_TopRowCount = CType(IIf(Count >= startRow + maxRows, maxRows, IIf(Count >= startRow, Count - startRow, 0)), Integer)

                If m_TopRowCount = 0 Then Exit Sub
                ' Same three-level paging as in ScanBySiteID, with no filter, so the middle query
                ' always opens with WHERE.
                scmdbuf = "SELECT " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK) WHERE TM1.[SiteID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[SiteID]  FROM [ptSite] TM1 WITH (NOLOCK) WHERE TM1.[SiteID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[SiteID]  FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID]) ORDER BY TM1.[SiteID]) ORDER BY TM1.[SiteID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString32 & " FROM [ptSite] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[SiteID] "
        End If
        cmptSiteSelect4 = connptSiteSelect4.GetCommand(scmdbuf, False)
        ptSiteSelect4 = cmptSiteSelect4.FetchData()
        ' ScanLoadPtsite copies the first row, if any, into rowptSite and sets RcdFound32, which
        ' LoadDataPtsite then tests before looping.
        RcdFound32 = 0
        ScanLoadPtsite()
        LoadDataPtsite(maxRows)
    End Sub

    '
    ' ScanNext
    '
    Private Sub ScanNextPtsite()
        ' Advances the reader and records whether a row exists, so that ScanLoadPtsite knows
        ' whether to copy it.
        cmptSiteSelect4.HasMoreRows = ptSiteSelect4.Read()
        RcdFound32 = 0
        ScanLoadPtsite()
    End Sub

    '
    ' ScanLoad
    '
    Private Sub ScanLoadPtsite()
        ' Copies the columns by ordinal into rowptSite. When no row remains, RcdFound32 stays 0,
        ' which ends the loop in LoadDataPtsite.
        Gx_mode = StatementType.Select
        If cmptSiteSelect4.HasMoreRows Then
            RcdFound32 = 1
            rowptSite.Item("SiteID") = dsDefault.Db.GetInt64(ptSiteSelect4, 0)
            rowptSite.Item("SiteDescription") = dsDefault.Db.GetString(ptSiteSelect4, 1)
            rowptSite.Item("SiteIsActive") = dsDefault.Db.GetBoolean(ptSiteSelect4, 2)
        End If
    End Sub

    '
    ' ScanEnd
    '
    Private Sub ScanEndPtsite()
        ptSiteSelect4.Close()
        dsDefault.CloseConnection(connptSiteSelect4)
    End Sub

    Private Sub AfterConfirmPtsite()
        ' Raised after the concurrency check and before the SQL statement, with the mode the
        ' statement will use.
        OnptSiteUpdating(New ptSiteEventArgs(Me.rowptSite, Gx_mode))
    End Sub

    Private Sub CreateNewRowPtsite()
        ' The new row is detached and joins the table only through AddRowPtsite.
        rowptSite = ptSiteSet.ptSite.NewptSiteRow()
    End Sub

    '
    ' LoadChildStatement
    '
    Private Sub LoadChildPtsite(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowPtsite()
        '
        Dim oldEnforce As Boolean = ptSiteSet.EnforceConstraints
        ptSiteSet.ptSite.BeginLoadData()
        ScanStartPtsite(startRow, maxRows)
        ptSiteSet.ptSite.EndLoadData()
        ptSiteSet.EnforceConstraints = oldEnforce
        '
    End Sub

    '
    ' LoadDataStatement
    '
    Private Sub LoadDataPtsite(ByVal maxRows As Integer)
        ' Each pass adds the current row, makes a fresh row and advances the reader. Example: with
        ' 3 reader rows and maxRows 2, 2 rows are added and the third stays unread; with maxRows
        ' -1 all 3 are added. The fresh row made after the last pass is never added.
        Dim numRecords As Integer = 0
        If Not RcdFound32 = 0 Then
            ScanLoadPtsite()
            While Not RcdFound32 = 0 AndAlso Not numRecords = maxRows
                numRecords = numRecords + 1
                LoadRowPtsite()
                CreateNewRowPtsite()
                ScanNextPtsite()
            End While
        End If
        ' Set back to 1 when any row was added, because the final ScanNextPtsite left it at 0.
        ' FillBySiteID relies on this value.
        If numRecords > 0 Then
            RcdFound32 = 1
        End If
        ' Closes the reader and the connection the scan opened.
        ScanEndPtsite()
        If ptSiteSet.ptSite.Count > 0 Then
            ' Leaves rowptSite on the last row in the table instead of the unused fresh row.
            rowptSite = ptSiteSet.ptSite.Item(ptSiteSet.ptSite.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Single-site counterpart of LoadChildPtsite: it applies the same load-data bracketing around
    ''' ScanBySiteID.
    ''' </summary>
    Private Sub LoadBySiteID(ByVal startRow As Integer, ByVal maxRows As Integer)
        '
        Dim oldEnforce As Boolean = ptSiteSet.EnforceConstraints
        ptSiteSet.ptSite.BeginLoadData()
        ScanBySiteID(startRow, maxRows)
        ptSiteSet.ptSite.EndLoadData()
        ptSiteSet.EnforceConstraints = oldEnforce
        If ptSiteSet.ptSite.Count > 0 Then
            rowptSite = ptSiteSet.ptSite.Item(ptSiteSet.ptSite.Count - 1)
        End If
    End Sub

    Private Sub AddRowPtsite()
        ptSiteSet.ptSite.AddptSiteRow(rowptSite)
    End Sub

    ''' <summary>
    ''' Passed to ptSiteUpdating and ptSiteUpdated. Carries the row being written and whether the
    ''' write is an insert, an update or a delete.
    ''' </summary>
    Public Class ptSiteEventArgs
        Inherits EventArgs

        Private m_statementType As System.Data.StatementType
        Private m_dataRow As ptSiteDataSet.ptSiteRow


        Public Sub New(ByVal row As ptSiteDataSet.ptSiteRow, ByVal statementType As System.Data.StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As System.Data.StatementType
            Get
                Return Me.m_statementType
            End Get
        End Property


        Public Property Row() As ptSiteDataSet.ptSiteRow
            Get
                Return Me.m_dataRow
            End Get
            Set(ByVal value As ptSiteDataSet.ptSiteRow)
                Me.m_dataRow = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Thrown by Fill(dataSet, siteID) when no row has the requested key.
    ''' </summary>
    <Serializable()> _
    Public Class ptSiteNotFoundException
        Inherits DataNotFoundException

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
        ''' Serialization constructor, needed for a Serializable exception type to be rebuilt after
        ''' crossing a serialization boundary.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown when the UPDLOCK read reports that the row is locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptSiteDataLockedException
        Inherits DataLockedException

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


    End Class
    ''' <summary>
    ''' Thrown when the row changed or disappeared after it was read.
    ''' </summary>
    <Serializable()> _
    Public Class ptSiteDataChangedException
        Inherits DataChangedException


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
    End Class
    ''' <summary>
    ''' Thrown when a site cannot be deleted because ptPatient rows still refer to it.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientInvalidDeleteException
        Inherits InvalidDeleteException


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
    End Class

    ' Variables
    Private RcdFound32 As Short
    Private IsModified As Short
    ''' <summary>
    ''' Read-write connection for the current Update. The concurrency read and the write commands
    ''' all run on it, inside its transaction.
    ''' </summary>
    Private connDefault As ReadWriteConnection
    ''' <summary>
    ''' Statement type of the current row, tested by the concurrency check and passed in the events.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode32 As StatementType


    ' Events 
    Public Delegate Sub ptSiteUpdateEventHandler(ByVal sender As Object, ByVal e As ptSiteEventArgs)

    ''' <summary>
    ''' Raised after each insert, update or delete statement has run.
    ''' </summary>
    Public Event ptSiteUpdated As ptSiteUpdateEventHandler
    ''' <summary>
    ''' Raised before each statement, so a handler that throws stops the batch and causes a
    ''' rollback.
    ''' </summary>
    Public Event ptSiteUpdating As ptSiteUpdateEventHandler

    Private Sub OnptSiteUpdated(ByVal e As ptSiteEventArgs)
        RaiseEvent ptSiteUpdated(Me, e)
    End Sub

    Private Sub OnptSiteUpdating(ByVal e As ptSiteEventArgs)
        RaiseEvent ptSiteUpdating(Me, e)
    End Sub

    Dim dsDefault As DataStore

    '
    ' Data Adapter Cleanup
    '
    Protected Sub Cleanup()
        ' Disposes the store created by InitializeMembers; it must run once per InitializeMembers
        ' call.
        dsDefault.Dispose()
    End Sub

    Dim resourceManager As System.Resources.ResourceManager
    Dim resourceManagerTables As System.Resources.ResourceManager

    '
    ' Initialize
    '
    Private Sub Initialize()
        ' Message templates come from the shared resource manager, and table names used in
        ' messages come from this assembly's Tables resource.
        resourceManager = Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound32 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__SiteDescriptionOriginal = New Object()
        m__SiteIsActiveOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0

        ' A missing transaction, or one with no connection, is replaced by whatever the thread
        ' slot holds, which may itself be Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' Set for each row by ReadRowPtsite: _Gxremove selects the delete branch in Update, and the
    ''' two originals feed the concurrency comparison.
    ''' </summary>
    Private _Gxremove As Boolean
    Private m__SiteDescriptionOriginal As Object
    Private m__SiteIsActiveOriginal As Object
End Class
