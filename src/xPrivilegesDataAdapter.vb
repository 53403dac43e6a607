' Reads and writes rows of the SQL Server table xPrivileges through a typed xPrivilegesDataSet,
' behind the IDataAdapter and IxPrivilegesDataAdapter interfaces. Each public entry point first
' calls InitializeMembers to reset the working fields and build a fresh DataStore, and it ends
' with Cleanup, which disposes that store. Reads build SELECT text in a Scan method, copy each
' fetched record into the shared rowxPrivileges field and add it to the table. Update walks the
' changed rows inside one transaction. Before each INSERT, UPDATE or DELETE it checks the row
' against its original values and raises the Updating and Updated events. The current row, the
' mode, the reader and the found flag are all instance fields, so the helper methods depend on
' being called in the order the public methods use.
Imports System.Globalization
Imports Deklarit
Imports Deklarit.Data
Imports System.Data.Common
Imports Deklarit.Utils

''' <summary>
''' Typed adapter for the xPrivileges table, keyed by a Long PrivilegeID that the database generates
''' as an identity on insert.
''' </summary>
Public Class xPrivilegesDataAdapter
    Implements System.Data.IDataAdapter
    Implements IxPrivilegesDataAdapter


    ''' <summary>
    ''' The dataset being filled or updated. Each public call replaces it with the caller's set, or
    ''' with a temporary set when the caller passes an untyped DataSet.
    ''' </summary>
    Private xPrivilegesSet As xPrivilegesDataSet
    ''' <summary>
    ''' Passed to GetReadWriteConnection in Update. When it is empty or has no connection,
    ''' Initialize takes the value stored in the thread's named data slot instead.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' The working row. Scans copy each record into it, key queries read PrivilegeID from it, and
    ''' Update uses it as the For Each variable so that the helper methods act on the current row.
    ''' </summary>
    Dim rowxPrivileges As xPrivilegesDataSet.xPrivilegesRow
    ''' <summary>
    ''' Created lazily by GetFillParameters. Once its first value is set, Fill(dataSet) switches
    ''' from loading all rows to loading one key.
    ''' </summary>
    Dim fillDataParameters As DbParameter()

    ''' <summary>
    ''' Every public entry calls this before touching the database, because Cleanup disposes the
    ''' DataStore at the end of the previous call and a new one is needed here.
    ''' </summary>
    Private Sub InitializeMembers()
        xPrivilegesSet = New xPrivilegesDataSet
        Initialize()
        ' The store is bound to the SqlClient provider, the configured connection string and the
        ' transaction slot name. Connections for this call are opened from it.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    Public Property Transaction As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Passthrough and the setter discards the value, so callers cannot change
    ''' how missing mappings are handled.
    ''' </summary>
    Public Property MissingMappingAction As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)

        End Set
    End Property

    ''' <summary>
    ''' Fixed at Ignore; assigned values are dropped by the empty setter.
    ''' </summary>
    Public Property MissingSchemaAction As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)

        End Set
    End Property

    ''' <summary>
    ''' Each read builds a new, empty collection, so mappings added through this property are not
    ''' kept between reads.
    ''' </summary>
    Public ReadOnly Property TableMappings As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim tableMappings_Renamed As New DataTableMappingCollection

            Return tableMappings_Renamed
        End Get
    End Property

    ''' <summary>
    ''' Runs no query: it copies the tables already present in dataSet into an array and ignores
    ''' schemaType. A set holding one table gives an array of length 1, and an empty set gives an
    ''' empty array, because the upper bound is Count - 1 = -1.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

    ''' <summary>
    ''' Takes PrivilegeID from the record, converts it with CLng and delegates to the key overload.
    ''' A DBNull key therefore fails at the conversion, before any query runs.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xPrivilegesDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CLng(dataRecord("PrivilegeID")))
    End Function

    ''' <summary>
    ''' DataRow version of the overload above, with the same CLng conversion and the same delegation
    ''' to the key Fill.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xPrivilegesDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CLng(dataRecord("PrivilegeID")))
    End Function

    Public Overridable Function Fill(ByVal dataSet As xPrivilegesDataSet, ByVal privilegeID As Long) As Integer Implements IxPrivilegesDataAdapter.Fill
        ' Loading by key throws when no row exists, so callers never get an empty result
        ' silently. The return value is the number of rows added.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByPrivilegeID(dataSet, privilegeID) Then
            Throw New xPrivilegesNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xPrivileges")))
        End If
        ' The count is measured on the caller's table, so rows that were already there are not
        ' counted. With 4 rows before the call and one privilege loaded, the result is 1.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function Fill(ByVal dataSet As xPrivilegesDataSet) As Integer Implements IxPrivilegesDataAdapter.Fill
        ' Once GetFillParameters has been called and a value set, this overload loads the single
        ' privilege whose ID is in parameter 0. The value must parse as a Long, and a missing row raises
        ' xPrivilegesNotFoundException.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Both conditions must hold to take the key path. Otherwise the whole table is loaded.
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                InitializeMembers()
                xPrivilegesSet = dataSet
                ' startRow 0 with maxRows -1 makes ScanStartXprivileges build an unbounded SELECT
                ' ordered by PrivilegeID. LoadDataXprivileges then never reaches i = maxRows and
                ' reads until the reader is exhausted.
                LoadChildXprivileges(0, -1)
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' The new row is not yet in the table; it only carries the key into ScanByPrivilegeID. When a
    ''' record is found, that same row is filled and attached by LoadRowXprivileges. The Boolean
    ''' result is read from RcdFound2, which Cleanup leaves untouched.
    ''' </summary>
    Public Overridable Function FillByPrivilegeID(ByVal dataSet As xPrivilegesDataSet, ByVal privilegeID As Long) As Boolean Implements IxPrivilegesDataAdapter.FillByPrivilegeID
        InitializeMembers()
        xPrivilegesSet = dataSet
        rowxPrivileges = xPrivilegesSet.xPrivileges.NewxPrivilegesRow
        rowxPrivileges.PrivilegeID = privilegeID
        Try
            LoadByPrivilegeID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' LoadDataXprivileges sets RcdFound2 to 1 when at least one row was added. When the page
        ' or key matched nothing, it keeps the 0 set by Initialize or by the scan.
        If RcdFound2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A typed set is filled in place. Any other DataSet gets a temporary typed set that is filled
    ''' and then merged into it, and the result is the temporary set's row count, not the number of
    ''' rows that are new in the caller's set.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxPrivilegesDataAdapter.Fill
        xPrivilegesSet = TryCast(dataSet, xPrivilegesDataSet)
        If Not xPrivilegesSet Is Nothing Then
            Return Fill(xPrivilegesSet)
        End If

        xPrivilegesSet = New xPrivilegesDataSet
        Fill(xPrivilegesSet)
        dataSet.Merge(xPrivilegesSet)
        Return xPrivilegesSet.Tables(0).Rows.Count

    End Function

    ''' <summary>
    ''' startRow is the number of rows to skip in PrivilegeID order and maxRows is the page size; a
    ''' negative maxRows loads every row. The result is the number of rows added to the caller's
    ''' table.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As xPrivilegesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxPrivilegesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        xPrivilegesSet = dataSet
        Try
            LoadChildXprivileges(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Opens and disposes its own store, so it can be called at any time without a prior Fill.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IxPrivilegesDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount() As Integer
        connxPrivilegesSelect1 = dsDefault.GetReadOnlyConnection
        ' NOLOCK reads without taking shared locks, so the count can include rows from
        ' transactions that have not committed.
        cmxPrivilegesSelect1 = connxPrivilegesSelect1.GetCommand("SELECT COUNT(*) FROM [xPrivileges] WITH (NOLOCK) ", False)
        xPrivilegesSelect1 = cmxPrivilegesSelect1.FetchData
        ' A NULL result is treated as zero. ScanByPrivilegeID and ScanStartXprivileges also call
        ' this method to size later pages.
        If xPrivilegesSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xPrivilegesSelect1.GetInt32(0)
        End If
        xPrivilegesSelect1.Close()
        dsDefault.CloseConnection(connxPrivilegesSelect1)
        Return recordCount
    End Function

    ''' <summary>
    ''' The same array is returned on every call, so a value the caller sets on parameter 0 persists
    ''' and steers later Fill(dataSet) calls. The parameter is created through the SqlClient
    ''' provider factory as an Int64 named PrivilegeID, with no value.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim dbProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter0 As DbParameter = dbProviderFactory.CreateParameter
            parameter0.ParameterName = "PrivilegeID"
            parameter0.DbType = System.Data.DbType.Int64
            fillDataParameters = New DbParameter() {parameter0}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' All changed rows are written on one read-write connection inside a single transaction. Any
    ''' exception rolls back the whole batch and is rethrown, and AcceptChanges runs only after
    ''' Commit. A DataSet that is not an xPrivilegesDataSet is rejected with ArgumentException after
    ''' the store is disposed.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxPrivilegesDataAdapter.Update
        InitializeMembers()
        Try
            xPrivilegesSet = TryCast(dataSet, xPrivilegesDataSet)
            connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        Catch
            Cleanup()
            Throw
        End Try
        If Not xPrivilegesSet Is Nothing Then
            Try
                connDefault.BeginTransaction()
                ' The loop variable is the rowxPrivileges field itself, which is how
                ' ReadRowXprivileges and the insert, update and delete helpers see the current
                ' row.
                For Each rowxPrivileges In xPrivilegesSet.xPrivileges
                    If Helpers.IsRowChanged(rowxPrivileges) Then
                        ReadRowXprivileges()
                        ' Added rows are inserted. Rows flagged as deleted by ReadRowXprivileges
                        ' are deleted. Any other changed row is updated.
                        If rowxPrivileges.RowState = DataRowState.Added Then
                            InsertXprivileges()
                        ElseIf _Gxremove Then
                            Delete()
                        Else
                            UpdateXprivileges()
                        End If
                    End If
                Next
                connDefault.Commit()
                ' Accepting changes after the commit keeps the identity keys written back by
                ' InsertXprivileges and clears the pending row states.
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

    Private Sub LoadRowXprivileges()
        AddRowXprivileges()
    End Sub

    ''' <summary>
    ''' Captures the values the concurrency check compares against. Added rows have no Original
    ''' version, so their current values are used. A deleted row's current values cannot be read, so
    ''' the working row is replaced by a copy of its original version, which lets later steps still
    ''' read PrivilegeID.
    ''' </summary>
    Private Sub ReadRowXprivileges()
        Gx_mode = Mode.FromRowState(rowxPrivileges.RowState)
        If Not rowxPrivileges.RowState = DataRowState.Added Then
            m__PrivilegeLevelOriginal = rowxPrivileges("PrivilegeLevel", DataRowVersion.Original)
            m__PrivilegeDescriptionOriginal = rowxPrivileges("PrivilegeDescription", DataRowVersion.Original)
        Else
            m__PrivilegeLevelOriginal = rowxPrivileges("PrivilegeLevel")
            m__PrivilegeDescriptionOriginal = rowxPrivileges("PrivilegeDescription")
        End If
        _Gxremove = rowxPrivileges.RowState = DataRowState.Deleted
        If _Gxremove Then
            rowxPrivileges = DirectCast(DataSetUtil.CloneOriginalDataRow(rowxPrivileges), xPrivilegesDataSet.xPrivilegesRow)
        End If
    End Sub

    ''' <summary>
    ''' Updating is raised before each statement, from AfterConfirmXprivileges. Updated is raised
    ''' after the statement runs. Both carry the working row and the statement type.
    ''' </summary>
    Public Delegate Sub xPrivilegesUpdateEventHandler(ByVal sender As Object, ByVal e As xPrivilegesEventArgs)

    Public Event xPrivilegesUpdated As xPrivilegesUpdateEventHandler

    Private Sub OnxPrivilegesUpdated(ByVal e As xPrivilegesEventArgs)
        RaiseEvent xPrivilegesUpdated(Me, e)
    End Sub

    Public Event xPrivilegesUpdating As xPrivilegesUpdateEventHandler

    Private Sub OnxPrivilegesUpdating(ByVal e As xPrivilegesEventArgs)
        RaiseEvent xPrivilegesUpdating(Me, e)
    End Sub

    ''' <summary>
    ''' Event payload; Row is settable, so a handler can swap the row object that the args expose.
    ''' </summary>
    Public Class xPrivilegesEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As xPrivilegesDataSet.xPrivilegesRow

        Public Sub New(ByVal row As xPrivilegesDataSet.xPrivilegesRow, ByVal statementType As StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType As StatementType
            Get
                Return Me.m_statementType
            End Get
        End Property

        Public Property Row As xPrivilegesDataSet.xPrivilegesRow
            Get
                Return Me.m_dataRow
            End Get
            Set(ByVal value As xPrivilegesDataSet.xPrivilegesRow)
                Me.m_dataRow = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Raised by the key Fill when FillByPrivilegeID finds no matching row.
    ''' </summary>
    <Serializable()> Public Class xPrivilegesNotFoundException
        Inherits DataNotFoundException
        Public Sub New()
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
    ''' Raised by the concurrency check when the command reports that the row is locked.
    ''' </summary>
    <Serializable()> Public Class xPrivilegesDataLockedException
        Inherits DataLockedException
        Public Sub New()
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
    ''' Raised by the concurrency check when the row is gone or its stored level or description no
    ''' longer matches the captured originals.
    ''' </summary>
    <Serializable()> Public Class xPrivilegesDataChangedException
        Inherits DataChangedException
        Public Sub New()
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
    ''' Raised by CheckDeleteErrorsXprivileges when an xUsers row still references the privilege
    ''' being deleted.
    ''' </summary>
    <Serializable()> Public Class xUsersInvalidDeleteException
        Inherits InvalidDeleteException
        Public Sub New()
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
    ''' Per-call store; it is replaced in InitializeMembers and disposed in Cleanup.
    ''' </summary>
    Dim dsDefault As DataStore
    Dim resourceManager As System.Resources.ResourceManager
    Dim resourceManagerTables As System.Resources.ResourceManager

    ''' <summary>
    ''' The Select1 fields serve the count query. The Select4 fields keep the open scan connection,
    ''' command and reader between the start of a scan, ScanNextXprivileges and ScanEndXprivileges.
    ''' </summary>
    Dim connxPrivilegesSelect1 As ReadOnlyConnection
    Dim cmxPrivilegesSelect1 As ReadOnlyCommand
    Dim xPrivilegesSelect1 As IDataReader
    Dim connDefault As ReadWriteConnection
    Dim connxPrivilegesSelect4 As ReadOnlyConnection
    Dim cmxPrivilegesSelect4 As ReadOnlyCommand
    Dim xPrivilegesSelect4 As IDataReader
    ''' <summary>
    ''' 1 while the scan is positioned on a record and 0 otherwise. After a load, it is 1 if any row
    ''' was added.
    ''' </summary>
    Dim RcdFound2 As Short
    Dim IsModified As Short
    ''' <summary>
    ''' Column order here fixes the ordinals 0, 1 and 2 that ScanLoadXprivileges reads by position.
    ''' </summary>
    Private ReadOnly m_SelectString2 As String = "TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription]"
    ''' <summary>
    ''' The statement type of the current write. It is passed to the Updating event, and the
    ''' concurrency check is skipped while it is Insert.
    ''' </summary>
    Dim Gx_mode As StatementType
    Dim sMode2 As StatementType
    ''' <summary>
    ''' Set in ReadRowXprivileges and compared in CheckOptimisticConcurrencyXprivileges. Initialize
    ''' seeds them with fresh Objects.
    ''' </summary>
    Dim m__PrivilegeLevelOriginal As Object
    Dim m__PrivilegeDescriptionOriginal As Object
    Dim recordCount As Integer
    Dim m_TopRowCount As Integer
    Dim scmdbuf As String
    Dim m_WhereString As String
    Dim sWhereSep As String
    Dim _Gxremove As Boolean

    ''' <summary>
    ''' Builds one of three query shapes around the key filter. With maxRows &lt; 0 it is a plain
    ''' filtered SELECT, with startRow 0 it is TOP maxRows, and otherwise it is a NOT IN page. The
    ''' key parameter is bound from the working row.
    ''' </summary>
    Private Sub ScanByPrivilegeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxPrivilegesSelect4 = dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[PrivilegeID] = @PrivilegeID"
        If Not (maxRows < 0) Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID]"
            Else
                ' m_WhereString is not empty on this path, so the separator becomes AND.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim count As Integer = GetInternalRecordCount()
                ' The number of rows the page can still hold. With count 25, startRow 20 and
                ' maxRows 10, the test 25 >= 30 fails and 25 >= 20 holds, giving 5. With count 15,
                ' the result is 0.
                m_TopRowCount = CInt(IIf((count >= (startRow + maxRows)), maxRows, IIf(count >= startRow, count - startRow, 0)))
                ' An empty page returns before any reader is opened, so LoadDataXprivileges is
                ' skipped and RcdFound2 keeps its earlier 0.
                If m_TopRowCount = 0 Then
                    Return
                End If
                scmdbuf = "SELECT " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK) WHERE TM1.[PrivilegeID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[PrivilegeID]  FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[PrivilegeID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[PrivilegeID]  FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID]) ORDER BY TM1.[PrivilegeID]) ORDER BY TM1.[PrivilegeID]"
            End If

        Else
            scmdbuf = "SELECT " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID] "

        End If

        cmxPrivilegesSelect4 = connxPrivilegesSelect4.GetCommand(scmdbuf, False)
        If cmxPrivilegesSelect4.IDbCommand.Parameters.Count = 0 Then
            ' SetParameter binds by position, so the key parameter has to exist at index 0.
            cmxPrivilegesSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmxPrivilegesSelect4.SetParameter(0, rowxPrivileges("PrivilegeID"))
        xPrivilegesSelect4 = cmxPrivilegesSelect4.FetchData
        ' Resetting the flag lets ScanLoadXprivileges report whether FetchData left the reader on
        ' a first record. That record is copied into the working row.
        RcdFound2 = 0
        ScanLoadXprivileges()


        LoadDataXprivileges(maxRows)

    End Sub

    ''' <summary>
    ''' The same three query shapes as ScanByPrivilegeID, without a filter. For example, startRow 0
    ''' with maxRows 10 gives SELECT TOP 10 ordered by PrivilegeID.
    ''' </summary>
    Private Sub ScanStartXprivileges(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxPrivilegesSelect4 = dsDefault.GetReadOnlyConnection
        m_WhereString = ""
        If Not (maxRows < 0) Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim count As Integer = GetInternalRecordCount()
                m_TopRowCount = CInt(IIf((count >= (startRow + maxRows)), maxRows, IIf(count >= startRow, count - startRow, 0)))
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost TOP startRow lists the IDs to skip, the middle TOP maxRows takes
                ' the next IDs in key order, and the outer query reselects the full columns. With
                ' startRow 20 and maxRows 10, it returns the 21st to 30th IDs.
                scmdbuf = "SELECT " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK) WHERE TM1.[PrivilegeID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[PrivilegeID]  FROM [xPrivileges] TM1 WITH (NOLOCK) WHERE TM1.[PrivilegeID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[PrivilegeID]  FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID]) ORDER BY TM1.[PrivilegeID]) ORDER BY TM1.[PrivilegeID]"
            End If

        Else
            scmdbuf = "SELECT " + m_SelectString2 + " FROM [xPrivileges] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PrivilegeID] "

        End If

        cmxPrivilegesSelect4 = connxPrivilegesSelect4.GetCommand(scmdbuf, False)
        xPrivilegesSelect4 = cmxPrivilegesSelect4.FetchData
        RcdFound2 = 0
        ScanLoadXprivileges()


        LoadDataXprivileges(maxRows)

    End Sub

    Private Sub ScanNextXprivileges()
        ' HasMoreRows records whether Read moved to another record, which ScanLoadXprivileges then
        ' tests.
        cmxPrivilegesSelect4.HasMoreRows = xPrivilegesSelect4.Read
        RcdFound2 = 0
        ScanLoadXprivileges()

    End Sub

    ''' <summary>
    ''' Copies the reader's current record into the working row. When there is no record, the row is
    ''' left unchanged and RcdFound2 stays 0.
    ''' </summary>
    Private Sub ScanLoadXprivileges()
        Gx_mode = StatementType.Select
        If cmxPrivilegesSelect4.HasMoreRows Then
            RcdFound2 = 1
            rowxPrivileges("PrivilegeID") = dsDefault.Db.GetInt64(xPrivilegesSelect4, 0)
            rowxPrivileges("PrivilegeLevel") = dsDefault.Db.GetInt32(xPrivilegesSelect4, 1)
            rowxPrivileges("PrivilegeDescription") = dsDefault.Db.GetString(xPrivilegesSelect4, 2)
        End If
    End Sub
    ''' <summary>
    ''' Runs once at the end of LoadDataXprivileges to close the reader and hand the scan connection
    ''' back to the store.
    ''' </summary>
    Private Sub ScanEndXprivileges()
        xPrivilegesSelect4.Close()
        dsDefault.CloseConnection(connxPrivilegesSelect4)
    End Sub

    ''' <summary>
    ''' Single-key lookup on its own read-only connection. It sets RcdFound2 and fills the working
    ''' row when found. The save and restore around the Select assignment leaves Gx_mode as it was.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim connSel As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        Dim cmd As ReadOnlyCommand = connSel.GetCommand("SELECT [PrivilegeID], [PrivilegeLevel], [PrivilegeDescription] FROM [xPrivileges] WITH (NOLOCK) WHERE [PrivilegeID] = @PrivilegeID ", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmd.SetParameter(0, rowxPrivileges("PrivilegeID"))
        Dim ds As IDataReader = cmd.FetchData
        If cmd.HasMoreRows Then
            RcdFound2 = 1
            rowxPrivileges("PrivilegeID") = dsDefault.Db.GetInt64(ds, 0)
            rowxPrivileges("PrivilegeLevel") = dsDefault.Db.GetInt32(ds, 1)
            rowxPrivileges("PrivilegeDescription") = dsDefault.Db.GetString(ds, 2)
            sMode2 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode2
        Else
            RcdFound2 = 0
        End If
        ds.Close()
        dsDefault.CloseConnection(connSel)
    End Sub

    ''' <summary>
    ''' Inserts are skipped. For other modes, the row is read on the transaction's connection WITH
    ''' (UPDLOCK), which holds an update lock until commit or rollback. If the original level was 3
    ''' and the database now holds 5, xPrivilegesDataChangedException is thrown.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXprivileges()

        If Gx_mode <> StatementType.Insert Then
            Dim cmd As ReadWriteCommand = connDefault.GetCommand("SELECT [PrivilegeID], [PrivilegeLevel], [PrivilegeDescription] FROM [xPrivileges] WITH (UPDLOCK) WHERE [PrivilegeID] = @PrivilegeID ", False)
            If cmd.IDbCommand.Parameters.Count = 0 Then
                cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
            End If
            cmd.SetParameter(0, rowxPrivileges("PrivilegeID"))
            Dim ds As IDataReader = cmd.FetchData
            If cmd.Locked Then
                ds.Close()
                Throw New xPrivilegesDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xPrivileges")))
            End If
            ' The level is compared with Equals on the boxed original and the description with
            ' ObjectStringEquals. A missing row fails the HasMoreRows test first.
            If Not (cmd.HasMoreRows AndAlso m__PrivilegeLevelOriginal.Equals(dsDefault.Db.GetInt32(ds, 1)) AndAlso StringUtil.ObjectStringEquals(m__PrivilegeDescriptionOriginal, dsDefault.Db.GetString(ds, 2))) Then
                ds.Close()
                Throw New xPrivilegesDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xPrivileges")))
            End If
            ds.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs the concurrency check and the Updating event, then inserts only the level and
    ''' description. The database assigns the key, which the same batch returns through
    ''' SCOPE_IDENTITY.
    ''' </summary>
    Private Sub InsertXprivileges()
        CheckOptimisticConcurrencyXprivileges()
        AfterConfirmXprivileges()
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (@PrivilegeLevel, @PrivilegeDescription); SELECT SCOPE_IDENTITY()", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeLevel", DbType.Int32))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeDescription", DbType.AnsiString, 50))
        End If
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.ErrDupKey

        cmd.SetParameter(0, rowxPrivileges("PrivilegeLevel"))
        cmd.SetParameter(1, rowxPrivileges("PrivilegeDescription"))
        Dim ds As IDataReader = cmd.FetchData

        ' SCOPE_IDENTITY returns a numeric value that arrives as Decimal. It is converted to Long
        ' and written back into the row, so AcceptChanges keeps the database key.
        rowxPrivileges.PrivilegeID = CLng(ds.GetDecimal(0))
        ds.Close()
        OnxPrivilegesUpdated(New xPrivilegesEventArgs(rowxPrivileges, StatementType.Insert))

        EndLevelXprivileges()

    End Sub

    ''' <summary>
    ''' Writes both columns by key. The update lock taken by the preceding concurrency check holds
    ''' the row until the transaction ends.
    ''' </summary>
    Private Sub UpdateXprivileges()
        CheckOptimisticConcurrencyXprivileges()
        AfterConfirmXprivileges()
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("UPDATE [xPrivileges] SET [PrivilegeLevel]=@PrivilegeLevel, [PrivilegeDescription]=@PrivilegeDescription " & _
                                                            " WHERE [PrivilegeID] = @PrivilegeID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeLevel", DbType.Int32))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeDescription", DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmd.SetParameter(0, rowxPrivileges("PrivilegeLevel"))
        cmd.SetParameter(1, rowxPrivileges("PrivilegeDescription"))
        cmd.SetParameter(2, rowxPrivileges("PrivilegeID"))
        cmd.ExecuteStmt()

        OnxPrivilegesUpdated(New xPrivilegesEventArgs(rowxPrivileges, StatementType.Update))

        EndLevelXprivileges()

    End Sub

    Private Sub Delete()
        ' The mode is set before the check so that the concurrency check runs for this row.
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyXprivileges()
        AfterConfirmXprivileges()
        Dim cmd As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xPrivileges]  WHERE [PrivilegeID] = @PrivilegeID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        ' With this flag, a foreign key failure is reported through ForeignKeyError instead of
        ' surfacing directly, and is then examined in CheckDeleteErrorsXprivileges.
        cmd.ErrorMask = cmd.ErrorMask Or ErrorMask.ErrFkNoKey
        cmd.SetParameter(0, rowxPrivileges("PrivilegeID"))
        cmd.ExecuteStmt()
        If cmd.ForeignKeyError Then
            CheckDeleteErrorsXprivileges()
        End If
        OnxPrivilegesUpdated(New xPrivilegesEventArgs(rowxPrivileges, StatementType.Delete))
        ' Marks the working row deleted. For deleted rows, this is the copy made in
        ' ReadRowXprivileges.
        rowxPrivileges.Delete()
        sMode2 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelXprivileges()
        Gx_mode = sMode2
    End Sub

    ''' <summary>
    ''' Looks on a separate read-only connection for any xUsers row that still uses this
    ''' PrivilegeID, and throws if one exists. When none is found, it returns and Delete continues.
    ''' </summary>
    Private Sub CheckDeleteErrorsXprivileges()
        Dim connSel As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        Dim cmd As ReadOnlyCommand = connSel.GetCommand("SELECT TOP 1 [UserID] FROM [xUsers] WITH (NOLOCK) WHERE [PrivilegeID] = @PrivilegeID ", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmd.SetParameter(0, rowxPrivileges("PrivilegeID"))
        Dim ds As IDataReader = cmd.FetchData
        If cmd.HasMoreRows Then
            ds.Close()
            dsDefault.CloseConnection(connSel)
            Throw New xUsersInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xUsers"))
        End If
        ds.Close()
        dsDefault.CloseConnection(connSel)
    End Sub

    Private Sub EndLevelXprivileges()
        IsModified = 0

    End Sub

    ''' <summary>
    ''' Raised before the statement runs, so handlers see the row and the mode before anything is
    ''' written.
    ''' </summary>
    Private Sub AfterConfirmXprivileges()
        OnxPrivilegesUpdating(New xPrivilegesEventArgs(rowxPrivileges, Gx_mode))
    End Sub


    ''' <summary>
    ''' A new detached row for each record, so the next fetched record does not overwrite a row
    ''' already added.
    ''' </summary>
    Private Sub CreateNewRowXprivileges()
        rowxPrivileges = xPrivilegesSet.xPrivileges.NewxPrivilegesRow
    End Sub

    ''' <summary>
    ''' BeginLoadData suspends notifications, index maintenance and constraints while rows are
    ''' added. EnforceConstraints is saved first and restored afterwards.
    ''' </summary>
    Private Sub LoadChildXprivileges(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXprivileges()
        Dim en As Boolean = xPrivilegesSet.EnforceConstraints
        xPrivilegesSet.xPrivileges.BeginLoadData()
        ScanStartXprivileges(startRow, maxRows)
        xPrivilegesSet.xPrivileges.EndLoadData()
        xPrivilegesSet.EnforceConstraints = en

    End Sub

    ''' <summary>
    ''' Adds up to maxRows records, one per loop pass. With 25 records and maxRows 10, it stops at i
    ''' = 10. With maxRows -1, i never equals it, so the loop ends with the reader. The detached row
    ''' created last is left unused, and the working row then points at the table's last row.
    ''' </summary>
    Private Sub LoadDataXprivileges(ByVal maxRows As Integer)
        Dim i As Integer = 0
        If Not (RcdFound2 = 0) Then
            ScanLoadXprivileges()
            Do While (Not (RcdFound2 = 0)) AndAlso Not (i = maxRows)
                i = i + 1
                LoadRowXprivileges()
                CreateNewRowXprivileges()
                ScanNextXprivileges()
            Loop
        End If
        If (i > 0) Then
            RcdFound2 = 1
        End If
        ScanEndXprivileges()
        If xPrivilegesSet.xPrivileges.Count > 0 Then
            rowxPrivileges = xPrivilegesSet.xPrivileges(xPrivilegesSet.xPrivileges.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same load wrapping as LoadChildXprivileges, but no new row is created first, because the
    ''' working row already holds the key the scan binds.
    ''' </summary>
    Private Sub LoadByPrivilegeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim en As Boolean = xPrivilegesSet.EnforceConstraints
        xPrivilegesSet.xPrivileges.BeginLoadData()
        ScanByPrivilegeID(startRow, maxRows)
        xPrivilegesSet.xPrivileges.EndLoadData()
        xPrivilegesSet.EnforceConstraints = en
        If xPrivilegesSet.xPrivileges.Count > 0 Then
            rowxPrivileges = xPrivilegesSet.xPrivileges(xPrivilegesSet.xPrivileges.Count - 1)
        End If
    End Sub


    ''' <summary>
    ''' Attaches the working row to the table; it is called once for each record loaded.
    ''' </summary>
    Private Sub AddRowXprivileges()
        xPrivilegesSet.xPrivileges.AddxPrivilegesRow(rowxPrivileges)
    End Sub


    ''' <summary>
    ''' Disposes the per-call DataStore. Every public entry reaches this in a Finally block or on
    ''' its error path.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Resets the scan and write state at the start of each public call and loads the resource
    ''' managers that hold message formats and table names.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound2 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__PrivilegeLevelOriginal = New Object
        m__PrivilegeDescriptionOriginal = New Object
        IsModified = 0

        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0


        ' A transaction that has been committed or rolled back reports no Connection, so a stale
        ' one is replaced by whatever the thread's named slot holds, which may be Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
