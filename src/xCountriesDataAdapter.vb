' Loads and saves rows of the xCountries table between SQL Server and an xCountriesDataSet,
' implementing IDataAdapter and IxCountriesDataAdapter. Each database operation first calls
' InitializeMembers, which builds a fresh DataStore and resets per-call state, and ends with
' Cleanup, which disposes that store. All state for a call lives in instance fields shared by
' every method. Reads run through a scan pipeline (ScanStart or ScanByCountryID, then ScanLoad,
' ScanNext and ScanEnd) that fills the shared rowxCountries cursor and appends each row to the
' dataset. Update walks the changed rows inside one transaction and checks each against the
' database for concurrent changes. It then runs the insert, update or delete, raising the Updating
' and Updated events around each statement.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Threading
Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Data.Helpers
Imports Deklarit.Utils
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

Public Class xCountriesDataAdapter
    Implements IDataAdapter, IxCountriesDataAdapter

#Region " Events " 

    ''' <summary>
    ''' Event data passed to both xCountriesUpdating and xCountriesUpdated: the row being written
    ''' and its statement type. Row has a setter, but the adapter keeps using its own rowxCountries
    ''' after raising, so replacing Row in a handler does not change what is written.
    ''' </summary>
    Public Class xCountriesEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As xCountriesDataSet.xCountriesRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub
        Public ReadOnly Property StatementType As StatementType
            Get
                Return m_statementType
            End Get
        End Property
        Public Property Row As xCountriesDataSet.xCountriesRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal value As xCountriesDataSet.xCountriesRow)
                m_dataRow = value
            End Set
        End Property
        Private m_statementType As StatementType
        Private m_dataRow As xCountriesDataSet.xCountriesRow
    End Class
    ''' <summary>
    ''' Raised after each INSERT, UPDATE or DELETE statement has run for a row, while the
    ''' transaction is still open, so an exception from a handler reaches the Catch in Update and
    ''' rolls back every statement.
    ''' </summary>
    Public Event xCountriesUpdated As xCountriesUpdateEventHandler
    Private Sub OnxCountriesUpdated(e As xCountriesEventArgs)
        ' xCountriesUpdatedEvent is the hidden delegate field VB declares for the event; it is
        ' Nothing while no handler is attached.
        If (Not (xCountriesUpdatedEvent) Is Nothing) Then
            RaiseEvent xCountriesUpdated(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' Raised through AfterConfirmXcountries before each write statement, after the concurrency
    ''' check has passed, with Gx_mode as the statement type.
    ''' </summary>
    Public Event xCountriesUpdating As xCountriesUpdateEventHandler
    Private Sub OnxCountriesUpdating(e As xCountriesEventArgs)
        If (Not (xCountriesUpdatingEvent) Is Nothing) Then
            RaiseEvent xCountriesUpdating(Me, e)
        End If
    End Sub

#End Region

#Region " Exceptions "

    ''' <summary>
    ''' Thrown by Fill(dataSet, countryID) when no xCountries row has the requested CountryID.
    ''' </summary>
    <Serializable()>
    Public Class xCountriesNotFoundException
        Inherits Deklarit.DataNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
        ''' <summary>
        ''' The protected serialization constructor lets the exception be rebuilt on
        ''' deserialization, which a Serializable exception type needs.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
    ''' <summary>
    ''' Thrown by the concurrency check when the UPDLOCK read reports the row as locked.
    ''' </summary>
    <Serializable()>
    Public Class xCountriesDataLockedException
        Inherits Deklarit.DataLockedException

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
    ''' <summary>
    ''' Thrown by the concurrency check when the row is gone from the table, or when its CountryCode
    ''' or CountryName no longer matches the values the dataset originally read.
    ''' </summary>
    <Serializable()>
    Public Class xCountriesDataChangedException
        Inherits Deklarit.DataChangedException

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
    ''' <summary>
    ''' Thrown when a country delete hits a foreign-key error and at least one xAddresses row still
    ''' refers to its CountryID.
    ''' </summary>
    <Serializable()>
    Public Class xAddressesInvalidDeleteException
        Inherits Deklarit.InvalidDeleteException

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

#End Region

#Region " Generated Members "

    ''' <summary>
    ''' Target dataset of the current call; callers replace the one InitializeMembers creates with
    ''' the dataset they were given.
    ''' </summary>
    Private xCountriesSet As xCountriesDataSet
    ''' <summary>
    ''' Given to GetReadWriteConnection in Update; Initialize fills it from the thread's named slot
    ''' when it is unset.
    ''' </summary>
    Private daCurrentTransaction As System.Data.IDbTransaction
    ''' <summary>
    ''' Cursor row shared by the load and save methods: scans write into it before it is added, and
    ''' Update points it at each changed row in turn.
    ''' </summary>
    Private rowxCountries As xCountriesDataSet.xCountriesRow
    ''' <summary>
    ''' Cached by GetFillParameters; once its first Value is set, Fill(dataSet) loads only that ID.
    ''' </summary>
    Private fillDataParameters() As System.Data.Common.DbParameter
    ''' <summary>
    ''' Column list with the TM1 alias, in the order ScanLoadXcountries reads it back by ordinals 0,
    ''' 1 and 2.
    ''' </summary>
    Private ReadOnly m_SelectString9 As String = "TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName]"
    Public Delegate Sub xCountriesUpdateEventHandler(ByVal sender As Object, ByVal e As xCountriesDataAdapter.xCountriesEventArgs)
    ''' <summary>
    ''' 1 when the last read found a row, 0 otherwise; FillByCountryID turns it into its Boolean
    ''' result and LoadDataXcountries loops on it.
    ''' </summary>
    Private RcdFound9 As Short
    Private IsModified As Short
    Private recordCount As Integer
    Private m_TopRowCount As Integer
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private _Gxremove As Boolean
    Private dsDefault As Deklarit.Data.DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

#Region " Declaration 1 "

    Private connxCountriesSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmxCountriesSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xCountriesSelect1 As System.Data.IDataReader

#End Region

    Private connDefault As Deklarit.Data.ReadWriteConnection

#Region " Declaration 4 "

    Private connxCountriesSelect4 As Deklarit.Data.ReadOnlyConnection
    Private cmxCountriesSelect4 As Deklarit.Data.ReadOnlyCommand
    Private xCountriesSelect4 As System.Data.IDataReader

#End Region

    ''' <summary>
    ''' Statement type of the current row, reported to Updating handlers; Insert makes the
    ''' concurrency check a no-op.
    ''' </summary>
    Private Gx_mode As System.Data.StatementType
    Private sMode9 As System.Data.StatementType
    ''' <summary>
    ''' Original column values compared by the optimistic concurrency check; Initialize resets them
    ''' to bare Object placeholders.
    ''' </summary>
    Private m__CountryCodeOriginal As Object
    Private m__CountryNameOriginal As Object

    ''' <summary>
    ''' Runs at the start of each database operation: a new default dataset, reset per-call fields,
    ''' and a new DataStore on the configured SQL Server connection string, which Cleanup later
    ''' disposes.
    ''' </summary>
    Private Sub InitializeMembers()

        xCountriesSet = New xCountriesDataSet()
        Initialize()

        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

    End Sub

#End Region

#Region " IDataAdapter Implementation "

    Public Property Transaction As System.Data.IDbTransaction

        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As System.Data.IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property

#Region " DO NOT USE IMPLICIT MAPPING, ALWAYS SET MISSING MAPPING ACTION AND MISSING SCHEMA ACTION "

    ''' <summary>
    ''' The getter always reports Passthrough and the setter discards its value, so mapping
    ''' behaviour cannot be changed through the interface.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            'implicit mapping not used SOE 806
        End Set
    End Property

    ''' <summary>
    ''' Likewise always reports Ignore and discards any assigned value.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            'implicit mapping not used SOE 806
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on each call, so mappings added to it are not kept or
    ''' applied.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New System.Data.Common.DataTableMappingCollection
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the tables already in the dataset without touching the database, and schemaType is
    ''' not used. A dataset with no tables yields an empty array, since the array's upper bound is
    ''' Count - 1 = -1.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema

        Dim dataTables(dataSet.Tables.Count - 1) As System.Data.DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' Reads CountryID from the record and loads that single country; a value CLng cannot convert
    ''' raises before any query runs.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xCountriesDataSet, ByVal dataRecord As System.Data.IDataRecord) As Integer
        Return Fill(dataSet, CLng(dataRecord("CountryID")))
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As xCountriesDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
        Return Fill(dataSet, CLng(dataRecord("CountryID")))
    End Function

    ''' <summary>
    ''' Returns how many rows were added, e.g. 1 when the ID exists and the table held 5 rows before
    ''' (6 - 5). When the ID is missing it throws instead of returning 0.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xCountriesDataSet, ByVal countryID As Long) As Integer Implements IxCountriesDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByCountryID(dataSet, countryID) Then
            Throw New xCountriesNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCountries")))
        Else
            Return dataSet.Tables(0).Rows.Count - rowsBefore
        End If
    End Function

#End Region

#Region " ICollectionAdapter Implementation "

    Public Overridable Overloads Function Fill(ByVal dataSet As xCountriesDataSet) As Integer Implements IxCountriesDataAdapter.Fill

        ' Once GetFillParameters has been called, Fill loads only the country whose ID is in
        ' that parameter's Value, and it throws xCountriesNotFoundException if that ID is
        ' absent. Without a Value every country is loaded.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Value is parsed from its string form, so a Value of 42 loads CountryID 42 through the
        ' single-row overload.
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            ' Optimized path, if we've cached the data params
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Try
                InitializeMembers()
                xCountriesSet = dataSet
                ' startRow 0 with maxRows -1 lifts the row limit, so every country is read in
                ' CountryID order.
                LoadChildXcountries(0, -1)
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Builds a detached row holding only countryID so that ScanByCountryID can read its parameter
    ''' from rowxCountries. The scan then writes the found columns into that same row and adds it.
    ''' Returns False when nothing matched, leaving the table unchanged.
    ''' </summary>
    Public Overridable Overloads Function FillByCountryID(ByVal dataSet As xCountriesDataSet, ByVal countryID As Long) As Boolean Implements IxCountriesDataAdapter.FillByCountryID
        InitializeMembers()
        xCountriesSet = dataSet
        rowxCountries = xCountriesSet.xCountries.NewxCountriesRow
        rowxCountries.CountryID = countryID
        Try
            LoadByCountryID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' RcdFound9 is still valid after Cleanup, because Cleanup only disposes the DataStore.
        If RcdFound9 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' When the dataset is the typed one, it is filled directly. Otherwise a temporary typed
    ''' dataset is filled and merged in, and the count returned is the number of rows in that
    ''' temporary set.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxCountriesDataAdapter.Fill

        xCountriesSet = TryCast(dataSet, xCountriesDataSet)
        If xCountriesSet IsNot Nothing Then
            Return Fill(xCountriesSet)
        Else
            xCountriesSet = New xCountriesDataSet
            Fill(xCountriesSet)
            dataSet.Merge(xCountriesSet)
            Return xCountriesSet.Tables(0).Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Loads up to maxRows countries in CountryID order after skipping startRow of them; for
    ''' example, startRow 20 and maxRows 10 loads the 21st to 30th. A negative maxRows loads every
    ''' row.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As xCountriesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxCountriesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        xCountriesSet = dataSet
        Try
            LoadChildXcountries(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount() As Integer Implements IxCountriesDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Counts every row of xCountries with a NOLOCK read, and a NULL count reads as 0. Relies on
    ''' the dsDefault that the caller's InitializeMembers created, and is also used by the paging
    ''' branch of both scans.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer

        connxCountriesSelect1 = dsDefault.GetReadOnlyConnection()

        cmxCountriesSelect1 = connxCountriesSelect1.GetCommand("SELECT COUNT(*) FROM [xCountries] WITH (NOLOCK) ", False)
        xCountriesSelect1 = cmxCountriesSelect1.FetchData()
        If xCountriesSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xCountriesSelect1.GetInt32(0)
        End If
        xCountriesSelect1.Close()
        dsDefault.CloseConnection(connxCountriesSelect1)
        Return recordCount
    End Function

    ''' <summary>
    ''' Creates the single Int64 CountryID parameter once and caches it, so a caller can set its
    ''' Value and have later Fill(dataSet) calls use it.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim fac As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim fillDataParam0 As DbParameter = fac.CreateParameter
            fillDataParam0.ParameterName = "CountryID"
            fillDataParam0.DbType = DbType.Int64
            fillDataParameters = New System.Data.Common.DbParameter() {fillDataParam0}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' All changed rows are written in one transaction. Any exception rolls back every statement
    ''' already run and is rethrown, and AcceptChanges runs only after the commit succeeds.
    ''' </summary>
    Public Overridable Overloads Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxCountriesDataAdapter.Update

        InitializeMembers()
        ' A DataSet that is not an xCountriesDataSet, like Nothing, reaches the ArgumentException
        ' branch.
        xCountriesSet = TryCast(dataSet, xCountriesDataSet)
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        If Not (xCountriesSet Is Nothing) Then
            Try
                connDefault.BeginTransaction()
                ' Rows are handled in table order, so inserts, updates and deletes interleave as
                ' they appear rather than being grouped by kind.
                For Each rc As xCountriesDataSet.xCountriesRow In xCountriesSet.xCountries
                    rowxCountries = CType(rc, xCountriesDataSet.xCountriesRow)

                    If (IsRowChanged(rowxCountries)) Then

                        ReadRowXcountries()
                        ' Added rows go to INSERT, rows flagged for removal by ReadRowXcountries
                        ' go to DELETE, and every other changed row goes to UPDATE.
                        If rowxCountries.RowState = DataRowState.Added Then
                            InsertXcountries()

                        ElseIf _Gxremove Then
                            Delete()

                        Else
                            UpdateXcountries()
                        End If
                    End If
                Next
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch exp As Exception
                connDefault.Rollback()
                Throw exp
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
    ''' Appends the current cursor row to the table; LoadDataXcountries calls it once for each row
    ''' read.
    ''' </summary>
    Private Sub LoadRowXcountries()

        AddRowXcountries()
    End Sub

#End Region

#Region " Virtual CRUD Methods "

    ''' <summary>
    ''' Prepares rowxCountries for writing by deriving the mode from RowState and capturing the
    ''' values the concurrency check will compare. An added row has no Original version, so its
    ''' current values are taken instead.
    ''' </summary>
    Private Sub ReadRowXcountries()

        'Extract current mode
        Gx_mode = Utils.Mode.FromRowState(rowxCountries.RowState)

        '"Before" mark
        If Not (rowxCountries.RowState = DataRowState.Added) Then
            'Extract original values before they're updated (optimistic concurrency)
            m__CountryCodeOriginal = rowxCountries("CountryCode", DataRowVersion.Original)
            m__CountryNameOriginal = rowxCountries("CountryName", DataRowVersion.Original)
        Else
            m__CountryCodeOriginal = rowxCountries("CountryCode")
            m__CountryNameOriginal = rowxCountries("CountryName")
        End If

        'Get row (soft delete possible)
        _Gxremove = (rowxCountries.RowState = DataRowState.Deleted)
        If _Gxremove Then
            ' Reading current values of a Deleted DataRow throws, so the row is replaced by a copy
            ' holding its original values before the delete path reads CountryID.
            rowxCountries = CType(DataSetUtil.CloneOriginalDataRow(rowxCountries), xCountriesDataSet.xCountriesRow)
        End If
    End Sub
    ''' <summary>
    ''' Reads one country by CountryID into rowxCountries and sets RcdFound9 to 1 or 0.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim Sm0 As Deklarit.Data.ReadOnlyCommand
        Dim connxCountries0 As Deklarit.Data.ReadOnlyConnection
        connxCountries0 = dsDefault.GetReadOnlyConnection()
        Sm0 = connxCountries0.GetCommand("SELECT [CountryID], [CountryCode], [CountryName] FROM [xCountries] WITH (NOLOCK) WHERE [CountryID] = @CountryID ", False)
        If Sm0.IDbCommand.Parameters.Count = 0 Then
            Sm0.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
        End If
        Sm0.SetParameter(0, rowxCountries("CountryID"))
        Dim d4 As System.Data.IDataReader = Sm0.FetchData()
        If (Sm0.HasMoreRows) Then
            RcdFound9 = 1
            rowxCountries("CountryID") = dsDefault.Db.GetInt64(d4, 0)
            rowxCountries("CountryCode") = dsDefault.Db.GetString(d4, 1)
            rowxCountries("CountryName") = dsDefault.Db.GetString(d4, 2)
            sMode9 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode9
        Else
            RcdFound9 = 0
        End If
        d4.Close()
        dsDefault.CloseConnection(connxCountries0)
    End Sub
    ''' <summary>
    ''' Rereads the row with UPDLOCK on the transaction's connection, so SQL Server holds the lock
    ''' until commit or rollback. It then compares the row with the values captured in
    ''' ReadRowXcountries. Example: the dataset read CountryCode "AB" and another session has since
    ''' saved "AC", so the comparison fails and DataChanged is thrown.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXcountries()
        If Not Gx_mode = StatementType.Insert Then
            Dim Sm0 As Deklarit.Data.ReadWriteCommand
            Sm0 = connDefault.GetCommand("SELECT [CountryID], [CountryCode], [CountryName] FROM [xCountries] WITH (UPDLOCK) WHERE [CountryID] = @CountryID ", False)
            If Sm0.IDbCommand.Parameters.Count = 0 Then
                Sm0.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
            End If
            Sm0.SetParameter(0, rowxCountries("CountryID"))
            Dim d4 As System.Data.IDataReader = Sm0.FetchData()
            If Sm0.Locked Then

                d4.Close()

                Throw New xCountriesDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xCountries")))
            End If
            ' A missing row also counts as changed, so updating or deleting a row that has already
            ' been removed from the table throws DataChanged.
            If ((Sm0.HasMoreRows = False) OrElse (Utils.StringUtil.ObjectStringEquals(m__CountryCodeOriginal, dsDefault.Db.GetString(d4, 1)) = False) OrElse (Utils.StringUtil.ObjectStringEquals(m__CountryNameOriginal, dsDefault.Db.GetString(d4, 2)) = False)) Then
                d4.Close()
                Throw New xCountriesDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xCountries")))
            End If
            d4.Close()
        End If
    End Sub
    ''' <summary>
    ''' Inserts without CountryID, so the database assigns it. SCOPE_IDENTITY returns that ID as a
    ''' decimal, which is converted and written back into the row before the Updated event is
    ''' raised.
    ''' </summary>
    Private Sub InsertXcountries()

        'Check for concurrency errors
        CheckOptimisticConcurrencyXcountries()

        AfterConfirmXcountries()

        Dim cmd As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xCountries] ([CountryCode], [CountryName]) VALUES (@CountryCode, @CountryName); SELECT SCOPE_IDENTITY()", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryCode", System.Data.DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryName", System.Data.DbType.AnsiString, 50))
        End If
        cmd.ErrorMask = cmd.ErrorMask Or Deklarit.Data.ErrorMask.HasReadResult
        cmd.SetParameter(0, rowxCountries("CountryCode"))
        cmd.SetParameter(1, rowxCountries("CountryName"))
        Dim d0 As IDataReader = cmd.FetchData()
        rowxCountries.CountryID = Convert.ToInt64(d0.GetDecimal(0))
        d0.Close()
        OnxCountriesUpdated(New xCountriesEventArgs(rowxCountries, System.Data.StatementType.Insert))
        EndLevelXcountries()
    End Sub
    ''' <summary>
    ''' Writes both editable columns keyed by CountryID. The affected-row count is not read here;
    ''' the earlier UPDLOCK read is what confirmed the row exists unchanged.
    ''' </summary>
    Private Sub UpdateXcountries()

        'Check for concurrency errors
        CheckOptimisticConcurrencyXcountries()

        AfterConfirmXcountries()

        Dim cmd As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("UPDATE [xCountries] SET [CountryCode]=@CountryCode, [CountryName]=@CountryName  WHERE [CountryID] = @CountryID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryCode", System.Data.DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryName", System.Data.DbType.AnsiString, 50))
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
        End If
        cmd.SetParameter(0, rowxCountries("CountryCode"))
        cmd.SetParameter(1, rowxCountries("CountryName"))
        cmd.SetParameter(2, rowxCountries("CountryID"))
        cmd.ExecuteStmt()
        OnxCountriesUpdated(New xCountriesEventArgs(rowxCountries, System.Data.StatementType.Update))
        EndLevelXcountries()
    End Sub
    Private Sub Delete()

        ' Gx_mode is set to Delete first so that the concurrency check and the Updating event both
        ' see a delete.
        Gx_mode = System.Data.StatementType.Delete
        CheckOptimisticConcurrencyXcountries()

        AfterConfirmXcountries()

        Dim cmd As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xCountries]  WHERE [CountryID] = @CountryID", False)
        If cmd.IDbCommand.Parameters.Count = 0 Then
            cmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
        End If
        cmd.ErrorMask = cmd.ErrorMask Or Deklarit.Data.ErrorMask.HasForeignKey
        cmd.SetParameter(0, rowxCountries("CountryID"))
        cmd.ExecuteStmt()
        ' ForeignKeyError is read right after execution; only then does
        ' CheckDeleteErrorsXcountries look for the referencing address.
        If cmd.ForeignKeyError Then
            CheckDeleteErrorsXcountries()
        End If
        OnxCountriesUpdated(New xCountriesEventArgs(rowxCountries, System.Data.StatementType.Delete))
        ' rowxCountries is the copy made in ReadRowXcountries. The dataset's own row is already
        ' Deleted and is removed when Update calls AcceptChanges.
        rowxCountries.Delete()
        sMode9 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelXcountries()
        Gx_mode = sMode9
    End Sub
    ''' <summary>
    ''' Looks for any xAddresses row with this CountryID on a separate read-only connection and
    ''' throws if one exists; the connection is closed on both paths.
    ''' </summary>
    Private Sub CheckDeleteErrorsXcountries()
        'Delete lines rules
        Dim Sm0 As Deklarit.Data.ReadOnlyCommand
        Dim connxAddresses0 As Deklarit.Data.ReadOnlyConnection
        connxAddresses0 = dsDefault.GetReadOnlyConnection()
        Sm0 = connxAddresses0.GetCommand("SELECT TOP 1 [AddressID] FROM [xAddresses] WITH (NOLOCK) WHERE [CountryID] = @CountryID ", False)
        If Sm0.IDbCommand.Parameters.Count = 0 Then
            Sm0.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
        End If
        Sm0.SetParameter(0, rowxCountries("CountryID"))
        Dim d7 As System.Data.IDataReader = Sm0.FetchData()
        If (Sm0.HasMoreRows) Then
            d7.Close()
            dsDefault.CloseConnection(connxAddresses0)

            Throw New xAddressesInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xAddresses"))
        End If
        d7.Close()
        dsDefault.CloseConnection(connxAddresses0)
    End Sub
    Private Sub EndLevelXcountries()

        IsModified = 0
    End Sub
    ''' <summary>
    ''' Scans for a single CountryID, taking the parameter from rowxCountries. The paging branches
    ''' mirror ScanStartXcountries but carry this WHERE clause, so the NOT IN subquery is joined
    ''' with AND.
    ''' </summary>
    Private Sub ScanByCountryID(ByVal startRow As Integer, ByVal maxRows As Integer)

        'Get command
        connxCountriesSelect4 = dsDefault.GetReadOnlyConnection()

        m_WhereString = " WHERE TM1.[CountryID] = @CountryID"

        'Build SQL statement 
        If maxRows >= 0 Then

            If startRow = 0 Then
                'top n rows
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID]"
            Else

                'top rows
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim rownumber As Integer = GetInternalRecordCount()
                ' IIf returns Object, hence the CInt. Example: with 25 rows, startRow 20 and
                ' maxRows 10, 25 >= 30 is false and 25 >= 20 is true, giving 5. With startRow 30
                ' the result is 0, and the scan returns before any query runs.
                m_TopRowCount = CInt(IIf(rownumber >= startRow + maxRows, maxRows, IIf(rownumber >= startRow, rownumber - startRow, 0)))

                If m_TopRowCount = 0 Then
                    'No rows selected
                    Return
                End If

                scmdbuf = "SELECT " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK) WHERE TM1.[CountryID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[CountryID]  FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[CountryID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CountryID]  FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID]) ORDER BY TM1.[CountryID]) ORDER BY TM1.[CountryID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID] "
        End If
        cmxCountriesSelect4 = connxCountriesSelect4.GetCommand(scmdbuf, False)
        If cmxCountriesSelect4.IDbCommand.Parameters.Count = 0 Then
            cmxCountriesSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", System.Data.DbType.Int64))
        End If
        cmxCountriesSelect4.SetParameter(0, rowxCountries("CountryID"))
        xCountriesSelect4 = cmxCountriesSelect4.FetchData()
        RcdFound9 = 0
        ScanLoadXcountries()
        LoadDataXcountries(maxRows)
    End Sub
    ''' <summary>
    ''' Scans the whole table in CountryID order, optionally paged by startRow and maxRows, then
    ''' hands the open reader to LoadDataXcountries.
    ''' </summary>
    Private Sub ScanStartXcountries(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' *** Scan Start *** (For rows before the First page or Query)

        'Get command
        connxCountriesSelect4 = dsDefault.GetReadOnlyConnection()

        m_WhereString = ""

        'Build SQL statement 
        If maxRows >= 0 Then

            If startRow = 0 Then
                'top n rows
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID]"
            Else

                'top rows
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim rownumber As Integer = GetInternalRecordCount()
                m_TopRowCount = CInt(IIf(rownumber >= startRow + maxRows, maxRows, IIf(rownumber >= startRow, rownumber - startRow, 0)))

                If m_TopRowCount = 0 Then
                    'No rows selected
                    Return
                End If

                ' Pages without row numbers. The innermost query picks the first startRow IDs,
                ' which are excluded, the middle one takes the next maxRows IDs, and the outer
                ' query fetches their columns. With startRow 20 and maxRows 10 this returns the
                ' rows ranked 21 to 30 by CountryID.
                scmdbuf = "SELECT " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK) WHERE TM1.[CountryID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[CountryID]  FROM [xCountries] TM1 WITH (NOLOCK) WHERE TM1.[CountryID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CountryID]  FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID]) ORDER BY TM1.[CountryID]) ORDER BY TM1.[CountryID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString9 & " FROM [xCountries] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[CountryID] "
        End If
        cmxCountriesSelect4 = connxCountriesSelect4.GetCommand(scmdbuf, False)
        xCountriesSelect4 = cmxCountriesSelect4.FetchData()
        RcdFound9 = 0
        ScanLoadXcountries()
        LoadDataXcountries(maxRows)
    End Sub
    ''' <summary>
    ''' Advances the reader and stores whether a row is available in HasMoreRows, which
    ''' ScanLoadXcountries then tests.
    ''' </summary>
    Private Sub ScanNextXcountries()

        cmxCountriesSelect4.HasMoreRows = xCountriesSelect4.Read()
        RcdFound9 = 0
        ScanLoadXcountries()
    End Sub
    ''' <summary>
    ''' Copies the reader's current record into rowxCountries only when HasMoreRows is set;
    ''' otherwise RcdFound9 stays 0 and the row is left as it was.
    ''' </summary>
    Private Sub ScanLoadXcountries()

        ' *** Load *** (Read current record)
        Gx_mode = StatementType.Select
        If cmxCountriesSelect4.HasMoreRows Then
            RcdFound9 = 1
            rowxCountries("CountryID") = dsDefault.Db.GetInt64(xCountriesSelect4, 0)
            rowxCountries("CountryCode") = dsDefault.Db.GetString(xCountriesSelect4, 1)
            rowxCountries("CountryName") = dsDefault.Db.GetString(xCountriesSelect4, 2)
        End If
    End Sub
    ''' <summary>
    ''' Closes the reader and returns the read-only connection; LoadDataXcountries calls it once
    ''' reading ends, whether or not any row was found.
    ''' </summary>
    Private Sub ScanEndXcountries()

        xCountriesSelect4.Close()
        dsDefault.CloseConnection(connxCountriesSelect4)
    End Sub
    Private Sub AfterConfirmXcountries()
        OnxCountriesUpdating(New xCountriesEventArgs(rowxCountries, Gx_mode))
    End Sub
#End Region

#Region " Virtual Load Methods "

    Private Sub CreateNewRowXcountries()
        rowxCountries = xCountriesSet.xCountries.NewxCountriesRow()
    End Sub
    ''' <summary>
    ''' Starts with a new unattached row for the scan to fill. Load mode (BeginLoadData/EndLoadData)
    ''' suspends constraint checks and index upkeep while rows are added, and the dataset's
    ''' EnforceConstraints setting is restored afterwards.
    ''' </summary>
    Private Sub LoadChildXcountries(ByVal startRow As Integer, ByVal maxRows As Integer)

        CreateNewRowXcountries()
        Dim constraints As Boolean = xCountriesSet.EnforceConstraints
        xCountriesSet.xCountries.BeginLoadData()
        ScanStartXcountries(startRow, maxRows)
        xCountriesSet.xCountries.EndLoadData()
        xCountriesSet.EnforceConstraints = constraints
    End Sub

    ''' <summary>
    ''' Adds rows until the reader runs out or bufferSize reaches maxRows. With maxRows -1,
    ''' bufferSize never equals it, so only the reader ends the loop; with maxRows 10 and 25 rows
    ''' available, exactly 10 are added.
    ''' </summary>
    Private Sub LoadDataXcountries(ByVal maxRows As Integer)

        Dim bufferSize As Integer = 0

        If Not RcdFound9 = 0 Then

            ScanLoadXcountries()

            While Not RcdFound9 = 0 AndAlso Not (bufferSize = maxRows)

                ' *** Load Data ***
                bufferSize = bufferSize + 1
                LoadRowXcountries()
                ' A fresh row is created after each add, so the next read does not overwrite a row
                ' already in the table.
                CreateNewRowXcountries()
                ScanNextXcountries()
            End While
        End If
        If bufferSize > 0 Then
            RcdFound9 = 1
        End If
        ScanEndXcountries()
        ' After the loop, rowxCountries is an unattached spare row, so it is pointed back at the
        ' last row in the table.
        If xCountriesSet.xCountries.Count > 0 Then
            rowxCountries = xCountriesSet.xCountries(xCountriesSet.xCountries.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same load-mode wrapping as LoadChildXcountries, but the scan writes into the row
    ''' FillByCountryID prepared instead of a new one.
    ''' </summary>
    Private Sub LoadByCountryID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim constraints As Boolean = xCountriesSet.EnforceConstraints
        xCountriesSet.xCountries.BeginLoadData()
        ScanByCountryID(startRow, maxRows)
        xCountriesSet.xCountries.EndLoadData()
        xCountriesSet.EnforceConstraints = constraints
        If xCountriesSet.xCountries.Count > 0 Then
            rowxCountries = xCountriesSet.xCountries(xCountriesSet.xCountries.Count - 1)
        End If
    End Sub
    Private Sub AddRowXcountries()
        xCountriesSet.xCountries.AddxCountriesRow(rowxCountries)
    End Sub
#End Region

    ''' <summary>
    ''' Disposes the DataStore that InitializeMembers created; it runs after each database
    ''' operation, mostly from a Finally block so the store is released even on failure.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ' Set default values, declare generic members
    Private Sub Initialize()
        ' Resets each per-call field, so state from an earlier operation on this instance does not
        ' carry into the next one.
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
        RcdFound9 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__CountryCodeOriginal = New Object
        m__CountryNameOriginal = New Object
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' When no transaction has been set, the one stored in the thread's named slot is used.
        ' Once picked up, it stays for later calls until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

End Class
