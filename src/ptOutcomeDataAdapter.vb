Imports System.Data.Common
Imports System.Globalization

Public Class ptOutcomeDataAdapter : Implements System.Data.IDataAdapter, IptOutcomeDataAdapter

    ''' <summary>
    ''' Dataset the current call works on. InitializeMembers replaces it with an empty set, and each
    ''' entry point then points it at the caller's dataset.
    ''' </summary>
    Private ptOutcomeSet As ptOutcomeDataSet
    ''' <summary>
    ''' Handed to GetReadWriteConnection in Update. Initialize fills it from a thread data slot when
    ''' it is Nothing or has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    Private rowptOutcome As ptOutcomeDataSet.ptOutcomeRow
    ''' <summary>
    ''' Created on first use by GetFillParameters. If the caller sets the Value of element 0, the
    ''' parameterless Fill loads only that OutcomeID.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    ''' <summary>
    ''' Column list under the alias TM1, shared by both scan query builders. Its order must match
    ''' reader indexes 0, 1 and 2 read in ScanLoadPtoutcome.
    ''' </summary>
    Private ReadOnly m_SelectString37 As String = "TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive]"


#Region " Hidden Members "


    ''' <summary>
    ''' Raised after an insert, update or delete statement has run for a row, while the transaction
    ''' is still open.
    ''' </summary>
    Public Event ptOutcomeUpdated As ptOutcomeUpdateEventHandler
    ''' <summary>
    ''' Raised by AfterConfirmPtoutcome before the SQL runs. An exception thrown by a handler ends
    ''' up in Update's catch block and rolls back the whole batch.
    ''' </summary>
    Public Event ptOutcomeUpdating As ptOutcomeUpdateEventHandler

    ''' <summary>
    ''' Set to 1 when the last read produced a row and to 0 otherwise. FillByOutcomeID turns it into
    ''' its Boolean result.
    ''' </summary>
    Private RcdFound37 As Int16
    Private IsModified As Int16
    Private recordCount As Int32
    ''' <summary>
    ''' Number of rows a paged request can actually return, worked out from the table total. It is
    ''' only tested for zero.
    ''' </summary>
    Private m_TopRowCount As Int32
    ''' <summary>
    ''' SQL text built by ScanByOutcomeID or ScanStartPtoutcome and then passed to GetCommand.
    ''' </summary>
    Private scmdbuf As String

    ''' <summary>
    ''' Filter clause spliced into every shape of the scan query: a key filter in ScanByOutcomeID
    ''' and empty in ScanStartPtoutcome.
    ''' </summary>
    Private m_WhereString As String
    Private sWhereSep As String

    ''' <summary>
    ''' True when the row being saved is Deleted. It routes Update to Delete rather than
    ''' UpdatePtoutcome.
    ''' </summary>
    Private _Gxremove As Boolean

    ''' <summary>
    ''' Values the row held when loaded, captured by ReadRowPtoutcome.
    ''' CheckOptimisticConcurrencyPtoutcome compares them with the database copy before any write.
    ''' </summary>
    Private m__OutcomeDescriptionOriginal As Object
    Private m__OutcomeIsActiveOriginal As Object

    ''' <summary>
    ''' Data store rebuilt on every InitializeMembers call with the SQL Server handler and the
    ''' configured connection string. Cleanup disposes it.
    ''' </summary>
    Private dsDefault As Deklarit.Data.DataStore

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ''' <summary>
    ''' The Select1 objects serve the COUNT(*) query. The Select4 objects hold the scan reader,
    ''' which stays open from ScanStart or ScanByOutcomeID through ScanNext until ScanEndPtoutcome
    ''' closes it.
    ''' </summary>
    Private connptOutcomeSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmptOutcomeSelect1 As Deklarit.Data.ReadOnlyCommand
    Private ptOutcomeSelect1 As IDataReader
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private connptOutcomeSelect4 As Deklarit.Data.ReadOnlyConnection
    Private cmptOutcomeSelect4 As Deklarit.Data.ReadOnlyCommand
    Private ptOutcomeSelect4 As IDataReader

    ''' <summary>
    ''' Statement type of the current row. It sets which rows the concurrency check covers and is
    ''' passed to the event arguments.
    ''' </summary>
    Private Gx_mode As System.Data.StatementType

    ''' <summary>
    ''' Holds Gx_mode while it is switched for a moment, so it can be put back.
    ''' </summary>
    Private sMode37 As System.Data.StatementType

#End Region


    ''' <summary>
    ''' Resets all per-call state and builds a fresh data store. Each public Fill, FillPage,
    ''' GetRecordCount and Update path runs this first, so the store disposed by the previous call's
    ''' Cleanup is never reused.
    ''' </summary>
    Private Sub InitializeMembers()
        ptOutcomeSet = New ptOutcomeDataSet

        Me.Initialize()
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub


    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    ''' <summary>
    ''' The getter always returns Passthrough and the setter discards the value assigned.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)

        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Ignore and the setter discards the value assigned.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)

        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on every get, so mappings added to it are not kept or
    ''' applied.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New DataTableMappingCollection
        End Get
    End Property

#Region " DataAdapter Fill Methods "


    ''' <summary>
    ''' Reads no database schema and ignores schemaType. It copies the dataset's current tables into
    ''' an array; a dataset with no tables gives an array of length zero, since the bound is Count -
    ''' 1 = -1.
    ''' </summary>
    Public Overridable Function [FillSchema](ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim returnTable(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(returnTable, 0)
        Return returnTable
    End Function


    ''' <summary>
    ''' Loads data from an IDataRecord into the dataset.
    ''' </summary>
    Public Overridable Function [Fill](ByVal dataSet As ptOutcomeDataSet, ByVal dataRecord As IDataRecord) As Integer
        ' Takes OutcomeID from the record, converts it with CLng and loads that single row. It
        ' throws ptOutcomeNotFoundException when the row does not exist.
        Return Me.Fill(dataSet, CLng(dataRecord("OutcomeID")))
    End Function

    ''' <summary>
    ''' Loads data from a DataRow into the dataset.
    ''' </summary>
    Public Overridable Function [Fill](ByVal dataSet As ptOutcomeDataSet, ByVal dataRecord As DataRow) As Integer
        Return Me.Fill(dataSet, CLng(dataRecord("OutcomeID")))
    End Function


    ''' <summary>
    ''' Returns the growth of the first table rather than a count from the database. For example, 3
    ''' rows before and one loaded gives 1; a key already present can give 0.
    ''' </summary>
    Public Overridable Function [Fill](ByVal dataSet As ptOutcomeDataSet, ByVal outcomeID As Int64) As Integer Implements IptOutcomeDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not Me.FillByOutcomeID(dataSet, outcomeID) Then

            ' The message comes from the "inex" resource, formatted with the table's display name
            ' from the Tables resources.
            Throw New ptOutcomeNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptOutcome")))
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Loads one row when the fill parameter has a Value, otherwise every row: startRow 0 and
    ''' maxRows -1 mean no paging.
    ''' </summary>
    Public Overridable Function [Fill](ByVal dataSet As ptOutcomeDataSet) As Integer Implements IptOutcomeDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            ' The value is parsed through ToString, so a non-numeric value throws FormatException.
            ' A missing row throws ptOutcomeNotFoundException.
            [Fill](dataSet, Int64.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                Me.InitializeMembers()

                ptOutcomeSet = dataSet

                Me.LoadChildPtoutcome(0, -1)

                ' Marks the loaded rows Unchanged so that a later Update does not send them as
                ' inserts.
                dataSet.AcceptChanges()
            Finally
                Me.Cleanup()
            End Try
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    Public Overridable Function FillByOutcomeID(ByVal dataSet As ptOutcomeDataSet, ByVal outcomeID As Int64) As Boolean Implements IptOutcomeDataAdapter.FillByOutcomeID

        Me.InitializeMembers()

        ptOutcomeSet = dataSet

        rowptOutcome = ptOutcomeSet.ptOutcome.NewptOutcomeRow
        rowptOutcome.OutcomeID = outcomeID

        Try
            Me.LoadByOutcomeID(0, -1)

            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        ' RcdFound37 is reliable here because LoadDataPtoutcome sets it back to 1 whenever at
        ' least one row was added, even though the last ScanNext sets it to 0.
        If RcdFound37 = 0 Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' A typed dataset is filled directly. Any other DataSet gets a temporary typed set that is
    ''' filled and merged into it, and the return value is the temporary set's row count.
    ''' </summary>
    Public Overridable Function [Fill](ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IptOutcomeDataAdapter.Fill
        ptOutcomeSet = TryCast(dataSet, ptOutcomeDataSet)

        If Not ptOutcomeSet Is Nothing Then
            Return Me.Fill(Me.ptOutcomeSet)
        Else
            ptOutcomeSet = New ptOutcomeDataSet

            Me.Fill(ptOutcomeSet)
            dataSet.Merge(ptOutcomeSet)

            Return ptOutcomeSet.Tables(0).Rows.Count
        End If
    End Function
#End Region


    ''' <summary>
    ''' startRow is a zero-based offset and maxRows the page size, both in OutcomeID order. The
    ''' return value is the number of rows the table gained.
    ''' </summary>
    Public Overridable Function [FillPage](ByVal dataSet As ptOutcomeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptOutcomeDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()

        ptOutcomeSet = dataSet

        Try
            Me.LoadChildPtoutcome(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Counts every row in the table, independent of any dataset. The data store is built and
    ''' disposed around the call.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Int32 Implements IptOutcomeDataAdapter.GetRecordCount
        Try
            Me.InitializeMembers()
            Return Me.GetInternalRecordCount()
        Finally
            Me.Cleanup()
        End Try
    End Function


    ''' <summary>
    ''' Relies on dsDefault already being initialised. It closes its reader and connection before
    ''' returning and treats a NULL first column as 0.
    ''' </summary>
    Private Function GetInternalRecordCount() As Int32

        connptOutcomeSelect1 = dsDefault.GetReadOnlyConnection
        cmptOutcomeSelect1 = connptOutcomeSelect1.GetCommand( _
"SELECT COUNT(*) FROM [ptOutcome] WITH (NOLOCK) " _
                , False)

        ptOutcomeSelect1 = cmptOutcomeSelect1.FetchData()
        If ptOutcomeSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptOutcomeSelect1.GetInt32(0)
        End If
        ptOutcomeSelect1.Close()
        dsDefault.CloseConnection(connptOutcomeSelect1)
        Return recordCount

    End Function

    ''' <summary>
    ''' Builds one Int64 parameter named OutcomeID through the registered SqlClient provider
    ''' factory. The same array is returned on later calls, so a Value the caller sets there is seen
    ''' by Fill.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim provider = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim parameter1 As DbParameter = provider.CreateParameter
            parameter1.ParameterName = "OutcomeID"
            parameter1.DbType = System.Data.DbType.Int64

            fillDataParameters = New DbParameter() {parameter1}
        End If
        Return fillDataParameters
    End Function


    ''' <summary>
    ''' Writes each changed row on one read-write connection tied to daCurrentTransaction. It
    ''' commits once all rows succeed; otherwise it rolls back and rethrows the exception. It
    ''' returns 0, not the number of rows written.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IptOutcomeDataAdapter.Update

        Me.InitializeMembers()

        ptOutcomeSet = TryCast(dataSet, ptOutcomeDataSet)

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If Not ptOutcomeSet Is Nothing Then
            Try
                connDefault.BeginTransaction()
                ' Deleted rows are still in the collection until AcceptChanges runs, so deletions
                ' are visited here as well.
                For Each rowptOutcome As ptOutcomeDataSet.ptOutcomeRow In ptOutcomeSet.ptOutcome
                    Me.rowptOutcome = rowptOutcome

                    If Deklarit.Data.Helpers.IsRowChanged(Me.rowptOutcome) Then
                        Me.ReadRowPtoutcome()
                        ' Added is tested first, then the deletion flag set by ReadRowPtoutcome.
                        ' Every other changed row is treated as a modification.
                        If Me.rowptOutcome.RowState = DataRowState.Added Then
                            Me.InsertPtoutcome()

                        ElseIf Me._Gxremove Then

                            Me.Delete()

                        Else
                            Me.UpdatePtoutcome()

                        End If

                    End If
                Next
                connDefault.Commit()
                ' Runs only after a successful commit, so row states in the dataset change only
                ' when the database did. This also removes the deleted rows.
                dataSet.AcceptChanges()
            Catch ex As System.Exception
                connDefault.Rollback()
                Throw ex
            Finally
                Me.Cleanup()
            End Try
        Else
            Me.Cleanup()
            ' A null or untyped dataset gets this exception after Cleanup, without opening a
            ' transaction.
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return 0
    End Function

    Private Sub LoadRowPtoutcome()

        Me.AddRowPtoutcome()

    End Sub


    ''' <summary>
    ''' Sets Gx_mode from the row state and captures the values used by the concurrency check. Added
    ''' rows have no Original version, so their current values are used instead.
    ''' </summary>
    Private Sub ReadRowPtoutcome()

        Gx_mode = Deklarit.Utils.Mode.FromRowState(rowptOutcome.RowState)

        If rowptOutcome.RowState <> DataRowState.Added Then
            m__OutcomeDescriptionOriginal = rowptOutcome("OutcomeDescription", DataRowVersion.Original)
            m__OutcomeIsActiveOriginal = rowptOutcome("OutcomeIsActive", DataRowVersion.Original)
        Else
            m__OutcomeDescriptionOriginal = rowptOutcome("OutcomeDescription")
            m__OutcomeIsActiveOriginal = rowptOutcome("OutcomeIsActive")
        End If

        _Gxremove = rowptOutcome.RowState = DataRowState.Deleted
        If Me._Gxremove Then

            ' A Deleted row's current values cannot be read. The working row is replaced by a
            ' clone of its original values, and the statements that follow act on that clone.
            rowptOutcome = DirectCast(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(Me.rowptOutcome), ptOutcomeDataSet.ptOutcomeRow)

        End If
    End Sub


    ''' <summary>
    ''' Reads one row by OutcomeID into rowptOutcome and sets RcdFound37 to 1 if the row exists and
    ''' 0 if not.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim connptOutcomeSelect2 As Deklarit.Data.ReadOnlyConnection
        Dim cmptOutcomeSelect2 As Deklarit.Data.ReadOnlyCommand
        Dim ptOutcomeSelect2 As IDataReader

        connptOutcomeSelect2 = dsDefault.GetReadOnlyConnection
        cmptOutcomeSelect2 = connptOutcomeSelect2.GetCommand( _
"SELECT [OutcomeID], [OutcomeDescription], [OutcomeIsActive] FROM [ptOutcome] WITH (NOLOCK) WHERE [OutcomeID] = @OutcomeID " _
        , False)
        ' Parameters are added only when the command has none, so a command handed back with its
        ' parameters already in place does not get duplicates.
        If cmptOutcomeSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptOutcomeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

        End If
        cmptOutcomeSelect2.SetParameter(0, rowptOutcome("OutcomeID"))

        ptOutcomeSelect2 = cmptOutcomeSelect2.FetchData()

        If cmptOutcomeSelect2.HasMoreRows Then
            RcdFound37 = 1
            rowptOutcome("OutcomeID") = dsDefault.Db.GetInt64(ptOutcomeSelect2, 0)
            rowptOutcome("OutcomeDescription") = dsDefault.Db.GetString(ptOutcomeSelect2, 1)
            rowptOutcome("OutcomeIsActive") = dsDefault.Db.GetBoolean(ptOutcomeSelect2, 2)


            sMode37 = Me.Gx_mode
            Me.Gx_mode = StatementType.Select


            Me.Gx_mode = sMode37

        Else
            RcdFound37 = 0
        End If

        ptOutcomeSelect2.Close()
        dsDefault.CloseConnection(connptOutcomeSelect2)
    End Sub


    ''' <summary>
    ''' For update and delete, re-reads the row with UPDLOCK inside the transaction, which keeps it
    ''' locked until commit or rollback. A missing row or any difference from the captured originals
    ''' throws ptOutcomeDataChangedException. For example, the row was loaded as "A", someone else
    ''' saved "B", and the check fails.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyPtoutcome()
        Dim cmptOutcomeSelect3 As Deklarit.Data.ReadWriteCommand
        Dim ptOutcomeSelect3 As IDataReader

        If Me.Gx_mode <> StatementType.Insert Then

            cmptOutcomeSelect3 = connDefault.GetCommand("SELECT [OutcomeID], [OutcomeDescription], [OutcomeIsActive] FROM [ptOutcome] WITH (UPDLOCK) WHERE [OutcomeID] = @OutcomeID " _
            , False)
            If cmptOutcomeSelect3.IDbCommand.Parameters.Count = 0 Then
                cmptOutcomeSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

            End If
            cmptOutcomeSelect3.SetParameter(0, rowptOutcome("OutcomeID"))

            ptOutcomeSelect3 = cmptOutcomeSelect3.FetchData()

            ' When the store reports the row as locked by another session, the reader is closed
            ' before ptOutcomeDataLockedException is thrown.
            If cmptOutcomeSelect3.Locked Then
                ptOutcomeSelect3.Close()
                Throw New ptOutcomeDataLockedException( _
                    String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptOutcome")))
            Else
                If Not ((cmptOutcomeSelect3.HasMoreRows) AndAlso (Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__OutcomeDescriptionOriginal, dsDefault.Db.GetString(ptOutcomeSelect3, 1)) AndAlso (Me.m__OutcomeIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(ptOutcomeSelect3, 2))))) Then
                    ptOutcomeSelect3.Close()
                    Throw New ptOutcomeDataChangedException( _
                        String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptOutcome")))
                End If
                ptOutcomeSelect3.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Gx_mode is Insert here, so the concurrency check does nothing. The row's OutcomeID is not
    ''' sent; the database assigns it and the batch reads it back.
    ''' </summary>
    Private Sub InsertPtoutcome()

        CheckOptimisticConcurrencyPtoutcome()
        AfterConfirmPtoutcome()

        Dim cmptOutcomeInsert1 As Deklarit.Data.ReadWriteCommand
        cmptOutcomeInsert1 = connDefault.GetCommand( _
 "INSERT INTO [ptOutcome] ([OutcomeDescription], [OutcomeIsActive]) VALUES (@OutcomeDescription, @OutcomeIsActive); SELECT SCOPE_IDENTITY()" _
 , False)
        If cmptOutcomeInsert1.IDbCommand.Parameters.Count = 0 Then
            ' The description is bound as a non-Unicode string of length 250.
            cmptOutcomeInsert1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeDescription", DbType.AnsiString, 250))
            cmptOutcomeInsert1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeIsActive", DbType.Boolean))

        End If

        cmptOutcomeInsert1.ErrorMask = cmptOutcomeInsert1.ErrorMask Or Deklarit.Data.ErrorMask.DuplicatedKey

        cmptOutcomeInsert1.SetParameter(0, rowptOutcome("OutcomeDescription"))

        cmptOutcomeInsert1.SetParameter(1, rowptOutcome("OutcomeIsActive"))

        Dim ptOutcomeKeyIdentity1 As IDataReader = cmptOutcomeInsert1.FetchData()

        ' SCOPE_IDENTITY returns a decimal, so the value is read as Decimal and converted. Writing
        ' it into the row replaces the client-side key with the one the database generated.
        rowptOutcome.OutcomeID = Convert.ToInt64(ptOutcomeKeyIdentity1.GetDecimal(0))

        ptOutcomeKeyIdentity1.Close()


        OnptOutcomeUpdated(New ptOutcomeEventArgs(rowptOutcome, StatementType.Insert))

        EndLevelPtoutcome()

    End Sub


    ''' <summary>
    ''' Runs the concurrency check, raises Updating, then overwrites both data columns. The three
    ''' parameters are added in the same order as the SetParameter indexes 0, 1 and 2.
    ''' </summary>
    Private Sub UpdatePtoutcome()

        CheckOptimisticConcurrencyPtoutcome()

        AfterConfirmPtoutcome()

        Dim cmptOutcomeUpdate1 As Deklarit.Data.ReadWriteCommand
        cmptOutcomeUpdate1 = connDefault.GetCommand( _
            "UPDATE [ptOutcome] SET " _
            & "[OutcomeDescription]=@OutcomeDescription, [OutcomeIsActive]=@OutcomeIsActive  " _
            & "WHERE [OutcomeID] = @OutcomeID" _
            , False)

        If cmptOutcomeUpdate1.IDbCommand.Parameters.Count = 0 Then
            cmptOutcomeUpdate1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeDescription", DbType.AnsiString, 250))
            cmptOutcomeUpdate1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeIsActive", DbType.Boolean))
            cmptOutcomeUpdate1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

        End If

        cmptOutcomeUpdate1.SetParameter(0, rowptOutcome("OutcomeDescription"))

        cmptOutcomeUpdate1.SetParameter(1, rowptOutcome("OutcomeIsActive"))

        cmptOutcomeUpdate1.SetParameter(2, rowptOutcome("OutcomeID"))

        cmptOutcomeUpdate1.ExecuteStmt()

        OnptOutcomeUpdated(New ptOutcomeEventArgs(rowptOutcome, StatementType.Update))

        EndLevelPtoutcome()

    End Sub


    ''' <summary>
    ''' Gx_mode is forced to Delete so that the concurrency check and the Updating event both see
    ''' the delete.
    ''' </summary>
    Private Sub Delete()
        Me.Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyPtoutcome()
        AfterConfirmPtoutcome()

        Dim cmptOutcomeDelete1 As Deklarit.Data.ReadWriteCommand
        cmptOutcomeDelete1 = connDefault.GetCommand( _
            "DELETE FROM [ptOutcome] " _
            & " WHERE [OutcomeID] = @OutcomeID" _
            , False)

        If cmptOutcomeDelete1.IDbCommand.Parameters.Count = 0 Then
            cmptOutcomeDelete1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

        End If

        cmptOutcomeDelete1.ErrorMask = cmptOutcomeDelete1.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyViolation

        cmptOutcomeDelete1.SetParameter(0, rowptOutcome("OutcomeID"))

        cmptOutcomeDelete1.ExecuteStmt()

        ' On a foreign-key failure, CheckDeleteErrorsPtoutcome throws if a referencing
        ' ptPatientStage row exists. If none is found, the method goes on.
        If cmptOutcomeDelete1.ForeignKeyError Then
            CheckDeleteErrorsPtoutcome()
        End If

        OnptOutcomeUpdated(New ptOutcomeEventArgs(rowptOutcome, StatementType.Delete))

        ' Acts on the row ReadRowPtoutcome cloned from the original values.
        Me.rowptOutcome.Delete()

        Me.sMode37 = Me.Gx_mode
        Me.Gx_mode = StatementType.Delete
        EndLevelPtoutcome()
        Me.Gx_mode = sMode37


    End Sub


    ''' <summary>
    ''' Looks for any ptPatientStage row that references this OutcomeID. The reader and connection
    ''' are closed before the exception is thrown, so the read-only connection is not left open.
    ''' </summary>
    Private Sub CheckDeleteErrorsPtoutcome()
        Dim connptOutcomeSelect2 As Deklarit.Data.ReadOnlyConnection
        Dim cmptOutcomeSelect2 As Deklarit.Data.ReadOnlyCommand
        Dim ptOutcomeSelect2 As IDataReader

        connptOutcomeSelect2 = dsDefault.GetReadOnlyConnection
        cmptOutcomeSelect2 = connptOutcomeSelect2.GetCommand( _
            "SELECT TOP 1 [PatientStageID] FROM [ptPatientStage] WITH (NOLOCK) WHERE [OutcomeID] = @OutcomeID " _
            , False)
        If cmptOutcomeSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptOutcomeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

        End If
        cmptOutcomeSelect2.SetParameter(0, rowptOutcome("OutcomeID"))

        ptOutcomeSelect2 = cmptOutcomeSelect2.FetchData()

        If cmptOutcomeSelect2.HasMoreRows Then
            ptOutcomeSelect2.Close()
            dsDefault.CloseConnection(connptOutcomeSelect2)
            Throw New ptPatientStageInvalidDeleteException( _
                String.Format(resourceManager.GetString("del"), "ptPatientStage"))

        End If

        ptOutcomeSelect2.Close()
        dsDefault.CloseConnection(connptOutcomeSelect2)
    End Sub


    Private Sub EndLevelPtoutcome()
        Me.IsModified = 0
    End Sub


    ''' <summary>
    ''' Builds one of three query shapes, all filtered by rowptOutcome's OutcomeID and ordered by
    ''' it: maxRows &lt; 0 gives every match, startRow 0 gives TOP maxRows, and any other pair skips
    ''' startRow keys with NOT IN.
    ''' </summary>
    Private Sub ScanByOutcomeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim rowAux As Integer
        connptOutcomeSelect4 = dsDefault.GetReadOnlyConnection

        m_WhereString = " WHERE TM1.[OutcomeID] = @OutcomeID"
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID]"
            Else
                ' With a filter present, the paging subquery joins its NOT IN condition with AND;
                ' with an empty filter it starts a WHERE clause.
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                rowAux = GetInternalRecordCount()
                ' Example: startRow 20, maxRows 10 and a total of 25 gives 25 >= 30 false and 25
                ' >= 20 true, so 5. A total of 15 gives 0, and the method returns without loading
                ' any rows.
                m_TopRowCount = CType(IIf(rowAux >= startRow + maxRows, maxRows, IIf(rowAux >= startRow, rowAux - startRow, 0)), Integer)
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If
                scmdbuf = "SELECT " & Me.m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK) WHERE TM1.[OutcomeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[OutcomeID]  FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[OutcomeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[OutcomeID]  FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID]) ORDER BY TM1.[OutcomeID]) ORDER BY TM1.[OutcomeID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID] "
        End If

        cmptOutcomeSelect4 = connptOutcomeSelect4.GetCommand(scmdbuf, False)
        If cmptOutcomeSelect4.IDbCommand.Parameters.Count = 0 Then
            cmptOutcomeSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))

        End If
        ' Binds the key written into the seeded row by FillByOutcomeID.
        cmptOutcomeSelect4.SetParameter(0, rowptOutcome("OutcomeID"))

        ptOutcomeSelect4 = cmptOutcomeSelect4.FetchData()

        ' Cleared before the first ScanLoadPtoutcome, so it becomes 1 only if the reader returned
        ' a row.
        RcdFound37 = 0

        ScanLoadPtoutcome()

        LoadDataPtoutcome(maxRows)

    End Sub


    ''' <summary>
    ''' Same three query shapes as ScanByOutcomeID but without a filter. The fixed ORDER BY on
    ''' OutcomeID keeps pages from overlapping between calls.
    ''' </summary>
    Private Sub ScanStartPtoutcome(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim rowAux As Integer
        connptOutcomeSelect4 = dsDefault.GetReadOnlyConnection

        m_WhereString = ""
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID]"
            Else
                If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                rowAux = GetInternalRecordCount()
                m_TopRowCount = CType(IIf(rowAux >= startRow + maxRows, maxRows, IIf(rowAux >= startRow, rowAux - startRow, 0)), Integer)
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If
                ' Example: startRow 10, maxRows 5 takes the first 5 keys not among the lowest 10,
                ' which are keys ranked 11 to 15.
                scmdbuf = "SELECT " & Me.m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK) WHERE TM1.[OutcomeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[OutcomeID]  FROM [ptOutcome] TM1 WITH (NOLOCK) WHERE TM1.[OutcomeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[OutcomeID]  FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID]) ORDER BY TM1.[OutcomeID]) ORDER BY TM1.[OutcomeID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString37 & " FROM [ptOutcome] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[OutcomeID] "
        End If

        cmptOutcomeSelect4 = connptOutcomeSelect4.GetCommand(scmdbuf, False)

        ptOutcomeSelect4 = cmptOutcomeSelect4.FetchData()

        RcdFound37 = 0

        ScanLoadPtoutcome()

        LoadDataPtoutcome(maxRows)

    End Sub


    ''' <summary>
    ''' The result of Read is stored in HasMoreRows because ScanLoadPtoutcome decides by that flag,
    ''' not by the reader.
    ''' </summary>
    Private Sub ScanNextPtoutcome()

        Me.cmptOutcomeSelect4.HasMoreRows = Me.ptOutcomeSelect4.Read()

        RcdFound37 = 0

        ScanLoadPtoutcome()

    End Sub


    ''' <summary>
    ''' Copies the reader's current row into rowptOutcome by index, in the order of
    ''' m_SelectString37. It leaves the row untouched when no row is available.
    ''' </summary>
    Private Sub ScanLoadPtoutcome()

        Gx_mode = StatementType.Select

        If cmptOutcomeSelect4.HasMoreRows Then
            RcdFound37 = 1
            rowptOutcome("OutcomeID") = dsDefault.Db.GetInt64(ptOutcomeSelect4, 0)
            rowptOutcome("OutcomeDescription") = dsDefault.Db.GetString(ptOutcomeSelect4, 1)
            rowptOutcome("OutcomeIsActive") = dsDefault.Db.GetBoolean(ptOutcomeSelect4, 2)

        End If

    End Sub


    ''' <summary>
    ''' Closes the scan reader and returns its connection to the data store. It must run after the
    ''' last ScanNextPtoutcome.
    ''' </summary>
    Private Sub ScanEndPtoutcome()
        ptOutcomeSelect4.Close()
        dsDefault.CloseConnection(connptOutcomeSelect4)
    End Sub


    ''' <summary>
    ''' Raises Updating with the row and Gx_mode before any write statement is sent.
    ''' </summary>
    Private Sub AfterConfirmPtoutcome()
        OnptOutcomeUpdating(New ptOutcomeEventArgs(rowptOutcome, Me.Gx_mode))

    End Sub


    ''' <summary>
    ''' Creates a detached row from the typed table; it joins the table only through
    ''' AddRowPtoutcome.
    ''' </summary>
    Private Sub CreateNewRowPtoutcome()
        rowptOutcome = ptOutcomeSet.ptOutcome.NewptOutcomeRow
    End Sub


    ''' <summary>
    ''' Seeds the first detached row, then scans with BeginLoadData and EndLoadData around the bulk
    ''' add, and puts back the EnforceConstraints value saved before the scan.
    ''' </summary>
    Private Sub LoadChildPtoutcome(ByVal startRow As Integer, ByVal maxRows As Integer)

        CreateNewRowPtoutcome()

        Dim enforceConstraints As Boolean = ptOutcomeSet.EnforceConstraints

        ptOutcomeSet.ptOutcome.BeginLoadData()

        Me.ScanStartPtoutcome(startRow, maxRows)

        ptOutcomeSet.ptOutcome.EndLoadData()

        ptOutcomeSet.EnforceConstraints = enforceConstraints

    End Sub


    ''' <summary>
    ''' Adds rows until the reader runs out or loopdone reaches maxRows. With maxRows -1 the count
    ''' never matches, so every row is taken. Example: maxRows 2 and three rows in the result add
    ''' rows 1 and 2 and stop.
    ''' </summary>
    Private Sub LoadDataPtoutcome(ByVal maxRows As Integer)

        Dim loopdone As Integer = 0

        If Not (RcdFound37 = 0) Then
            Me.ScanLoadPtoutcome()
            Do While (RcdFound37 <> 0) AndAlso (loopdone <> maxRows)
                loopdone += 1

                Me.LoadRowPtoutcome()

                ' A new detached row is prepared before each read. After the loop, the last one is
                ' left unadded.
                CreateNewRowPtoutcome()

                Me.ScanNextPtoutcome()
            Loop
        End If

        ' The final ScanNextPtoutcome sets the flag to 0, so it is put back to 1 to report that
        ' rows were loaded.
        If loopdone > 0 Then

            RcdFound37 = 1
        End If

        Me.ScanEndPtoutcome()

        ' Points the cursor away from the unadded blank row to the last row in the table. That row
        ' may have been in the table before this fill.
        If (ptOutcomeSet.ptOutcome.Count > 0) Then
            rowptOutcome = ptOutcomeSet.ptOutcome(ptOutcomeSet.ptOutcome.Count - 1)
        End If

    End Sub


    ''' <summary>
    ''' Same load wrapper as LoadChildPtoutcome, but without creating a row, because FillByOutcomeID
    ''' has already seeded rowptOutcome with the key.
    ''' </summary>
    Private Sub LoadByOutcomeID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim enforceConstraints As Boolean = ptOutcomeSet.EnforceConstraints

        ptOutcomeSet.ptOutcome.BeginLoadData()

        Me.ScanByOutcomeID(startRow, maxRows)

        ptOutcomeSet.ptOutcome.EndLoadData()

        ptOutcomeSet.EnforceConstraints = enforceConstraints

        If (ptOutcomeSet.ptOutcome.Count > 0) Then
            rowptOutcome = ptOutcomeSet.ptOutcome(ptOutcomeSet.ptOutcome.Count - 1)
        End If

    End Sub


    Private Sub AddRowPtoutcome()

        ptOutcomeSet.ptOutcome.AddptOutcomeRow(rowptOutcome)
    End Sub


#Region " Event Parameters "

    Public Delegate Sub ptOutcomeUpdateEventHandler(ByVal sender As Object, ByVal e As ptOutcomeEventArgs)


    Private Sub OnptOutcomeUpdated(ByVal e As ptOutcomeEventArgs)
        RaiseEvent ptOutcomeUpdated(Me, e)
    End Sub

    Private Sub OnptOutcomeUpdating(ByVal e As ptOutcomeEventArgs)
        RaiseEvent ptOutcomeUpdating(Me, e)
    End Sub

    ''' <summary>
    ''' Carries the affected row and its statement type to Updating and Updated handlers. A handler
    ''' can replace Row.
    ''' </summary>
    Public Class ptOutcomeEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal row As ptOutcomeDataSet.ptOutcomeRow, ByVal statementType As System.Data.StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub
        Private m_statementType As System.Data.StatementType

        Private m_dataRow As ptOutcomeDataSet.ptOutcomeRow

        Public ReadOnly Property StatementType() As System.Data.StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As ptOutcomeDataSet.ptOutcomeRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As ptOutcomeDataSet.ptOutcomeRow)
                m_dataRow = Value
            End Set
        End Property
    End Class

#End Region

#Region " Custom Exceptions "

    ''' <summary>
    ''' Thrown by Fill(dataSet, outcomeID) when no row has the requested key. The protected
    ''' constructor supports deserialization.
    ''' </summary>
    <Serializable()> _
    Public Class ptOutcomeNotFoundException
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
    ''' Thrown by the concurrency check when the store reports the row as locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptOutcomeDataLockedException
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
    ''' Thrown when the row is gone or differs from the values it had when loaded.
    ''' </summary>
    <Serializable()> _
    Public Class ptOutcomeDataChangedException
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
    ''' Thrown by CheckDeleteErrorsPtoutcome when a ptPatientStage row still references the outcome
    ''' being deleted.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientStageInvalidDeleteException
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub
    End Class


#End Region

#Region " DataAdapter Hidden Helper Methods "


    ''' <summary>
    ''' Disposes the data store built by InitializeMembers. Every public entry point ends here, so
    ''' the next call must initialise again.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub


    ''' <summary>
    ''' Resets the per-call fields and loads the resource managers used for exception messages.
    ''' </summary>
    Private Sub Initialize()

        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

        RcdFound37 = 0
        scmdbuf = ""
        recordCount = 0


        _Gxremove = False

        ' Fresh Object instances act as placeholders until ReadRowPtoutcome captures a row's real
        ' values.
        m__OutcomeDescriptionOriginal = New Object
        m__OutcomeIsActiveOriginal = New Object

        IsModified = 0

        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' A transaction whose connection is Nothing, such as one that has already been committed,
        ' is replaced by the transaction stored in the thread's named data slot, if one is there.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#End Region

End Class
