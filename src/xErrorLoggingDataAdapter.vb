' Moves rows of the xErrorLogging SQL Server table between the database and an
' xErrorLoggingDataSet: it loads all rows, one LogId, or the rows of one UserID (optionally a page
' at a time), counts rows, and writes back added, changed and deleted rows. Public calls run
' InitializeMembers, which builds a fresh DataStore and resets the shared fields, and the loading,
' counting and update calls end in Cleanup, which disposes it. Loading flows from a Scan method
' that builds the SQL and opens the shared reader, through ScanLoad, which copies each record into
' the working row rowxErrorLogging, to LoadData, which adds those rows to the table. Update walks
' the changed rows inside one transaction. For each row it captures the original values, checks
' them against the database under an update lock, and raises Updating before and Updated after
' each insert, update or delete.
Imports System
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Resources
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Threading
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

Imports Deklarit.Data
Imports Deklarit.Utils


''' <summary>
''' The adapter is stateful: the fields below carry the current data set, working row, reader and
''' statement mode between private steps, so one instance should run one operation at a time.
''' </summary>
Public Class xErrorLoggingDataAdapter
    Implements System.Data.IDataAdapter, IxErrorLoggingDataAdapter

#Region "Member Variables"
    ''' <summary>
    ''' Typed data set being filled or updated by the current call.
    ''' </summary>
    Private xErrorLoggingSet As xErrorLoggingDataSet
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Working row. When loading, each record is written into it before it is added to the table.
    ''' When updating, it is the row being written, or a clone of its original values for a
    ''' deletion.
    ''' </summary>
    Private rowxErrorLogging As xErrorLoggingDataSet.xErrorLoggingRow
    ''' <summary>
    ''' Created lazily by GetFillParameters; a non-null Value on its single LogId parameter makes
    ''' Fill(dataSet) load only that row.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    ''' <summary>
    ''' Column list shared by the three Scan methods; TM1 is the table alias used in their FROM
    ''' clauses.
    ''' </summary>
    Private ReadOnly m_SelectString5 As String = "TM1.[LogId], TM1.[LogDescription], TM1.[LogDate], TM1.[UserID]"

    ''' <summary>
    ''' Set to 1 when the last scan or lookup positioned on a record and 0 otherwise; FillByLogId
    ''' turns it into its Boolean result.
    ''' </summary>
    Private RcdFound5 As Short
    Private IsModified As Short
    Private recordCount As Integer
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' SQL text built by the Scan methods before the command is created.
    ''' </summary>
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private _Gxremove As Boolean
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connxErrorLoggingSelect1 As ReadOnlyConnection
    Private cmxErrorLoggingSelect1 As ReadOnlyCommand
    Private xErrorLoggingSelect1 As IDataReader
    Private connxErrorLoggingSelect2 As ReadOnlyConnection
    Private cmxErrorLoggingSelect2 As ReadOnlyCommand
    Private xErrorLoggingSelect2 As IDataReader
    Private connDefault As ReadWriteConnection
    ''' <summary>
    ''' Connection, command and reader shared by the Scan, ScanNext, ScanLoad and ScanEnd steps of
    ''' one load, opened by a Scan method and closed by ScanEndXerrorlogging.
    ''' </summary>
    Private connxErrorLoggingSelect5 As ReadOnlyConnection
    Private cmxErrorLoggingSelect5 As ReadOnlyCommand
    Private xErrorLoggingSelect5 As IDataReader
    ''' <summary>
    ''' Statement type of the current write, used by the concurrency check and passed to the
    ''' Updating event.
    ''' </summary>
    Private Gx_mode As StatementType
    ''' <summary>
    ''' Holds Gx_mode while it is temporarily overwritten, so it can be restored.
    ''' </summary>
    Private sMode5 As StatementType
    ''' <summary>
    ''' Column values as they stood when the row was read, captured by ReadRowXerrorlogging and
    ''' compared with the database in CheckOptimisticConcurrencyXerrorlogging.
    ''' </summary>
    Private m__LogDescriptionOriginal As Object
    Private m__LogDateOriginal As Object
    Private m__UserIDOriginal As Object
#End Region

#Region "Public Events"
    ''' <summary>
    ''' Handlers receive the row and statement type; Updating fires before each write, and Updated
    ''' fires after the SQL has run, still inside the transaction.
    ''' </summary>
    Public Delegate Sub xErrorLoggingUpdateEventHandler(ByVal sender As Object, ByVal e As xErrorLoggingEventArgs)

    Public Event xErrorLoggingUpdated As xErrorLoggingUpdateEventHandler
    Public Event xErrorLoggingUpdating As xErrorLoggingUpdateEventHandler
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Resets per-call state and opens a new DataStore; each public operation starts here, and
    ''' Cleanup disposes the store afterwards.
    ''' </summary>
    Private Sub InitializeMembers()
        xErrorLoggingSet = New xErrorLoggingDataSet()

        Initialize()

        ' The DataStore uses the SqlClient provider with the configured connection string and the
        ' same named thread slot that Initialize reads the ambient transaction from.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

#Region "IDataAdapter Members"

    ''' <summary>
    ''' Transaction passed to the read-write connection in Update; when it is unset or its
    ''' connection is gone, Initialize replaces it with the one stored in the thread slot.
    ''' </summary>
    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports Passthrough; assigned values are ignored.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            ' NOOP
        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; assigned values are ignored.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            ' NOOP
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on every read, so mappings added to it are not kept and play
    ''' no part in filling.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim mappings As New DataTableMappingCollection()
            Return mappings
        End Get
    End Property

    ''' <summary>
    ''' Does not read or change any schema; it copies the data set's existing tables into an array
    ''' and returns them, whatever schemaType is.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function
#End Region

#Region "Fill Methods"
    ''' <summary>
    ''' Takes LogId from the record and loads that single row, throwing the not-found exception if
    ''' it no longer exists.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xErrorLoggingDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CType(dataRecord("LogId"), Long))
    End Function

    Public Overridable Function Fill(ByVal dataSet As xErrorLoggingDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CType(dataRecord("LogId"), Long))
    End Function

    ''' <summary>
    ''' Loads one row by key. It throws xErrorLoggingNotFoundException when no row matches, so a
    ''' zero return never occurs here.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xErrorLoggingDataSet, ByVal logId As Long) As Integer Implements IxErrorLoggingDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (Me.FillByLogId(dataSet, logId)) Then
            Throw New xErrorLoggingNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xErrorLogging")))
        End If
        ' Returns how many rows the table grew by, e.g. 1 when the table held 3 rows before and 4
        ' after.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' When GetFillParameters has been called and its LogId Value set, only that row is loaded; the
    ''' value is converted through ToString and Long.Parse, so a non-numeric value throws
    ''' FormatException. Otherwise every row is loaded.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xErrorLoggingDataSet) As Integer Implements IxErrorLoggingDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Me.Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Try
                Me.InitializeMembers()

                xErrorLoggingSet = dataSet
                ' Start row 0 and maxRows -1 select the unpaged query, so the whole table is read.
                LoadChildXerrorlogging(0, -1)

                ' Loaded rows are marked Unchanged so a later Update does not treat them as
                ' inserts.
                dataSet.AcceptChanges()

            Finally
                Cleanup()
            End Try
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Returns True when a row with this LogId was found and appended; False leaves the table
    ''' unchanged.
    ''' </summary>
    Public Overridable Function FillByLogId(ByVal dataSet As xErrorLoggingDataSet, ByVal logId As Long) As Boolean Implements IxErrorLoggingDataAdapter.FillByLogId
        Me.InitializeMembers()

        xErrorLoggingSet = dataSet
        ' The new row is detached; ScanByLogId reads its LogId as the query parameter and then
        ' overwrites it with the fetched values.
        rowxErrorLogging = xErrorLoggingSet.xErrorLogging.NewxErrorLoggingRow
        rowxErrorLogging.LogId = logId

        Try

            LoadByLogId(0, -1)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try

        ' RcdFound5 is forced to 1 by LoadDataXerrorlogging whenever at least one row was loaded.
        If RcdFound5 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Loads every row for the user and returns how many rows were appended; zero when the user has
    ''' none.
    ''' </summary>
    Public Overridable Function FillByUserID(ByVal dataSet As xErrorLoggingDataSet, ByVal userID As Long) As Integer Implements IxErrorLoggingDataAdapter.FillByUserID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()

        xErrorLoggingSet = dataSet
        rowxErrorLogging = xErrorLoggingSet.xErrorLogging.NewxErrorLoggingRow
        rowxErrorLogging.UserID = userID

        Try

            LoadByUserID(0, -1)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Loads at most maxRows rows for the user, skipping the first startRow in LogId order; a
    ''' maxRows below zero loads all of them.
    ''' </summary>
    Public Overridable Function FillPageByUserID(ByVal dataSet As xErrorLoggingDataSet, ByVal userID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxErrorLoggingDataAdapter.FillPageByUserID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()

        xErrorLoggingSet = dataSet
        rowxErrorLogging = xErrorLoggingSet.xErrorLogging.NewxErrorLoggingRow
        rowxErrorLogging.UserID = userID

        Try

            LoadByUserID(startRow, maxRows)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts the user's rows without loading them, wrapping the query in InitializeMembers and
    ''' Cleanup.
    ''' </summary>
    Public Overridable Function GetRecordCountByUserID(ByVal userID As Long) As Integer Implements IxErrorLoggingDataAdapter.GetRecordCountByUserID
        Dim i As Integer
        Try
            Me.InitializeMembers()
            i = Me.GetInternalRecordCountByUserID(userID)
        Finally
            Me.Cleanup()
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Assumes InitializeMembers has created dsDefault; ScanByUserID also calls it mid-scan to size
    ''' a page.
    ''' </summary>
    Private Function GetInternalRecordCountByUserID(ByVal userID As Long) As Integer

        connxErrorLoggingSelect1 = dsDefault.GetReadOnlyConnection()
        cmxErrorLoggingSelect1 = connxErrorLoggingSelect1.GetCommand("SELECT COUNT(*) FROM [xErrorLogging] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)

        ' GetCommand may return a command that already carries its parameter, so the parameter is
        ' added only when the collection is empty.
        If cmxErrorLoggingSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxErrorLoggingSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        cmxErrorLoggingSelect1.SetParameter(0, userID)
        xErrorLoggingSelect1 = cmxErrorLoggingSelect1.FetchData()
        ' A NULL count is treated as 0; the result is also left in the recordCount field.
        If xErrorLoggingSelect1.IsDBNull(0) Then
            recordCount = 0
        Else

            recordCount = xErrorLoggingSelect1.GetInt32(0)

        End If

        xErrorLoggingSelect1.Close()
        dsDefault.CloseConnection(connxErrorLoggingSelect1)

        Return recordCount
    End Function

#Region "IDataAdapter.Fill implementation"

    ''' <summary>
    ''' A typed data set is filled directly and the row-count change is returned.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxErrorLoggingDataAdapter.Fill
        Me.xErrorLoggingSet = TryCast(dataSet, xErrorLoggingDataSet)
        If Not (Me.xErrorLoggingSet Is Nothing) Then
            'Existing typesafe DataSet
            Return Me.Fill(Me.xErrorLoggingSet)
        Else
            'Alternate (less optimal) implementation for a standard DataSet not using a Typed DataSet
            ' Create a temporary typed DataSet
            ' Fill the temporary DataSet
            ' Merge the temporary DataSet with the passed in non Typed DataSet
            Me.xErrorLoggingSet = New xErrorLoggingDataSet()
            Me.Fill(Me.xErrorLoggingSet)
            dataSet.Merge(Me.xErrorLoggingSet)
            ' Returns the number of rows in the temporary set, which is every row read, not the
            ' change in the caller's set.
            Return Me.xErrorLoggingSet.Tables(0).Rows.Count
        End If

    End Function

#End Region

    ''' <summary>
    ''' Loads one page of the whole table in LogId order: maxRows rows after skipping startRow, or
    ''' all rows when maxRows is below zero.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As xErrorLoggingDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxErrorLoggingDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()

        xErrorLoggingSet = dataSet
        Try
            LoadChildXerrorlogging(startRow, maxRows)

            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts all rows in the table without loading them.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IxErrorLoggingDataAdapter.GetRecordCount
        Dim i As Integer
        Try
            Me.InitializeMembers()
            i = Me.GetInternalRecordCount()
        Finally
            Me.Cleanup()
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Shares the recordCount field with the by-user count; a NULL count becomes 0.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connxErrorLoggingSelect2 = dsDefault.GetReadOnlyConnection()
        cmxErrorLoggingSelect2 = connxErrorLoggingSelect2.GetCommand("SELECT COUNT(*) FROM [xErrorLogging] WITH (NOLOCK) ", False)

        xErrorLoggingSelect2 = cmxErrorLoggingSelect2.FetchData()
        If xErrorLoggingSelect2.IsDBNull(0) Then
            recordCount = 0
        Else


            recordCount = xErrorLoggingSelect2.GetInt32(0)

        End If

        xErrorLoggingSelect2.Close()
        dsDefault.CloseConnection(connxErrorLoggingSelect2)
        Return recordCount
    End Function

    ''' <summary>
    ''' The parameter is built once and returned on every call, so a Value set by the caller
    ''' persists and is read by Fill(dataSet).
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As DbParameter = factory.CreateParameter()
            param.ParameterName = "LogId"
            param.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {param}
        End If
        Return fillDataParameters
    End Function

#End Region

#Region "Update Methods"

    ''' <summary>
    ''' Writes every changed row of a typed data set in a single transaction. Any failure rolls back
    ''' all the writes, and a non-typed set is rejected with ArgumentException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxErrorLoggingDataAdapter.Update

        Me.InitializeMembers()

        ' TryCast gives Nothing for any other DataSet type, which selects the ArgumentException
        ' branch below.
        xErrorLoggingSet = TryCast(dataSet, xErrorLoggingDataSet)

        ' Joins the caller's or the thread's transaction when one is set.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        Dim currentRow As xErrorLoggingDataSet.xErrorLoggingRow

        If Not (xErrorLoggingSet Is Nothing) Then


            Try
                connDefault.BeginTransaction()

                For Each currentRow In xErrorLoggingSet.xErrorLogging
                    rowxErrorLogging = currentRow
                    ' Rows not reported as changed are skipped without any SQL.
                    If Helpers.IsRowChanged(rowxErrorLogging) Then

                        ' ReadRowXerrorlogging must run first: it sets the mode, the original
                        ' values and _Gxremove that the branch below and the writes depend on.
                        ReadRowXerrorlogging()

                        If rowxErrorLogging.RowState = DataRowState.Added Then

                            InsertXerrorlogging()

                        Else
                            ' Rows that are neither Added nor Deleted are written as updates.
                            If _Gxremove Then

                                Delete()

                            Else

                                UpdateXerrorlogging()

                            End If

                        End If

                    End If
                Next

                connDefault.Commit()

                ' Only reached after commit; on failure AcceptChanges is skipped, so the rows keep
                ' their pending states.
                dataSet.AcceptChanges()
            Catch ex As Exception
                ' The rollback undoes every write made in this call before the exception is
                ' rethrown.
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return Nothing

    End Function

#End Region

#Region "Event Methods"

    ''' <summary>
    ''' Appends the fully populated working row to the table.
    ''' </summary>
    Private Sub LoadRowXerrorlogging()

        AddRowXerrorlogging()

    End Sub

    ''' <summary>
    ''' Prepares the working row for a write. It sets Gx_mode, strips the time from LogDate,
    ''' captures the original column values, and decides whether the row is a deletion.
    ''' </summary>
    Private Sub ReadRowXerrorlogging()

        Gx_mode = Deklarit.Utils.Mode.FromRowState(rowxErrorLogging.RowState)

        ' A deleted row's current values cannot be read, so the time is stripped only for the
        ' other states.
        If Not (rowxErrorLogging.RowState = DataRowState.Deleted) Then

            'Clear time
            rowxErrorLogging("LogDate") = DateTimeUtil.ResetTimeObject(rowxErrorLogging("LogDate"))

        End If

        ' Added rows have no Original version, so their current values serve as the originals.
        If Not (rowxErrorLogging.RowState = DataRowState.Added) Then

            m__LogDescriptionOriginal = rowxErrorLogging("LogDescription", DataRowVersion.Original)

            m__LogDateOriginal = rowxErrorLogging("LogDate", DataRowVersion.Original)

            m__UserIDOriginal = rowxErrorLogging("UserID", DataRowVersion.Original)

        Else

            m__LogDescriptionOriginal = rowxErrorLogging("LogDescription")

            m__LogDateOriginal = rowxErrorLogging("LogDate")

            m__UserIDOriginal = rowxErrorLogging("UserID")

        End If

        ' _Gxremove selects Delete in Update.
        _Gxremove = (rowxErrorLogging.RowState = DataRowState.Deleted)

        If _Gxremove Then
            ' Replaces the working row with a copy holding the original values, so the delete SQL
            ' and events can read its columns.
            rowxErrorLogging = CType(DataSetUtil.CloneOriginalDataRow(rowxErrorLogging), xErrorLoggingDataSet.xErrorLoggingRow)
        End If

    End Sub

    ''' <summary>
    ''' Runs after a write reports a foreign-key error and always throws. It throws
    ''' xUsersForeignKeyNotFoundException when the row's UserID is absent from xUsers, and
    ''' ForeignKeyNotFoundException when it is present.
    ''' </summary>
    Private Sub CheckIntegrityErrorsXerrorlogging()

        Dim cmdCheckIntegrityErrors As ReadOnlyCommand
        Dim connReadOnly As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

        cmdCheckIntegrityErrors = connReadOnly.GetCommand("SELECT [UserID] FROM [xUsers] WITH (NOLOCK) WHERE [UserID] = @UserID ", False)

        If cmdCheckIntegrityErrors.IDbCommand.Parameters.Count = 0 Then
            cmdCheckIntegrityErrors.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        ' The UserID of the row being written is the value checked.
        cmdCheckIntegrityErrors.SetParameter(0, rowxErrorLogging("UserID"))

        Dim dataReader As IDataReader = cmdCheckIntegrityErrors.FetchData()

        ' No matching user row means the reported error came from this UserID.
        If Not cmdCheckIntegrityErrors.HasMoreRows Then

            dataReader.Close()
            dsDefault.CloseConnection(connReadOnly)

            Throw New xUsersForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xUsers")))

        End If

        dataReader.Close()
        dsDefault.CloseConnection(connReadOnly)


        ' The user exists, so the foreign-key error is reported in general terms.
        Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))

    End Sub


    ''' <summary>
    ''' Looks up the working row's LogId and copies the stored values into the row, setting
    ''' RcdFound5 to 1 when found and 0 otherwise.
    ''' </summary>
    Private Sub GetByPrimaryKey()

        Dim cmdGetByPrimaryKey As ReadOnlyCommand
        Dim connReadOnly As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

        cmdGetByPrimaryKey = connReadOnly.GetCommand("SELECT [LogId], [LogDescription], [LogDate], [UserID] FROM [xErrorLogging] WITH (NOLOCK) WHERE [LogId] = @LogId ", False)

        If cmdGetByPrimaryKey.IDbCommand.Parameters.Count = 0 Then
            cmdGetByPrimaryKey.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
        End If

        cmdGetByPrimaryKey.SetParameter(0, rowxErrorLogging("LogId"))

        Dim dataReader As IDataReader = cmdGetByPrimaryKey.FetchData()

        If cmdGetByPrimaryKey.HasMoreRows Then

            RcdFound5 = 1

            rowxErrorLogging("LogId") = dsDefault.Db.GetInt64(dataReader, 0)
            rowxErrorLogging("LogDescription") = dsDefault.Db.GetInt32(dataReader, 1)
            rowxErrorLogging("LogDate") = dsDefault.Db.GetDateTime(dataReader, 2)
            rowxErrorLogging("UserID") = dsDefault.Db.GetInt64(dataReader, 3)

            ' Gx_mode is saved, set to Select and restored, so it ends unchanged.
            sMode5 = Gx_mode

            Gx_mode = StatementType.Select

            Gx_mode = sMode5

        Else

            RcdFound5 = 0

        End If

        dataReader.Close()
        dsDefault.CloseConnection(connReadOnly)

    End Sub


    ''' <summary>
    ''' Skipped for inserts. For other writes it reads the stored row under UPDLOCK on the
    ''' transaction's connection, which holds it until commit or rollback. It then fails the write
    ''' if the row is locked, has vanished, or differs from the captured originals.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXerrorlogging()

        Dim currentCmd As ReadWriteCommand

        If Gx_mode <> StatementType.Insert Then

            ' This runs on connDefault, inside the write transaction, unlike the NOLOCK reads
            ' elsewhere.
            currentCmd = connDefault.GetCommand("SELECT [LogId], [LogDescription], [LogDate], [UserID] FROM [xErrorLogging] WITH (UPDLOCK) WHERE [LogId] = @LogId ", False)

            If currentCmd.IDbCommand.Parameters.Count = 0 Then
                currentCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
            End If

            currentCmd.SetParameter(0, rowxErrorLogging("LogId"))

            Dim dataReader As IDataReader = currentCmd.FetchData()

            If currentCmd.Locked Then

                dataReader.Close()
                Throw New xErrorLoggingDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xErrorLogging")))

            End If

            ' Any mismatch counts as a concurrent change; e.g. if LogDescription was read as 3 and
            ' the database now holds 4, DataChanged is thrown. LogDate is compared with
            ' DateTimeUtil.ObjectDateEquals.
            If Not currentCmd.HasMoreRows OrElse (Not (m__LogDescriptionOriginal.Equals(dsDefault.Db.GetInt32(dataReader, 1))) OrElse Not (DateTimeUtil.ObjectDateEquals(m__LogDateOriginal, dsDefault.Db.GetDateTime(dataReader, 2))) OrElse Not (m__UserIDOriginal.Equals(dsDefault.Db.GetInt64(dataReader, 3)))) Then

                dataReader.Close()
                Throw New xErrorLoggingDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xErrorLogging")))

            End If

            dataReader.Close()

        End If
    End Sub

    ''' <summary>
    ''' Inserts the working row and writes the generated identity back into its LogId.
    ''' </summary>
    Private Sub InsertXerrorlogging()

        ' Gx_mode is Insert here, so this check reads nothing.
        CheckOptimisticConcurrencyXerrorlogging()

        ' Raises Updating before the SQL is built, so handlers see the row before its values are
        ' sent.
        AfterConfirmXerrorlogging()

        ' SCOPE_IDENTITY returns the identity generated by this INSERT in the same batch.
        Dim cmdInsert As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xErrorLogging] ([LogDescription], [LogDate], [UserID]) VALUES (@LogDescription, @LogDate, @UserID); SELECT SCOPE_IDENTITY()", False)
        If cmdInsert.IDbCommand.Parameters.Count = 0 Then
            cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogDescription", DbType.Int32))
            cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogDate", DbType.Date))
            cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        ' The command reports foreign-key and duplicate-key errors through ForeignKeyError and
        ' DupKey, which are checked below.
        cmdInsert.ErrorMask = cmdInsert.ErrorMask Or ErrorMask.ForeignKeyMask Or ErrorMask.DupKeyMask
        cmdInsert.SetParameter(0, rowxErrorLogging("LogDescription"))

        cmdInsert.SetParameterDateObject(1, rowxErrorLogging("LogDate"))

        cmdInsert.SetParameter(2, rowxErrorLogging("UserID"))

        Dim dataReader As IDataReader = cmdInsert.FetchData()

        ' The identity is read only when the insert succeeded.
        If Not (cmdInsert.ForeignKeyError OrElse cmdInsert.DupKey) Then

            ' The identity comes back as a numeric value, read as Decimal and converted to Int64.
            rowxErrorLogging.LogId = Convert.ToInt64(dataReader.GetDecimal(0))
            dataReader.Close()

        End If

        ' CheckIntegrityErrorsXerrorlogging always throws, so a foreign-key error ends the insert
        ' here.
        If cmdInsert.ForeignKeyError Then
            CheckIntegrityErrorsXerrorlogging()
        End If

        ' A duplicate key throws; Update catches it and rolls back the transaction.
        If cmdInsert.DupKey Then
            dataReader.Close()
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If

        ' Updated fires after the insert while the transaction is still open, with LogId already
        ' filled in.
        OnxErrorLoggingUpdated(New xErrorLoggingEventArgs(rowxErrorLogging, StatementType.Insert))

        EndLevelXerrorlogging()

    End Sub

    ''' <summary>
    ''' Rewrites all non-key columns of the row identified by LogId after the concurrency check and
    ''' the Updating event.
    ''' </summary>
    Private Sub UpdateXerrorlogging()

        CheckOptimisticConcurrencyXerrorlogging()

        AfterConfirmXerrorlogging()

        ' The parameters are added in the order of the SetParameter indexes below, with LogId last
        ' for the WHERE clause.
        Dim cmdUpdate As ReadWriteCommand = connDefault.GetCommand("UPDATE [xErrorLogging] SET [LogDescription]=@LogDescription, [LogDate]=@LogDate, [UserID]=@UserID  WHERE [LogId] = @LogId", False)

        If cmdUpdate.IDbCommand.Parameters.Count = 0 Then
            cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogDescription", DbType.Int32))
            cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogDate", DbType.Date))
            cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
            cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
        End If

        cmdUpdate.ErrorMask = cmdUpdate.ErrorMask Or ErrorMask.ForeignKeyMask
        cmdUpdate.SetParameter(0, rowxErrorLogging("LogDescription"))

        cmdUpdate.SetParameterDateObject(1, rowxErrorLogging("LogDate"))

        cmdUpdate.SetParameter(2, rowxErrorLogging("UserID"))

        cmdUpdate.SetParameter(3, rowxErrorLogging("LogId"))

        ' No rows are read back; only the foreign-key flag is examined.
        cmdUpdate.ExecuteStmt()

        If cmdUpdate.ForeignKeyError Then
            CheckIntegrityErrorsXerrorlogging()
        End If

        OnxErrorLoggingUpdated(New xErrorLoggingEventArgs(rowxErrorLogging, StatementType.Update))

        EndLevelXerrorlogging()

    End Sub

    ''' <summary>
    ''' Deletes the stored row after the same concurrency check used for updates.
    ''' </summary>
    Private Sub Delete()

        ' Setting the mode to Delete makes the concurrency check run and is the mode passed to the
        ' Updating event.
        Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyXerrorlogging()

        AfterConfirmXerrorlogging()
        Dim cmdDelete As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xErrorLogging]  WHERE [LogId] = @LogId", False)

        If cmdDelete.IDbCommand.Parameters.Count = 0 Then
            cmdDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
        End If

        cmdDelete.ErrorMask = cmdDelete.ErrorMask Or ErrorMask.ForeignKeyMask
        cmdDelete.SetParameter(0, rowxErrorLogging("LogId"))

        cmdDelete.ExecuteStmt()

        ' Handlers see the row before it is marked deleted.
        OnxErrorLoggingUpdated(New xErrorLoggingEventArgs(rowxErrorLogging, StatementType.Delete))

        ' Marks the working row deleted once the SQL has run.
        rowxErrorLogging.Delete()

        ' Gx_mode is saved and restored around EndLevelXerrorlogging, so it ends as Delete.
        sMode5 = Gx_mode

        Gx_mode = StatementType.Delete

        EndLevelXerrorlogging()
        Gx_mode = sMode5

    End Sub


    ''' <summary>
    ''' Ends one row's write by clearing IsModified.
    ''' </summary>
    Private Sub EndLevelXerrorlogging()

        IsModified = 0


    End Sub

    ''' <summary>
    ''' Loads the row or rows with the working row's LogId, optionally paged, and hands the open
    ''' reader to LoadDataXerrorlogging.
    ''' </summary>
    Private Sub ScanByLogId(ByVal startRow As Integer, ByVal maxRows As Integer)

        connxErrorLoggingSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = " WHERE TM1.[LogId] = @LogId"

        ' Nothing compares as 0 here, so a negative maxRows (callers pass -1 for all rows) selects
        ' the unpaged query, and 0 or more selects a TOP query.
        If Not (maxRows < Nothing) Then

            ' A start row of 0 needs only TOP maxRows.
            If (startRow = Nothing) Then

                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]"

            Else

                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then

                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' The page size is checked against the count of the whole table.
                Dim recordCount As Integer = GetInternalRecordCount()

                ' Works out how many rows the page can hold: with 25 rows, startRow 20 and maxRows
                ' 10 it gives 5; with 40 rows it gives 10; with 15 rows it gives 0.
                m_TopRowCount = CInt(IIf((recordCount >= (startRow + maxRows)), maxRows, IIf((recordCount >= startRow), recordCount - startRow, Nothing)))
                ' A page starting past the last row returns without querying, so no rows are
                ' loaded; the query below still asks for TOP maxRows.
                If (m_TopRowCount = Nothing) Then Return
                ' Skips the first startRow keys with NOT IN (SELECT TOP startRow ...) and takes
                ' the next maxRows keys, all in LogId order.
                scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK) WHERE " + "TM1.[LogId] IN ( " + "SELECT TOP " + maxRows.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[LogId] NOT IN ( " + "SELECT TOP " + startRow.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]" + ") ORDER BY TM1.[LogId]" + ")" + " ORDER BY TM1.[LogId]"

            End If

        Else

            ' Unpaged query: all matching rows in LogId order.
            scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId] "

        End If
        cmxErrorLoggingSelect5 = connxErrorLoggingSelect5.GetCommand(scmdbuf, False)

        If cmxErrorLoggingSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxErrorLoggingSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
        End If

        ' The parameter is bound from the working row, which FillByLogId filled before scanning.
        cmxErrorLoggingSelect5.SetParameter(0, rowxErrorLogging("LogId"))
        xErrorLoggingSelect5 = cmxErrorLoggingSelect5.FetchData()
        ' RcdFound5 is cleared so that only ScanLoadXerrorlogging can set it for the first record.
        RcdFound5 = 0

        ' Copies the first record, if any, into the working row and sets RcdFound5.
        ScanLoadXerrorlogging()
        LoadDataXerrorlogging(maxRows)

    End Sub
    ''' <summary>
    ''' Same query and paging scheme as ScanByLogId, filtered by the working row's UserID and sized
    ''' by the by-user count.
    ''' </summary>
    Private Sub ScanByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connxErrorLoggingSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = " WHERE TM1.[UserID] = @UserID"

        If Not (maxRows < Nothing) Then

            If (startRow = Nothing) Then

                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]"

            Else

                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then

                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Uses the UserID set on the working row by the caller.
                Dim recordCount As Integer = GetInternalRecordCountByUserID(rowxErrorLogging.UserID)

                m_TopRowCount = CInt(IIf((recordCount >= (startRow + maxRows)), maxRows, IIf((recordCount >= startRow), recordCount - startRow, Nothing)))
                If (m_TopRowCount = Nothing) Then Return
                scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK) WHERE " + "TM1.[LogId] IN ( " + "SELECT TOP " + maxRows.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[LogId] NOT IN ( " + "SELECT TOP " + startRow.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]" + ") ORDER BY TM1.[LogId]" + ")" + " ORDER BY TM1.[LogId]"

            End If

        Else

            scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId] "

        End If
        cmxErrorLoggingSelect5 = connxErrorLoggingSelect5.GetCommand(scmdbuf, False)

        If cmxErrorLoggingSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxErrorLoggingSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If

        cmxErrorLoggingSelect5.SetParameter(0, rowxErrorLogging("UserID"))
        xErrorLoggingSelect5 = cmxErrorLoggingSelect5.FetchData()
        RcdFound5 = 0

        ScanLoadXerrorlogging()
        LoadDataXerrorlogging(maxRows)

    End Sub
    ''' <summary>
    ''' Same scheme for the whole table, with no filter and no parameter.
    ''' </summary>
    Private Sub ScanStartXerrorlogging(ByVal startRow As Integer, ByVal maxRows As Integer)

        connxErrorLoggingSelect5 = dsDefault.GetReadOnlyConnection()

        m_WhereString = ""

        If Not (maxRows < Nothing) Then

            If (startRow = Nothing) Then

                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]"

            Else

                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then

                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                Dim recordCount As Integer = GetInternalRecordCount()

                m_TopRowCount = CInt(IIf((recordCount >= (startRow + maxRows)), maxRows, IIf((recordCount >= startRow), recordCount - startRow, Nothing)))
                If (m_TopRowCount = Nothing) Then Return
                ' With no filter, the NOT IN condition is joined by a literal WHERE rather than
                ' sWhereSep.
                scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK) WHERE " + "TM1.[LogId] IN ( " + "SELECT TOP " + maxRows.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + " WHERE " + "TM1.[LogId] NOT IN ( " + "SELECT TOP " + startRow.ToString() + " " + "TM1.[LogId] " + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId]" + ")" + " ORDER BY TM1.[LogId]" + ")" + " ORDER BY TM1.[LogId]"

            End If

        Else

            scmdbuf = "SELECT " + m_SelectString5 + " FROM [xErrorLogging] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LogId] "

        End If
        cmxErrorLoggingSelect5 = connxErrorLoggingSelect5.GetCommand(scmdbuf, False)

        ' No parameters to bind, since m_WhereString is empty.
        xErrorLoggingSelect5 = cmxErrorLoggingSelect5.FetchData()
        RcdFound5 = 0

        ScanLoadXerrorlogging()
        LoadDataXerrorlogging(maxRows)

    End Sub
    ''' <summary>
    ''' Moves the shared reader to the next record and loads it into the working row, leaving
    ''' RcdFound5 at 0 when the reader is exhausted.
    ''' </summary>
    Private Sub ScanNextXerrorlogging()

        ' HasMoreRows takes the result of Read, which ScanLoadXerrorlogging then tests.
        cmxErrorLoggingSelect5.HasMoreRows = xErrorLoggingSelect5.Read
        RcdFound5 = 0

        ScanLoadXerrorlogging()

    End Sub
    ''' <summary>
    ''' Copies the reader's current record into the working row when HasMoreRows is set, marking
    ''' RcdFound5 as 1; otherwise leaves the row and RcdFound5 untouched.
    ''' </summary>
    Private Sub ScanLoadXerrorlogging()
        ' Loading is reported as a Select.
        Gx_mode = StatementType.Select
        If (cmxErrorLoggingSelect5.HasMoreRows) Then
            RcdFound5 = 1

            rowxErrorLogging("LogId") = dsDefault.Db.GetInt64(xErrorLoggingSelect5, 0)

            rowxErrorLogging("LogDescription") = dsDefault.Db.GetInt32(xErrorLoggingSelect5, 1)

            rowxErrorLogging("LogDate") = dsDefault.Db.GetDateTime(xErrorLoggingSelect5, 2)

            rowxErrorLogging("UserID") = dsDefault.Db.GetInt64(xErrorLoggingSelect5, 3)

        End If
    End Sub
    ''' <summary>
    ''' Closes the reader and returns the scan's connection to the store.
    ''' </summary>
    Private Sub ScanEndXerrorlogging()

        xErrorLoggingSelect5.Close()
        dsDefault.CloseConnection(connxErrorLoggingSelect5)

    End Sub


    ''' <summary>
    ''' Raises Updating for the working row with the current mode.
    ''' </summary>
    Private Sub AfterConfirmXerrorlogging()

        OnxErrorLoggingUpdating(New xErrorLoggingEventArgs(rowxErrorLogging, Gx_mode))

    End Sub


    ''' <summary>
    ''' Replaces the working row with a new detached row of the table.
    ''' </summary>
    Private Sub CreateNewRowXerrorlogging()
        rowxErrorLogging = xErrorLoggingSet.xErrorLogging.NewxErrorLoggingRow()
    End Sub

    ''' <summary>
    ''' Loads a page or all of the table with constraint checks suspended during the load.
    ''' </summary>
    Private Sub LoadChildXerrorlogging(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXerrorlogging()

        ' The caller's EnforceConstraints setting is restored after EndLoadData.
        Dim wasEnforcingConstraints As Boolean = xErrorLoggingSet.EnforceConstraints
        ' BeginLoadData suspends notifications, index upkeep and constraint checks while rows are
        ' added.
        xErrorLoggingSet.xErrorLogging.BeginLoadData()

        ScanStartXerrorlogging(startRow, maxRows)

        xErrorLoggingSet.xErrorLogging.EndLoadData()
        xErrorLoggingSet.EnforceConstraints = wasEnforcingConstraints


    End Sub

    ''' <summary>
    ''' Adds rows from the open reader to the table until it is exhausted or maxRows rows are added,
    ''' then closes the reader.
    ''' </summary>
    Private Sub LoadDataXerrorlogging(ByVal maxRows As Integer)

        Dim currentRowCount As Integer = 0

        ' RcdFound5 was set by the Scan method when the reader is on a first record.
        If RcdFound5 <> 0 Then

            ' Copies the current record into the working row again before the loop adds it.
            ScanLoadXerrorlogging()

            ' Each pass adds the filled row, starts a fresh one and reads the next record. A
            ' maxRows of -1 is never reached, so all records load; with maxRows 10 and 25 records
            ' it stops after 10.
            While (RcdFound5 <> 0 AndAlso currentRowCount <> maxRows)
                currentRowCount += 1

                LoadRowXerrorlogging()
                CreateNewRowXerrorlogging()
                ScanNextXerrorlogging()

            End While

        End If

        ' After the loop RcdFound5 can be 0 when the reader ran out; forcing it to 1 keeps the
        ' found flag true whenever a row was loaded.
        If currentRowCount > 0 Then
            RcdFound5 = 1
        End If

        ScanEndXerrorlogging()

        ' Leaves the working row on the table's last row; with an empty table the detached row
        ' stays.
        If xErrorLoggingSet.xErrorLogging.Count > 0 Then
            rowxErrorLogging = xErrorLoggingSet.xErrorLogging(xErrorLoggingSet.xErrorLogging.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Loads by LogId with constraint checks suspended, then points the working row at the table's
    ''' last row.
    ''' </summary>
    Private Sub LoadByLogId(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim wasEnforcingConstraints As Boolean = xErrorLoggingSet.EnforceConstraints
        xErrorLoggingSet.xErrorLogging.BeginLoadData()

        ScanByLogId(startRow, maxRows)

        xErrorLoggingSet.xErrorLogging.EndLoadData()
        xErrorLoggingSet.EnforceConstraints = wasEnforcingConstraints

        ' When nothing was loaded, the detached row created by the caller stays as the working
        ' row.
        If xErrorLoggingSet.xErrorLogging.Count > 0 Then
            rowxErrorLogging = xErrorLoggingSet.xErrorLogging(xErrorLoggingSet.xErrorLogging.Count - 1)
        End If

    End Sub
    ''' <summary>
    ''' Same as LoadByLogId, filtered by UserID.
    ''' </summary>
    Private Sub LoadByUserID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim wasEnforcingConstraints As Boolean = xErrorLoggingSet.EnforceConstraints
        xErrorLoggingSet.xErrorLogging.BeginLoadData()

        ScanByUserID(startRow, maxRows)

        xErrorLoggingSet.xErrorLogging.EndLoadData()
        xErrorLoggingSet.EnforceConstraints = wasEnforcingConstraints

        If xErrorLoggingSet.xErrorLogging.Count > 0 Then
            rowxErrorLogging = xErrorLoggingSet.xErrorLogging(xErrorLoggingSet.xErrorLogging.Count - 1)
        End If

    End Sub


    ''' <summary>
    ''' Attaches the working row to the typed table.
    ''' </summary>
    Private Sub AddRowXerrorlogging()

        xErrorLoggingSet.xErrorLogging.AddxErrorLoggingRow(rowxErrorLogging)

    End Sub

#End Region

#Region "Event Invocators"
    ''' <summary>
    ''' Handlers run synchronously while the write transaction is open; an exception from a handler
    ''' makes Update roll back.
    ''' </summary>
    Private Sub OnxErrorLoggingUpdated(ByVal e As xErrorLoggingEventArgs)
        If Not (xErrorLoggingUpdatedEvent Is Nothing) Then
            RaiseEvent xErrorLoggingUpdated(Me, e)
        End If

        'Wrap event invocations inside a transaction after you update (to be consistent back in the database)
        'Hook an event handler to automatically update info after you update.

    End Sub

    ''' <summary>
    ''' Raised before each write's SQL, inside the transaction, so a handler exception makes Update
    ''' roll back.
    ''' </summary>
    Private Sub OnxErrorLoggingUpdating(ByVal e As xErrorLoggingEventArgs)
        If Not (xErrorLoggingUpdatingEvent Is Nothing) Then
            RaiseEvent xErrorLoggingUpdating(Me, e)
        End If

        'Wrap event invocations inside a transaction after you update (to be consistent back in the database)
        'Hook an event handler to automatically update info after you update.

    End Sub
#End Region

#End Region

#Region "Helper Methods"
    ''' <summary>
    ''' Disposes the DataStore created by InitializeMembers; a later call needs InitializeMembers
    ''' again.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Resets the per-call fields and picks up the ambient transaction when none is usable.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance

        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

        RcdFound5 = 0


        scmdbuf = ""

        recordCount = 0
        _Gxremove = False


        ' Placeholder objects; ReadRowXerrorlogging replaces them before any comparison is made.
        m__LogDescriptionOriginal = New Object()

        m__LogDateOriginal = New Object()

        m__UserIDOriginal = New Object()

        IsModified = 0

        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' Falls back to the transaction stored in the named thread slot when the adapter has none
        ' or its connection has been cleared.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)


    End Sub
#End Region

#Region "EventArg classes"
    ''' <summary>
    ''' Carries the row and statement type to Updating and Updated handlers.
    ''' </summary>
    Public Class xErrorLoggingEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As xErrorLoggingDataSet.xErrorLoggingRow

        Public Sub New(ByVal row As xErrorLoggingDataSet.xErrorLoggingRow, ByVal statementType As StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        ''' <summary>
        ''' Setting Row changes only this argument object; the adapter does not read it back and
        ''' keeps working with its own row.
        ''' </summary>
        Public Property Row() As xErrorLoggingDataSet.xErrorLoggingRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xErrorLoggingDataSet.xErrorLoggingRow)
                m_dataRow = Value
            End Set
        End Property

    End Class
#End Region

#Region "xErrorLoggingNotFoundException Definition"
    ''' <summary>
    ''' Thrown by Fill(dataSet, logId) when no row has the requested LogId.
    ''' </summary>
    <Serializable()> _
Public Class xErrorLoggingNotFoundException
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
        'Required for serialization
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

#Region "xUsersForeignKeyNotFoundException Definition"
    ''' <summary>
    ''' Thrown when a write reports a foreign-key error and the row's UserID is not found in xUsers.
    ''' </summary>
    <Serializable()> _
Public Class xUsersForeignKeyNotFoundException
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
        'Required for serialization
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

#Region "ForeignKeyNotFoundException Definition"
    ''' <summary>
    ''' Thrown when a write reports a foreign-key error but the row's UserID does exist in xUsers.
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
        'Required for serialization
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

#Region "xErrorLoggingDataLockedException Definition"
    ''' <summary>
    ''' Thrown when the concurrency check finds the row locked.
    ''' </summary>
    <Serializable()> _
Public Class xErrorLoggingDataLockedException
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
        'Required for serialization
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

#Region "xErrorLoggingDataChangedException Definition"
    ''' <summary>
    ''' Thrown when the stored row has vanished or no longer matches the values originally read.
    ''' </summary>
    <Serializable()> _
Public Class xErrorLoggingDataChangedException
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
        'Required for serialization
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

End Class
