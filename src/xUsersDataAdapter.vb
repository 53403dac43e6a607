Imports Deklarit
Imports Deklarit.Data
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.Common


''' <summary>
''' Typed adapter for the xUsers table. Each public call builds a fresh DataStore in
''' InitializeMembers and disposes it in Cleanup. Fill methods read rows into an xUsersDataSet
''' through shared scan state: rowxUsers, RcdFound17 and the Select5 command and reader. Update
''' writes every changed row inside one transaction and raises xUsersUpdating before each statement
''' and xUsersUpdated after it.
''' </summary>
Public Class xUsersDataAdapter
    Implements IDataAdapter, IxUsersDataAdapter

    ' This event is raised by the Update method of the DataAdapter. It is raised when a row 
    ' has been sent to the server. 
    Public Event xUsersUpdated As xUsersUpdateEventHandler

    ' This event is raised by the Update method of the DataAdapter. It is raised when a row is 
    ' updated and just before it is sent to the server. 
    Public Event xUsersUpdating As xUsersUpdateEventHandler

    ''' <summary>
    ''' The typed dataset that the current call reads into or writes from. Fill and Update point it
    ''' at the caller's dataset after InitializeMembers has replaced it with an empty one.
    ''' </summary>
    Private xUsersSet As xUsersDataSet
    ''' <summary>
    ''' An external transaction the write connection joins. Initialize falls back to the transaction
    ''' stored in the current thread's named data slot when this is unset or no longer has a
    ''' connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' The row currently being loaded or written. The scan, concurrency, insert, update and delete
    ''' methods all read and write this shared field instead of taking a row parameter.
    ''' </summary>
    Private rowxUsers As xUsersDataSet.xUsersRow
    ''' <summary>
    ''' Built lazily by GetFillParameters. When the caller sets a value on its first element,
    ''' Fill(xUsersDataSet) loads only that UserID.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    'SELECT Statement for Mode 17 in Level xUsers
    Private ReadOnly m_SelectString17 As String = "TM1.[UserID], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive], TM1.[PrivilegeID]"
    ''' <summary>
    ''' Set to 1 while the reader is positioned on a row and to 0 at end of data. After
    ''' LoadDataXusers it is 1 only if at least one row was added, which is what FillByUserID
    ''' reports.
    ''' </summary>
    Private RcdFound17 As Short
    Private IsModified As Short
    Private recordCount As Integer
    Private m_TopRowCount As Integer
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private _Gxremove As Boolean
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connxUsersSelect1 As ReadOnlyConnection
    Private cmxUsersSelect1 As ReadOnlyCommand
    Private xUsersSelect1 As IDataReader
    Private connxUsersSelect2 As ReadOnlyConnection
    Private cmxUsersSelect2 As ReadOnlyCommand
    Private xUsersSelect2 As IDataReader
    Private connDefault As ReadWriteConnection
    Private connxUsersSelect5 As ReadOnlyConnection
    Private cmxUsersSelect5 As ReadOnlyCommand
    Private xUsersSelect5 As IDataReader
    Private Gx_mode As StatementType
    Private sMode17 As StatementType
    ''' <summary>
    ''' Column values as last read from the database, captured by ReadRowXusers.
    ''' CheckOptimisticConcurrencyXusers compares them with the stored row.
    ''' </summary>
    Private m__UserNameOriginal As Object
    Private m__UserPasswordOriginal As Object
    Private m__UserIsActiveOriginal As Object
    Private m__PrivilegeIDOriginal As Object

    ''' <summary>
    ''' Runs at the start of every public data call. Initialize must run first because it settles
    ''' the Transaction property before the DataStore is created from the configured connection
    ''' string and the thread transaction slot name.
    ''' </summary>
    Private Sub InitializeMembers()
        xUsersSet = New xUsersDataSet
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler(), _
                                    "System.Data.SqlClient", _
                                    Configuration.ConnectionString, _
                                    DeklaritTransaction.TransactionSlotName)
    End Sub

    ''' <summary>
    ''' Passed to GetReadWriteConnection in Update, so writes run inside this transaction when one
    ''' is set.
    ''' </summary>
    Public Overloads Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Overloads Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' The getter always returns Passthrough, whatever value was assigned.
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    Public Overloads Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' The getter always returns Ignore, whatever value was assigned.
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    Public Overloads ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new, empty collection is created on every read, so mappings added to it are not
            ' kept by the adapter.
            Dim mappings As New DataTableMappingCollection

            Return mappings
        End Get
    End Property


    ''' <summary>
    ''' Reports the tables the dataset already has and ignores schemaType. No schema is read from
    ''' the database.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' VB array bounds are inclusive, so Count - 1 gives exactly Count slots. A dataset with no
        ' tables gives an empty array.
        Dim tables(dataSet.Tables.Count - 1) As DataTable

        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function
    ' Overloaded Fill methods
    Public Overridable Overloads Function Fill(ByVal dataSet As xUsersDataSet, _
                                                ByVal dataRecord As IDataRecord) As Integer
        ' Only the UserID column of the record is used. The value must convert to Long, and an
        ' absent user raises xUsersNotFoundException through the Long overload.
        Return Fill(dataSet, _
                     CType(dataRecord("UserID"), Long))
    End Function
    Public Overridable Overloads Function Fill(ByVal dataSet As xUsersDataSet, _
                                                ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, _
                     CType(dataRecord("UserID"), Long))
    End Function

    ''' <summary>
    ''' Returns how many rows the table gained. Example: 3 rows before and 4 after returns 1. The
    ''' load itself is done by FillByUserID.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xUsersDataSet, _
                                                ByVal userID As Long) As Integer Implements IxUsersDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' A missing user is an error here, while FillByUserID only returns False. The message
        ' comes from the "inex" resource, formatted with the localized table name.
        If (Not FillByUserID(dataSet, userID)) Then
            Dim CI As System.Globalization.CultureInfo
            CI = System.Globalization.CultureInfo.InvariantCulture
            Throw New xUsersNotFoundException(String.Format(CI, resourceManager.GetString("inex"), _
                resourceManagerTables.GetString("xUsers")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Loads a single user when a UserID was supplied through GetFillParameters, and otherwise
    ''' loads the whole table.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xUsersDataSet) As Integer Implements IxUsersDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' AndAlso makes sure element 0 is read only when the array exists. The value is parsed
        ' from its string form, so a parameter value of 42 loads UserID 42.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, _
                 Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                InitializeMembers()

                xUsersSet = dataSet
                ' startRow 0 with maxRows -1 means no paging: every row, ordered by UserID.
                LoadChildXusers(0, -1)

                ' Marks the loaded rows Unchanged so a later Update does not send them back to the
                ' server.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function FillByUserID(ByVal dataSet As xUsersDataSet, _
                                            ByVal userID As Long) As Boolean Implements IxUsersDataAdapter.FillByUserID
        InitializeMembers()
        xUsersSet = dataSet
        rowxUsers = xUsersSet.xUsers.NewxUsersRow()

        rowxUsers.UserID = userID

        Try
            ' maxRows -1 turns off the row limit. With UserID as the key, at most one row is
            ' expected.
            LoadByUserID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        If RcdFound17 = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as FillByUserID, but filtered on PrivilegeID. Returns the number of rows added,
    ''' which can be 0.
    ''' </summary>
    Public Overridable Overloads Function FillByPrivilegeID(ByVal dataSet As xUsersDataSet, _
                                            ByVal privilegeID As Long) As Integer Implements IxUsersDataAdapter.FillByPrivilegeID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        xUsersSet = dataSet
        rowxUsers = xUsersSet.xUsers.NewxUsersRow()

        rowxUsers.PrivilegeID = privilegeID

        Try
            LoadByPrivilegeID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Pages through the users of one privilege in UserID order. startRow is the number of matching
    ''' rows to skip and maxRows is the page size. Example: startRow 10 and maxRows 5 load the 11th
    ''' to 15th matching users.
    ''' </summary>
    Public Overridable Overloads Function FillPageByPrivilegeID(ByVal dataSet As xUsersDataSet, _
                                                 ByVal privilegeID As Long, _
                                                 ByVal startRow As Integer, _
                                                 ByVal maxRows As Integer) As Integer Implements IxUsersDataAdapter.FillPageByPrivilegeID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        xUsersSet = dataSet
        rowxUsers = xUsersSet.xUsers.NewxUsersRow()

        rowxUsers.PrivilegeID = privilegeID

        Try
            LoadByPrivilegeID(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Wrapped in InitializeMembers and Cleanup because the private counter needs dsDefault, which
    ''' exists only during a call.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCountByPrivilegeID(ByVal privilegeID As Long) As Integer Implements IxUsersDataAdapter.GetRecordCountByPrivilegeID
        Try
            InitializeMembers()
            Return GetInternalRecordCountByPrivilegeID(privilegeID)
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Also called from ScanByPrivilegeID to size a page. At that point it opens its own read-only
    ''' connection beside the scan's connection.
    ''' </summary>
    Private Function GetInternalRecordCountByPrivilegeID(ByVal privilegeID As Long) As Integer
        connxUsersSelect1 = dsDefault.GetReadOnlyConnection()
        cmxUsersSelect1 = connxUsersSelect1.GetCommand("SELECT COUNT(*) FROM [xUsers] WITH (NOLOCK) WHERE [PrivilegeID] = @PrivilegeID ", False)
        ' The parameter is added only when the command comes back without any, so a command that
        ' already carries it does not get a duplicate.
        If (cmxUsersSelect1.IDbCommand.Parameters.Count = 0) Then
            cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If

        cmxUsersSelect1.SetParameter(0, privilegeID)

        xUsersSelect1 = cmxUsersSelect1.FetchData
        ' A NULL from COUNT(*) is treated as 0.
        If (xUsersSelect1.IsDBNull(0)) Then
            recordCount = 0
        Else
            recordCount = xUsersSelect1.GetInt32(0)
        End If
        xUsersSelect1.Close()
        dsDefault.CloseConnection(connxUsersSelect1)

        Return recordCount
    End Function

    ''' <summary>
    ''' The IDataAdapter entry point. A typed dataset is filled directly.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxUsersDataAdapter.Fill
        xUsersSet = TryCast(dataSet, xUsersDataSet)
        If (Not xUsersSet Is Nothing) Then
            Return Fill(xUsersSet)
        Else
            ' Any other DataSet is filled through a temporary typed dataset whose tables and rows
            ' are merged into it. The count returned is every row in the temporary set, which is
            ' exactly what was loaded.
            xUsersSet = New xUsersDataSet
            Fill(xUsersSet)
            dataSet.Merge(xUsersSet)
            Return xUsersSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Unfiltered paging over the whole table in UserID order. startRow counts skipped rows, and a
    ''' negative maxRows loads everything from the start.
    ''' </summary>
    Public Overridable Shadows Function FillPage(ByVal dataSet As xUsersDataSet, _
                                                 ByVal startRow As Integer, _
                                                 ByVal maxRows As Integer) As Integer Implements IxUsersDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        xUsersSet = dataSet
        Try
            LoadChildXusers(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function GetRecordCount() As Integer Implements IxUsersDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Whole-table row count. It serves GetRecordCount and decides the size of the last page in
    ''' ScanStartXusers.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connxUsersSelect2 = dsDefault.GetReadOnlyConnection()
        cmxUsersSelect2 = connxUsersSelect2.GetCommand("SELECT COUNT(*) FROM [xUsers] WITH (NOLOCK) ", False)
        xUsersSelect2 = cmxUsersSelect2.FetchData
        If (xUsersSelect2.IsDBNull(0)) Then
            recordCount = 0
        Else
            recordCount = xUsersSelect2.GetInt32(0)
        End If
        xUsersSelect2.Close()
        dsDefault.CloseConnection(connxUsersSelect2)

        Return recordCount
    End Function
    ' Builds an array of DbParameters for the FillBy() methods
    '
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' The array is created once and then reused, so a value the caller sets on the returned
        ' UserID parameter is still there for the next Fill(xUsersDataSet).
        If (fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim UserID As DbParameter = factory.CreateParameter
            UserID.ParameterName = "UserID"
            UserID.DbType = DbType.Int64
            fillDataParameters = New DbParameter() _
            { _
                UserID _
            }

        End If
        Return fillDataParameters
    End Function
    ' Update works by cycling through the rows of the data set, inserting, deleting
    '  or updating each changed row inside one transaction.
    '
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxUsersDataAdapter.Update
        Dim row As xUsersDataSet.xUsersRow
        InitializeMembers()
        xUsersSet = TryCast(dataSet, xUsersDataSet)

        ' The read-write connection is opened on the adapter's Transaction. The insert, update,
        ' delete and concurrency commands all run on this same connection.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If (Not xUsersSet Is Nothing) Then
            Try
                connDefault.BeginTransaction()

                For Each row In xUsersSet.xUsers


                    rowxUsers = row
                    ' Unchanged rows are skipped. ReadRowXusers must run before the branch because
                    ' it sets _Gxremove and may replace rowxUsers.
                    If (Helpers.IsRowChanged(rowxUsers)) Then
                        ReadRowXusers()

                        If (rowxUsers.RowState = DataRowState.Added) Then
                            InsertXusers()
                        ElseIf (_Gxremove) Then
                            Delete()
                        Else
                            UpdateXusers()
                        End If


                    End If
                Next

                connDefault.Commit()

                ' Runs only after Commit, so dataset row states are reset only when the database
                ' really holds the changes.
                dataSet.AcceptChanges()

            Catch ex As Exception
                ' Every exception from any row, including concurrency and key errors, undoes the
                ' whole batch before it is rethrown.
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try

        Else
            ' A dataset that is not an xUsersDataSet releases the DataStore and fails with the
            ' "nulldset" message.
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return 0
    End Function

    Private Sub LoadRowXusers()
        AddRowXusers()

    End Sub

    ''' <summary>
    ''' Sets up the shared state for one row before it is written. Gx_mode comes from the row state,
    ''' and the original values captured here feed the concurrency check.
    ''' </summary>
    Private Sub ReadRowXusers()
        Gx_mode = Utils.Mode.FromRowState(rowxUsers.RowState)

        ' Rows other than Added have an Original version, which is the data last read from the
        ' database. Added rows have no Original version, so their current values are stored
        ' instead.
        If (Not rowxUsers.RowState = DataRowState.Added) Then

            m__UserNameOriginal = rowxUsers("UserName", DataRowVersion.Original)
            m__UserPasswordOriginal = rowxUsers("UserPassword", DataRowVersion.Original)
            m__UserIsActiveOriginal = rowxUsers("UserIsActive", DataRowVersion.Original)
            m__PrivilegeIDOriginal = rowxUsers("PrivilegeID", DataRowVersion.Original)
        Else
            m__UserNameOriginal = rowxUsers("UserName")
            m__UserPasswordOriginal = rowxUsers("UserPassword")
            m__UserIsActiveOriginal = rowxUsers("UserIsActive")
            m__PrivilegeIDOriginal = rowxUsers("PrivilegeID")

        End If

        ' The fields of a deleted DataRow cannot be read through the default version. From here
        ' on, a copy holding the original values stands in for it, which lets Delete bind UserID.
        _Gxremove = (rowxUsers.RowState = DataRowState.Deleted)

        If (_Gxremove) Then
            rowxUsers = CType(Utils.DataSetUtil.CloneOriginalDataRow(rowxUsers), xUsersDataSet.xUsersRow)
        End If

    End Sub

    ''' <summary>
    ''' Called after the database reports a foreign-key error. It looks up the row's PrivilegeID in
    ''' xPrivileges and ends in an exception on every path.
    ''' </summary>
    Private Sub CheckIntegrityErrorsXusers()
        Dim connDefaultTest As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        Dim cmdCheckPrimaryxPrivilegesErrors As ReadOnlyCommand = connDefaultTest.GetCommand("SELECT [PrivilegeID] FROM [xPrivileges] WITH (NOLOCK) WHERE [PrivilegeID] = @PrivilegeID ", False)

        If (cmdCheckPrimaryxPrivilegesErrors.IDbCommand.Parameters.Count = 0) Then
            cmdCheckPrimaryxPrivilegesErrors.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmdCheckPrimaryxPrivilegesErrors.SetParameter(0, rowxUsers("PrivilegeID"))

        Dim resultSet As IDataReader = cmdCheckPrimaryxPrivilegesErrors.FetchData()
        ' No matching privilege row means the PrivilegeID itself is the cause. Both resources are
        ' released before the typed exception is thrown.
        If (Not (cmdCheckPrimaryxPrivilegesErrors.HasMoreRows)) Then
            resultSet.Close()
            dsDefault.CloseConnection(connDefaultTest)
            Dim CI As System.Globalization.CultureInfo
            CI = System.Globalization.CultureInfo.InvariantCulture
            Throw New xPrivilegesForeignKeyNotFoundException(String.Format(CI, resourceManager.GetString("inex"), _
                                                                           resourceManagerTables.GetString(
                                                                           "xPrivileges")))
        End If

        resultSet.Close()
        dsDefault.CloseConnection(connDefaultTest)

        ' The privilege exists, so the violation is reported with the general "refinterror"
        ' message. Inside this class the unqualified name resolves to the nested
        ' ForeignKeyNotFoundException.
        Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))

    End Sub

    ''' <summary>
    ''' Reads one row by rowxUsers' UserID and copies its columns back into that row. RcdFound17 is
    ''' set to 1 when found and to 0 otherwise.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim connxUsers As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        Dim cmdxUsers As ReadOnlyCommand = connxUsers.GetCommand("SELECT [UserID], [UserName], [UserPassword], [UserIsActive], [PrivilegeID] FROM [xUsers] WITH (NOLOCK) WHERE [UserID] = @UserID " _
        , False)
        If (cmdxUsers.IDbCommand.Parameters.Count = 0) Then
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        cmdxUsers.SetParameter(0, rowxUsers("UserID"))

        Dim resultSet As IDataReader = cmdxUsers.FetchData()
        If (cmdxUsers.HasMoreRows) Then
            RcdFound17 = 1
            rowxUsers("UserID") = dsDefault.Db.GetInt64(resultSet, 0)
            rowxUsers("UserName") = dsDefault.Db.GetString(resultSet, 1)
            rowxUsers("UserPassword") = dsDefault.Db.GetString(resultSet, 2)
            rowxUsers("UserIsActive") = dsDefault.Db.GetBoolean(resultSet, 3)
            rowxUsers("PrivilegeID") = dsDefault.Db.GetInt64(resultSet, 4)

            sMode17 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode17

        Else
            RcdFound17 = 0
        End If

        resultSet.Close()

        dsDefault.CloseConnection(connxUsers)

    End Sub

    ''' <summary>
    ''' Guards updates and deletes against changes made by others since the row was read. Rows in
    ''' Insert mode are not checked.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXusers()

        If (Not (Gx_mode = StatementType.Insert)) Then

            ' UPDLOCK on the write connection takes an update lock, which the transaction holds
            ' until Commit or Rollback. The row therefore cannot change between this check and the
            ' UPDATE or DELETE that follows.
            Dim cmdLock As ReadWriteCommand = connDefault.GetCommand("SELECT [UserID], [UserName], [UserPassword], [UserIsActive], [PrivilegeID] FROM [xUsers] WITH (UPDLOCK) WHERE [UserID] = @UserID " _
                                                                     , False)

            If (cmdLock.IDbCommand.Parameters.Count = 0) Then
                cmdLock.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
            End If

            cmdLock.SetParameter(0, rowxUsers("UserID"))

            Dim resultSet As IDataReader = cmdLock.FetchData()

            ' A row reported as locked by another session is rejected with
            ' xUsersDataLockedException before any column is compared.
            If (cmdLock.Locked) Then
                resultSet.Close()
                Dim CI As System.Globalization.CultureInfo
                CI = System.Globalization.CultureInfo.InvariantCulture
                Throw New xUsersDataLockedException(String.Format(CI, resourceManager.GetString("lock"), _
                    resourceManagerTables.GetString("xUsers")))
            End If

            ' OrElse stops at a missing row before any column is read. Example: the dataset holds
            ' UserName "a" as its original value but the database now holds "b", so
            ' xUsersDataChangedException is thrown. The same happens if the row was deleted in the
            ' meantime.
            If (Not cmdLock.HasMoreRows) _
                OrElse (Not Utils.StringUtil.ObjectStringEquals(m__UserNameOriginal, dsDefault.Db.GetString(resultSet, 1))) _
                OrElse (Not Utils.StringUtil.ObjectStringEquals(m__UserPasswordOriginal, dsDefault.Db.GetString(resultSet, 2))) _
                OrElse (Not m__UserIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(resultSet, 3))) _
                OrElse (Not m__PrivilegeIDOriginal.Equals(dsDefault.Db.GetInt64(resultSet, 4))) _
                Then
                resultSet.Close()
                Dim CI As System.Globalization.CultureInfo
                CI = System.Globalization.CultureInfo.InvariantCulture
                Throw New xUsersDataChangedException(String.Format(CI, resourceManager.GetString("waschg"), _
                    resourceManagerTables.GetString("xUsers")))
            End If

            resultSet.Close()

        End If

    End Sub

    ''' <summary>
    ''' Steps in order: check the row, raise xUsersUpdating, then run the INSERT. Handlers can
    ''' therefore still change rowxUsers before its values are bound as parameters.
    ''' </summary>
    Private Sub InsertXusers()
        CheckOptimisticConcurrencyXusers()
        AfterConfirmXusers()
        ' UserID is not supplied. SCOPE_IDENTITY() in the same batch returns the identity value
        ' generated by this INSERT.
        Dim cmdxUsers As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) " _
            & "VALUES (@UserName, @UserPassword, @UserIsActive, @PrivilegeID); SELECT SCOPE_IDENTITY()" _
            , False)
        If (cmdxUsers.IDbCommand.Parameters.Count = 0) Then
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserName", DbType.AnsiString, 50))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserPassword", DbType.AnsiString, 50))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserIsActive", DbType.Boolean))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        ' The mask includes foreign-key and duplicate-key errors, whose outcome the code reads
        ' below from ForeignKeyError and DupKey.
        cmdxUsers.ErrorMask = cmdxUsers.ErrorMask Or ErrorMask.ForeignKey Or ErrorMask.DuplicateKey
        cmdxUsers.SetParameter(0, rowxUsers("UserName"))
        cmdxUsers.SetParameter(1, rowxUsers("UserPassword"))
        cmdxUsers.SetParameter(2, rowxUsers("UserIsActive"))
        cmdxUsers.SetParameter(3, rowxUsers("PrivilegeID"))

        Dim resultSet As IDataReader = cmdxUsers.FetchData
        ' The new key is read only when no error was flagged. SCOPE_IDENTITY() returns a decimal,
        ' which is converted to Int64 and written into the dataset row.
        If Not (cmdxUsers.ForeignKeyError OrElse cmdxUsers.DupKey) Then
            rowxUsers.UserID = Convert.ToInt64(resultSet.GetDecimal(0))
        End If
        If (Not resultSet Is Nothing) Then
            resultSet.Close()
        End If
        ' A duplicate key ends this row, and through Update's Catch, the whole batch. A
        ' foreign-key error is resolved by CheckIntegrityErrorsXusers, which always throws.
        If (cmdxUsers.DupKey) Then
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If
        If (cmdxUsers.ForeignKeyError) Then
            CheckIntegrityErrorsXusers()
        End If

        ' Raised only when the INSERT succeeded. The row passed on already carries its generated
        ' UserID.
        OnxUsersUpdated(New xUsersDataAdapter.xUsersEventArgs(rowxUsers, StatementType.Insert))

        EndLevelXusers()

    End Sub
    ''' <summary>
    ''' Updates every non-key column, matching the row by UserID. It runs only after the concurrency
    ''' check has locked the row and confirmed it is unchanged on the server.
    ''' </summary>
    Private Sub UpdateXusers()

        CheckOptimisticConcurrencyXusers()
        AfterConfirmXusers()
        Dim cmdxUsers As ReadWriteCommand = connDefault.GetCommand("UPDATE [xUsers] SET " _
                                                                   + "[UserName]=@UserName, [UserPassword]=@UserPassword, [UserIsActive]=@UserIsActive, [PrivilegeID]=@PrivilegeID " _
                                                                   + " WHERE [UserID] = @UserID" _
                                                                   , False)

        ' Parameters are added in the same order as the SetParameter indexes below, from 0 for
        ' @UserName to 4 for @UserID. Changing one order without the other would bind values to
        ' the wrong columns.
        If (cmdxUsers.IDbCommand.Parameters.Count = 0) Then
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserName", DbType.AnsiString, 50))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserPassword", DbType.AnsiString, 50))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserIsActive", DbType.Boolean))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        cmdxUsers.ErrorMask = cmdxUsers.ErrorMask Or ErrorMask.ForeignKey
        cmdxUsers.SetParameter(0, rowxUsers("UserName"))
        cmdxUsers.SetParameter(1, rowxUsers("UserPassword"))
        cmdxUsers.SetParameter(2, rowxUsers("UserIsActive"))
        cmdxUsers.SetParameter(3, rowxUsers("PrivilegeID"))
        cmdxUsers.SetParameter(4, rowxUsers("UserID"))

        cmdxUsers.ExecuteStmt()

        ' A PrivilegeID missing from xPrivileges surfaces here and becomes an exception in
        ' CheckIntegrityErrorsXusers.
        If (cmdxUsers.ForeignKeyError) Then
            CheckIntegrityErrorsXusers()
        End If

        OnxUsersUpdated(New xUsersDataAdapter.xUsersEventArgs(rowxUsers, StatementType.Update))

        EndLevelXusers()
    End Sub

    Private Sub Delete()
        ' Set explicitly so the concurrency check runs and the xUsersUpdating event reports a
        ' delete.
        Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyXusers()
        AfterConfirmXusers()

        Dim cmdxUsers As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xUsers] " _
                                                                   + " WHERE [UserID] = @UserID" _
                                                                   , False)
        If (cmdxUsers.IDbCommand.Parameters.Count = 0) Then
            cmdxUsers.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        cmdxUsers.ErrorMask = cmdxUsers.ErrorMask Or ErrorMask.ForeignKey
        cmdxUsers.SetParameter(0, rowxUsers("UserID"))
        cmdxUsers.ExecuteStmt()
        ' A foreign-key error on DELETE is explained by CheckDeleteErrorsXusers, which checks
        ' whether xErrorLogging rows still reference this user.
        If (cmdxUsers.ForeignKeyError) Then
            CheckDeleteErrorsXusers()
        End If
        OnxUsersUpdated(New xUsersDataAdapter.xUsersEventArgs(rowxUsers, StatementType.Delete))
        rowxUsers.Delete()

        sMode17 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelXusers()
        Gx_mode = sMode17

    End Sub

    ''' <summary>
    ''' Runs on its own read-only connection. TOP 1 is enough, because one referencing log row is
    ''' all the check needs to reject the delete.
    ''' </summary>
    Private Sub CheckDeleteErrorsXusers()

        Dim dsDefaultTest As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        Dim cmdCheckForeignKeysErrorsxErrorLogging As ReadOnlyCommand = dsDefaultTest.GetCommand("SELECT TOP 1 [LogId] " _
                                                                                                 + "FROM [xErrorLogging] WITH (NOLOCK) " _
                                                                                                 + "WHERE [UserID] = @UserID " _
                                                                                                 , False)
        If (cmdCheckForeignKeysErrorsxErrorLogging.IDbCommand.Parameters.Count = 0) Then
            cmdCheckForeignKeysErrorsxErrorLogging.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        cmdCheckForeignKeysErrorsxErrorLogging.SetParameter(0, rowxUsers("UserID"))

        Dim resultSet As IDataReader = cmdCheckForeignKeysErrorsxErrorLogging.FetchData()
        If (cmdCheckForeignKeysErrorsxErrorLogging.HasMoreRows) Then
            resultSet.Close()

            dsDefault.CloseConnection(dsDefaultTest)
            ' The message is the "del" resource with the referencing table name filled in.
            Throw New xUsersDataAdapter.xErrorLoggingInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xErrorLogging"))
        End If

        resultSet.Close()
        dsDefault.CloseConnection(dsDefaultTest)
    End Sub

    Private Sub EndLevelXusers()
        IsModified = 0
    End Sub

    ' Scan Methods for Level xUsers 
    Private Sub ScanByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connxUsersSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[UserID] = @UserID"
        ' A negative maxRows selects the unbounded query below. A page starting at row 0 only
        ' needs TOP.
        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() _
                          + "  " + Me.m_SelectString17 _
                          + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString _
                          + " ORDER BY TM1.[UserID]"
            Else
                ' m_WhereString is never empty here, so the separator is always " AND ".
                If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c)) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                Dim internalCount As Integer = GetInternalRecordCount()
                ' Trims the page to what exists. Example: 25 rows with startRow 20 and maxRows 10
                ' gives 5. With startRow 30 it gives 0, and the method returns before any query
                ' runs, leaving the dataset untouched.
                Me.m_TopRowCount = CType(IIf((internalCount >= startRow + maxRows), maxRows, IIf((internalCount >= startRow), (internalCount - startRow), 0)), Integer)
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                ' Nested TOP queries skip the first startRow keys in UserID order, take the next
                ' maxRows keys, and reread the full columns for those keys. Example: startRow 20
                ' and maxRows 10 return the rows ranked 21 to 30.
                scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[UserID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[UserID] NOT IN ( " _
                         + "SELECT TOP " + startRow.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]"
            End If
        Else
            scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[UserID] "
        End If
        cmxUsersSelect5 = connxUsersSelect5.GetCommand(scmdbuf, False)

        If (cmxUsersSelect5.IDbCommand.Parameters.Count = 0) Then
            cmxUsersSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        cmxUsersSelect5.SetParameter(0, rowxUsers("UserID"))

        xUsersSelect5 = cmxUsersSelect5.FetchData()

        ' Reset before ScanLoadXusers sets the flag from the reader's first row.
        RcdFound17 = 0
        ScanLoadXusers()

        ' The reader and connection opened here stay open until LoadDataXusers ends with
        ' ScanEndXusers.
        LoadDataXusers(maxRows)

    End Sub

    Private Sub ScanByPrivilegeID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connxUsersSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[PrivilegeID] = @PrivilegeID"
        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() _
                          + "  " + Me.m_SelectString17 _
                          + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString _
                          + " ORDER BY TM1.[UserID]"
            Else
                If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c)) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                ' Only rows with this PrivilegeID are counted, so the page limits follow the
                ' filtered result.
                Dim internalCount As Integer = GetInternalRecordCountByPrivilegeID(rowxUsers.PrivilegeID)
                Me.m_TopRowCount = CType(IIf((internalCount >= startRow + maxRows), maxRows, IIf((internalCount >= startRow), (internalCount - startRow), 0)), Integer)
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[UserID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[UserID] NOT IN ( " _
                         + "SELECT TOP " + startRow.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]"
            End If
        Else
            scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[UserID] "
        End If
        cmxUsersSelect5 = connxUsersSelect5.GetCommand(scmdbuf, False)

        If (cmxUsersSelect5.IDbCommand.Parameters.Count = 0) Then
            cmxUsersSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmxUsersSelect5.SetParameter(0, rowxUsers("PrivilegeID"))

        xUsersSelect5 = cmxUsersSelect5.FetchData()

        RcdFound17 = 0
        ScanLoadXusers()

        LoadDataXusers(maxRows)

    End Sub

    ''' <summary>
    ''' Unfiltered version of the scan. With m_WhereString empty, the paging query writes its own
    ''' WHERE before the NOT IN clause. No parameters are bound.
    ''' </summary>
    Private Sub ScanStartXusers(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxUsersSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = ""
        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() _
                          + "  " + Me.m_SelectString17 _
                          + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString _
                          + " ORDER BY TM1.[UserID]"
            Else
                If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c)) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                Dim internalCount As Integer = Me.GetInternalRecordCount()
                ' The same page trimming as the filtered scans, using the whole-table count.
                Me.m_TopRowCount = CType(IIf((internalCount >= startRow + maxRows), maxRows, IIf((internalCount >= startRow), (internalCount - startRow), 0)), Integer)
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[UserID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[UserID] NOT IN ( " _
                         + "SELECT TOP " + startRow.ToString() + " TM1.[UserID]  " _
                         + "FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]) " _
                         + "ORDER BY TM1.[UserID]"
            End If
        Else
            scmdbuf = "SELECT " + Me.m_SelectString17 + " FROM [xUsers] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[UserID] "
        End If
        cmxUsersSelect5 = connxUsersSelect5.GetCommand(scmdbuf, False)
        xUsersSelect5 = cmxUsersSelect5.FetchData()
        RcdFound17 = 0

        ScanLoadXusers()

        LoadDataXusers(maxRows)
    End Sub

    ''' <summary>
    ''' Moves to the next reader row and refreshes RcdFound17 through ScanLoadXusers. At end of data
    ''' the flag becomes 0, which stops the loop in LoadDataXusers.
    ''' </summary>
    Private Sub ScanNextXusers()

        cmxUsersSelect5.HasMoreRows = (xUsersSelect5.Read())
        RcdFound17 = 0
        ScanLoadXusers()
    End Sub

    ''' <summary>
    ''' Copies the reader's current record into rowxUsers. Ordinals 0 to 4 follow the column order
    ''' of m_SelectString17 and of GetByPrimaryKey's SELECT.
    ''' </summary>
    Private Sub ScanLoadXusers()
        Gx_mode = StatementType.Select
        If (cmxUsersSelect5.HasMoreRows) Then
            RcdFound17 = 1
            rowxUsers("UserID") = dsDefault.Db.GetInt64(xUsersSelect5, 0)
            rowxUsers("UserName") = dsDefault.Db.GetString(xUsersSelect5, 1)
            rowxUsers("UserPassword") = dsDefault.Db.GetString(xUsersSelect5, 2)
            rowxUsers("UserIsActive") = dsDefault.Db.GetBoolean(xUsersSelect5, 3)
            rowxUsers("PrivilegeID") = dsDefault.Db.GetInt64(xUsersSelect5, 4)

        End If
    End Sub
    ''' <summary>
    ''' Releases the scan reader and its connection. LoadDataXusers always calls it after its loop.
    ''' </summary>
    Private Sub ScanEndXusers()
        xUsersSelect5.Close()
        dsDefault.CloseConnection(connxUsersSelect5)
    End Sub

    Private Sub AfterConfirmXusers()
        OnxUsersUpdating(New xUsersDataAdapter.xUsersEventArgs(rowxUsers, Gx_mode))

    End Sub

    ''' <summary>
    ''' The row is created with the table's schema but stays detached until AddRowXusers adds it to
    ''' the table.
    ''' </summary>
    Private Sub CreateNewRowXusers()
        rowxUsers = xUsersSet.xUsers.NewxUsersRow()

    End Sub
    ''' <summary>
    ''' Whole-table load. BeginLoadData and EndLoadData wrap the scan, and afterwards the dataset's
    ''' EnforceConstraints is restored to the value it had before.
    ''' </summary>
    Private Sub LoadChildXusers(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXusers()

        Dim enfConstraints As Boolean = xUsersSet.EnforceConstraints

        xUsersSet.xUsers.BeginLoadData()

        ScanStartXusers(startRow, maxRows)

        xUsersSet.xUsers.EndLoadData()

        xUsersSet.EnforceConstraints = enfConstraints

    End Sub

    ''' <summary>
    ''' Adds rows from the open scan reader to the table until the reader is exhausted or maxRows
    ''' rows were added. The order inside the loop matters: the filled row is added first, then a
    ''' fresh row replaces it before the next record is read, so an added row is never overwritten.
    ''' </summary>
    Private Sub LoadDataXusers(ByVal maxRows As Integer)

        Dim recCount As Integer = 0

        If (RcdFound17 <> 0) Then
            ScanLoadXusers()
            ' maxRows -1 never equals the count, so every row is loaded. Example with maxRows 2
            ' and three rows: rows 1 and 2 are added, and row 3 is read into a detached row that
            ' is never added.
            While (RcdFound17 <> 0) AndAlso (Not (recCount = maxRows))
                recCount = recCount + 1
                LoadRowXusers()
                CreateNewRowXusers()
                ScanNextXusers()
            End While
        End If


        ' The loop ends with RcdFound17 at 0 when the reader runs out. It is set back to 1 here so
        ' callers can still tell that rows were loaded.
        If (recCount > 0) Then
            RcdFound17 = 1
        End If

        ScanEndXusers()

        If (xUsersSet.xUsers.Count > 0) Then
            ' Points rowxUsers at the last row in the table rather than the leftover detached row.
            rowxUsers = xUsersSet.xUsers(xUsersSet.xUsers.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Keyed load used by FillByUserID. It restores EnforceConstraints in the same way as
    ''' LoadChildXusers.
    ''' </summary>
    Private Sub LoadByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim enfConstraints As Boolean = xUsersSet.EnforceConstraints
        xUsersSet.xUsers.BeginLoadData()
        ScanByUserID(startRow, maxRows)
        xUsersSet.xUsers.EndLoadData()
        xUsersSet.EnforceConstraints = enfConstraints

        If (xUsersSet.xUsers.Count > 0) Then
            rowxUsers = xUsersSet.xUsers(xUsersSet.xUsers.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Filtered load for FillByPrivilegeID and FillPageByPrivilegeID. A negative maxRows loads
    ''' every match.
    ''' </summary>
    Private Sub LoadByPrivilegeID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim enfConstraints As Boolean = xUsersSet.EnforceConstraints
        xUsersSet.xUsers.BeginLoadData()
        ScanByPrivilegeID(startRow, maxRows)
        xUsersSet.xUsers.EndLoadData()
        xUsersSet.EnforceConstraints = enfConstraints

        If (xUsersSet.xUsers.Count > 0) Then
            rowxUsers = xUsersSet.xUsers(xUsersSet.xUsers.Count - 1)
        End If
    End Sub


    Private Sub AddRowXusers()
        xUsersSet.xUsers.AddxUsersRow(rowxUsers)

    End Sub


    ' This method is called after a row has been sent to the server.
    Private Sub OnxUsersUpdated(ByVal e As xUsersDataAdapter.xUsersEventArgs)
        RaiseEvent xUsersUpdated(Me, e)
    End Sub

    ' This method is called before a row is sent to the server.
    Private Sub OnxUsersUpdating(ByVal e As xUsersDataAdapter.xUsersEventArgs)
        RaiseEvent xUsersUpdating(Me, e)

    End Sub
    ' Release allocated assets
    Protected Sub Cleanup()

        ' Disposes the DataStore built by InitializeMembers. Every public data call ends here, so
        ' no store outlives a single call.
        dsDefault.Dispose()

    End Sub

    ''' <summary>
    ''' Resets the per-call scan and row state so one call sees nothing left over from an earlier
    ''' call.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Utils.ResourceManager.Instance


        ' Holds the localized table names that are filled into the exception messages.
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

        RcdFound17 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Placeholder objects until ReadRowXusers stores the real original column values.
        m__UserNameOriginal = New Object
        m__UserPasswordOriginal = New Object
        m__UserIsActiveOriginal = New Object
        m__PrivilegeIDOriginal = New Object

        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0

        ' A transaction whose Connection is Nothing can no longer be used. In that case, or when
        ' none is set, the transaction stored in the current thread's named data slot is used
        ' instead, which may also be Nothing.
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot( _
                                                   DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

#Region "Child Classes"

    ' Eventargs for Level xUsers.
    '
    Public Class xUsersEventArgs
        Inherits EventArgs


        ''' <summary>
        ''' The operation being reported: Insert, Update or Delete from the write methods.
        ''' </summary>
        Private m_statementType As StatementType
        Private m_dataRow As xUsersDataSet.xUsersRow

        Public Sub New(ByVal row As xUsersDataSet.xUsersRow, _
                       ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        ''' <summary>
        ''' Refers to the same row object the adapter is writing. In xUsersUpdating, changes made
        ''' through it reach the statement, because parameters are bound after the event.
        ''' </summary>
        Public Property Row() As xUsersDataSet.xUsersRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xUsersDataSet.xUsersRow)
                m_dataRow = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Thrown by Fill(xUsersDataSet, Long) and by the overloads that forward to it when no row has
    ''' the requested UserID.
    ''' </summary>
    <Serializable()> _
    Public Class xUsersNotFoundException
            Inherits DataNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        ''' <summary>
        ''' Serialization constructor, which lets the exception be rebuilt from serialized data.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown when an insert or update fails on a foreign key and the row's PrivilegeID has no
    ''' match in xPrivileges.
    ''' </summary>
    <Serializable()> _
    Public Class xPrivilegesForeignKeyNotFoundException
            Inherits Deklarit.ForeignKeyNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Nested under the same name as the Deklarit base class. Unqualified references inside this
    ''' adapter resolve to this type, and it is used when the foreign-key violation is not a missing
    ''' privilege.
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

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown by the concurrency check when the UPDLOCK read reports the row as locked.
    ''' </summary>
    <Serializable()> _
    Public Class xUsersDataLockedException
            Inherits DataLockedException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown when the stored row is missing or any column differs from the values the dataset last
    ''' read.
    ''' </summary>
    <Serializable()> _
    Public Class xUsersDataChangedException
            Inherits DataChangedException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

#End Region


    ''' <summary>
    ''' Thrown by CheckDeleteErrorsXusers when xErrorLogging still has rows that reference the user
    ''' being deleted.
    ''' </summary>
    <Serializable()> _
    Public Class xErrorLoggingInvalidDeleteException
            Inherits InvalidDeleteException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, _
                       ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Signature shared by the xUsersUpdating and xUsersUpdated events. The sender is the adapter
    ''' itself.
    ''' </summary>
    Public Delegate Sub xUsersUpdateEventHandler(ByVal sender As Object, ByVal e As xUsersDataAdapter.xUsersEventArgs)

End Class
