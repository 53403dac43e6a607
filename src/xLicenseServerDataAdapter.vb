' Reads and writes the xLicenseServer table of a SQL Server database through the Deklarit data
' layer, filling a typed xLicenseServerDataSet and writing its changes back. Each fill, count and
' update call runs InitializeMembers to build a fresh DataStore and reset the shared fields, does
' its work, then calls Cleanup to dispose the store. Fills read each record into a detached
' rowxLicenseServer, add that row to the table and start a new one, until the reader or the page
' ends. Updates walk the changed rows in one transaction and check each against the database under
' an update lock before writing it, with Updating and Updated events around every statement.
Option Strict On
Option Explicit On
Imports Deklarit.Data
Imports System
Imports Deklarit.Utils
Imports System.Data
Imports System.Data.Common

Imports DeKlaritPatientTracking.Configuration
''' <summary>
''' The fields are shared by all the methods of one call, so two calls running at once on one
''' instance would overwrite each other's state.
''' </summary>
Public Class xLicenseServerDataAdapter
    Implements IDataAdapter, IxLicenseServerDataAdapter

#Region " Class Member Declarations "

    ''' <summary>
    ''' Target dataset for the current call; InitializeMembers replaces it, and the caller's dataset
    ''' is then assigned to it.
    ''' </summary>
    Private xLicenseServerSet As xLicenseServerDataSet
    ''' <summary>
    ''' Transaction handed to GetReadWriteConnection in Update; Initialize fills it from the
    ''' thread's named data slot when it is Nothing or has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' Row being worked on, shared by the scan, concurrency, insert, update and delete methods;
    ''' during a fill it is a detached row that ScanLoadXlicenseserver writes into before it is
    ''' added to the table.
    ''' </summary>
    Private rowxLicenseServer As xLicenseServerDataSet.xLicenseServerRow

    ''' <summary>
    ''' Created on demand by GetFillParameters; once the first parameter's Value is set, the
    ''' parameterless typed Fill loads only that key.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    ''' <summary>
    ''' The column order here fixes the reader ordinals 0, 1 and 2 that ScanLoadXlicenseserver reads
    ''' as key, value and date.
    ''' </summary>
    Private ReadOnly m_SelectString20 As String = "TM1.[LicenseServerKey], TM1.[LicenseServerValue], TM1.[LicenseServerDate]"

    Public Event xLicenseServerUpdated As xLicenseServerUpdateEventHandler
    Public Event xLicenseServerUpdating As xLicenseServerUpdateEventHandler

    ''' <summary>
    ''' Set to 1 when the last read produced a row and to 0 otherwise; FillByLicenseServerKey turns
    ''' it into its found flag.
    ''' </summary>
    Private RcdFound20 As Short
    Private IsModified As Short
    Private recordCount As Integer
    ''' <summary>
    ''' Rows left for the requested page; the code computes it only to return early when it is zero.
    ''' </summary>
    Private m_TopRowCount As Integer

    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String

    ''' <summary>
    ''' True while the current row in Update is a deleted one, which sends it to Delete.
    ''' </summary>
    Private _Gxremove As Boolean
    Private dsDefault As DataStore
    Private resourceManager As Resources.ResourceManager
    Private resourceManagerTables As Resources.ResourceManager
    Private connxLicenseServerSelect1 As ReadOnlyConnection
    Private cmxLicenseServerSelect1 As ReadOnlyCommand
    Private xLicenseServerSelect1 As IDataReader
    Private connDefault As ReadWriteConnection
    Private connxLicenseServerSelect4 As ReadOnlyConnection
    Private cmxLicenseServerSelect4 As ReadOnlyCommand
    Private xLicenseServerSelect4 As IDataReader

    ''' <summary>
    ''' Statement type of the current row; Insert makes CheckOptimisticConcurrencyXlicenseserver
    ''' skip its check, and the value is passed on to the Updating event.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode20 As StatementType
    ''' <summary>
    ''' Values the row held when it was loaded, compared against the database in the concurrency
    ''' check.
    ''' </summary>
    Private m__LicenseServerValueOriginal As Object
    Private m__LicenseServerDateOriginal As Object

#End Region

    ''' <summary>
    ''' Does no setup; the DataStore, the resource managers and the transaction are only prepared
    ''' when a method calls InitializeMembers.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Must run before any database access in a call. Each caller pairs it with Cleanup, which
    ''' disposes the DataStore created here.
    ''' </summary>
    Private Sub InitializeMembers()
        xLicenseServerSet = New xLicenseServerDataSet
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Callers set this to run Update inside an existing transaction; otherwise Initialize may take
    ''' one from the thread data slot.
    ''' </summary>
    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#End Region

#Region " Public IDataAdapter Members "

    ''' <summary>
    ''' Always reports Passthrough, and the setter discards the value.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; assignments have no effect.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on every read, so any mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim tableMappingCollection As New DataTableMappingCollection()
            Return tableMappingCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables already in dataSet without reading the database or changing their schema,
    ''' and schemaType is not consulted. An empty dataset gives a zero-length array, because the
    ''' upper bound is -1.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)

        Return dataTables
    End Function

#End Region

#Region " Public Fill Methods "

#Region " Typed Datasets "

    ''' <summary>
    ''' Takes the key from the record's LicenseServerKey column, which must convert to String
    ''' through CStr; a DBNull value fails that conversion.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xLicenseServerDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return (Fill(dataSet, CStr(dataRecord("LicenseServerKey"))))
    End Function

    Public Overridable Function Fill(ByVal dataSet As xLicenseServerDataSet, ByVal dataRecord As DataRow) As Integer
        Return (Fill(dataSet, CStr(dataRecord("LicenseServerKey"))))
    End Function

    ''' <summary>
    ''' Delegates to FillByLicenseServerKey and turns a miss into xLicenseServerNotFoundException.
    ''' On success it returns how many rows the table gained: 3 rows before and 4 after gives 1. The
    ''' resource managers used for the message are set up during that fill call.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As xLicenseServerDataSet, ByVal licenseServerKey As String) As Integer Implements IxLicenseServerDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByLicenseServerKey(dataSet, licenseServerKey) Then
            Throw New xLicenseServerNotFoundException(System.String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), New Object() {resourceManagerTables.GetString("xLicenseServer")}))
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function Fill(ByVal dataSet As xLicenseServerDataSet) As Integer Implements IxLicenseServerDataAdapter.Fill
        ' Once GetFillParameters has created the parameters, this overload fills only the row
        ' whose key is in the first parameter, when it is set, instead of every row.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Both checks are needed: the array is Nothing until GetFillParameters runs, and the
        ' parameter it creates has no value until a caller assigns one.
        If ((Not (fillDataParameters) Is Nothing AndAlso Not (fillDataParameters(0).Value) Is Nothing)) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString())
        Else
            Try
                ' With no key, every row is loaded: startRow 0 and maxRows -1 choose the unpaged
                ' query, and AcceptChanges then marks the loaded rows as unchanged.
                InitializeMembers()
                xLicenseServerSet = dataSet
                LoadChildXlicenseserver(0, -1)
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    'NOTE: SELECT returns R/O Data  
    Public Overridable Function FillByLicenseServerKey(ByVal dataSet As xLicenseServerDataSet, ByVal licenseServerKey As String) As Boolean Implements IxLicenseServerDataAdapter.FillByLicenseServerKey

        ' The key is stored on a fresh detached row before loading, because ScanByLicenseServerKey
        ' reads its query parameter from rowxLicenseServer.
        InitializeMembers()
        xLicenseServerSet = dataSet
        rowxLicenseServer = xLicenseServerSet.xLicenseServer.NewxLicenseServerRow()
        rowxLicenseServer.LicenseServerKey = licenseServerKey
        Try
            ' maxRows -1 takes the unpaged branch of the key scan.
            LoadByLicenseServerKey(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        ' RcdFound20 is 1 after LoadDataXlicenseserver added at least one row, and 0 when the key
        ' matched nothing.
        If (RcdFound20 = 0) Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxLicenseServerDataAdapter.Fill
        ' A single typed dataset consists of one table.
        xLicenseServerSet = TryCast(dataSet, xLicenseServerDataSet)
        ' A typed dataset is filled directly. Any other dataset gets a temporary typed set whose
        ' rows are merged into it, and the count returned is the temporary set's row total, not a
        ' difference.
        If ((Not xLicenseServerSet Is Nothing)) Then
            Return Fill(xLicenseServerSet)
        End If

        xLicenseServerSet = New xLicenseServerDataSet
        Fill(xLicenseServerSet)
        dataSet.Merge(xLicenseServerSet)
        Return xLicenseServerSet.Tables(0).Rows.Count
    End Function

#End Region

#Region " Public FillPage Methods "

#Region " Typed Datasets "

    'NOTE:  FillPage, getting all rows of the first level and all 
    'child rows for each parent row.  The SELECT returns R/O Data.
    Public Overridable Function FillPage(ByVal dataSet As xLicenseServerDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxLicenseServerDataAdapter.FillPage
        ' Returns the rows added for this page. startRow is the number of rows to skip in key
        ' order and maxRows is the page size; a negative maxRows loads all rows and ignores
        ' startRow.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        xLicenseServerSet = dataSet
        Try
            LoadChildXlicenseserver(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

#End Region

#End Region

#Region " Public GetRecordCount Methods "
    ''' <summary>
    ''' Return the total number of rows that would be filled for this Data Adapter using
    ''' the current parameter values.  This is accomplished by executing a SELECT Count( * )
    ''' from the same tables that appear in this Data Adapter's Fill query.  The value
    '''  returned from this method is to be used along with FillPage
    '''  in order to provide DataGrid paging.
    ''' </summary>
    ''' <Returns>The number of rows currently available from the query</Returns>
    Public Overridable Function GetRecordCount() As Integer Implements IxLicenseServerDataAdapter.GetRecordCount
        ' Cleanup runs even after the Return, disposing the DataStore opened by InitializeMembers.
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Counts every row of the table, reading without shared locks because of NOLOCK, and a null
    ''' count becomes 0. It uses the select-1 connection and closes it before returning, so the
    ''' paging scans can call it while their own select-4 connection is still open.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connxLicenseServerSelect1 = dsDefault.GetReadOnlyConnection()
        cmxLicenseServerSelect1 = connxLicenseServerSelect1.GetCommand("SELECT COUNT(*) FROM [xLicenseServer] WITH (NOLOCK) ", False)
        xLicenseServerSelect1 = cmxLicenseServerSelect1.FetchData()

        If (xLicenseServerSelect1.IsDBNull(0)) Then
            recordCount = 0
        Else
            recordCount = xLicenseServerSelect1.GetInt32(0)
        End If
        xLicenseServerSelect1.Close()
        dsDefault.CloseConnection(connxLicenseServerSelect1)

        Return recordCount
    End Function
#End Region

#Region " Public DataAdapter Update Parameters "

    'Returns the command parameters that were used to fill a given dataset.  
    'This is usefull for very stateless application architectures.
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        'Fill parameters may not be set - check for null and create them.
        If fillDataParameters Is Nothing Then
            ' The parameter comes from the SqlClient provider factory, the same provider name the
            ' DataStore is opened with; its value is left unset for the caller to fill.
            Dim dbProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim fillByParam1 As DbParameter = dbProviderFactory.CreateParameter()
            fillByParam1.ParameterName = "LicenseServerKey"
            fillByParam1.DbType = DbType.AnsiString

            fillDataParameters = New DbParameter() {fillByParam1}
        End If

        Return fillDataParameters
    End Function

#End Region

#Region " Public DataAdapter Update Methods "

    ''' <summary>
    ''' Writes every changed row of a typed dataset in one transaction and returns 0 whatever number
    ''' of rows was written. Any exception rolls the whole batch back and is thrown again, so no row
    ''' is accepted unless all succeed. A dataset that is not typed raises ArgumentException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxLicenseServerDataAdapter.Update

        Dim rowCount As Integer
        InitializeMembers()
        xLicenseServerSet = TryCast(dataSet, xLicenseServerDataSet)
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If ((Not xLicenseServerSet Is Nothing)) Then
            Try
                ' One transaction spans every row, so the UPDLOCK taken by each concurrency check
                ' stays held until Commit or Rollback.
                connDefault.BeginTransaction()
                'Loop through first level Xlicenseserver
                For Each _tRowXlicenseserver As xLicenseServerDataSet.xLicenseServerRow In xLicenseServerSet.xLicenseServer
                    rowxLicenseServer = _tRowXlicenseserver
                    ' Rows that are not changed are skipped without touching the database.
                    If (Helpers.IsRowChanged(rowxLicenseServer)) Then
                        ' Must come before the branch below: it sets Gx_mode and _Gxremove,
                        ' captures the original values and, for a deleted row, swaps
                        ' rowxLicenseServer for a clone whose values can still be read.
                        ReadRowXlicenseserver()
                        If (rowxLicenseServer.RowState = DataRowState.Added) Then
                            InsertXlicenseserver()
                        Else
                            ' Changed rows that are neither added nor deleted go to
                            ' UpdateXlicenseserver.
                            If (_Gxremove) Then
                                Delete()
                            Else
                                UpdateXlicenseserver()
                            End If
                        End If
                    End If
                Next
                connDefault.Commit()
                ' AcceptChanges runs only after Commit succeeds, so if the commit throws, the row
                ' states stay as they were.
                dataSet.AcceptChanges()
            Catch e As Exception
                ' Rolls back every statement of this batch, including rows already written earlier
                ' in the loop.
                connDefault.Rollback()
                Throw e
            Finally
                Cleanup()
            End Try

        Else
            ' Disposes the DataStore before throwing, because the Finally above does not cover
            ' this branch.
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return 0

    End Function

#End Region
#Region " Public DataAdapter Update Methods Load"

    ''' <summary>
    ''' Adds the scanned row to the table; the caller then creates a new row for the next record.
    ''' </summary>
    Private Sub LoadRowXlicenseserver()
        AddRowXlicenseserver()
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - Properties"

    ''' <summary>
    ''' Prepares the current row for writing. Added rows have no Original version, so their current
    ''' values are captured instead. Deleted rows have no current version, so the date is left alone
    ''' and the row is replaced by a clone built from its original values.
    ''' </summary>
    Private Sub ReadRowXlicenseserver()
        Gx_mode = Mode.FromRowState(rowxLicenseServer.RowState)
        If (rowxLicenseServer.RowState <> DataRowState.Deleted) Then
            ' Passes the date through DateTimeUtil.ResetTimeObject before it is written and
            ' compared.
            rowxLicenseServer("LicenseServerDate") = DateTimeUtil.ResetTimeObject(rowxLicenseServer("LicenseServerDate"))
        End If
        If (rowxLicenseServer.RowState <> DataRowState.Added) Then
            m__LicenseServerValueOriginal = rowxLicenseServer("LicenseServerValue", DataRowVersion.Original)
            m__LicenseServerDateOriginal = rowxLicenseServer("LicenseServerDate", DataRowVersion.Original)
        Else
            m__LicenseServerValueOriginal = rowxLicenseServer("LicenseServerValue")
            m__LicenseServerDateOriginal = rowxLicenseServer("LicenseServerDate")
        End If
        _Gxremove = (rowxLicenseServer.RowState = DataRowState.Deleted)
        If (_Gxremove) Then
            rowxLicenseServer = CType(DataSetUtil.CloneOriginalDataRow(rowxLicenseServer), xLicenseServerDataSet.xLicenseServerRow)
        End If
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - GetByPrimaryKey"

    ''' <summary>
    ''' Loads the row matching the current key into rowxLicenseServer on its own read-only
    ''' connection and sets RcdFound20. Gx_mode is saved and restored, so it ends as it started.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim cmdDefault As ReadOnlyCommand
        Dim connDefault As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        cmdDefault = connDefault.GetCommand("SELECT [LicenseServerKey], [LicenseServerValue], [LicenseServerDate] FROM [xLicenseServer] WITH (NOLOCK) WHERE [LicenseServerKey] = @LicenseServerKey ", False)
        If (cmdDefault.IDbCommand.Parameters.Count = 0) Then
            ' The parameter is added only once per command object, and SetParameter below fills it
            ' by position 0.
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
        End If
        cmdDefault.SetParameter(0, rowxLicenseServer("LicenseServerKey"))
        Dim ReadRowDR As IDataReader = cmdDefault.FetchData()
        If (cmdDefault.HasMoreRows) Then
            RcdFound20 = 1
            rowxLicenseServer("LicenseServerKey") = dsDefault.Db.GetString(ReadRowDR, 0)
            rowxLicenseServer("LicenseServerValue") = dsDefault.Db.GetString(ReadRowDR, 1)
            rowxLicenseServer("LicenseServerDate") = dsDefault.Db.GetDateTime(ReadRowDR, 2)
            sMode20 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode20
        Else
            RcdFound20 = 0
        End If
        ReadRowDR.Close()
        dsDefault.CloseConnection(connDefault)
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - Check Concurrency"

    ''' <summary>
    ''' For updates and deletes, reads the row again under UPDLOCK on the write connection, so no
    ''' other writer can change it before this transaction ends, then compares it with the values
    ''' captured in ReadRowXlicenseserver. Inserts skip the check.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXlicenseserver()
        Dim cmdDefault As ReadWriteCommand
        Dim ioReader As IDataReader
        If (Not (Gx_mode = StatementType.Insert)) Then
            cmdDefault = connDefault.GetCommand("SELECT [LicenseServerKey], [LicenseServerValue], [LicenseServerDate] FROM [xLicenseServer] WITH (UPDLOCK) WHERE [LicenseServerKey] = @LicenseServerKey ", False)
            If (cmdDefault.IDbCommand.Parameters.Count = 0) Then
                cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
            End If
            cmdDefault.SetParameter(0, rowxLicenseServer("LicenseServerKey"))
            ioReader = cmdDefault.FetchData()
            ' A lock held elsewhere becomes xLicenseServerDataLockedException; the reader is
            ' closed first, so the connection can be used again.
            If (cmdDefault.Locked) Then
                ioReader.Close()
                Throw (New xLicenseServerDataLockedException(System.String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), New Object() {resourceManagerTables.GetString("xLicenseServer")})))
            End If
            ' A missing row, or a value or date that differs, means the record changed since it
            ' was loaded. A row loaded with value A that now reads B raises
            ' xLicenseServerDataChangedException, and Update rolls back the batch.
            If Not cmdDefault.HasMoreRows OrElse (Not StringUtil.ObjectStringEquals(m__LicenseServerValueOriginal, dsDefault.Db.GetString(ioReader, 1)) OrElse Not DateTimeUtil.ObjectDateEquals(m__LicenseServerDateOriginal, dsDefault.Db.GetDateTime(ioReader, 2))) Then
                ioReader.Close()
                Throw New xLicenseServerDataChangedException(System.String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), New Object() {resourceManagerTables.GetString("xLicenseServer")}))
            End If
            ioReader.Close()
        End If
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - Insert"

    ''' <summary>
    ''' The order matters: the check (which does nothing for Insert), then the Updating event, then
    ''' the INSERT, then the Updated event. Updating handlers see the row before it is written and
    ''' can stop the batch by throwing.
    ''' </summary>
    Private Sub InsertXlicenseserver()
        CheckOptimisticConcurrencyXlicenseserver()
        AfterConfirmXlicenseserver()
        Dim cmdDefault As ReadWriteCommand
        cmdDefault = connDefault.GetCommand("INSERT INTO [xLicenseServer] ([LicenseServerKey], [LicenseServerValue], [LicenseServerDate]) VALUES (@LicenseServerKey, @LicenseServerValue, @LicenseServerDate)", False)
        If (cmdDefault.IDbCommand.Parameters.Count = 0) Then
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerValue", DbType.AnsiString, 250))
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerDate", DbType.Date))
        End If
        ' Adding Duplicates to the mask works with the DupKey test below, which turns a clash on
        ' LicenseServerKey into xLicenseServerDuplicateKeyException.
        cmdDefault.ErrorMask = cmdDefault.ErrorMask Or ErrorMask.Duplicates
        cmdDefault.SetParameter(0, rowxLicenseServer("LicenseServerKey"))
        cmdDefault.SetParameter(1, rowxLicenseServer("LicenseServerValue"))
        cmdDefault.SetParameterDateObject(2, rowxLicenseServer("LicenseServerDate"))
        cmdDefault.ExecuteStmt()
        If (cmdDefault.DupKey) Then
            Throw New xLicenseServerDuplicateKeyException(resourceManager.GetString("noupdate"))
        End If
        OnxLicenseServerUpdated(New xLicenseServerEventArgs(rowxLicenseServer, StatementType.Insert))
        EndLevelXlicenseserver()
    End Sub

#End Region
#Region " Private DataAdapter Update Methods -Update"

    ''' <summary>
    ''' Same sequence as the insert; the concurrency check has already confirmed, under lock, that
    ''' the row exists with its original values.
    ''' </summary>
    Private Sub UpdateXlicenseserver()
        CheckOptimisticConcurrencyXlicenseserver()
        AfterConfirmXlicenseserver()
        Dim cmdDefault As ReadWriteCommand
        cmdDefault = connDefault.GetCommand("UPDATE [xLicenseServer] SET [LicenseServerValue]=@LicenseServerValue, [LicenseServerDate]=@LicenseServerDate  WHERE [LicenseServerKey] = @LicenseServerKey", False)
        ' Parameters are added in the order value, date, key, and the positional SetParameter
        ' calls below must keep that order.
        If (cmdDefault.IDbCommand.Parameters.Count = 0) Then
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerValue", DbType.AnsiString, 250))
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerDate", DbType.Date))
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
        End If
        cmdDefault.SetParameter(0, rowxLicenseServer("LicenseServerValue"))
        cmdDefault.SetParameterDateObject(1, rowxLicenseServer("LicenseServerDate"))
        cmdDefault.SetParameter(2, rowxLicenseServer("LicenseServerKey"))
        cmdDefault.ExecuteStmt()
        OnxLicenseServerUpdated(New xLicenseServerEventArgs(rowxLicenseServer, StatementType.Update))
        EndLevelXlicenseserver()
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - Delete "

    ''' <summary>
    ''' Gx_mode is set to Delete first, so the concurrency check runs and the Updating event reports
    ''' a delete.
    ''' </summary>
    Private Sub Delete()
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyXlicenseserver()
        AfterConfirmXlicenseserver()
        Dim cmdDefault As ReadWriteCommand
        cmdDefault = connDefault.GetCommand("DELETE FROM [xLicenseServer]  WHERE [LicenseServerKey] = @LicenseServerKey", False)
        If (cmdDefault.IDbCommand.Parameters.Count = 0) Then
            cmdDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
        End If
        cmdDefault.ErrorMask = cmdDefault.ErrorMask Or ErrorMask.Deletes
        cmdDefault.SetParameter(0, rowxLicenseServer("LicenseServerKey"))
        cmdDefault.ExecuteStmt()
        OnxLicenseServerUpdated(New xLicenseServerEventArgs(rowxLicenseServer, StatementType.Delete))
        ' Applies to the clone made in ReadRowXlicenseserver; Gx_mode is saved and restored around
        ' EndLevelXlicenseserver and ends as Delete.
        rowxLicenseServer.Delete()
        sMode20 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelXlicenseserver()
        Gx_mode = sMode20
    End Sub

#End Region
#Region " Private DataAdapter Update Methods - EndLevel"

    ''' <summary>
    ''' Only resets IsModified to 0.
    ''' </summary>
    Private Sub EndLevelXlicenseserver()
        IsModified = 0
    End Sub

#End Region

#Region " Private DataAdapter Filling Methods - SELECT Statement Builders"

#Region "SELECT typeof xLicenseServerDataRow"

    'Scan by PK LicenseServerKey	
    Private Sub ScanByLicenseServerKey(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Builds and runs the select for the key held in rowxLicenseServer, then hands the reader
        ' to LoadDataXlicenseserver, which closes it. The key is bound as a parameter in every
        ' branch and is never put into the SQL text.
        connxLicenseServerSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[LicenseServerKey] = @LicenseServerKey"

        ' maxRows -1 from FillByLicenseServerKey takes the Else branch; the paged forms are built
        ' the same way as in ScanStartXlicenseserver.
        If (maxRows >= 0) Then

            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString20 + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[LicenseServerKey]"

            Else

                ' m_WhereString is set just above, so the separator here is AND.
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                'Get total record count
                Dim recordCount As Integer = GetInternalRecordCount()

                m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)

                'If TopRowCount = 0, then return an empty data set.
                If m_TopRowCount = 0 Then
                    Return
                End If
                scmdbuf = "SELECT " + m_SelectString20 _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + " WHERE TM1.[LicenseServerKey] IN ( SELECT TOP " + maxRows.ToString() _
                     + " TM1.[LicenseServerKey] " _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + m_WhereString + "" + sWhereSep + "TM1.[LicenseServerKey] NOT IN ( SELECT TOP " + startRow.ToString() _
                     + " TM1.[LicenseServerKey] " _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + m_WhereString + " ORDER BY TM1.[LicenseServerKey]) ORDER BY TM1.[LicenseServerKey]) ORDER BY TM1.[LicenseServerKey]"


            End If


        Else
            scmdbuf = "SELECT " + m_SelectString20 + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                 + m_WhereString + " ORDER BY TM1.[LicenseServerKey] "
        End If

        cmxLicenseServerSelect4 = connxLicenseServerSelect4.GetCommand(scmdbuf, False)
        'Set parameter values for select command
        If (cmxLicenseServerSelect4.IDbCommand.Parameters.Count = 0) Then
            cmxLicenseServerSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
        End If
        ' Bound from the row that FillByLicenseServerKey prepared.
        cmxLicenseServerSelect4.SetParameter(0, rowxLicenseServer("LicenseServerKey"))

        xLicenseServerSelect4 = cmxLicenseServerSelect4.FetchData()
        ' ScanLoadXlicenseserver sets RcdFound20 to 1 when the first fetch returned a row.
        RcdFound20 = 0
        ScanLoadXlicenseserver()

        LoadDataXlicenseserver(maxRows)

    End Sub


    'Scan start for First level Xlicenseserver
    Private Sub ScanStartXlicenseserver(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' Unfiltered scan used by Fill and FillPage; it opens the select-4 connection that
        ' LoadDataXlicenseserver later closes through ScanEndXlicenseserver.
        connxLicenseServerSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = ""

        If (maxRows >= 0) Then

            ' First page: the first maxRows rows in key order; maxRows 0 gives TOP 0 and no rows.
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString20 + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" & m_WhereString + " ORDER BY TM1.[LicenseServerKey]"

            Else

                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                'Get total record count
                Dim recordCount As Integer = GetInternalRecordCount()

                ' Rows available for this page. With 25 rows, startRow 20 and maxRows 10, 25 is
                ' below 30 but not below 20, so the result is 5. With startRow 30 it is 0, and the
                ' method returns without querying, leaving the table unchanged.
                m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)

                'If TopRowCount = 0, then return an empty data set.
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' Skips startRow keys and takes the next maxRows. With startRow 20 and maxRows 10,
                ' the innermost query picks the first 20 keys and the middle one picks the first
                ' 10 keys not among them, which are keys 21 to 30 in order. The outer query
                ' returns their columns sorted by key.
                scmdbuf = "SELECT " + m_SelectString20 _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + " WHERE TM1.[LicenseServerKey] IN ( SELECT TOP " + maxRows.ToString() _
                     + " TM1.[LicenseServerKey] " _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + " WHERE TM1.[LicenseServerKey] NOT IN ( SELECT TOP " + startRow.ToString() _
                     + " TM1.[LicenseServerKey] " _
                     + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                     + m_WhereString + " ORDER BY TM1.[LicenseServerKey]) ORDER BY TM1.[LicenseServerKey]) ORDER BY TM1.[LicenseServerKey]"


            End If


        Else
            ' Negative maxRows: every row in key order, with startRow ignored.
            scmdbuf = "SELECT " + m_SelectString20 + " FROM [xLicenseServer] TM1 WITH (NOLOCK)" _
                 + m_WhereString + " ORDER BY TM1.[LicenseServerKey] "
        End If

        cmxLicenseServerSelect4 = connxLicenseServerSelect4.GetCommand(scmdbuf, False)

        xLicenseServerSelect4 = cmxLicenseServerSelect4.FetchData()
        RcdFound20 = 0
        ScanLoadXlicenseserver()

        LoadDataXlicenseserver(maxRows)

    End Sub
    'Scan Next for First level Xlicenseserver
    Private Sub ScanNextXlicenseserver()
        ' Advances the reader and stores in the command's HasMoreRows whether a row came back,
        ' which ScanLoadXlicenseserver then reads.
        cmxLicenseServerSelect4.HasMoreRows = xLicenseServerSelect4.Read()
        RcdFound20 = 0
        ScanLoadXlicenseserver()
    End Sub

    'Scan Load 
    Private Sub ScanLoadXlicenseserver()
        ' Copies the reader's current record into the detached rowxLicenseServer. When the reader
        ' is exhausted, the row is left as it was and RcdFound20 stays 0.
        Gx_mode = StatementType.Select
        If (cmxLicenseServerSelect4.HasMoreRows) Then
            RcdFound20 = 1
            rowxLicenseServer("LicenseServerKey") = dsDefault.Db.GetString(xLicenseServerSelect4, 0)
            rowxLicenseServer("LicenseServerValue") = dsDefault.Db.GetString(xLicenseServerSelect4, 1)
            rowxLicenseServer("LicenseServerDate") = dsDefault.Db.GetDateTime(xLicenseServerSelect4, 2)
        End If
    End Sub

    Private Sub ScanEndXlicenseserver()
        ' Closes the reader before the connection is returned; each scan that reaches
        ' LoadDataXlicenseserver ends here.
        xLicenseServerSelect4.Close()
        dsDefault.CloseConnection(connxLicenseServerSelect4)
    End Sub

#End Region

#End Region

#Region "Private DataAdapter Fill Methods - Helpers"

    Private Sub AfterConfirmXlicenseserver()
        ' Raises Updating with the current statement type; it runs after the concurrency check and
        ' before the SQL statement.
        OnxLicenseServerUpdating(New xLicenseServerEventArgs(rowxLicenseServer, Gx_mode))
    End Sub

    Private Sub CreateNewRowXlicenseserver()
        rowxLicenseServer = xLicenseServerSet.xLicenseServer.NewxLicenseServerRow()
    End Sub

    Private Sub LoadChildXlicenseserver(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' BeginLoadData suspends notifications and constraints while rows are added. The dataset's
        ' EnforceConstraints value is restored afterwards, so a fill leaves it unchanged.
        CreateNewRowXlicenseserver()

        Dim previousEnforceConstraints As Boolean = xLicenseServerSet.EnforceConstraints
        xLicenseServerSet.xLicenseServer.BeginLoadData()
        ScanStartXlicenseserver(startRow, maxRows)
        xLicenseServerSet.xLicenseServer.EndLoadData()
        xLicenseServerSet.EnforceConstraints = previousEnforceConstraints
    End Sub

    Private Sub LoadDataXlicenseserver(ByVal maxRows As Integer)
        ' Adds scanned rows until the reader runs out or maxRows rows have been added. The counter
        ' never equals maxRows -1, so all rows load; with maxRows 10 and 25 rows available, the
        ' loop stops at 10.
        Dim nCounter As Integer = 0

        If (RcdFound20 <> 0) Then
            ScanLoadXlicenseserver()
            While ((RcdFound20 <> 0) AndAlso Not (nCounter = maxRows))
                nCounter = nCounter + 1
                LoadRowXlicenseserver()
                CreateNewRowXlicenseserver()
                ScanNextXlicenseserver()
            End While
        End If

        ' The last ScanNextXlicenseserver call clears RcdFound20 when the reader ends, so it is
        ' set back to 1 when any row was added; FillByLicenseServerKey depends on this to report a
        ' found key.
        If (nCounter > 0) Then
            RcdFound20 = 1
        End If

        ScanEndXlicenseserver()

        ' The loop leaves an unused detached row in rowxLicenseServer, so it is pointed back at
        ' the last row in the table.
        If (xLicenseServerSet.xLicenseServer.Count > 0) Then
            rowxLicenseServer = xLicenseServerSet.xLicenseServer(xLicenseServerSet.xLicenseServer.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Same load bracket as LoadChildXlicenseserver, but for the key query. It does not create a
    ''' new row first, because the key is already on the row that FillByLicenseServerKey made.
    ''' </summary>
    Private Sub LoadByLicenseServerKey(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim previousEnforceConstraints As Boolean = xLicenseServerSet.EnforceConstraints
        xLicenseServerSet.xLicenseServer.BeginLoadData()

        ScanByLicenseServerKey(startRow, maxRows)

        xLicenseServerSet.xLicenseServer.EndLoadData()
        xLicenseServerSet.EnforceConstraints = previousEnforceConstraints

        'Contraints are off - relations wont work to populate this.parent, so do it manually
        If (xLicenseServerSet.xLicenseServer.Count > 0) Then
            rowxLicenseServer = xLicenseServerSet.xLicenseServer(xLicenseServerSet.xLicenseServer.Count - 1)
        End If

    End Sub

    Private Sub AddRowXlicenseserver()
        xLicenseServerSet.xLicenseServer.AddxLicenseServerRow(rowxLicenseServer)
    End Sub

#End Region

#Region " Class Level Event Handlers "

    Private Sub OnxLicenseServerUpdated(ByVal e As xLicenseServerEventArgs)

        ' Raised only when a handler is attached. Handlers run inside the Update transaction, so
        ' an exception they throw rolls the batch back.
        If Not xLicenseServerUpdatedEvent Is Nothing Then
            RaiseEvent xLicenseServerUpdated(Me, e)
        End If
    End Sub

    Private Sub OnxLicenseServerUpdating(ByVal e As xLicenseServerEventArgs)

        If Not xLicenseServerUpdatingEvent Is Nothing Then
            RaiseEvent xLicenseServerUpdating(Me, e)
        End If
    End Sub

#End Region

#Region " Class Level Methods "

    Protected Sub Cleanup()
        ' Disposes the DataStore created by InitializeMembers; a later call must run
        ' InitializeMembers again before it touches the database.
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        ' Resets the per-call state. Message keys such as inex, lock, waschg and nulldset are
        ' looked up in the shared Deklarit resource manager, and table display names in the Tables
        ' resource of this assembly.
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New Resources.ResourceManager("Tables", Reflection.Assembly.GetExecutingAssembly())
        RcdFound20 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__LicenseServerValueOriginal = New Object()
        m__LicenseServerDateOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0

        'Use Transaction Slot in this case becuase the transaction object is not available in this assembly
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' Falls back to the transaction stored in the thread's named slot when none was set or
            ' the one set has no connection. The slot is read per thread, so work on another
            ' thread does not see it.
            Transaction = CType(System.Threading.Thread.GetData( _
             System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Passed to Updating and Updated handlers: it carries the row being written and whether the
    ''' statement is an insert, update or delete. A handler can reassign Row.
    ''' </summary>
    Public Class xLicenseServerEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As xLicenseServerDataSet.xLicenseServerRow

        Public Sub New(ByVal row As xLicenseServerDataSet.xLicenseServerRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As xLicenseServerDataSet.xLicenseServerRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xLicenseServerDataSet.xLicenseServerRow)
                m_dataRow = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Raised by Fill when the requested key has no row; the protected constructor lets the
    ''' exception be deserialized, as the Serializable attribute expects.
    ''' </summary>
    <Serializable()> Public Class xLicenseServerNotFoundException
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
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when the concurrency check finds the row locked by another transaction.
    ''' </summary>
    <Serializable()> Public Class xLicenseServerDataLockedException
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
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when the row is gone or its stored value or date differs from what was loaded.
    ''' </summary>
    <Serializable()> Public Class xLicenseServerDataChangedException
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
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when an insert clashes with an existing LicenseServerKey.
    ''' </summary>
    <Serializable()> Public Class xLicenseServerDuplicateKeyException
        Inherits Deklarit.DuplicateKeyException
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
    ''' Signature shared by the Updating and Updated events.
    ''' </summary>
    Public Delegate Sub xLicenseServerUpdateEventHandler(ByVal sender As Object, ByVal e As xLicenseServerEventArgs)

End Class
