' Loads rows of the ptHumidifier SQL Server table into a typed ptHumidifierDataSet and writes the
' set's changed rows back, implementing IDataAdapter. The load, count and update methods first
' call InitializeMembers to build a fresh DataStore and reset the per-call fields, and end by
' calling Cleanup to dispose it, so the adapter's fields serve as scratch state for one operation
' at a time. Reads go from Fill or FillPage through a scan that copies reader columns into the
' shared rowptHumidifier and appends it to the table. Update walks the changed rows inside one
' transaction, checks each against the database under an update lock, runs the INSERT, UPDATE or
' DELETE, and raises Updating before and Updated after each write.
Imports System
Imports System.Reflection
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Math
Imports System.Resources
Imports System.Runtime.Serialization
Imports System.Threading

Imports Microsoft.VisualBasic
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class ptHumidifierDataAdapter
    Implements System.Data.IDataAdapter, IptHumidifierDataAdapter

#Region " Declarations "

    ''' <summary>
    ''' The typed set that loads write into and Update reads from; each operation replaces it with
    ''' the caller's set.
    ''' </summary>
    Private ptHumidifierSet As ptHumidifierDataSet
    ''' <summary>
    ''' Explicit transaction passed to GetReadWriteConnection in Update; when Nothing, Initialize
    ''' takes one from the thread's named data slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Current row shared by all load and write steps: scans copy reader columns into it, and the
    ''' write methods read its values and pass it to the events.
    ''' </summary>
    Private rowptHumidifier As ptHumidifierDataSet.ptHumidifierRow
    ''' <summary>
    ''' Built by GetFillParameters; once a caller sets the first parameter's Value, the
    ''' parameterless typed Fill loads only that HumidifierID.
    ''' </summary>
    Private fillDataParameters() As DbParameter

    ''' <summary>
    ''' Column list shared by both scans; its order fixes the reader ordinals 0, 1 and 2 that
    ''' ScanLoadPthumidifier reads.
    ''' </summary>
    Private ReadOnly m_SelectString41 As String = "TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive]"

    Public Delegate Sub ptHumidifierUpdateEventHandler(ByVal sender As Object, ByVal e As ptHumidifierEventArgs)

    Public Event ptHumidifierUpdated As ptHumidifierUpdateEventHandler
    Public Event ptHumidifierUpdating As ptHumidifierUpdateEventHandler

    ''' <summary>
    ''' Set to 1 when a read finds a row and to 0 when it does not; FillByHumidifierID turns its
    ''' final value into its Boolean result.
    ''' </summary>
    Private RcdFound41 As Short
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

    Private connptHumidifierSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmptHumidifierSelect1 As Deklarit.Data.ReadOnlyCommand
    Private ptHumidifierSelect1 As IDataReader
    Private connDefault As Deklarit.Data.ReadWriteConnection

    Private connptHumidifierSelect4 As Deklarit.Data.ReadOnlyConnection
    Private cmptHumidifierSelect4 As Deklarit.Data.ReadOnlyCommand
    Private ptHumidifierSelect4 As IDataReader
    ''' <summary>
    ''' Statement kind for the current row, set from its RowState in ReadRowPthumidifier; it decides
    ''' whether the concurrency check runs and is passed to the Updating event.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode41 As StatementType
    ''' <summary>
    ''' Values the row had when it was loaded, compared against the database row in the concurrency
    ''' check.
    ''' </summary>
    Private m__HumidifierNameOriginal As Object
    Private m__HumidifierActiveOriginal As Object

    ''' <summary>
    ''' Creates a new empty set and a new DataStore from Configuration.ConnectionString on each
    ''' call; most callers then replace the set with their own, while the DataStore lives until
    ''' Cleanup disposes it.
    ''' </summary>
    Private Sub InitializeMembers()
        ptHumidifierSet = New ptHumidifierDataSet
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler _
                   , "System.Data.SqlClient" _
                   , Configuration.ConnectionString _
                   , DeklaritTransaction.TransactionSlotName _
                   )
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting this ties Update to the caller's transaction; the value is kept across calls,
    ''' including one that Initialize took from the thread slot.
    ''' </summary>
    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Property MissingMappingAction() As System.Data.MissingMappingAction _
    Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The setter discards its value, so this always reports Passthrough.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction _
    Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            ' The setter discards its value, so this always reports Ignore.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection _
       Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new, empty collection is returned on each read, so mappings added to it are not
            ' kept.
            Dim map As New DataTableMappingCollection
            Return map
        End Get
    End Property

#End Region

#Region " Helper Methods "

    Public Overridable Function FillSchema(ByVal dataSet As DataSet _
                                           , ByVal schemaType As System.Data.SchemaType _
                                          ) As DataTable() _
                                           Implements System.Data.IDataAdapter.FillSchema

        ' Copies the set's existing tables into an array and returns them; no schema is read from
        ' the database.
        Dim dsArray(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dsArray, 0)
        Return dsArray
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As ptHumidifierDataSet _
                                               , ByVal dataRecord As IDataRecord _
                                              ) As Integer

        ' Reads HumidifierID from the record and loads that single row; a missing ID raises
        ' ptHumidifierNotFoundException from the Fill overload.
        Return Fill(dataSet, CType(dataRecord.Item("HumidifierID"), System.Int64))
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As ptHumidifierDataSet _
                                               , ByVal dataRecord As DataRow _
                                              ) As Integer

        Return Fill(dataSet, CType(dataRecord.Item("HumidifierID"), System.Int64))
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As ptHumidifierDataSet) As Integer _
        Implements IptHumidifierDataAdapter.Fill
        ' Row count before loading, so the return value is the number of rows this call added.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' Without a filter value every row is loaded; once GetFillParameters has been called and a
        ' value set, e.g. Value = 7, the call becomes Fill(dataSet, 7). The value passes through
        ' ToString and Long.Parse, so a value that doesn't parse as a Long throws.
        If Me.fillDataParameters Is Nothing OrElse Me.fillDataParameters(0).Value Is Nothing Then
            Try
                InitializeMembers()
                ptHumidifierSet = dataSet
                ' Start row 0 with maxRows -1 means no TOP clause, so the whole table is read.
                LoadChildPthumidifier(0,-1)
                ' Marks the loaded rows unchanged so a later Update treats them as unmodified.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        Else
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overloads Overridable Function Fill(ByVal dataSet As _
                                                   ptHumidifierDataSet _
                                                   , ByVal humidifierID As Long _
                                                   ) As Integer _
        Implements IptHumidifierDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' Throws when FillByHumidifierID loads nothing; the message is the "inex" resource
        ' formatted with the table's display name from the Tables resources.
        If Not FillByHumidifierID(dataSet _
                                  , humidifierID _
                                  ) Then
            Throw New ptHumidifierNotFoundException( _
                String.Format(CultureInfo.InvariantCulture _
                              , resourceManager.GetString("inex") _
                              , resourceManagerTables.GetString("ptHumidifier") _
                              ) _
                )
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overloads Overridable Function FillByHumidifierID(ByVal dataSet As _
                                                                 ptHumidifierDataSet _
                                                                 , ByVal humidifierID As _
                                                                 System.Int64 _
                                                                ) As Boolean _
        Implements IptHumidifierDataAdapter.FillByHumidifierID
        InitializeMembers()
        ptHumidifierSet = dataSet
        ' A new detached row holds only the requested ID; ScanByHumidifierID reads its
        ' @HumidifierID value from it, and the scan then writes the fetched columns into it before
        ' it is added to the table.
        rowptHumidifier = ptHumidifierSet.ptHumidifier.NewptHumidifierRow()
        rowptHumidifier.HumidifierID = humidifierID
        Try
            ' maxRows -1 means no TOP clause on the keyed query.
            LoadByHumidifierID(0,-1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' RcdFound41 is 1 only when the scan added at least one row.
        If RcdFound41 = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer _
        Implements System.Data.IDataAdapter.Fill, IptHumidifierDataAdapter.Fill

        ' A typed set is filled directly; any other DataSet is filled through a temporary typed
        ' set that is merged in, and the count returned is then the temporary set's row count
        ' rather than a difference.
        ptHumidifierSet = TryCast(dataSet, ptHumidifierDataSet)
        If ptHumidifierSet IsNot Nothing Then
            Return Fill(ptHumidifierSet)
        Else
            ptHumidifierSet = New ptHumidifierDataSet
            Fill(ptHumidifierSet)
            dataSet.Merge(ptHumidifierSet)
            Return ptHumidifierSet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As _
                                                      ptHumidifierDataSet _
                                                      , ByVal startRow As Integer _
                                                      , ByVal maxRows As Integer _
                                                   ) As Integer _
        Implements IptHumidifierDataAdapter.FillPage
        ' e.g. startRow 20 and maxRows 10 on a 25-row table adds rows 21 to 25 ordered by
        ' HumidifierID, returning 5 when the set started empty.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        ptHumidifierSet = dataSet
        Try
            LoadChildPthumidifier(startRow,maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount() As Integer _
        Implements IptHumidifierDataAdapter.GetRecordCount
        ' InitializeMembers sits inside Try so Cleanup disposes the DataStore even when the count
        ' fails.
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount() As Integer
        connptHumidifierSelect1 = dsDefault.GetReadOnlyConnection()
        ' NOLOCK reads without waiting on locks, so the count can include uncommitted changes.
        cmptHumidifierSelect1 = connptHumidifierSelect1.GetCommand("SELECT COUNT(*) FROM [ptHumidifier] WITH (NOLOCK) ", False)
        ptHumidifierSelect1 = cmptHumidifierSelect1.FetchData()
        ' A null count is treated as 0.
        If ptHumidifierSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptHumidifierSelect1.GetInt32(0)
        End If
        ptHumidifierSelect1.Close()
        dsDefault.CloseConnection(connptHumidifierSelect1)
        Return recordCount
    End Function

    Public Overridable Function GetFillParameters() As IDataParameter() _
                        Implements System.Data.IDataAdapter.GetFillParameters


            ' The parameter is created once and cached; its Value starts unset, which keeps the
            ' parameterless Fill loading all rows until the caller sets it.
            If Me.FillDataParameters  Is Nothing Then
                Dim sprovider As DbProviderFactory = _
                                            DbProviderFactories.GetFactory("System.Data.SqlClient")

                Dim p1 As DbParameter = sprovider.CreateParameter
                p1.ParameterName = "HumidifierID"
                p1.DbType = DbType.Int64

                Me.FillDataParameters = _
                    New DbParameter() {p1}
            End If
            Return FillDataParameters

    End Function

#End Region

#Region " Update "

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer _
       Implements System.Data.IDataAdapter.Update, _
                  IptHumidifierDataAdapter.Update
        ' The connection is taken before the typed cast is checked; on the non-typed branch
        ' Cleanup disposes the DataStore before the exception is thrown.
        InitializeMembers()
        ptHumidifierSet = TryCast(dataSet, ptHumidifierDataSet)
        connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        If Not ptHumidifierSet Is Nothing Then
            Try
                ' All row writes share one transaction: any exception, including one thrown by an
                ' event handler or a concurrency check, rolls back every row written so far and is
                ' rethrown.
                connDefault.BeginTransaction()
                Dim ro As ptHumidifierDataSet.ptHumidifierRow
                For Each ro In ptHumidifierSet.ptHumidifier

                    rowptHumidifier = ro
                    ' Unchanged rows are skipped; ReadRowPthumidifier must run before the branch
                    ' because it sets Gx_mode, the original values and _Gxremove that the write
                    ' methods rely on.
                    If Deklarit.Data.Helpers.IsRowChanged(rowptHumidifier) Then
                        ReadRowPthumidifier()
                        ' Added rows insert, deleted rows delete, and any other changed row
                        ' updates.
                        If rowptHumidifier.RowState = DataRowState.Added Then
	                        InsertPthumidifier()

                        ElseIf Me._Gxremove Then
                            Delete()
                        Else
	                        UpdatePthumidifier()
                        End If
                    End If
                Next

                connDefault.Commit()

                ' AcceptChanges runs only after Commit, so on failure the set keeps its pending
                ' changes and can be sent again.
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
        ' Returns 0 however many rows were written.
        Return 0
    End Function

#End Region

#Region " Load Methods "

    Private Sub LoadRowPthumidifier()
        AddRowPthumidifier()
    End Sub

    Private Sub ReadRowPthumidifier()
        ' For rows not Added, the original values are captured for the concurrency check; an Added
        ' row has no original version, so its current values are stored instead.
        Gx_mode = Deklarit.Utils.Mode.FromRowState(rowptHumidifier.RowState)
        If rowptHumidifier.RowState <> datarowState.added Then
            m__HumidifierNameOriginal = rowptHumidifier("HumidifierName", datarowVersion.Original)
            m__HumidifierActiveOriginal = rowptHumidifier("HumidifierActive", datarowVersion.Original)
        Else
            m__HumidifierNameOriginal = rowptHumidifier("HumidifierName")
            m__HumidifierActiveOriginal = rowptHumidifier("HumidifierActive")
        End If
        ' A deleted row's current values cannot be read, so the row is replaced by the one
        ' CloneOriginalDataRow returns, from which Delete reads HumidifierID and which is passed
        ' to the events.
        Me._Gxremove = rowptHumidifier.RowState = datarowState.Deleted
        If Me._Gxremove Then
            rowptHumidifier = DirectCast(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowptHumidifier), ptHumidifierDataset.ptHumidifierRow )
        End If
    End Sub

    Private Sub GetByPrimaryKey()

        ' Uses its own read-only connection with NOLOCK; on a hit it overwrites the shared row's
        ' columns and sets RcdFound41 to 1, otherwise 0.
        Dim connptHumidifierSelect As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        Dim cmptHumidifierSelect As Deklarit.Data.ReadOnlyCommand = connptHumidifierSelect.GetCommand("SELECT [HumidifierID], [HumidifierName], [HumidifierActive] FROM [ptHumidifier] WITH (NOLOCK) WHERE [HumidifierID] = @HumidifierID ", False)
        ' Parameters are added only when the command has none, so a command that already carries
        ' its parameter is reused as is.
        If cmptHumidifierSelect.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
        End If
        cmptHumidifierSelect.SetParameter(0, rowptHumidifier("HumidifierID"))

        Dim ptHumidifierSelect As IDataReader = cmptHumidifierSelect.FetchData()

        If cmptHumidifierSelect.HasMoreRows Then
            RcdFound41 = 1
            rowptHumidifier("HumidifierID") = dsDefault.Db.GetInt64(ptHumidifierSelect, 0)
            rowptHumidifier("HumidifierName") = dsDefault.Db.GetString(ptHumidifierSelect, 1)
            rowptHumidifier("HumidifierActive") = dsDefault.Db.GetBoolean(ptHumidifierSelect, 2)
            ' Gx_mode is saved, set to Select and restored, so it ends as it started.
            sMode41 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode41

        Else
            RcdFound41 = 0

        End If
        ptHumidifierSelect.Close()
        dsDefault.CloseConnection(connptHumidifierSelect)

    End Sub

    Private Sub CheckOptimisticConcurrencyPthumidifier()

        Dim cmptHumidifierSelect As Deklarit.Data.ReadWriteCommand
        Dim ptHumidifierSelect As IDataReader
        ' Inserts have no stored row to compare against, so only updates and deletes are checked.
        If Gx_mode <> StatementType.insert Then
            ' UPDLOCK runs on the write connection inside Update's transaction, so the row lock is
            ' held until commit or rollback, and other sessions that want to write the row wait
            ' until then.
            cmptHumidifierSelect = connDefault.GetCommand("SELECT [HumidifierID], [HumidifierName], [HumidifierActive] FROM [ptHumidifier] WITH (UPDLOCK) WHERE [HumidifierID] = @HumidifierID ", False)
            If cmptHumidifierSelect.IDbCommand.Parameters.Count = 0 Then
                cmptHumidifierSelect.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
            End If
            cmptHumidifierSelect.SetParameter(0, rowptHumidifier("HumidifierID"))
            ptHumidifierSelect = cmptHumidifierSelect.FetchData()

            ' A Locked command raises ptHumidifierDataLockedException with the "lock" resource
            ' message.
            If cmptHumidifierSelect.Locked Then
                ptHumidifierSelect.Close()
                Throw New ptHumidifierDataLockedException( _
                    String.Format(CultureInfo.InvariantCulture _
                                  , resourceManager.GetString("lock") _
                                  , resourceManagerTables.GetString("ptHumidifier") _
                                  ) _
                )
            End If

            ' The row must still exist, and both name and active flag must match the loaded
            ' originals; e.g. if the row was loaded with name "A" and another user has since saved
            ' "B", the name comparison fails, ptHumidifierDataChangedException is thrown and
            ' Update rolls back.
            If (Not cmptHumidifierSelect.HasMoreRows() _
                OrElse Not StringUtil.ObjectStringEquals(Me.m__HumidifierNameOriginal _
                                                         , CType(dsDefault.Db.GetString(ptHumidifierSelect, 1) _
                                                                 , Object) _
                                                         ) _
                OrElse Not m__HumidifierActiveOriginal.Equals(CType(dsDefault.Db.GetBoolean(ptHumidifierSelect, 2) _
                                                                   , Object) _
                                                             ) _
            ) Then
                ptHumidifierSelect.Close()
                Throw New ptHumidifierDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptHumidifier")))
            End If
            ptHumidifierSelect.Close()
        End If
    End Sub

    Private Sub InsertPthumidifier()
        ' The check does nothing when Gx_mode is Insert; AfterConfirmPthumidifier raises Updating
        ' before the parameters are set, so handlers can still change the row values that are
        ' sent.
        CheckOptimisticConcurrencyPthumidifier()
        AfterConfirmPthumidifier()

        ' The batch returns SCOPE_IDENTITY(), the identity this insert generated in this scope;
        ' SQL Server returns it as a decimal, hence GetDecimal and the conversion to Long.
        Dim cmdinsertptHumidifier As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("INSERT INTO [ptHumidifier] ([HumidifierName], [HumidifierActive]) VALUES (@HumidifierName, @HumidifierActive); SELECT SCOPE_IDENTITY()", False)
        If cmdinsertptHumidifier.IDbCommand.Parameters.Count = 0 Then
            cmdinsertptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierName", DbType.AnsiString, 50))
            cmdinsertptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierActive", DbType.Boolean))
        End If
        cmdinsertptHumidifier.ErrorMask = cmdinsertptHumidifier.ErrorMask Or ErrorMask.DuplicateKeyError
        cmdinsertptHumidifier.SetParameter(0, rowptHumidifier("HumidifierName"))
        cmdinsertptHumidifier.SetParameter(1, rowptHumidifier("HumidifierActive"))
        Dim ptHumidifierInsert As IDataReader = cmdinsertptHumidifier.FetchData()
        ' Writing the new key into the row lets the caller and the Updated handlers see the
        ' database-assigned ID.
        rowptHumidifier.HumidifierID = CType(ptHumidifierInsert.GetDecimal(0), Long)
        ptHumidifierInsert.Close()
        OnptHumidifierUpdated( new ptHumidifierEventArgs(rowptHumidifier, StatementType.Insert) )
        EndLevelPthumidifier()
    End Sub

    Private Sub UpdatePthumidifier()
        CheckOptimisticConcurrencyPthumidifier()
        AfterConfirmPthumidifier()
        ' SetParameter indexes 0 to 2 follow the order the parameters are added: name, active
        ' flag, then ID.
        Dim cmdupdateptHumidifier As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("UPDATE [ptHumidifier] SET [HumidifierName]=@HumidifierName, [HumidifierActive]=@HumidifierActive  WHERE [HumidifierID] = @HumidifierID", False)
        If cmdupdateptHumidifier.IDbCommand.Parameters.Count = 0 Then
            cmdupdateptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierName", DbType.AnsiString, 50))
            cmdupdateptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierActive", DbType.Boolean))
            cmdupdateptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
        End If
        cmdupdateptHumidifier.SetParameter(0, rowptHumidifier("HumidifierName"))
        cmdupdateptHumidifier.SetParameter(1, rowptHumidifier("HumidifierActive"))
        cmdupdateptHumidifier.SetParameter(2, rowptHumidifier("HumidifierID"))
        cmdupdateptHumidifier.ExecuteStmt()
        OnptHumidifierUpdated( new ptHumidifierEventArgs(rowptHumidifier, StatementType.Update) )
        EndLevelPthumidifier()

    End Sub

    Private Sub Delete()
        ' Set before the check so the concurrency test runs and Updating reports Delete.
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyPthumidifier()
        AfterConfirmPthumidifier()
        Dim cmdDeleteptHumidifier as Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("DELETE FROM [ptHumidifier]  WHERE [HumidifierID] = @HumidifierID", False)
        If cmdDeleteptHumidifier.IDbCommand.Parameters.Count =0 Then
            cmdDeleteptHumidifier.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
        End If
        cmdDeleteptHumidifier.ErrorMask = cmdDeleteptHumidifier.ErrorMask Or _
                                          ErrorMask.ForeignKeyError
        cmdDeleteptHumidifier.SetParameter(0, rowptHumidifier("HumidifierID"))
        cmdDeleteptHumidifier.ExecuteStmt()

		' When the command reports ForeignKeyError, CheckDeleteErrorsPthumidifier looks for a
		' referencing ptPatientTherapyInfo row to raise a specific exception; if it finds none,
		' the delete goes on to raise Updated.
		If cmdDeleteptHumidifier.ForeignKeyError Then
			CheckDeleteErrorsPthumidifier()
        End If
        OnptHumidifierUpdated( new ptHumidifierEventArgs(rowptHumidifier, StatementType.Delete) )

        ' Deletes the row held in rowptHumidifier, which after ReadRowPthumidifier is the row
        ' CloneOriginalDataRow returned rather than the row in the table being enumerated.
        rowptHumidifier.Delete()
        ' Gx_mode is saved and restored around EndLevelPthumidifier, so it ends as Delete, the
        ' value set at the top.
        sMode41 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelPthumidifier()
        Gx_mode = sMode41

    End Sub

    Private Sub CheckDeleteErrorsPthumidifier()

        Dim connTest As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        ' Uses a separate read-only NOLOCK connection; TOP 1 suffices because one referencing row
        ' decides the outcome. Both paths close the reader and connection, the throwing path
        ' before it throws.
        Dim cmdTestptPatientTherapyInfo As Deklarit.Data.ReadOnlyCommand = connTest.GetCommand("SELECT TOP 1 [PatientTherapyInfoID] FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [HumidifierID] = @HumidifierID ", False)
        If cmdTestptPatientTherapyInfo.IDbCommand.Parameters.Count = 0 Then
            cmdTestptPatientTherapyInfo.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
        End If
        cmdTestptPatientTherapyInfo.SetParameter(0, rowptHumidifier("HumidifierID"))

        Dim ptptHumidifierSelect As  IDataReader = cmdTestptPatientTherapyInfo.FetchData()
        If cmdTestptPatientTherapyInfo.HasMoreRows Then
			ptptHumidifierSelect.close
			dsDefault.CloseConnection(connTest)
            ' The message is the "del" resource formatted with the literal table name
            ' ptPatientTherapyInfo.
            Throw New ptPatientTherapyInfoInvalidDeleteException(String.Format(resourceManager.GetString("del"),"ptPatientTherapyInfo"))
		End If
    	ptptHumidifierSelect.close
    	dsDefault.CloseConnection(connTest)
    End Sub

    Private Sub EndLevelPthumidifier()
        IsModified = 0
    End Sub

    Private Sub ScanByHumidifierID(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptHumidifierSelect4 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[HumidifierID] = @HumidifierID"
        ' A negative maxRows selects every match; startRow 0 uses a plain TOP; a later start pages
        ' with nested TOP and NOT IN subqueries.
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID]"
            Else
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The record count covers the whole table, not only rows matching the key, and
                ' only decides whether any rows remain from startRow.
                Dim RowCount As Integer = GetInternalRecordCount()
                ' e.g. 25 rows, startRow 20, maxRows 10: 25 < 30 but 25 >= 20, so 5; with startRow
                ' 30 it is 0 and the method returns before any query, leaving RcdFound41 at 0 and
                ' adding no rows.
                m_TopRowCount = CInt(IIf(RowCount >= startRow + maxRows, maxRows, IIf(RowCount >= startRow, RowCount - startRow, 0)))
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If
                ' The key filter already supplies WHERE, so sWhereSep is " AND " and joins the NOT
                ' IN test onto it.
                scmdbuf = "SELECT " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK) WHERE TM1.[HumidifierID] IN ( SELECT TOP "  & maxRows.ToString & " TM1.[HumidifierID]  FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[HumidifierID] NOT IN ( SELECT TOP "  & startRow.ToString & " TM1.[HumidifierID]  FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID]) ORDER BY TM1.[HumidifierID]) ORDER BY TM1.[HumidifierID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID] "
        End If
        cmptHumidifierSelect4 = connptHumidifierSelect4.GetCommand(scmdbuf, False)

		If cmptHumidifierSelect4.IDbCommand.Parameters.Count = 0 Then
        	cmptHumidifierSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
		End If
        cmptHumidifierSelect4.SetParameter(0, rowptHumidifier("HumidifierID"))
        ptHumidifierSelect4 = cmptHumidifierSelect4.FetchData()
        RcdFound41 = 0
        ScanLoadPthumidifier
        LoadDataPthumidifier(maxRows)
    End Sub

    Private Sub ScanStartPthumidifier(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptHumidifierSelect4 = dsDefault.GetReadOnlyConnection()
        ' No filter here, so no parameter is set on the command below.
        m_WhereString = ""
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID]"
            Else
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim RowCount As Integer = GetInternalRecordCount()
                m_TopRowCount = CInt(IIf(RowCount >= startRow + maxRows, maxRows, IIf(RowCount >= startRow, RowCount - startRow, 0)))
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If
                ' e.g. startRow 20, maxRows 10: the innermost query takes the first 20 IDs, the
                ' middle one the next 10 IDs not among them, and the outer one returns their
                ' columns, giving rows 21 to 30; every level orders by HumidifierID so consecutive
                ' pages do not overlap.
                scmdbuf = "SELECT " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK) WHERE TM1.[HumidifierID] IN ( SELECT TOP "  & maxRows.ToString & " TM1.[HumidifierID]  FROM [ptHumidifier] TM1 WITH (NOLOCK) WHERE TM1.[HumidifierID] NOT IN ( SELECT TOP "  & startRow.ToString & " TM1.[HumidifierID]  FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID]) ORDER BY TM1.[HumidifierID]) ORDER BY TM1.[HumidifierID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString41 & " FROM [ptHumidifier] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[HumidifierID] "
        End If
        cmptHumidifierSelect4 = connptHumidifierSelect4.GetCommand(scmdbuf, False)

        ' The reader stays open for LoadDataPthumidifier, which closes it through
        ' ScanEndPthumidifier.
        ptHumidifierSelect4 = cmptHumidifierSelect4.FetchData()
        RcdFound41 = 0
        ScanLoadPthumidifier
        LoadDataPthumidifier(maxRows)
    End Sub

    Private Sub ScanNextPthumidifier()
        ' Advances the reader and stores whether a row was read in HasMoreRows, which
        ' ScanLoadPthumidifier tests.
        cmptHumidifierSelect4.HasMoreRows = ptHumidifierSelect4.Read()
        RcdFound41 = 0
        ScanLoadPthumidifier
    End Sub

    ''' <summary>
    ''' Copies the reader's current row into rowptHumidifier; when the reader is exhausted
    ''' RcdFound41 stays 0, which ends the loop in LoadDataPthumidifier.
    ''' </summary>
    Private Sub ScanLoadPthumidifier()
        Gx_mode = StatementType.Select
        If cmptHumidifierSelect4.HasMoreRows Then
            RcdFound41 = 1
            rowptHumidifier("HumidifierID") = dsDefault.Db.GetInt64(ptHumidifierSelect4,0)
            rowptHumidifier("HumidifierName") = dsDefault.Db.GetString(ptHumidifierSelect4,1)
            rowptHumidifier("HumidifierActive") = dsDefault.Db.GetBoolean(ptHumidifierSelect4,2)
        End If
    End Sub

    Private Sub ScanEndPthumidifier()
        ' Closes the scan reader and returns its connection; runs at the end of every scan that
        ' reaches LoadDataPthumidifier.
        ptHumidifierSelect4.Close()
        dsDefault.CloseConnection(connptHumidifierSelect4)
    End Sub

#End Region

#Region " Before Confirm "

    Private Sub AfterConfirmPthumidifier()
        ' Passes the current row and Gx_mode to Updating handlers before each write.
        OnptHumidifierUpdating( New ptHumidifierEventArgs(me.rowptHumidifier, Me.Gx_mode))
    End Sub

#End Region

#Region " Manage Children "

    Private Sub CreateNewRowPthumidifier()
        ' A fresh detached row for the scan to fill; it joins the table only when
        ' AddRowPthumidifier runs.
        rowptHumidifier = ptHumidifierSet.ptHumidifier.NewptHumidifierRow
    End Sub

    Private Sub LoadChildPthumidifier(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowPthumidifier()

        ' BeginLoadData suspends notifications, index maintenance and constraints while rows are
        ' added; EnforceConstraints is restored to its prior value afterwards.
        Dim og As Boolean = ptHumidifierSet.EnforceConstraints
        ptHumidifierSet.ptHumidifier.BeginLoadData()
        ScanStartPthumidifier(startRow,maxRows)
        ptHumidifierSet.ptHumidifier.EndLoadData()
        ptHumidifierSet.EnforceConstraints = og
    End Sub

    Private Sub LoadDataPthumidifier(ByVal maxRows As Integer)

        ' The loop counts added rows and stops after maxRows of them; with maxRows -1 the count
        ' never matches, so it runs until the reader is exhausted.
        Dim nCountAux As Integer = 0
        If RcdFound41 <> 0 Then
            ScanLoadPthumidifier()
            Do While RcdFound41 <> 0 AndAlso nCountAux <> maxRows
                nCountAux += 1

                ' Each pass adds the filled row, creates a fresh one and reads the next, so the
                ' row left after the loop is a blank that is never added.
                LoadRowPthumidifier()
                CreateNewRowPthumidifier()
                ScanNextPthumidifier()
            Loop
        End If

        ' Any added row sets RcdFound41 back to 1, since the final ScanNextPthumidifier has reset
        ' it to 0.
        If nCountAux > 0 Then
            RcdFound41 = 1
        End If
        ScanEndPthumidifier()
        ' Points rowptHumidifier back at the table's last row so later code sees a loaded row
        ' rather than the leftover blank.
        If ptHumidifierSet.ptHumidifier.Count > 0 Then
            rowptHumidifier = ptHumidifierSet.ptHumidifier(ptHumidifierSet.ptHumidifier.Count - 1)
        End If
    End Sub

    Private Sub LoadByHumidifierID(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Unlike LoadChildPthumidifier this creates no row, since FillByHumidifierID has already
        ' created one holding the key.
        Dim og As Boolean = ptHumidifierSet.EnforceConstraints
        ptHumidifierSet.ptHumidifier.BeginLoadData()
        ScanByHumidifierID(startRow, maxRows)
        ptHumidifierSet.ptHumidifier.EndLoadData()
        ptHumidifierSet.EnforceConstraints = og
        If ptHumidifierSet.ptHumidifier.Count > 0 Then
            rowptHumidifier = ptHumidifierSet.ptHumidifier(ptHumidifierSet.ptHumidifier.Count - 1)
        End If
    End Sub

    Private Sub AddRowPthumidifier()
        ' The table now owns this row, so the next scan step must work on a new one.
        ptHumidifierSet.ptHumidifier.AddptHumidifierRow(Me.rowptHumidifier)
    End Sub

#End Region

#Region " On Updates "

    ''' <summary>
    ''' Raised after each successful write inside Update's transaction, so a handler exception still
    ''' rolls the batch back.
    ''' </summary>
    Private Sub OnptHumidifierUpdated(ByVal e As ptHumidifierEventArgs)
        ' Raises the Updated event
        If Not ptHumidifierUpdatedEvent Is Nothing Then
            RaiseEvent ptHumidifierUpdated(Me, e)
        End If
    End Sub


    Private Sub OnptHumidifierUpdating(ByVal e As ptHumidifierEventArgs)
        ' Raises the Updating event
        If Not ptHumidifierUpdatingEvent Is Nothing Then
            RaiseEvent ptHumidifierUpdating( Me, e )
        End If
    End Sub

#End Region

#Region " Cleanup "

    Protected Sub Cleanup()
        ' Disposes the DataStore created by the latest InitializeMembers; each load, count and
        ' update method calls both, in that order.
        dsDefault.Dispose()
    End Sub

#End Region

#Region " EventArgs Class "

    ''' <summary>
    ''' Carries the affected row and statement kind to Updating and Updated handlers; Row can be
    ''' replaced while StatementType is fixed at construction.
    ''' </summary>
    Public Class ptHumidifierEventArgs
        Inherits System.EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As ptHumidifierDataSet.ptHumidifierRow

        Public Sub New(ByVal row As ptHumidifierDataSet.ptHumidifierRow, ByVal statementType As StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return Me.m_statementType
            End Get
        End Property

        Public Property Row() As ptHumidifierDataSet.ptHumidifierRow
            Get
                Return Me.m_dataRow
            End Get
            Set(ByVal Value As ptHumidifierDataSet.ptHumidifierRow)
                Me.m_dataRow = Value
            End Set
        End Property

    End Class

#End Region

#Region " Exceptions "

    ''' <summary>
    ''' Thrown by Fill(dataSet, humidifierID) when no row matches; every constructor passes straight
    ''' to the base, the protected one serving deserialization.
    ''' </summary>
    <Serializable()> _
    Public Class ptHumidifierNotFoundException : Inherits Deklarit.DataNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown by the concurrency check when the command reports the row Locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptHumidifierDataLockedException : Inherits Deklarit.DataLockedException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown when the row is gone or its name or active flag differs from the loaded originals.
    ''' </summary>
    <Serializable()> _
    Public Class ptHumidifierDataChangedException : Inherits Deklarit.DataChangedException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Thrown by Delete when a ptPatientTherapyInfo row still refers to the humidifier.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientTherapyInfoInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

#End Region

#Region " Initialize "

    Private Sub Initialize()
        ' Message templates ("inex", "lock", "waschg", "del", "nulldset") come from the shared
        ' resource manager; table display names come from this assembly's "Tables" resources.
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourcemanagertables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound41 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Originals start as placeholder objects rather than Nothing; ReadRowPthumidifier
        ' overwrites them before any check.
        m__HumidifierNameOriginal  = New Object
        m__HumidifierActiveOriginal  = New Object
        IsModified = 0

        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount=0

        'if no transaction is set explicitly check if
        'a transaction has been registered for the current
        'thread
        If Transaction Is Nothing Then
            ' Once taken from the slot, the value stays in daCurrentTransaction, so later calls on
            ' this adapter keep using it even if the slot changes.
            Transaction = Ctype(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)),IDbTransaction)
        End If
    End Sub

#End Region

End Class
