' Loads rows of the xAttachmentType SQL Server table into a typed xAttachmentTypeDataSet and
' writes changed rows back. Fill, FillPage and FillByAttachmentTypeID each build a fresh
' DataStore, build a SELECT, stream the reader into new rows through one shared cursor row, then
' dispose the store in Cleanup. Update walks the changed rows inside one read-write transaction.
' For each row it checks the database against the values the row was loaded with, then runs
' INSERT, UPDATE or DELETE and raises an Updating event before the write and an Updated event
' after it. The per-call state (cursor row, statement mode, found flag, reader and command) lives
' in instance fields that each public entry point resets, so calls on one instance must not
' overlap.
Imports System.Resources
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Data.SqlDbType
Imports System.Data.Common
Imports System.Configuration
Imports System.Globalization
Imports System.Threading

Imports Deklarit.Data.Helpers

Public Class xAttachmentTypeDataAdapter
    Implements IDataAdapter, IxAttachmentTypeDataAdapter

    ''' <summary>
    ''' The dataset being filled or saved; each public entry point replaces it with the caller's
    ''' dataset after InitializeMembers creates a placeholder.
    ''' </summary>
    Private xAttachmentTypeSet As xAttachmentTypeDataSet
    ''' <summary>
    ''' Transaction handed to GetReadWriteConnection in Update; Initialize replaces it from the
    ''' thread data slot when it is unset or its connection is gone.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' Cursor row that every load and write helper reads and writes instead of taking a parameter;
    ''' loaders point it at a fresh detached row, and Update points it at each changed row in turn.
    ''' </summary>
    Private rowxAttachmentType As xAttachmentTypeDataSet.xAttachmentTypeRow
    ''' <summary>
    ''' Created on first call to GetFillParameters; once its first parameter has a value,
    ''' Fill(dataSet) loads only that ID instead of the whole table.
    ''' </summary>
    Private fillDataParameters() As DbParameter

    ''' <summary>
    ''' Column list shared by every scan query; it relies on the table being aliased TM1 in each
    ''' FROM clause.
    ''' </summary>
    Private ReadOnly m_SelectString22 As String = "TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeIsActive]"

    Public Event xAttachmentTypeUpdated As xAttachmentTypeUpdateEventHandler
    Public Event xAttachmentTypeUpdating As xAttachmentTypeUpdateEventHandler

    ''' <summary>
    ''' 1 when the last read put a database row into the cursor row, 0 otherwise; it drives the load
    ''' loop and becomes FillByAttachmentTypeID's result.
    ''' </summary>
    Private RcdFound22 As Short

    Private IsModified As Short

    Private recordCount As Integer

    ''' <summary>
    ''' Rows left on the requested page; it is only used to return early when the page starts past
    ''' the end of the table.
    ''' </summary>
    Private m_TopRowCount As Integer
    Private scmdbuf As String

    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' True while Update is handling a row whose RowState is Deleted.
    ''' </summary>
    Private _Gxremove As Boolean


    ''' <summary>
    ''' Source of every connection; a new one is created per public call and disposed in Cleanup.
    ''' </summary>
    Private dsDefault As DataStore

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connxAttachmentTypeSelect1 As ReadOnlyConnection
    Private cmxAttachmentTypeSelect1 As ReadOnlyCommand
    Private xAttachmentTypeSelect1 As IDataReader
    Private connDefault As ReadWriteConnection
    Private connxAttachmentTypeSelect4 As ReadOnlyConnection
    Private cmxAttachmentTypeSelect4 As ReadOnlyCommand
    Private xAttachmentTypeSelect4 As IDataReader

    ''' <summary>
    ''' Statement kind of the current row, taken from its RowState; Insert skips the concurrency
    ''' check, and the value is passed to the Updating event.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode22 As StatementType

    ''' <summary>
    ''' Values the row had when it was loaded; the concurrency check compares them with the database
    ''' before an update or delete.
    ''' </summary>
    Private m__AttachmentTypeDescriptionOriginal As Object
    Private m__AttachmentTypeIsActiveOriginal As Object


    ''' <summary>
    ''' Runs first in every public entry point: Initialize resets the per-call fields and resolves
    ''' the transaction, then a SqlClient DataStore is built from the configured connection string
    ''' and the shared transaction slot name.
    ''' </summary>
    Private Sub InitializeMembers()
        xAttachmentTypeSet = New xAttachmentTypeDataSet
        Initialize()
        dsDefault = New DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    ''' <summary>
    ''' Update uses this transaction; when a value whose Connection is still set is assigned,
    ''' Initialize keeps it instead of reading the thread slot.
    ''' </summary>
    Public Property Transaction() As IDBTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDBTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#Region "DataAdapter Fill/Update Members"
    ''' <summary>
    ''' The setter ignores its value; the getter always reports Passthrough.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores its value; the getter always reports Ignore.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Each read returns a new, empty collection, so entries added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim dt As New DataTableMappingCollection
            Return dt
        End Get
    End Property

    ''' <summary>
    ''' Runs no query and ignores schemaType; it returns the dataset's current tables as an array,
    ''' which is empty when the dataset has none (Tables.Count 0 gives bounds -1).
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.copyTo(tables, 0)
        Return tables
    End Function

    ''' <summary>
    ''' Takes the key from the record's AttachmentTypeID column and delegates to the ID overload, so
    ''' a missing row throws in the same way.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet, ByVal dataRecord As IDataRecord) As Integer
        Return Fill(dataSet, CLng(dataRecord.Item("AttachmentTypeID")))
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet, ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CLng(dataRecord.Item("AttachmentTypeID")))
    End Function

    ''' <summary>
    ''' Returns how many rows this call added, for example 3 rows before and 4 after gives 1. When
    ''' no row matches, it throws xAttachmentTypeNotFoundException with the "inex" message formatted
    ''' with the table's display name.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet, ByVal attachmentTypeID As Long) As Integer Implements IxAttachmentTypeDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByAttachmentTypeID(dataSet, attachmentTypeID) Then
            Throw New xAttachmentTypeNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xAttachmentType")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' With a valued fill parameter, its text is parsed as Int64 and the ID overload loads that
    ''' single row and handles its own cleanup. Otherwise the whole table is loaded.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentTypeDataSet) As Integer Implements IxAttachmentTypeDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                InitializeMembers()
                xAttachmentTypeSet = dataSet
                ' Start row 0 with maxRows -1 selects the unpaged query in
                ' ScanStartXattachmenttype, so every row is read in ID order.
                LoadChildXattachmenttype(0, -1)
                ' Marks the loaded rows Unchanged so that a later Update does not treat them as
                ' inserts.
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' The detached row holding the key is the cursor row, and ScanByAttachmentTypeID binds its
    ''' query parameter from it. The result is RcdFound22, which keeps its value after Cleanup
    ''' because Cleanup only disposes the DataStore.
    ''' </summary>
    Public Overridable Overloads Function FillByAttachmentTypeID(ByVal dataSet As xAttachmentTypeDataSet, ByVal attachmentTypeID As Long) As Boolean Implements IxAttachmentTypeDataAdapter.FillByAttachmentTypeID
        InitializeMembers()
        xAttachmentTypeSet = dataSet
        rowxAttachmentType = xAttachmentTypeSet.xAttachmentType.NewxAttachmentTypeRow
        rowxAttachmentType.AttachmentTypeID = attachmentTypeID
        Try
            ' maxRows -1 takes the unpaged, key-filtered branch, so at most the single matching
            ' row is read.
            LoadByAttachmentTypeID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        If RcdFound22 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A typed dataset is filled directly. Any other DataSet is filled through a temporary typed
    ''' set that is merged in, and the return value is then the temporary set's row count rather
    ''' than a difference.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxAttachmentTypeDataAdapter.Fill
        xAttachmentTypeSet = TryCast(dataSet, xAttachmentTypeDataSet)
        If Not xAttachmentTypeSet Is Nothing Then
            Return Fill(xAttachmentTypeSet)
        End If
        xAttachmentTypeSet = New xAttachmentTypeDataSet
        Fill(xAttachmentTypeSet)
        dataSet.Merge(xAttachmentTypeSet)
        Return xAttachmentTypeSet.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' startRow is the number of rows to skip in ascending ID order and maxRows is the page size; a
    ''' negative maxRows ignores startRow and loads every row. Returns the number of rows added.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As xAttachmentTypeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAttachmentTypeDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        xAttachmentTypeSet = dataSet
        Try
            LoadChildXattachmenttype(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Opens and disposes its own DataStore; the count covers the whole table.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IxAttachmentTypeDataAdapter.GetRecordCount
        Dim tmp As Integer
        Try
            InitializeMembers()
            tmp = GetInternalRecordCount()
        Finally
            Cleanup()
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Counts every row of the table with NOLOCK on its own read-only connection and returns 0 when
    ''' the result is DBNull. The paging branches also call it to size the last page.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        connxAttachmentTypeSelect1 = dsDefault.GetReadOnlyConnection
        cmxAttachmentTypeSelect1 = connxAttachmentTypeSelect1.GetCommand("SELECT COUNT(*) FROM [xAttachmentType] WITH (NOLOCK) ", False)
        xAttachmentTypeSelect1 = cmxAttachmentTypeSelect1.FetchData()
        If xAttachmentTypeSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xAttachmentTypeSelect1.GetInt32(0)
        End If
        xAttachmentTypeSelect1.Close()
        dsDefault.CloseConnection(connxAttachmentTypeSelect1)
        Return recordCount
    End Function

    ''' <summary>
    ''' Builds a single Int64 parameter named AttachmentTypeID through the SqlClient provider
    ''' factory and returns the same array on later calls, so a caller can set its Value to steer
    ''' Fill(dataSet).
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim df As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As DbParameter
            param = df.CreateParameter
            param.ParameterName = "AttachmentTypeID"
            param.DbType = Data.DbType.Int64
            fillDataParameters = New DbParameter() {param}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' All changed rows are written in one transaction: any exception rolls back every row and is
    ''' rethrown. AcceptChanges runs only after the commit succeeds. The return value is 0 whatever
    ''' was written.
    ''' </summary>
    Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxAttachmentTypeDataAdapter.Update
        InitializeMembers()
        xAttachmentTypeSet = TryCast(dataSet, xAttachmentTypeDataSet)
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        If Not xAttachmentTypeSet Is Nothing Then
            Try
                connDefault.BeginTransaction()
                Dim curRow As xAttachmentTypeDataSet.xAttachmentTypeRow
                For Each curRow In xAttachmentTypeSet.xAttachmentType
                    rowxAttachmentType = curRow
                    ' Unchanged rows are skipped entirely, with no concurrency check and no
                    ' events.
                    If Deklarit.Data.Helpers.IsRowChanged(rowxAttachmentType) Then
                        ' Must run before the branch because it sets Gx_mode, the original values
                        ' and _Gxremove. For a deleted row it also swaps the cursor to a clone of
                        ' the original values, because a deleted DataRow's current version cannot
                        ' be read.
                        ReadRowXattachmenttype()
                        If rowxAttachmentType.RowState = DataRowState.Added Then
                            InsertXattachmenttype()
                        Else
                            ' Rows that are neither Added nor Deleted, for example Modified, take
                            ' the update path.
                            If _Gxremove Then
                                Delete()
                            Else
                                UpdateXattachmenttype()
                            End If
                        End If
                    End If
                Next
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch ex As System.Exception
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            ' Nothing or another DataSet type is rejected with ArgumentException before any SQL runs.
            Cleanup()
            Throw New System.ArgumentException(resourceManager.GetString("nulldset"))
        End If
        Return 0
    End Function


#End Region

#Region "crud"

    ''' <summary>
    ''' Appends the filled cursor row to the table; the loader then creates a new cursor row so the
    ''' appended one is not overwritten.
    ''' </summary>
    Private Sub LoadRowXattachmenttype()
        AddRowXattachmenttype()
    End Sub

    ''' <summary>
    ''' An Added row has no Original version, so its current values are taken as the originals
    ''' instead.
    ''' </summary>
    Private Sub ReadRowXattachmenttype()
        Gx_mode = Mode.FromRowState(rowxAttachmentType.RowState)

        If Not rowxAttachmentType.RowState = DataRowState.Added Then
            m__AttachmentTypeDescriptionOriginal = rowxAttachmentType.Item("AttachmentTypeDescription", DataRowVersion.Original)
            m__AttachmentTypeIsActiveOriginal = rowxAttachmentType.Item("AttachmentTypeIsActive", DataRowVersion.Original)
        Else
            m__AttachmentTypeDescriptionOriginal = rowxAttachmentType.Item("AttachmentTypeDescription")
            m__AttachmentTypeIsActiveOriginal = rowxAttachmentType.Item("AttachmentTypeIsActive")
        End If
        _Gxremove = rowxAttachmentType.RowState = DataRowState.Deleted
        If _Gxremove Then
            rowxAttachmentType = DataSetUtil.CloneOriginalDataRow(rowxAttachmentType)
        End If
    End Sub

    ''' <summary>
    ''' Reads one row by the cursor row's key into the cursor row and sets RcdFound22 to 1 or 0; it
    ''' uses its own read-only connection and closes it on both paths.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim xAttachmentTypeSelect2 As ReadOnlyCommand
        Dim connxAttachmentTypeSelect2 As ReadOnlyConnection
        connxAttachmentTypeSelect2 = dsDefault.GetReadOnlyConnection
        xAttachmentTypeSelect2 = connxAttachmentTypeSelect2.GetCommand("SELECT [AttachmentTypeID], [AttachmentTypeDescription], [AttachmentTypeIsActive] FROM [xAttachmentType] WITH (NOLOCK) WHERE [AttachmentTypeID] = @AttachmentTypeID ", False)

        ' Parameters are added only when the command has none, so a command handed back with its
        ' parameters already in place does not get duplicates.
        If xAttachmentTypeSelect2.IDbCommand.Parameters.Count = 0 Then
            xAttachmentTypeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
        End If

        xAttachmentTypeSelect2.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeID"))
        Dim xAttachmentTypeSelect2rdr As IDataReader = xAttachmentTypeSelect2.FetchData
        If xAttachmentTypeSelect2.HasMoreRows Then
            RcdFound22 = 1
            rowxAttachmentType.Item("AttachmentTypeID") = dsDefault.Db.GetInt64(xAttachmentTypeSelect2rdr, 0)
            rowxAttachmentType.Item("AttachmentTypeDescription") = dsDefault.Db.GetString(xAttachmentTypeSelect2rdr, 1)
            rowxAttachmentType.Item("AttachmentTypeIsActive") = dsDefault.Db.GetBoolean(xAttachmentTypeSelect2rdr, 2)

            sMode22 = Gx_mode
            Gx_mode = Data.StatementType.Select
            Gx_mode = sMode22
        Else
            RcdFound22 = 0
        End If
        xAttachmentTypeSelect2rdr.Close()
        dsDefault.CloseConnection(connxAttachmentTypeSelect2)
    End Sub

    ''' <summary>
    ''' For updates and deletes, it re-reads the row with UPDLOCK on the transaction's connection,
    ''' so the row stays locked until commit. It throws when the library reports a lock. It also
    ''' throws DataChanged when the row is gone or a column differs from the loaded value: for
    ''' example, a description loaded as "PDF" and now "Pdf" in the database aborts the whole
    ''' Update.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXattachmenttype()
        If Not (Gx_mode = Data.StatementType.Insert) Then
            Dim xAttachmentTypeSelect3 As ReadWriteCommand
            xAttachmentTypeSelect3 = connDefault.GetCommand("SELECT [AttachmentTypeID], [AttachmentTypeDescription], [AttachmentTypeIsActive] FROM [xAttachmentType] WITH (UPDLOCK) WHERE [AttachmentTypeID] = @AttachmentTypeID ", False)


            If xAttachmentTypeSelect3.IDbCommand.Parameters.Count = 0 Then
                xAttachmentTypeSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
            End If

            xAttachmentTypeSelect3.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeID"))
            Dim xAttachmentTypeSelect3rdr As IDataReader = xAttachmentTypeSelect3.FetchData
            If xAttachmentTypeSelect3.Locked Then
                xAttachmentTypeSelect3rdr.Close()
                Throw New xAttachmentTypeDataLockedException(
                    String.Format(CultureInfo.InvariantCulture,
                resourceManager.GetString("lock"), resourceManagerTables.GetString("xAttachmentType")))
            End If
            ' OrElse stops at a missing row before any column is read. The description is compared
            ' with ObjectStringEquals and the flag with Equals on the boxed Boolean.
            If Not xAttachmentTypeSelect3.HasMoreRows() OrElse Not StringUtil.ObjectStringEquals(m__AttachmentTypeDescriptionOriginal, dsDefault.Db.GetString(xAttachmentTypeSelect3rdr, 1)) OrElse Not (m__AttachmentTypeIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(xAttachmentTypeSelect3rdr, 2))) Then
                xAttachmentTypeSelect3rdr.Close()
                Throw New xAttachmentTypeDataChangedException(
                        String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xAttachmentType")))
            End If
            xAttachmentTypeSelect3rdr.Close()
        End If
    End Sub

    ''' <summary>
    ''' The key is not sent; the database assigns it, and SELECT SCOPE_IDENTITY() in the same batch
    ''' returns it. Because Gx_mode is Insert, the concurrency check does nothing here. The Updating
    ''' event fires before the INSERT.
    ''' </summary>
    Private Sub InsertXattachmenttype()
        CheckOptimisticConcurrencyXattachmenttype()
        AfterConfirmXattachmenttype()

        Dim xAttachmentTypeinsert2 As ReadWriteCommand
        xAttachmentTypeinsert2 = connDefault.GetCommand("INSERT INTO [xAttachmentType] ([AttachmentTypeDescription], [AttachmentTypeIsActive]) VALUES (@AttachmentTypeDescription, @AttachmentTypeIsActive); SELECT SCOPE_IDENTITY()", False)

        If xAttachmentTypeinsert2.IDbCommand.Parameters.Count = 0 Then
            ' The description is bound as a non-Unicode string parameter of size 50.
            xAttachmentTypeinsert2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeDescription", System.Data.DbType.AnsiString, 50))
            xAttachmentTypeinsert2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeIsActive", System.Data.DbType.Boolean))
        End If
        xAttachmentTypeinsert2.ErrorMask = xAttachmentTypeinsert2.ErrorMask Or 16
        xAttachmentTypeinsert2.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeDescription"))
        xAttachmentTypeinsert2.SetParameter(1, rowxAttachmentType.Item("AttachmentTypeIsActive"))
        Dim xAttachmentTypeinsert2rdr As IDataReader = xAttachmentTypeinsert2.FetchData()

        ' SCOPE_IDENTITY comes back as a numeric value, so the reader yields a Decimal that is
        ' converted to the row's Int64 key (for example 42D becomes 42). The Updated event then
        ' sees the new key.
        rowxAttachmentType.AttachmentTypeID = Convert.ToInt64(xAttachmentTypeinsert2rdr.GetDecimal(0))
        xAttachmentTypeinsert2rdr.Close()
        OnxAttachmentTypeUpdated(New xAttachmentTypeEventArgs(rowxAttachmentType, StatementType.Insert))

        EndLevelXattachmenttype()
    End Sub
    ''' <summary>
    ''' Writes every non-key column from the cursor row, matched by key. It runs only after the
    ''' concurrency check has confirmed that the database still holds the loaded values.
    ''' </summary>
    Private Sub UpdateXattachmenttype()
        CheckOptimisticConcurrencyXattachmenttype()
        AfterConfirmXattachmenttype()

        Dim xAttachmentTypeUpdate2 As ReadWriteCommand
        xAttachmentTypeUpdate2 = connDefault.GetCommand("UPDATE [xAttachmentType] SET [AttachmentTypeDescription]=@AttachmentTypeDescription, [AttachmentTypeIsActive]=@AttachmentTypeIsActive  WHERE [AttachmentTypeID] = @AttachmentTypeID", False)


        If xAttachmentTypeUpdate2.IDbCommand.Parameters.Count = 0 Then
            xAttachmentTypeUpdate2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeDescription", System.Data.DbType.AnsiString, 50))
            xAttachmentTypeUpdate2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeIsActive", System.Data.DbType.Boolean))
            xAttachmentTypeUpdate2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
        End If

        xAttachmentTypeUpdate2.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeDescription"))
        xAttachmentTypeUpdate2.SetParameter(1, rowxAttachmentType.Item("AttachmentTypeIsActive"))
        xAttachmentTypeUpdate2.SetParameter(2, rowxAttachmentType.Item("AttachmentTypeID"))
        ' The Updated event follows the UPDATE; an exception thrown by a handler propagates to
        ' Update and rolls back the transaction.
        xAttachmentTypeUpdate2.ExecuteStmt()
        OnxAttachmentTypeUpdated(New xAttachmentTypeEventArgs(rowxAttachmentType, StatementType.Update))

        EndLevelXattachmenttype()
    End Sub

    ''' <summary>
    ''' Gx_mode is forced to Delete so that the concurrency check runs and the Updating event
    ''' reports Delete. The cursor row here is the clone of the original values made in
    ''' ReadRowXattachmenttype.
    ''' </summary>
    Private Sub Delete()
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyXattachmenttype()
        AfterConfirmXattachmenttype()

        Dim xAttachmentTypeDelete2 As ReadWriteCommand
        xAttachmentTypeDelete2 = connDefault.GetCommand("DELETE FROM [xAttachmentType]  WHERE [AttachmentTypeID] = @AttachmentTypeID", False)

        If xAttachmentTypeDelete2.IDbCommand.Parameters.Count = 0 Then
            xAttachmentTypeDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
        End If

        xAttachmentTypeDelete2.ErrorMask = xAttachmentTypeDelete2.ErrorMask Or 2
        xAttachmentTypeDelete2.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeID"))
        xAttachmentTypeDelete2.ExecuteStmt()

        ' On a foreign-key failure, the referencing table is queried so that a specific
        ' InvalidDelete exception can be thrown; if no referencing row is found, deletion
        ' continues to the Updated event.
        If xAttachmentTypeDelete2.ForeignKeyError Then
            CheckDeleteErrorsXattachmenttype()
        End If

        OnxAttachmentTypeUpdated(New xAttachmentTypeEventArgs(rowxAttachmentType, StatementType.Delete))

        rowxAttachmentType.Delete()

        sMode22 = Gx_mode
        Gx_mode = Data.StatementType.Delete
        EndLevelXattachmenttype()
        Gx_mode = sMode22

    End Sub

    ''' <summary>
    ''' Looks for any xAttachment row that still uses this type, on a separate read-only connection
    ''' with NOLOCK. When one exists, it closes the reader and connection and throws
    ''' xAttachmentInvalidDeleteException with the "del" message naming xAttachment.
    ''' </summary>
    Private Sub CheckDeleteErrorsXattachmenttype()
        Dim xAttachmentTypeErrorCheck1 As ReadOnlyCommand
        Dim connxAttachmentTypeErrorCheck1 As ReadOnlyConnection
        connxAttachmentTypeErrorCheck1 = dsDefault.GetReadOnlyConnection
        xAttachmentTypeErrorCheck1 = connxAttachmentTypeErrorCheck1.GetCommand("SELECT TOP 1 [AttachmentID] FROM [xAttachment] WITH (NOLOCK) WHERE [AttachmentTypeID] = @AttachmentTypeID ", False)


        If xAttachmentTypeErrorCheck1.IDbCommand.Parameters.Count = 0 Then
            xAttachmentTypeErrorCheck1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
        End If

        xAttachmentTypeErrorCheck1.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeID"))
        Dim xAttachmentTypeErrorCheck1rdr As IDataReader = xAttachmentTypeErrorCheck1.FetchData
        If xAttachmentTypeErrorCheck1.HasMoreRows Then
            xAttachmentTypeErrorCheck1rdr.Close()
            dsDefault.CloseConnection(connxAttachmentTypeErrorCheck1)
            Throw New xAttachmentInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xAttachment"))
        End If
        xAttachmentTypeErrorCheck1rdr.Close()
        dsDefault.CloseConnection(connxAttachmentTypeErrorCheck1)
    End Sub
    ''' <summary>
    ''' Clears IsModified at the end of each insert, update and delete.
    ''' </summary>
    Private Sub EndLevelXattachmenttype()
        IsModified = 0
    End Sub

#End Region

#Region "dSelect"

    ''' <summary>
    ''' Builds a SELECT filtered to the cursor row's key and binds that key. Three cases: negative
    ''' maxRows gives no row limit, startRow 0 gives TOP maxRows, and any other start gives the
    ''' nested NOT IN page query.
    ''' </summary>
    Private Sub ScanByAttachmentTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxAttachmentTypeSelect4 = dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[AttachmentTypeID] = @AttachmentTypeID"

        If Not maxRows < 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID]"
            Else
                ' Chooses how the paging filter joins the existing WHERE; with the key filter in
                ' place, the trimmed string is not empty, so " AND " is used.
                If String.Compare(m_WhereString.TrimEnd(New Char() {" "c}), "".TrimEnd(New Char() {" "c}), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim rowCount As Integer = GetInternalRecordCount()

                ' Example: with 25 rows, startRow 20 and maxRows 10, 25 >= 30 fails, 25 >= 20
                ' holds, so 5 rows remain. With startRow 30 the result is 0 and the method returns
                ' before any query, so no row is added.
                m_TopRowCount = IIf(rowCount >= startRow + maxRows, maxRows, IIf(rowCount >= startRow, (rowCount - startRow), 0))

                If m_TopRowCount = 0 Then
                    Return
                End If

                ' The inner TOP startRow query lists the first IDs to skip. The middle query takes
                ' the next maxRows IDs not in that list, and the outer query returns their columns
                ' in ID order. For example, startRow 20 and maxRows 10 yields the 21st to 30th
                ' IDs.
                scmdbuf = "SELECT " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentTypeID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[AttachmentTypeID]  FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[AttachmentTypeID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[AttachmentTypeID]  FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID]) ORDER BY TM1.[AttachmentTypeID]) ORDER BY TM1.[AttachmentTypeID]"

            End If
        Else
            scmdbuf = "SELECT " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID] "
        End If
        cmxAttachmentTypeSelect4 = connxAttachmentTypeSelect4.GetCommand(scmdbuf, False)

        If cmxAttachmentTypeSelect4.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentTypeSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", System.Data.DbType.Int64))
        End If

        cmxAttachmentTypeSelect4.SetParameter(0, rowxAttachmentType.Item("AttachmentTypeID"))
        ' ScanLoadXattachmenttype reads the command's HasMoreRows after FetchData to tell whether
        ' a first row is present.
        xAttachmentTypeSelect4 = cmxAttachmentTypeSelect4.FetchData()

        RcdFound22 = 0
        ScanLoadXattachmenttype()
        LoadDataXattachmenttype(maxRows)
    End Sub

    ''' <summary>
    ''' Same three query shapes as ScanByAttachmentTypeID, but with no filter, so the whole table is
    ''' scanned; the page query writes its own WHERE for the NOT IN clause.
    ''' </summary>
    Private Sub ScanStartXattachmenttype(ByVal startRow As Integer, ByVal maxRows As Integer)
        connxAttachmentTypeSelect4 = dsDefault.GetReadOnlyConnection
        m_WhereString = ""
        If Not maxRows < 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(New Char() {" "c}), "".TrimEnd(New Char() {" "c}), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim rowCount As Integer = GetInternalRecordCount()

                m_TopRowCount = IIf(rowCount >= startRow + maxRows, maxRows, IIf(rowCount >= startRow, (rowCount - startRow), 0))

                If m_TopRowCount = 0 Then
                    Return
                End If

                scmdbuf = "SELECT " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentTypeID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[AttachmentTypeID]  FROM [xAttachmentType] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentTypeID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[AttachmentTypeID]  FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID]) ORDER BY TM1.[AttachmentTypeID]) ORDER BY TM1.[AttachmentTypeID]"


            End If
        Else
            scmdbuf = "SELECT " + m_SelectString22 + " FROM [xAttachmentType] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[AttachmentTypeID] "
        End If

        cmxAttachmentTypeSelect4 = connxAttachmentTypeSelect4.GetCommand(scmdbuf, False)
        xAttachmentTypeSelect4 = cmxAttachmentTypeSelect4.FetchData()


        RcdFound22 = 0
        ScanLoadXattachmenttype()
        LoadDataXattachmenttype(maxRows)
    End Sub

    ''' <summary>
    ''' Advances the reader and stores Read's result in HasMoreRows before loading, so the end of
    ''' the data leaves RcdFound22 at 0 and stops the load loop.
    ''' </summary>
    Private Sub ScanNextXattachmenttype()
        cmxAttachmentTypeSelect4.HasMoreRows = xAttachmentTypeSelect4.Read()
        RcdFound22 = 0
        ScanLoadXattachmenttype()
    End Sub

    ''' <summary>
    ''' Copies the reader's current row into the cursor row. When no row is present, the cursor row
    ''' is left untouched and RcdFound22 keeps the value its caller set.
    ''' </summary>
    Private Sub ScanLoadXattachmenttype()
        Gx_mode = Data.StatementType.Select
        If cmxAttachmentTypeSelect4.HasMoreRows Then
            RcdFound22 = 1
            rowxAttachmentType.Item("AttachmentTypeID") = dsDefault.Db.GetInt64(xAttachmentTypeSelect4, 0)
            rowxAttachmentType.Item("AttachmentTypeDescription") = dsDefault.Db.GetString(xAttachmentTypeSelect4, 1)
            rowxAttachmentType.Item("AttachmentTypeIsActive") = dsDefault.Db.GetBoolean(xAttachmentTypeSelect4, 2)
        End If
    End Sub

    ''' <summary>
    ''' Closes the reader and returns its connection; LoadDataXattachmenttype calls it once the loop
    ''' ends.
    ''' </summary>
    Private Sub ScanEndXattachmenttype()
        xAttachmentTypeSelect4.Close()
        dsDefault.CloseConnection(connxAttachmentTypeSelect4)
    End Sub
    ''' <summary>
    ''' Raises Updating before any SQL for the row. An exception from a handler propagates to
    ''' Update, which rolls back every row written so far.
    ''' </summary>
    Private Sub AfterConfirmXattachmenttype()
        OnxAttachmentTypeUpdating(New xAttachmentTypeEventArgs(rowxAttachmentType, Gx_mode))


    End Sub
    ''' <summary>
    ''' Each loaded row needs its own detached DataRow, because the previous one has already been
    ''' added to the table.
    ''' </summary>
    Private Sub CreateNewRowXattachmenttype()
        rowxAttachmentType = xAttachmentTypeSet.xAttachmentType.NewxAttachmentTypeRow()
    End Sub

#End Region

#Region "Load data"

    ''' <summary>
    ''' Creates the first cursor row, then runs the scan between BeginLoadData and EndLoadData to
    ''' suspend notifications and index upkeep during the bulk add. EnforceConstraints is restored
    ''' afterwards to the value it had before the load.
    ''' </summary>
    Private Sub LoadChildXattachmenttype(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXattachmenttype()
        Dim isConstraintsEnabled As Boolean = xAttachmentTypeSet.EnforceConstraints
        xAttachmentTypeSet.xAttachmentType.BeginLoadData()
        ScanStartXattachmenttype(startRow, maxRows)
        xAttachmentTypeSet.xAttachmentType.EndLoadData()
        xAttachmentTypeSet.EnforceConstraints = isConstraintsEnabled
    End Sub

    ''' <summary>
    ''' Loop: add the cursor row, create a fresh one, read the next row into it. It stops when rows
    ''' run out or rowsRetrieved reaches maxRows; with maxRows -1 that count is never reached. For
    ''' example, maxRows 2 over 5 rows adds 2 rows and reads a third into a detached row that is
    ''' never added.
    ''' </summary>
    Private Sub LoadDataXattachmenttype(ByVal maxRows As Integer)
        Dim rowsRetrieved As Integer = 0
        If Not RcdFound22 = 0 Then
            ScanLoadXattachmenttype()
            While Not RcdFound22 = 0 AndAlso Not rowsRetrieved = maxRows
                rowsRetrieved = rowsRetrieved + 1
                LoadRowXattachmenttype()
                CreateNewRowXattachmenttype()
                ScanNextXattachmenttype()
            End While
        End If
        ' The last ScanNext may have reset RcdFound22 to 0 even though rows were added, so it is
        ' set back to 1 here for FillByAttachmentTypeID.
        If rowsRetrieved > 0 Then
            RcdFound22 = 1
        End If
        ScanEndXattachmenttype()
        ' Points the cursor at the last row in the table rather than the unused detached row.
        If (xAttachmentTypeSet.xAttachmentType.Count > 0) Then
            rowxAttachmentType = xAttachmentTypeSet.xAttachmentType.Item(xAttachmentTypeSet.xAttachmentType.Count - 1)
        End If
    End Sub

#End Region

#Region "Load data by primary key"

    ''' <summary>
    ''' Same load wrapper as LoadChildXattachmenttype, except that the caller has already prepared
    ''' the cursor row with the key to search for.
    ''' </summary>
    Private Sub LoadByAttachmentTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim isConstraintsEnabled As Boolean = xAttachmentTypeSet.EnforceConstraints
        xAttachmentTypeSet.xAttachmentType.BeginLoadData()
        ScanByAttachmentTypeID(startRow, maxRows)
        xAttachmentTypeSet.xAttachmentType.EndLoadData()
        xAttachmentTypeSet.EnforceConstraints = isConstraintsEnabled
        If (xAttachmentTypeSet.xAttachmentType.Count > 0) Then
            rowxAttachmentType = xAttachmentTypeSet.xAttachmentType.Item(xAttachmentTypeSet.xAttachmentType.Count - 1)
        End If
    End Sub


#End Region


#Region "AddRow"
    ''' <summary>
    ''' Requires the cursor row to be detached and to belong to this dataset's table.
    ''' </summary>
    Private Sub AddRowXattachmenttype()
        xAttachmentTypeSet.xAttachmentType.AddxAttachmentTypeRow(rowxAttachmentType)
    End Sub
#End Region

#Region "Events"

    Private Sub OnxAttachmentTypeUpdated(ByVal e As xAttachmentTypeEventArgs)
        RaiseEvent xAttachmentTypeUpdated(Me, e)
    End Sub

    Private Sub OnxAttachmentTypeUpdating(ByVal e As xAttachmentTypeEventArgs)
        RaiseEvent xAttachmentTypeUpdating(Me, e)
    End Sub


#End Region


    ''' <summary>
    ''' Each public call ends here, so the next call builds a new DataStore in InitializeMembers.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Resets all per-call fields. The original-value fields start as new Objects that equal
    ''' nothing read from the database until ReadRowXattachmenttype replaces them. A transaction
    ''' whose Connection is Nothing (as after commit or rollback) is replaced by the value in the
    ''' thread's named data slot.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
        RcdFound22 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        m__AttachmentTypeDescriptionOriginal = New Object()
        m__AttachmentTypeIsActiveOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If

    End Sub


#Region "events def"

    ''' <summary>
    ''' Passed to both events. Row has a setter, but the write methods keep using their own cursor
    ''' row after the event, not e.Row.
    ''' </summary>
    Public Class xAttachmentTypeEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As xAttachmentTypeDataSet.xAttachmentTypeRow


        Public Sub New(ByVal row As xAttachmentTypeDataSet.xAttachmentTypeRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As xAttachmentTypeDataSet.xAttachmentTypeRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xAttachmentTypeDataSet.xAttachmentTypeRow)
                m_dataRow = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Thrown by Fill with an ID when no row has that key.
    ''' </summary>
    <Serializable()> _
    Public Class xAttachmentTypeNotFoundException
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
    ''' Thrown by the concurrency check when the UPDLOCK read reports the row as locked.
    ''' </summary>
    <Serializable()> _
    Public Class xAttachmentTypeDataLockedException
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
    ''' Thrown by the concurrency check when the row is missing or its values differ from those it
    ''' was loaded with.
    ''' </summary>
    <Serializable()> _
    Public Class xAttachmentTypeDataChangedException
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
    ''' Thrown when a delete is refused because xAttachment rows still refer to the type.
    ''' </summary>
    <Serializable()> _
    Public Class xAttachmentInvalidDeleteException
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

    ''' <summary>
    ''' Signature shared by the Updating and Updated events; sender is the adapter.
    ''' </summary>
    Public Delegate Sub xAttachmentTypeUpdateEventHandler(ByVal sender As Object, ByVal e As xAttachmentTypeEventArgs)

#End Region

End Class
