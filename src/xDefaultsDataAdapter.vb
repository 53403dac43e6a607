' Loads rows of the xDefaults SQL Server table into a typed xDefaultsDataSet and writes changed
' rows back to it. Every public entry point calls InitializeMembers to get a fresh DataStore,
' works through the shared field rowxDefaults as a cursor row, and disposes the store in Cleanup.
' Reads go through a scan routine that builds SELECT text, opens a reader and copies each record
' into a new row until the reader ends or maxRows is reached. Update runs inside one transaction:
' each changed row is routed to insert, update or delete. Updates and deletes are first checked
' against the stored values, and the Updating and Updated events are raised around each write.
Imports System.Globalization
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Threading
Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Runtime.Serialization


Public Class xDefaultsDataAdapter
    Implements IDataAdapter
    Implements IxDefaultsDataAdapter
#Region "Data members"
    ''' <summary>
    ''' Typed dataset being filled or saved; methods read and write its xDefaults table through this
    ''' field instead of passing it around.
    ''' </summary>
    Dim xDefaultsSet As xDefaultsDataSet
    Dim daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Cursor row shared by the scan, load and write methods: scans copy the current record into it
    ''' before it is added, and writes take their parameter values from it.
    ''' </summary>
    Dim rowxDefaults As xDefaultsDataSet.xDefaultsRow
    Private fillDataParameters() As DbParameter
    ''' <summary>
    ''' Column list with the TM1 alias, spliced into every paged and unpaged SELECT that the scan
    ''' methods build.
    ''' </summary>
    Private ReadOnly m_SelectString18 As String = "TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue]"
#End Region
#Region "Generated data members"
    Dim IsModified As Short
    Dim recordCount, m_TopRowCount As Integer
    Dim scmdbuf, m_WhereString, sWhereSep As String
    ''' <summary>
    ''' Set by ReadRowXdefaults when the current row is Deleted; Update uses it to send the row to
    ''' Delete instead of UpdateXdefaults.
    ''' </summary>
    Dim _Gxremove As Boolean
    Dim dsDefault As DataStore
    Dim resourceManager As System.Resources.ResourceManager
    Dim resourceManagerTables As System.Resources.ResourceManager
    Dim connxDefaultsSelect1 As Deklarit.Data.ReadOnlyConnection
    Dim cmxDefaultsSelect1 As Deklarit.Data.ReadOnlyCommand
    Dim xDefaultsSelect1 As System.Data.IDataReader
    ''' <summary>
    ''' 1 when the last scan step or lookup found a record, 0 otherwise; FillByDefaultID turns it
    ''' into its Boolean result.
    ''' </summary>
    Dim RcdFound18 As Short
    Dim connDefault As Deklarit.Data.ReadWriteConnection
    Dim connxDefaultsSelect4 As Deklarit.Data.ReadOnlyConnection
    Dim cmxDefaultsSelect4 As Deklarit.Data.ReadOnlyCommand
    Dim xDefaultsSelect4 As System.Data.IDataReader
    Dim Gx_mode, sMode18 As StatementType
    ''' <summary>
    ''' Values read from the row's Original version, or its current values for Added rows, that
    ''' CheckOptimisticConcurrencyXdefaults compares against the database.
    ''' </summary>
    Dim m__DefaultKeyOriginal As Object
    Dim m__DefaultValueOriginal As Object

#End Region
#Region "Implementation of System.ComponentModel.IDeklaritDataAdapter"
    ''' <summary>
    ''' Needs to run before any database work, because Cleanup disposes the DataStore and each call
    ''' builds a new one here.
    ''' </summary>
    Private Sub InitializeMembers()
        xDefaultsSet = New xDefaultsDataSet
        Initialize()
        ' The store is bound to the SqlClient provider and to the thread slot that Initialize also
        ' reads for an ambient transaction.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub
    ''' <summary>
    ''' Transaction that Update passes to GetReadWriteConnection; Initialize replaces it from the
    ''' thread slot when it is Nothing or has no connection.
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
    ''' Fixed at Passthrough; the setter discards its value.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Fixed at Ignore; the setter discards its value.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Each call returns a new, empty collection, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim mappings As New DataTableMappingCollection
            Return mappings
        End Get
    End Property

#Region "Fill Methods"
    ''' <summary>
    ''' Returns the tables already in the dataset without reading any schema from the database;
    ''' schemaType is not used.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim x As DataTable()
        ReDim x(dataSet.Tables.Count - 1)
        dataSet.Tables.CopyTo(x, 0)
        Return x
    End Function
    ''' <summary>
    ''' Takes the DefaultID column of the record as a Long and loads that single row, throwing if it
    ''' does not exist.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xDefaultsDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CType(dataRecord("DefaultID"), Long))
    End Function
    Public Overridable Function Fill(ByVal dataSet As xDefaultsDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CType(dataRecord("DefaultID"), Long))
    End Function
    ''' <summary>
    ''' Throws when no row has this ID. Otherwise it returns the number of rows added.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xDefaultsDataSet, ByVal defaultID As Long) As Integer Implements IxDefaultsDataAdapter.Fill
        ' Counting before and after lets the result be the number of rows this call added, not the
        ' table's total.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (Not FillByDefaultID(dataSet, defaultID)) Then
            Throw New xDefaultsNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xDefaults")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    Public Overridable Function Fill(ByVal dataSet As xDefaultsDataSet) As Integer Implements IxDefaultsDataAdapter.Fill
        ' Once GetFillParameters has been called and its Value set, every Fill of a typed dataset
        ' loads by ID. Its text is parsed as a Long.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Uses the ID path only when GetFillParameters has been called and a Value set; a Value
        ' whose text is not a number makes Long.Parse throw a FormatException.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                ' With no ID set, loads every row: startRow 0 and maxRows -1 give an unpaged
                ' SELECT and a load loop with no row limit.
                InitializeMembers()
                xDefaultsSet = dataSet
                LoadChildXdefaults(0, -1)
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    Public Overridable Function FillByDefaultID(ByVal dataSet As xDefaultsDataSet, ByVal defaultID As Long) As Boolean Implements IxDefaultsDataAdapter.FillByDefaultID
        InitializeMembers()
        xDefaultsSet = dataSet
        ' The new row is not added yet; it carries the DefaultID into the scan's @DefaultID
        ' parameter and then receives the fetched columns before being added.
        rowxDefaults = xDefaultsSet.xDefaults.NewxDefaultsRow
        rowxDefaults.DefaultID = defaultID
        Try
            LoadByDefaultID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' LoadDataXdefaults leaves the flag at 1 when at least one row was loaded, so False means
        ' no row has this ID.
        If RcdFound18 = 0 Then
            Return False
        End If
        Return True
    End Function
    'These aren't really intended to fill the association with the 
    'dataset, but fills in the dataset with this data adapters data 
    'this adapter is only capable of loading a dataset of it's type

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxDefaultsDataAdapter.Fill
        ' A typed dataset is filled directly and its added-row count returned; any other DataSet
        ' gets a temporary typed set merged into it, and the full row count of that set is
        ' returned.
        xDefaultsSet = TryCast(dataSet, xDefaultsDataSet)
        If Not xDefaultsSet Is Nothing Then
            Return Fill(xDefaultsSet)
        Else
            xDefaultsSet = New xDefaultsDataSet
            Fill(xDefaultsSet)
            dataSet.Merge(xDefaultsSet)
            'this merge won't work if it contains dataset specific tables
            Return xDefaultsSet.Tables(0).Rows.Count
        End If
    End Function
#End Region
#Region "Paged Fill Methods"
    ''' <summary>
    ''' Loads up to maxRows rows in DefaultID order after skipping the first startRow; for example
    ''' startRow 20 and maxRows 10 add the rows ranked 21 to 30.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As xDefaultsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxDefaultsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        xDefaultsSet = dataSet
        Try
            LoadChildXdefaults(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
#End Region
#Region "RecordCount Methods"
    ''' <summary>
    ''' Counts every row in the table, using its own store, which is disposed afterwards.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IxDefaultsDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function
    ''' <summary>
    ''' Also called by the paged scans while their store is open, so it must not call
    ''' InitializeMembers or Cleanup itself.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connxDefaultsSelect1 = dsDefault.GetReadOnlyConnection()
        cmxDefaultsSelect1 = connxDefaultsSelect1.GetCommand("SELECT COUNT(*) FROM [xDefaults] WITH (NOLOCK) ", False)
        xDefaultsSelect1 = cmxDefaultsSelect1.FetchData()
        ' A NULL count becomes 0.
        If xDefaultsSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xDefaultsSelect1.GetInt32(0)
        End If
        xDefaultsSelect1.Close()
        dsDefault.CloseConnection(connxDefaultsSelect1)
        Return recordCount
    End Function
#End Region
#Region "FillParameters"
    ''' <summary>
    ''' Builds the single Int64 DefaultID parameter once and returns the same array afterwards, so a
    ''' Value set by the caller is seen by the next Fill.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If Me.fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter0 As DbParameter
            parameter0 = CType(factory.CreateParameter, DbParameter)
            parameter0.ParameterName = "DefaultID"
            parameter0.DbType = DbType.Int64
            Me.fillDataParameters = New DbParameter() {parameter0}
        End If
        Return Me.fillDataParameters
    End Function
#End Region

#Region "Update Methods"
    ''' <summary>
    ''' Each row that has changed is written inside one transaction on connDefault: Added rows are
    ''' inserted, Deleted rows deleted and all other changed rows updated.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxDefaultsDataAdapter.Update
        InitializeMembers()
        xDefaultsSet = TryCast(dataSet, xDefaultsDataSet)
        ' The connection is taken before the dataset is checked, so Cleanup also runs on the
        ' ArgumentException path.
        connDefault = CType(dsDefault.GetReadWriteConnection(daCurrentTransaction), Deklarit.Data.ReadWriteConnection)
        If Not (xDefaultsSet Is Nothing) Then
            Try
                connDefault.BeginTransaction()
                Dim c1 As xDefaultsDataSet.xDefaultsRow
                For Each c1 In xDefaultsSet.xDefaults
                    rowxDefaults = c1
                    ' Unchanged rows are skipped, so they raise no events and cost no database
                    ' calls.
                    If Helpers.IsRowChanged(rowxDefaults) Then
                        ' Needs to run before the dispatch below, because it fills _Gxremove,
                        ' Gx_mode and the original values that the write methods use.
                        ReadRowXdefaults()
                        If rowxDefaults.RowState = DataRowState.Added Then
                            InsertXdefaults()
                        Else
                            If _Gxremove Then
                                Delete()
                            Else
                                UpdateXdefaults()
                            End If
                        End If
                    End If
                Next
                ' Commit comes before AcceptChanges, so after a rollback the rows keep their
                ' states and the same changes can be saved again.
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch e As Exception
                ' Any failure in any row undoes the writes of all rows in this call before the
                ' exception is rethrown.
                connDefault.Rollback()
                Throw e
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If
        Return 0
    End Function
#End Region
#End Region
    'row level
    Private Sub LoadRowXdefaults()
        AddRowXdefaults()
    End Sub
    Private Sub ReadRowXdefaults()
        ' Gx_mode comes from the row state and decides below whether
        ' CheckOptimisticConcurrencyXdefaults queries the database.
        Gx_mode = Mode.FromRowState(rowxDefaults.RowState)
        ' Added rows have no Original version, so their current values are stored instead; the
        ' concurrency check skips them anyway.
        If Not rowxDefaults.RowState = DataRowState.Added Then
            m__DefaultKeyOriginal = rowxDefaults.Item("DefaultKey", DataRowVersion.Original)
            m__DefaultValueOriginal = rowxDefaults.Item("DefaultValue", DataRowVersion.Original)
        Else
            m__DefaultKeyOriginal = rowxDefaults.Item("DefaultKey")
            m__DefaultValueOriginal = rowxDefaults.Item("DefaultValue")
        End If
        _Gxremove = (rowxDefaults.RowState = DataRowState.Deleted)
        ' A Deleted row's current values can't be read in ADO.NET, so the cursor is switched to a
        ' copy built from the Original version, which gives Delete its DefaultID.
        If _Gxremove Then
            rowxDefaults = CType(DataSetUtil.CloneOriginalDataRow(rowxDefaults), xDefaultsDataSet.xDefaultsRow)
        End If
    End Sub

    ''' <summary>
    ''' Reads the row whose ID is in rowxDefaults.DefaultID into that same row, setting RcdFound18
    ''' to 1 or 0.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim conn As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        Dim cmd As ReadOnlyCommand = _
            conn.GetCommand("SELECT [DefaultID], [DefaultKey], [DefaultValue] FROM [xDefaults] WITH (NOLOCK) WHERE [DefaultID] = @DefaultID ", False)
        ' Parameters are added only when the command has none, so a command handed back with
        ' parameters already in place gets no duplicates.
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", System.Data.DbType.Int64))
        End If
        cmd.SetParameter(0, rowxDefaults.Item("DefaultID"))
        Dim r As IDataReader = cmd.FetchData()
        If cmd.HasMoreRows Then
            RcdFound18 = 1
            rowxDefaults.Item("DefaultID") = dsDefault.Db.GetInt64(r, 0)
            rowxDefaults.Item("DefaultKey") = dsDefault.Db.GetString(r, 1)
            rowxDefaults.Item("DefaultValue") = dsDefault.Db.GetString(r, 2)
            sMode18 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode18
        Else
            RcdFound18 = 0
        End If
        r.Close()
        dsDefault.CloseConnection(conn)
    End Sub
    Private Sub CheckOptimisticConcurrencyXdefaults()
        ' Inserts have nothing stored yet to compare against, so only updates and deletes are
        ' checked.
        If Not Gx_mode = StatementType.Insert Then
            ' UPDLOCK holds the row inside the open transaction, so it can't change between this
            ' check and the write that follows.
            Dim cmd As ReadWriteCommand = connDefault.GetCommand("SELECT [DefaultID], [DefaultKey], [DefaultValue] FROM [xDefaults] WITH (UPDLOCK) WHERE [DefaultID] = @DefaultID ", False)
            If cmd.IDbCommand.Parameters.Count = 0 Then
                cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", System.Data.DbType.Int64))
            End If
            cmd.SetParameter(0, rowxDefaults.Item("DefaultID"))
            Dim r As IDataReader = cmd.FetchData()
            If (cmd.Locked) Then
                r.Close()
                Throw New xDefaultsDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xDefaults")))
            End If
            ' A missing row, or a key or value that no longer equals the stored original, means
            ' another writer changed it, and the save stops with DataChangedException.
            If (Not cmd.HasMoreRows) OrElse _
                (Not StringUtil.ObjectStringEquals(m__DefaultKeyOriginal, dsDefault.Db.GetString(r, 1))) OrElse _
                (Not StringUtil.ObjectStringEquals(m__DefaultValueOriginal, dsDefault.Db.GetString(r, 2))) _
                Then
                r.Close()
                Throw New xDefaultsDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xDefaults")))
            End If
            r.Close()
        End If
    End Sub

    Private Sub InsertXdefaults()
        ' Runs the check only if Gx_mode, as set by ReadRowXdefaults, is not Insert; nothing is
        ' read for an insert.
        CheckOptimisticConcurrencyXdefaults()
        AfterConfirmXdefaults()
        Dim cmd As ReadWriteCommand
        ' DefaultID is left to the database; SCOPE_IDENTITY returns the ID created by this INSERT
        ' in this scope.
        cmd = connDefault.GetCommand("INSERT INTO [xDefaults] ([DefaultKey], [DefaultValue]) VALUES (@DefaultKey, @DefaultValue); SELECT SCOPE_IDENTITY()", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultKey", System.Data.DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultValue", System.Data.DbType.AnsiString, 255))
        End If
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.CheckAutoNumber
        cmd.SetParameter(0, rowxDefaults.Item("DefaultKey"))
        cmd.SetParameter(1, rowxDefaults.Item("DefaultValue"))
        Dim r As IDataReader = cmd.FetchData()
        ' SQL Server returns SCOPE_IDENTITY as a decimal, so it is read with GetDecimal and
        ' converted before being stored in the row.
        rowxDefaults.DefaultID = Convert.ToInt64(r.GetDecimal(0))
        r.Close()
        ' Handlers of the Updated event see the row with its new DefaultID already set.
        OnxDefaultsUpdated(New xDefaultsEventArgs(rowxDefaults, StatementType.Insert))
        EndLevelXdefaults()
    End Sub
    Private Sub UpdateXdefaults()
        CheckOptimisticConcurrencyXdefaults()
        AfterConfirmXdefaults()
        ' The WHERE clause matches on DefaultID only; the check before it has already compared the
        ' other columns.
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("UPDATE [xDefaults] SET [DefaultKey]=@DefaultKey, [DefaultValue]=@DefaultValue  WHERE [DefaultID] = @DefaultID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultKey", System.Data.DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultValue", System.Data.DbType.AnsiString, 255))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", System.Data.DbType.Int64))
        End If
        cmd.SetParameter(0, rowxDefaults.Item("DefaultKey"))
        cmd.SetParameter(1, rowxDefaults.Item("DefaultValue"))
        cmd.SetParameter(2, rowxDefaults.Item("DefaultID"))
        cmd.ExecuteStmt()
        OnxDefaultsUpdated(New xDefaultsEventArgs(rowxDefaults, StatementType.Update))
        EndLevelXdefaults()
    End Sub
    Private Sub Delete()
        ' Setting the mode before the check makes a deleted row go through the concurrency check
        ' and the Updating event as a Delete.
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyXdefaults()
        AfterConfirmXdefaults()
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xDefaults]  WHERE [DefaultID] = @DefaultID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", System.Data.DbType.Int64))
        End If
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.CheckUnique
        cmd.SetParameter(0, rowxDefaults.Item("DefaultID"))
        cmd.ExecuteStmt()
        OnxDefaultsUpdated(New xDefaultsEventArgs(rowxDefaults, StatementType.Delete))
        ' Deletes the cursor row, which after ReadRowXdefaults is the copy made from the Original
        ' version.
        rowxDefaults.Delete()
        sMode18 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelXdefaults()
        Gx_mode = sMode18
    End Sub
    Private Sub EndLevelXdefaults()
        IsModified = 0
    End Sub
    Private Sub ScanByDefaultID(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxDefaultsSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[DefaultID] = @DefaultID"
        ' A negative maxRows means no limit: no TOP clause, and the load loop never reaches the
        ' count.
        If maxRows >= 0 Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID]"
            Else
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                recordCount = GetInternalRecordCount()
                ' Rows left on the page; with 25 rows, startRow 20 and maxRows 10 it is 5, and
                ' with startRow 30 it is 0, so the method returns without loading.
                m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), System.Int32)
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                ' Pages by ID: the inner TOP startRow set lists the IDs to skip, the middle TOP
                ' maxRows picks the next IDs and the outer query returns their columns.
                scmdbuf = "SELECT " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK) WHERE TM1.[DefaultID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[DefaultID]  FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[DefaultID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DefaultID]  FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID]) ORDER BY TM1.[DefaultID]) ORDER BY TM1.[DefaultID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID] "
        End If
        cmxDefaultsSelect4 = connxDefaultsSelect4.GetCommand(scmdbuf, False)
        If cmxDefaultsSelect4.IDbCommand.Parameters.Count = 0 Then
            cmxDefaultsSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", System.Data.DbType.Int64))
        End If
        ' The cursor row's DefaultID, set by FillByDefaultID, is the value looked up.
        cmxDefaultsSelect4.SetParameter(0, rowxDefaults.Item("DefaultID"))
        xDefaultsSelect4 = cmxDefaultsSelect4.FetchData()
        ' Reset so ScanLoadXdefaults can set it to 1 only if the reader has a record.
        RcdFound18 = 0
        ScanLoadXdefaults()
        LoadDataXdefaults(maxRows)
    End Sub
    ''' <summary>
    ''' Opens a reader over the whole table in DefaultID order, either unpaged or for one page, and
    ''' hands it to LoadDataXdefaults.
    ''' </summary>
    Private Sub ScanStartXdefaults(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxDefaultsSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = ""
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID]"
            Else
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                recordCount = GetInternalRecordCount()
                m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), System.Int32)
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                scmdbuf = "SELECT " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK) WHERE TM1.[DefaultID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[DefaultID]  FROM [xDefaults] TM1 WITH (NOLOCK) WHERE TM1.[DefaultID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DefaultID]  FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID]) ORDER BY TM1.[DefaultID]) ORDER BY TM1.[DefaultID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString18 & " FROM [xDefaults] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[DefaultID] "
        End If
        cmxDefaultsSelect4 = connxDefaultsSelect4.GetCommand(scmdbuf, False)
        xDefaultsSelect4 = cmxDefaultsSelect4.FetchData()
        RcdFound18 = 0
        ScanLoadXdefaults()
        LoadDataXdefaults(maxRows)
    End Sub
    Private Sub ScanNextXdefaults()
        ' Advances the reader and records whether a record remains, which ScanLoadXdefaults tests
        ' before copying it.
        cmxDefaultsSelect4.HasMoreRows = xDefaultsSelect4.Read()
        RcdFound18 = 0
        ScanLoadXdefaults()
    End Sub
    ''' <summary>
    ''' Copies the reader's current record into the cursor row and sets RcdFound18 to 1, or leaves
    ''' it at 0 at the end of the reader.
    ''' </summary>
    Private Sub ScanLoadXdefaults()
        Gx_mode = StatementType.Select
        If cmxDefaultsSelect4.HasMoreRows Then
            RcdFound18 = 1
            rowxDefaults.Item("DefaultID") = dsDefault.Db.GetInt64(xDefaultsSelect4, 0)
            rowxDefaults.Item("DefaultKey") = dsDefault.Db.GetString(xDefaultsSelect4, 1)
            rowxDefaults.Item("DefaultValue") = dsDefault.Db.GetString(xDefaultsSelect4, 2)
        End If
    End Sub
    ''' <summary>
    ''' Closes the reader and connection opened by the scan; LoadDataXdefaults calls it once its
    ''' loop ends.
    ''' </summary>
    Private Sub ScanEndXdefaults()
        xDefaultsSelect4.Close()
        dsDefault.CloseConnection(connxDefaultsSelect4)
    End Sub

    ''' <summary>
    ''' Raised before each write with the current mode, so handlers see the row before the database
    ''' changes.
    ''' </summary>
    Private Sub AfterConfirmXdefaults()
        OnxDefaultsUpdating(New xDefaultsEventArgs(rowxDefaults, Gx_mode))
    End Sub
    Private Sub CreateNewRowXdefaults()
        rowxDefaults = xDefaultsSet.xDefaults.NewxDefaultsRow()
    End Sub
    ''' <summary>
    ''' Starts with a fresh cursor row, since the scan fills that row before adding it.
    ''' </summary>
    Private Sub LoadChildXdefaults(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXdefaults()
        Dim enforceConstraints As Boolean = xDefaultsSet.EnforceConstraints
        ' BeginLoadData turns off notifications, index upkeep and constraints while rows are
        ' added; the dataset's EnforceConstraints is then set back to its earlier value.
        xDefaultsSet.xDefaults.BeginLoadData()
        ScanStartXdefaults(startRow, maxRows)
        xDefaultsSet.xDefaults.EndLoadData()
        xDefaultsSet.EnforceConstraints = enforceConstraints
    End Sub
    ''' <summary>
    ''' Adds rows until the reader ends or maxRows rows are added; with maxRows -1 the count never
    ''' matches, so all rows are read.
    ''' </summary>
    Private Sub LoadDataXdefaults(ByVal maxRows As Integer)
        Dim rowCount As Integer = 0
        If Not RcdFound18 = 0 Then
            ScanLoadXdefaults()
            While (RcdFound18 <> 0) AndAlso (rowCount <> maxRows)
                rowCount = rowCount + 1
                ' The row filled by the previous scan step is added, and a new cursor row is made
                ' before the reader moves on, so no added row is overwritten.
                LoadRowXdefaults()
                CreateNewRowXdefaults()
                ScanNextXdefaults()
            End While
        End If
        ' The loop ends with RcdFound18 at 0 once the reader runs out, so it is set back to 1 when
        ' anything was loaded; this is what FillByDefaultID reports.
        If rowCount > 0 Then
            RcdFound18 = 1
        End If
        ScanEndXdefaults()
        ' Leaves the cursor on the table's last row, which may be a row from an earlier fill if
        ' this scan added none.
        If xDefaultsSet.xDefaults.Count > 0 Then
            rowxDefaults = xDefaultsSet.xDefaults(xDefaultsSet.xDefaults.Count - 1)
        End If
    End Sub
    ''' <summary>
    ''' Wraps ScanByDefaultID in the same BeginLoadData and EndLoadData steps and constraint restore
    ''' as LoadChildXdefaults.
    ''' </summary>
    Private Sub LoadByDefaultID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints As Boolean = xDefaultsSet.EnforceConstraints
        xDefaultsSet.xDefaults.BeginLoadData()
        ScanByDefaultID(startRow, maxRows)
        xDefaultsSet.xDefaults.EndLoadData()
        xDefaultsSet.EnforceConstraints = enforceConstraints
        If xDefaultsSet.xDefaults.Count > 0 Then
            rowxDefaults = xDefaultsSet.xDefaults(xDefaultsSet.xDefaults.Count - 1)
        End If
    End Sub
    Private Sub AddRowXdefaults()
        xDefaultsSet.xDefaults.AddxDefaultsRow(rowxDefaults)
    End Sub
    ''' <summary>
    ''' Raised after each insert, update or delete statement, while the transaction is still open.
    ''' </summary>
    Public Event xDefaultsUpdated As xDefaultsUpdateEventHandler
    Private Sub OnxDefaultsUpdated(ByVal e As xDefaultsEventArgs)
        RaiseEvent xDefaultsUpdated(Me, e)
    End Sub
    ''' <summary>
    ''' Raised before each insert, update or delete, after the concurrency check.
    ''' </summary>
    Public Event xDefaultsUpdating As xDefaultsUpdateEventHandler
    Private Sub OnxDefaultsUpdating(ByVal e As xDefaultsEventArgs)
        RaiseEvent xDefaultsUpdating(Me, e)
    End Sub
    ''' <summary>
    ''' Disposes the store that InitializeMembers made; every public method that calls
    ''' InitializeMembers also ends here.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub
    ''' <summary>
    ''' Resets the per-call state, so values from an earlier call don't carry over to the next one.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
        RcdFound18 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' New, distinct objects as placeholders until ReadRowXdefaults stores the real original
        ' values.
        m__DefaultKeyOriginal = New Object
        m__DefaultValueOriginal = New Object
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' With no usable transaction set, takes the one stored in the thread's named data slot,
        ' which may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
    ''' <summary>
    ''' Event data carrying the affected row and the statement being run; Row can be replaced by a
    ''' handler.
    ''' </summary>
    Public Class xDefaultsEventArgs
        Inherits EventArgs
        Private m_statementType As StatementType
        Private m_dataRow As xDefaultsDataSet.xDefaultsRow

        Public Sub New(ByVal row As xDefaultsDataSet.xDefaultsRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub
        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property
        Public Property Row() As xDefaultsDataSet.xDefaultsRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xDefaultsDataSet.xDefaultsRow)
                m_dataRow = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Thrown by Fill when no row has the requested DefaultID; the protected constructor lets the
    ''' exception be deserialized.
    ''' </summary>
    <Serializable()> Public Class xDefaultsNotFoundException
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
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown during Update when the row read under UPDLOCK is reported as locked.
    ''' </summary>
    <Serializable()> Public Class xDefaultsDataLockedException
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
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown during Update when the stored row is gone or its key or value differs from the
    ''' original.
    ''' </summary>
    <Serializable()> Public Class xDefaultsDataChangedException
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
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Handler signature for both the xDefaultsUpdating and xDefaultsUpdated events.
    ''' </summary>
    Public Delegate Sub xDefaultsUpdateEventHandler(ByVal sender As Object, ByVal e As xDefaultsEventArgs)

End Class
