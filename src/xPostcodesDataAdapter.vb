' Loads and saves rows of the xPostcodes table between a SQL Server database and a typed
' xPostcodesDataSet through the Deklarit DataStore layer. Each public operation builds a fresh
' DataStore and resource managers in InitializeMembers, points xPostcodesSet at the caller's set,
' does its work and disposes the store in Cleanup, so those two calls bracket every database
' access. Reads share one reader cursor: a Scan method builds the SQL, ScanLoadXpostcodes copies
' the current record into rowxPostcodes, and LoadDataXpostcodes adds rows while advancing. Update
' walks the changed rows inside one transaction, checks optimistic concurrency against the stored
' PostcodeNumber, then inserts, updates or deletes, raising xPostcodesUpdating before and
' xPostcodesUpdated after each statement.
Imports System.Text
Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Per-call state lives in instance fields that every public operation resets, so overlapping calls
''' on one instance would share and overwrite that state.
''' </summary>
Public Class xPostcodesDataAdapter
                                  Implements IDataAdapter
                                  Implements IxPostcodesDataAdapter

  '-- Class level data member declarations --'
  Dim xPostcodesSet As xPostcodesDataSet
  ''' <summary>
  ''' Transaction passed to GetReadWriteConnection in Update; when it is unset or has no connection,
  ''' Initialize takes it from the thread's named data slot.
  ''' </summary>
  Dim daCurrentTransaction As IDbTransaction
  ''' <summary>
  ''' Current row shared by the load and save routines: scans fill it field by field, and Update
  ''' uses it as the loop variable, so every helper acts on whatever row it holds at the time.
  ''' </summary>
  Dim rowxPostcodes As xPostcodesDataSet.xPostcodesRow
  ''' <summary>
  ''' Created lazily by GetFillParameters; when its first value is set, the untyped-argument Fill
  ''' narrows to that single PostcodeID.
  ''' </summary>
  Dim fillDataParameters() As System.Data.Common.DbParameter
  ''' <summary>
  ''' Set to 1 while the reader or primary-key lookup is on a record and 0 when it is not;
  ''' FillByPostcodeID turns it into its Boolean result.
  ''' </summary>
  Private RcdFound8 As Int16
  Private IsModified As Int16
  Private recordCount As Int32
  Private m_TopRowCount As Integer
  ''' <summary>
  ''' SQL text built by the Scan methods before it is handed to GetCommand.
  ''' </summary>
  Private scmdbuf As String
  ''' <summary>
  ''' Filter clause appended to every scan query; empty for full scans, a PostcodeID match for
  ''' ScanByPostcodeID.
  ''' </summary>
  Private m_WhereString As String
  Private sWhereSep As String
  ''' <summary>
  ''' True while Update is processing a row whose RowState is Deleted.
  ''' </summary>
  Private _Gxremove As Boolean
  ''' <summary>
  ''' PostcodeNumber as it was when the row was read, compared with the stored value in
  ''' CheckOptimisticConcurrencyXpostcodes.
  ''' </summary>
  Private m__PostcodeNumberOriginal As Object
  ''' <summary>
  ''' Column list with the TM1 alias; the reader is read by position, so index 0 must stay
  ''' PostcodeID and index 1 PostcodeNumber.
  ''' </summary>
  Private ReadOnly m_SelectString8 As String = "TM1.[PostcodeID], TM1.[PostcodeNumber]"

  '-- DataStore and DataModule declarations --'
  Dim dsDefault As DataStore

  '-- Resource manager for formatting errors --'
  Private resourceManager As System.Resources.ResourceManager
  Private resourceManagerTables As System.Resources.ResourceManager

  '-- Data reader(s) --'
  Private connxPostcodesSelect1 As ReadOnlyConnection
  ''' <summary>
  ''' Command and reader used only for the COUNT(*) query in GetInternalRecordCount.
  ''' </summary>
  Private cmxPostcodesSelect1 As ReadOnlyCommand
  Private xPostcodesSelect1 As System.Data.IDataReader
  ''' <summary>
  ''' Read-write connection opened by Update and used by the concurrency check and the insert,
  ''' update and delete statements.
  ''' </summary>
  Private connDefault As ReadWriteConnection
  Private connxPostcodesSelect4 As ReadOnlyConnection
  ''' <summary>
  ''' Command and reader for the scan queries, shared by the Scan, ScanNext, ScanLoad and ScanEnd
  ''' methods until ScanEndXpostcodes closes them.
  ''' </summary>
  Private cmxPostcodesSelect4 As ReadOnlyCommand
  Private xPostcodesSelect4 As System.Data.IDataReader

  ''' <summary>
  ''' Statement kind for the current row; AfterConfirmXpostcodes passes it to the xPostcodesUpdating
  ''' handlers, and Insert mode makes the concurrency check do nothing.
  ''' </summary>
  Private Gx_mode As StatementType
  Private sMode8 As StatementType

  ''' <summary>
  ''' Raised after the insert, update or delete statement for a row has run.
  ''' </summary>
  Public Event xPostcodesUpdated As xPostcodesUpdateEventHandler
  ''' <summary>
  ''' Raised before the statement for a row runs, once the concurrency check has passed.
  ''' </summary>
  Public Event xPostcodesUpdating As xPostcodesUpdateEventHandler

#Region "constructors"

  ''' <summary>
  ''' Does no setup; each public operation calls InitializeMembers itself.
  ''' </summary>
  Public Sub New()

  End Sub

  '' <summary>
  '' Initializes data members and instantiates a new DataSet and DataStore
  '' </summary>
  ''
  Private Sub InitializeMembers()
    '-- Initialize data members --'

    xPostcodesSet = New xPostcodesDataSet()

    '-- Initialize class resources (resource managers and error file) --'
    Initialize()

    '-- Specify connection string for underlying DataStore --'
    dsDefault = New DataStore(New SqlServerHandler(),
           "System.Data.SqlClient",
           Configuration.ConnectionString,
           DeklaritTransaction.TransactionSlotName)
  End Sub

#End Region

#Region "Properties"

  ''' <summary>
  ''' Explicit transaction for Update; left Nothing, the thread-slot transaction is used if one was
  ''' stored there.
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
  ''' Always reports Passthrough, and assignments are discarded.
  ''' </summary>
  Public Property MissingMappingAction() As System.Data.MissingMappingAction _
                                  Implements System.Data.IDataAdapter.MissingMappingAction
    Get
      Return System.Data.MissingMappingAction.Passthrough
    End Get
    Set(ByVal Value As System.Data.MissingMappingAction)
      '-- Ignore --'
    End Set
  End Property

  ''' <summary>
  ''' Always reports Ignore, and assignments are discarded.
  ''' </summary>
  Public Property MissingSchemaAction() As System.Data.MissingSchemaAction _
                                Implements System.Data.IDataAdapter.MissingSchemaAction
    Get
      Return System.Data.MissingSchemaAction.Ignore
    End Get
    Set(ByVal Value As System.Data.MissingSchemaAction)
      '-- Ignore --'
    End Set
  End Property

  Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection _
                                     Implements System.Data.IDataAdapter.TableMappings
    Get
      ' A new, empty collection is returned on every call, so mappings added to it are not kept.
      Dim mappings As New System.Data.Common.DataTableMappingCollection()
      Return CType(mappings, System.Data.ITableMappingCollection)
    End Get
  End Property

  ''' <summary>
  ''' Makes no database call: it returns the tables already present in the given DataSet, copied
  ''' into a new array.
  ''' </summary>
  Public Overridable Function FillSchema(
                             ByVal dataSet As System.Data.DataSet,
                             ByVal schemaType As System.Data.SchemaType) _
                        As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
    Dim tables(dataSet.Tables.Count - 1) As System.Data.DataTable
    dataSet.Tables.CopyTo(tables, 0)

    Return tables
  End Function

#End Region

#Region "IxPostcodesDataAdapter Members"

  Public Overloads Overridable Function Fill(ByVal dataSet As xPostcodesDataSet,
           ByVal dataRecord As System.Data.IDataRecord) As Int32
    ' PostcodeID is taken from the record and converted with CLng before the key lookup.
    Return Fill(dataSet, _
         CLng(dataRecord("PostcodeID")))
  End Function

  Public Overloads Overridable Function Fill(ByVal dataSet As xPostcodesDataSet,
           ByVal dataRecord As System.Data.DataRow) As Int32
    Return Fill(dataSet, _
         CLng(dataRecord("PostcodeID")))
  End Function

  ''' <summary>
  ''' Loads one record by key and returns how many rows the table gained; a missing key raises
  ''' xPostcodesNotFoundException instead of returning 0.
  ''' </summary>
  Public Overloads Overridable Function Fill(
          ByVal dataSet As xPostcodesDataSet,
          ByVal postcodeID As Int64) As Int32 Implements IxPostcodesDataAdapter.Fill
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    If Not FillByPostcodeID(dataSet,
           postcodeID) Then
      Throw New xPostcodesNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                 resourceManager.GetString("inex"),
                                 resourceManagerTables.GetString("xPostcodes")))
    End If

    ' Row count difference, so rows already in the table before the call are not counted.
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  Public Overloads Overridable Function Fill(ByVal dataSet As xPostcodesDataSet) _
                                    As Int32 Implements IxPostcodesDataAdapter.Fill
    ' After GetFillParameters has been called and a value set, Fill loads only the record whose
    ' PostcodeID is in the first parameter, and throws xPostcodesNotFoundException if there is none. Otherwise
    ' every row is loaded.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    ' Only the first parameter is considered; its value is parsed from its string form, so a value
    ' like "42" selects PostcodeID 42.
    If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
      Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString()))
    Else
      Try
        '-- Initialize Data Members --'
        InitializeMembers()

        ' Assigned after InitializeMembers, which replaces xPostcodesSet with a new empty set.
        xPostcodesSet = dataSet

        ' Start row 0 with maxRows -1 selects the unpaged branch, loading every row ordered by
        ' PostcodeID.
        LoadChildXpostcodes(0, -1)

        dataSet.AcceptChanges()

      Finally
        '-- Cleanup --'
        Cleanup()
      End Try
    End If

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Looks up a single PostcodeID; returns False rather than throwing when no record matches.
  ''' </summary>
  Public Overloads Overridable Function FillByPostcodeID(ByVal dataSet As xPostcodesDataSet,
            ByVal postcodeID As Int64) As Boolean Implements IxPostcodesDataAdapter.FillByPostcodeID

    '-- Initialize data members? --'
    InitializeMembers()

    xPostcodesSet = dataSet

    ' Detached row whose PostcodeID is the key the scan binds to @PostcodeID.
    rowxPostcodes = xPostcodesSet.xPostcodes.NewxPostcodesRow

    rowxPostcodes.PostcodeID = postcodeID

    Try
      ' maxRows -1 takes the unpaged query with the WHERE clause on PostcodeID.
      LoadByPostcodeID(0, -1)
      dataSet.AcceptChanges()

    Finally
      Cleanup()
    End Try

    ' RcdFound8 is left at 1 by LoadDataXpostcodes when at least one row was added.
    If RcdFound8 = 0 Then Return False
    Return True
  End Function


  ' Explicit implementation provided to avoid compiler warnings --'
  Public Overloads Overridable Function Fill(ByVal dataSet As System.Data.DataSet) _
    As Int32 Implements System.Data.IDataAdapter.Fill, IxPostcodesDataAdapter.Fill
    ' A DataSet that is not an xPostcodesDataSet is filled through a temporary typed set and
    ' merged in. The return value is the number of rows loaded.
    xPostcodesSet = TryCast(dataSet, xPostcodesDataSet)

    ' A typed set is filled directly; any other DataSet is filled through a temporary typed set.
    If (Not xPostcodesSet Is Nothing) Then
      '-- Fill typed dataset --'
      Return Fill(xPostcodesSet)
    Else
      xPostcodesSet = New xPostcodesDataSet
      Fill(xPostcodesSet)
      '-- Merge existing data --'
      dataSet.Merge(xPostcodesSet)

      ' Rows in the temporary set, which started empty, so this is the number loaded.
      Return xPostcodesSet.Tables(0).Rows.Count
    End If
  End Function

  ''' <summary>
  ''' Loads up to maxRows rows after skipping startRow rows in PostcodeID order, and returns how
  ''' many rows the table gained.
  ''' </summary>
  Public Overloads Overridable Function FillPage(ByVal dataSet As xPostcodesDataSet,
          ByVal startRow As Int32, ByVal maxRows As Int32) As Int32 Implements IxPostcodesDataAdapter.FillPage
    '-- Initialize data members? --'
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()

    xPostcodesSet = dataSet

    '-- Load a page starting at startRow --'
    Try
      LoadChildXpostcodes(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      '-- Clean up resources --'
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Counts every row of the table on its own DataStore, which is disposed afterwards.
  ''' </summary>
  Public Overloads Overridable Function GetRecordCount() As Int32 Implements IxPostcodesDataAdapter.GetRecordCount
    Dim count As Int32
    Try
      '-- Initialize data members? --'
      InitializeMembers()

      count = GetInternalRecordCount()
    Finally
      '-- Clean up resources --'
      Cleanup()
    End Try

    Return count
  End Function

''' <summary>
''' Expects dsDefault to be set up already; callers run InitializeMembers first.
''' </summary>
Private Function GetInternalRecordCount() As Int32
  connxPostcodesSelect1 = dsDefault.GetReadOnlyConnection()

  ' Counts the whole table without reading any filter, under NOLOCK, so uncommitted rows may be
  ' counted.
  cmxPostcodesSelect1 = connxPostcodesSelect1.GetCommand(
			"SELECT COUNT(*) FROM [xPostcodes] WITH (NOLOCK) ", False)

  ' Column 0 is read straight after FetchData, with no Read call here.
  xPostcodesSelect1 = cmxPostcodesSelect1.FetchData()

  If xPostcodesSelect1.IsDBNull(0) Then
    recordCount = 0
  Else
    recordCount = xPostcodesSelect1.GetInt32(0)
  End If

  xPostcodesSelect1.Close()

  dsDefault.CloseConnection(connxPostcodesSelect1)

  Return recordCount
End Function

  ''' <summary>
  ''' Creates a single Int64 parameter named PostcodeID once and returns the same array on later
  ''' calls.
  ''' </summary>
  Public Overloads Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
    If fillDataParameters Is Nothing Then
      Dim dbFactory As System.Data.Common.DbProviderFactory =
          System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
      Dim dbParameter0 As System.Data.Common.DbParameter = dbFactory.CreateParameter
      dbParameter0.ParameterName = "PostcodeID"
      dbParameter0.DbType = DbType.Int64
      fillDataParameters = New System.Data.Common.DbParameter() {dbParameter0}
    End If

    Return fillDataParameters
  End Function

  ''' <summary>
  ''' Writes every changed row of an xPostcodesDataSet in one transaction; any failure rolls all of
  ''' them back and rethrows.
  ''' </summary>
  Public Overloads Overridable Function Update(ByVal dataSet As System.Data.DataSet) _
        As Int32 Implements System.Data.IDataAdapter.Update,
                        IxPostcodesDataAdapter.Update
    '-- Initialize data members? --'
    InitializeMembers()

    ' A DataSet of another type, like a null argument, is rejected by the Nothing check below.
    xPostcodesSet = TryCast(dataSet, xPostcodesDataSet)
    ' The connection is bound to daCurrentTransaction, which Initialize may have filled from the
    ' thread slot.
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

    If (Not xPostcodesSet Is Nothing) Then
      Try
        connDefault.BeginTransaction()

        ' The enumeration runs on the table's enumerator, so ReadRowXpostcodes replacing
        ' rowxPostcodes with a clone does not disturb it.
        For Each rowxPostcodes In xPostcodesSet.xPostcodes
          If Helpers.IsRowChanged(rowxPostcodes) Then
            ' Sets Gx_mode, _Gxremove and the original PostcodeNumber before choosing the
            ' statement.
            Call ReadRowXpostcodes()
            If (rowxPostcodes.RowState = DataRowState.Added) Then
              Call InsertXpostcodes()
            ElseIf _Gxremove Then
              Call Delete()
            Else
              Call UpdateXpostcodes()
            End If
          End If
        Next

        '-- Accept changes to the DataSet --'
        dataSet.AcceptChanges()

        '-- Commit transaction only --'
        connDefault.Commit()

      Catch exp As System.Exception

        '-- Rollback all changes under all DataTables --'
        connDefault.Rollback()

        '-- Throw triggering exception --'
        Throw exp

      Finally
        '-- Cleanup --'
        Cleanup()
      End Try

    Else
      ' The Try block was not entered, so the DataStore is disposed here before throwing.
      Cleanup()
      Throw New System.ArgumentException(resourceManager.GetString("nulldset"))
    End If

    Return 0
  End Function

#End Region

#Region "Private Methods"

#Region "Fill and Update support routines"

  ''' <summary>
  ''' Adds the filled current row to the table; LoadDataXpostcodes then creates a new row for the
  ''' next record.
  ''' </summary>
  Private Sub LoadRowXpostcodes()
    AddRowXpostcodes()
  End Sub

  Private Sub ReadRowXpostcodes()
    ' Statement kind derived from the row state through Mode.FromRowState.
    Gx_mode = Mode.FromRowState(rowxPostcodes.RowState)

    If rowxPostcodes.RowState <> DataRowState.Added Then
      ' Modified and deleted rows keep an original version, the value the concurrency check
      ' compares with; added rows have none, so the current value is used.
      m__PostcodeNumberOriginal = rowxPostcodes("PostcodeNumber", DataRowVersion.Original)
    Else
      m__PostcodeNumberOriginal = rowxPostcodes("PostcodeNumber")
    End If

    _Gxremove = (rowxPostcodes.RowState = DataRowState.Deleted)

    If _Gxremove Then
      ' The current values of a deleted row cannot be read, so a clone built from its original
      ' version takes its place for the delete.
      rowxPostcodes = CType(DataSetUtil.CloneOriginalDataRow(rowxPostcodes), xPostcodesDataSet.xPostcodesRow)
    End If
  End Sub

  ''' <summary>
  ''' Looks up the current row's PostcodeID and, when found, copies both columns back into
  ''' rowxPostcodes and sets RcdFound8 to 1, else 0.
  ''' </summary>
  Private Sub GetByPrimaryKey()
    Dim connxPostcodes As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

    Dim cmxPostcodes As ReadOnlyCommand = connxPostcodes.GetCommand(
            "SELECT [PostcodeID], [PostcodeNumber] FROM [xPostcodes] WITH (NOLOCK) WHERE [PostcodeID] = @PostcodeID ", False)

    ' The parameter is added only when the command has none yet, then its value is set by
    ' position.
    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then cmxPostcodes.IDbCommand.Parameters.Add(
                  dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeID"))

    Dim drxPostcodes As System.Data.IDataReader = cmxPostcodes.FetchData()


    If cmxPostcodes.HasMoreRows Then
      RcdFound8 = 1
      rowxPostcodes("PostcodeID") = dsDefault.Db.GetInt64(drxPostcodes, 0)
      rowxPostcodes("PostcodeNumber") = dsDefault.Db.GetString(drxPostcodes, 1)
      sMode8 = Gx_mode
      Gx_mode = StatementType.Select
      Gx_mode = sMode8
    Else
      RcdFound8 = 0
    End If

    drxPostcodes.Close()

    dsDefault.CloseConnection(connxPostcodes)
  End Sub

  ''' <summary>
  ''' For updates and deletes, reads the stored record under UPDLOCK inside Update's transaction, so
  ''' it stays locked until commit or rollback, and rejects the write if it changed since it was
  ''' read.
  ''' </summary>
  Private Sub CheckOptimisticConcurrencyXpostcodes()
    If Gx_mode <> StatementType.Insert Then
      Dim cmxPostcodes As ReadWriteCommand = connDefault.GetCommand(
              "SELECT [PostcodeID], [PostcodeNumber] FROM [xPostcodes] WITH (UPDLOCK) WHERE [PostcodeID] = @PostcodeID ", False)

      If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then cmxPostcodes.IDbCommand.Parameters.Add(
                    dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
      cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeID"))

      Dim drxPostcodes As System.Data.IDataReader = cmxPostcodes.FetchData()

      ' A locked record raises xPostcodesDataLockedException before any value is compared.
      If cmxPostcodes.Locked Then
        drxPostcodes.Close()

        Throw New xPostcodesDataLockedException(
                            String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                          resourceManager.GetString("lock"),
                                          resourceManagerTables.GetString("xPostcodes")))
      End If


      ' A missing record or a differing number both mean the data changed; e.g. a row read as
      ' "3000" whose stored value is now "3001" throws xPostcodesDataChangedException.
      If (cmxPostcodes.HasMoreRows AndAlso
         ((StringUtil.ObjectStringEquals(m__PostcodeNumberOriginal,
                    dsDefault.Db.GetString(drxPostcodes, 1))))) Then
      Else
        drxPostcodes.Close()

        Throw New xPostcodesDataChangedException(
                                String.Format(System.Globalization.CultureInfo.InvariantCulture,
                              resourceManager.GetString("waschg"),
                              resourceManagerTables.GetString("xPostcodes")))
      End If

      drxPostcodes.Close()
    End If
  End Sub

  ''' <summary>
  ''' Gx_mode is Insert here, so the concurrency check returns without a query.
  ''' </summary>
  Private Sub InsertXpostcodes()
    Call CheckOptimisticConcurrencyXpostcodes()

    AfterConfirmXpostcodes()


    ' The insert and SCOPE_IDENTITY run in one batch, so the identity value comes from this
    ' insert.
    Dim cmxPostcodes As ReadWriteCommand = connDefault.GetCommand(
             "INSERT INTO [xPostcodes] ([PostcodeNumber]) VALUES (@PostcodeNumber); SELECT SCOPE_IDENTITY()", False)

    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then cmxPostcodes.IDbCommand.Parameters.Add(
                   dsDefault.GetDbParameter("@PostcodeNumber", DbType.AnsiString, 50))

    cmxPostcodes.ErrorMask = cmxPostcodes.ErrorMask Or ErrorMask.AutoIncrementError
    cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeNumber"))

    Dim drxPostcodes As System.Data.IDataReader = cmxPostcodes.FetchData()

    ' SCOPE_IDENTITY comes back as a decimal; it is converted and written into the row so handlers
    ' and the caller see the new key.
    rowxPostcodes.PostcodeID = Convert.ToInt64(drxPostcodes.GetDecimal(0))

    drxPostcodes.Close()

    ' Raised after the key is set, so handlers receive the row with its database-assigned
    ' PostcodeID.
    OnxPostcodesUpdated(New xPostcodesEventArgs(rowxPostcodes, StatementType.Insert))

    ' Resets the modified flag once the row is written.
    Call EndLevelXpostcodes()

  End Sub

  ''' <summary>
  ''' The concurrency check runs first, so a changed or locked record stops the update before the
  ''' Updating event.
  ''' </summary>
  Private Sub UpdateXpostcodes()
    Call CheckOptimisticConcurrencyXpostcodes()

    AfterConfirmXpostcodes()

    Dim cmxPostcodes As ReadWriteCommand = connDefault.GetCommand(
             "UPDATE [xPostcodes] SET [PostcodeNumber]=@PostcodeNumber  WHERE [PostcodeID] = @PostcodeID", False)

    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then
      cmxPostcodes.IDbCommand.Parameters.Add(
                    dsDefault.GetDbParameter("@PostcodeNumber", DbType.AnsiString, 50))
      cmxPostcodes.IDbCommand.Parameters.Add(
                    dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    End If
    ' Parameters are set by position and must follow the order they were added: number first, key
    ' second.
    cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeNumber"))
    cmxPostcodes.SetParameter(1, rowxPostcodes("PostcodeID"))

    cmxPostcodes.ExecuteStmt()

    OnxPostcodesUpdated(New xPostcodesEventArgs(rowxPostcodes, StatementType.Update))


    Call EndLevelXpostcodes()
  End Sub

  ''' <summary>
  ''' Deletes the current row by key after the concurrency check, turning a foreign-key failure into
  ''' a referencing-address check.
  ''' </summary>
  Private Sub Delete()
    Gx_mode = StatementType.Delete

    CheckOptimisticConcurrencyXpostcodes()


    AfterConfirmXpostcodes()

    Dim cmxPostcodes As ReadWriteCommand = connDefault.GetCommand(
               "DELETE FROM [xPostcodes]  WHERE [PostcodeID] = @PostcodeID", False)

    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then cmxPostcodes.IDbCommand.Parameters.Add(
                   dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))

    ' Adds DeleteProtectError to the mask so that a foreign-key violation is reported through
    ' ForeignKeyError.
    cmxPostcodes.ErrorMask = cmxPostcodes.ErrorMask Or ErrorMask.DeleteProtectError

    cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeID"))

    cmxPostcodes.ExecuteStmt()

    ' A foreign-key failure is explained by looking for an xAddresses row that still uses this
    ' postcode.
    If cmxPostcodes.ForeignKeyError Then
      CheckDeleteErrorsXpostcodes()
    End If

    OnxPostcodesUpdated(New xPostcodesEventArgs(rowxPostcodes, StatementType.Delete))

    ' Marks the row deleted only after the Updated handlers have seen it with readable values.
    rowxPostcodes.Delete()

    ' Gx_mode is saved and restored around EndLevelXpostcodes.
    sMode8 = Gx_mode
    Gx_mode = StatementType.Delete
    Call EndLevelXpostcodes()

    Gx_mode = sMode8
  End Sub

  ''' <summary>
  ''' Throws xAddressesInvalidDeleteException when at least one xAddresses row still references this
  ''' PostcodeID; otherwise returns quietly.
  ''' </summary>
  Private Sub CheckDeleteErrorsXpostcodes()
    Dim connxPostcodes As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

    Dim cmxPostcodes As ReadOnlyCommand = connxPostcodes.GetCommand(
                   "SELECT TOP 1 [AddressID] FROM [xAddresses] WITH (NOLOCK) WHERE [PostcodeID] = @PostcodeID ", False)

    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then
      cmxPostcodes.IDbCommand.Parameters.Add(
                                         dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    End If
    cmxPostcodes.SetParameter(0, rowxPostcodes("PostcodeID"))
    Dim drxPostcodes As System.Data.IDataReader = cmxPostcodes.FetchData()

    If cmxPostcodes.HasMoreRows Then
      drxPostcodes.Close()
      ' The connection is closed before throwing, as the lines after the If are skipped.
      dsDefault.CloseConnection(connxPostcodes)
      Throw New xAddressesInvalidDeleteException(
                        String.Format(resourceManager.GetString("del"),
                                      "xAddresses"))
    Else
      drxPostcodes.Close()
    End If

    dsDefault.CloseConnection(connxPostcodes)
  End Sub

  Private Sub EndLevelXpostcodes()
    IsModified = 0
  End Sub

  ''' <summary>
  ''' Builds and runs the scan filtered to the PostcodeID held in rowxPostcodes, then loads the
  ''' matches; a negative maxRows means no limit.
  ''' </summary>
  Private Sub ScanByPostcodeID(ByVal startRow As Int32, ByVal maxRows As Int32)
    connxPostcodesSelect4 = dsDefault.GetReadOnlyConnection()
    m_WhereString = " WHERE TM1.[PostcodeID] = @PostcodeID"


    ' maxRows 0 or more builds a TOP query; startRow 0 needs no skipping.
    If maxRows >= 0 Then
      If startRow = 0 Then
        ' Return rows 0 to maxRows
        Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString8 +
        " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString +
        " ORDER BY TM1.[PostcodeID]"
      Else
        ' Return rows startRow to (startRow + maxRows)
        If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If

        ' Paging example: startRow 20, maxRows 10 with 25 rows gives 25 >= 30 false, 25 >= 20
        ' true, so 5 rows remain; startRow 30 gives 0 and the method returns with nothing loaded.
        Dim totalRows As Integer = GetInternalRecordCount()

        m_TopRowCount = IIf(totalRows >= (startRow + maxRows),
               maxRows,
               IIf(totalRows >= startRow, totalRows - startRow, 0))

        If m_TopRowCount = 0 Then
          Return
        End If

        ' Return rows (startRow + 1) to (startRow + maxRows)
        Me.scmdbuf = "SELECT " + m_SelectString8 +
        " FROM [xPostcodes] TM1 WITH (NOLOCK) WHERE TM1.[PostcodeID] IN ( SELECT TOP " +
        maxRows.ToString() + " TM1.[PostcodeID] " +
        " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString +
        sWhereSep + "TM1.[PostcodeID] NOT IN ( SELECT TOP " +
        startRow.ToString() + " TM1.[PostcodeID] " +
        " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString +
        " ORDER BY TM1.[PostcodeID]) ORDER BY TM1.[PostcodeID]) ORDER BY TM1.[PostcodeID]"
      End If
    Else
      '-- Return all rows --'
      Me.scmdbuf = "SELECT " + m_SelectString8 + " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PostcodeID] "
    End If

    cmxPostcodesSelect4 = connxPostcodesSelect4.GetCommand(Me.scmdbuf, False)

    If cmxPostcodesSelect4.IDbCommand.Parameters.Count = 0 Then cmxPostcodesSelect4.IDbCommand.Parameters.Add(
                                   dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    ' The key is read from rowxPostcodes, which FillByPostcodeID set before the scan.
    cmxPostcodesSelect4.SetParameter(0, rowxPostcodes("PostcodeID"))

    xPostcodesSelect4 = cmxPostcodesSelect4.FetchData()

    ' RcdFound8 is cleared before ScanLoadXpostcodes so it reflects only whether this reader has a
    ' row.
    RcdFound8 = 0
    ScanLoadXpostcodes()

    Me.LoadDataXpostcodes(maxRows)

  End Sub

  ''' <summary>
  ''' Same paging as ScanByPostcodeID but with an empty filter, so the query takes no parameters.
  ''' </summary>
  Private Sub ScanStartXpostcodes(ByVal startRow As Int32, ByVal maxRows As Int32)
    connxPostcodesSelect4 = dsDefault.GetReadOnlyConnection()

    m_WhereString = ""

    ' Negative maxRows, as passed by the unpaged Fill, selects every row.
    If maxRows >= 0 Then
      If startRow = 0 Then
        ' Return rows 0 to maxRows
        Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString8 +
        " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString +
        " ORDER BY TM1.[PostcodeID]"
      Else
        ' Return rows startRow to (startRow + maxRows)
        If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If

        Dim totalRows As Integer = GetInternalRecordCount()

        ' Same remaining-row check as in ScanByPostcodeID, using the whole-table count.
        m_TopRowCount = IIf(totalRows >= (startRow + maxRows),
               maxRows,
               IIf(totalRows >= startRow, totalRows - startRow, 0))

        If m_TopRowCount = 0 Then
          Return
        End If

        ' Return rows (startRow + 1) to (startRow + maxRows)
        Me.scmdbuf = "SELECT " + m_SelectString8 +
        " FROM [xPostcodes] TM1 WITH (NOLOCK) WHERE TM1.[PostcodeID] IN ( SELECT TOP " +
        maxRows.ToString() + " TM1.[PostcodeID]  FROM [xPostcodes] TM1 WITH (NOLOCK)" +
        " WHERE TM1.[PostcodeID] NOT IN ( SELECT TOP " +
        startRow.ToString() + " TM1.[PostcodeID] " +
        " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString +
        " ORDER BY TM1.[PostcodeID]) ORDER BY TM1.[PostcodeID]) ORDER BY TM1.[PostcodeID]"
      End If
    Else
      '-- Return all rows --'
      Me.scmdbuf = "SELECT " + m_SelectString8 + " FROM [xPostcodes] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[PostcodeID] "
    End If

    cmxPostcodesSelect4 = connxPostcodesSelect4.GetCommand(Me.scmdbuf, False)

    ' No parameter is bound, because the query text holds no placeholder.
    xPostcodesSelect4 = cmxPostcodesSelect4.FetchData()

    RcdFound8 = 0

    ScanLoadXpostcodes()
    LoadDataXpostcodes(maxRows)

  End Sub


  ''' <summary>
  ''' Advances the reader and stores the result in HasMoreRows, which ScanLoadXpostcodes tests.
  ''' </summary>
  Private Sub ScanNextXpostcodes()
    cmxPostcodesSelect4.HasMoreRows = xPostcodesSelect4.Read()
    RcdFound8 = 0
    ScanLoadXpostcodes()
  End Sub

  ''' <summary>
  ''' Copies the reader's current record into the current row by column position; with no record,
  ''' RcdFound8 stays as the caller set it.
  ''' </summary>
  Private Sub ScanLoadXpostcodes()
    Gx_mode = StatementType.Select

    If cmxPostcodesSelect4.HasMoreRows Then
      RcdFound8 = 1
      rowxPostcodes("PostcodeID") = dsDefault.Db.GetInt64(xPostcodesSelect4, 0)
      rowxPostcodes("PostcodeNumber") = dsDefault.Db.GetString(xPostcodesSelect4, 1)
    End If
  End Sub

  ''' <summary>
  ''' Closes the scan reader and returns its connection to the DataStore.
  ''' </summary>
  Private Sub ScanEndXpostcodes()
    xPostcodesSelect4.Close()
    dsDefault.CloseConnection(connxPostcodesSelect4)
  End Sub

  ''' <summary>
  ''' Raises xPostcodesUpdating with the statement kind chosen for the current row.
  ''' </summary>
  Private Sub AfterConfirmXpostcodes()
    OnxPostcodesUpdating(New xPostcodesEventArgs(rowxPostcodes, Gx_mode))
  End Sub
#End Region

  Private Sub CreateNewRowXpostcodes()
    ' Creates a detached row that the scan fills before it is added to the table.
    rowxPostcodes = xPostcodesSet.xPostcodes.NewxPostcodesRow()
  End Sub

  ''' <summary>
  ''' Starts with a new empty row, then scans with load mode on the table and restores
  ''' EnforceConstraints afterwards.
  ''' </summary>
  Private Sub LoadChildXpostcodes(ByVal startRow As Int32, ByVal maxRows As Int32)
    CreateNewRowXpostcodes()

    '-- Save EnforceConstraints --'
    Dim tmpEnforceConstraints As Boolean = xPostcodesSet.EnforceConstraints

    '-- Disable constraints --'
    xPostcodesSet.xPostcodes.BeginLoadData()

    ScanStartXpostcodes(startRow, maxRows)

    '-- Re-enable constraints --'
    xPostcodesSet.xPostcodes.EndLoadData()

    ' Restores the flag read before loading, so the caller's setting survives the load.
    xPostcodesSet.EnforceConstraints = tmpEnforceConstraints
  End Sub

  ''' <summary>
  ''' Adds rows while a record is found and fewer than maxRows were added; with maxRows -1, count
  ''' never equals it, so the loop runs until the reader is exhausted.
  ''' </summary>
  Private Sub LoadDataXpostcodes(ByVal maxRows As Int32)
    Dim count As Int32 = 0
    If RcdFound8 <> 0 Then
      ScanLoadXpostcodes()
      ' Each pass adds the filled row, creates a fresh one and advances; the row created on the
      ' last pass is never added.
      While ((RcdFound8 <> 0) AndAlso (count <> maxRows))
        count += 1
        Call LoadRowXpostcodes()
        CreateNewRowXpostcodes()
        ScanNextXpostcodes()
      End While
    End If

    ' Any added row leaves RcdFound8 at 1, even though the final advance found no record.
    If (count > 0) Then
      RcdFound8 = 1
    End If

    ' Closes the reader and connection whichever way the loop ended.
    ScanEndXpostcodes()

    ' Points rowxPostcodes at the last row of the table, which may be a row that was there before
    ' the call.
    If (xPostcodesSet.xPostcodes.Count > 0) Then
      rowxPostcodes = CType(xPostcodesSet.xPostcodes.Item(xPostcodesSet.xPostcodes.Count - 1), xPostcodesDataSet.xPostcodesRow)
    End If

  End Sub

  ''' <summary>
  ''' Same load-mode bracket as LoadChildXpostcodes, but keeps the row FillByPostcodeID prepared,
  ''' since its key drives the query.
  ''' </summary>
  Private Sub LoadByPostcodeID(ByVal startRow As Int32, ByVal maxRows As Int32)
    '-- Save EnforceConstraints --'
    Dim tmpEnforceConstraints As Boolean = xPostcodesSet.EnforceConstraints

    '-- Disable constraints --'
    xPostcodesSet.xPostcodes.BeginLoadData()

    ScanByPostcodeID(startRow, maxRows)

    '-- Re-enable constraints --'
    xPostcodesSet.xPostcodes.EndLoadData()

    xPostcodesSet.EnforceConstraints = tmpEnforceConstraints

    ' Leaves rowxPostcodes on the last row in the table after the load.
    If (xPostcodesSet.xPostcodes.Count > 0) Then
      rowxPostcodes = CType(xPostcodesSet.xPostcodes.Item(xPostcodesSet.xPostcodes.Count - 1), xPostcodesDataSet.xPostcodesRow)
    End If
  End Sub

  Private Sub AddRowXpostcodes()
    ' Adds the detached current row to the typed table.
    xPostcodesSet.xPostcodes.AddxPostcodesRow(rowxPostcodes)
  End Sub

#Region "Event generators"

Private Sub OnxPostcodesUpdated(ByVal e As xPostcodesEventArgs)
    ' Tests the event's backing field so no event arguments are passed when nobody listens.
    If (xPostcodesUpdatedEvent IsNot Nothing) Then
      RaiseEvent xPostcodesUpdated(Me, e)
    End If
  End Sub

  Private Sub OnxPostcodesUpdating(ByVal e As xPostcodesEventArgs)
    If (xPostcodesUpdatingEvent IsNot Nothing) Then
      RaiseEvent xPostcodesUpdating(Me, e)
    End If
  End Sub
#End Region

  ''' <summary>
  ''' Disposes the DataStore built by InitializeMembers; every public operation calls it in a
  ''' Finally block or before throwing.
  ''' </summary>
  Protected Sub Cleanup()
    '-- Dispose of DataStore after usage --'
    dsDefault.Dispose()
  End Sub

  Private Sub Initialize()
    ' Messages such as "inex", "lock", "waschg", "del" and "nulldset" come from this resource
    ' manager; table names come from the "Tables" resources of this assembly.
    resourceManager = Deklarit.Utils.ResourceManager.Instance
    resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

    '-- Initialize all member variables --'
    RcdFound8 = 0
    scmdbuf = String.Empty
    recordCount = 0
    _Gxremove = False
    m__PostcodeNumberOriginal = New Object()
    IsModified = 0
    m_WhereString = String.Empty
    sWhereSep = String.Empty
    m_TopRowCount = 0

    ' A missing transaction, or one whose connection is gone, is replaced by whatever the thread's
    ' named slot holds, which may itself be Nothing.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
      Transaction = CType(Threading.Thread.GetData(
        Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End If
  End Sub
#End Region

#Region "Event classes"

  ''' <summary>
  ''' Implements useful properties on DataTable row update events.
  ''' </summary>
  Public Class xPostcodesEventArgs : Inherits EventArgs

    ''' <summary>
    ''' Statement kind and row passed to the xPostcodesUpdating and xPostcodesUpdated handlers.
    ''' </summary>
    Private m_statementType As StatementType
    Private m_dataRow As xPostcodesDataSet.xPostcodesRow

    ''' <summary>
    ''' Initializes new instance of TableEventArgs.
    ''' </summary>
    ''' <param name="row">The DataRow from the DataSet.</param>
    ''' <param name="statementType">One of the UpdateStatement enumeration
    ''' values (Delete, Insert, Update).</param>
    Public Sub New(ByVal row As xPostcodesDataSet.xPostcodesRow,
                   ByVal statementType As StatementType)
      MyBase.New()
      ' Keeps a reference to the row, so handlers see and can change the same row the adapter
      ' writes.
      m_dataRow = row
      m_statementType = statementType
    End Sub

    ''' <summary>
    ''' Returns the type of Transact-SQL statement that caused the
    ''' OnRowUpdating or OnRowUpdated event to occur.
    ''' </summary>
    ''' <return><para>One of the System.Data.StatementType enumeration
    ''' values (Delete, Insert, Update).</para></return>
    Public ReadOnly Property StatementType() As StatementType
      Get
        Return m_statementType
      End Get
    End Property

    ''' <summary>
    ''' Returns the xPostcodesRow that was sent to the server.
    ''' </summary>
    Public Property Row() As xPostcodesDataSet.xPostcodesRow
      Get
        Return m_dataRow
      End Get
      Set(ByVal Value As xPostcodesDataSet.xPostcodesRow)
        ' Handlers may replace the row reference on the event arguments.
        m_dataRow = Value
      End Set
    End Property
  End Class

#End Region

#Region "Event delegates"

  ''' <summary>
  ''' Signature of both update events: the adapter as sender and the row with its statement kind.
  ''' </summary>
  Public Delegate Sub xPostcodesUpdateEventHandler(
                                      ByVal sender As Object,
                                      ByVal e As xPostcodesEventArgs)
#End Region

#Region "Custom Exceptions"

  ''' <summary>
  ''' Thrown by Fill with a key when FillByPostcodeID finds no record.
  ''' </summary>
  <Serializable()> Public Class xPostcodesNotFoundException : Inherits DataNotFoundException
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String,
                   ByVal inner As Exception)
      MyBase.New(message,
                       inner)
    End Sub

    ''' <summary>
    ''' Serialization constructor, needed so the exception can be rebuilt from serialized data.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                      ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info,
                 context)
    End Sub
  End Class

  ''' <summary>
  ''' Thrown when the UPDLOCK read in CheckOptimisticConcurrencyXpostcodes reports the record as
  ''' locked.
  ''' </summary>
  <Serializable()> Public Class xPostcodesDataLockedException : Inherits DataLockedException
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String,
                   ByVal inner As Exception)
      MyBase.New(message,
                       inner)
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                      ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info,
                 context)
    End Sub
  End Class

  ''' <summary>
  ''' Thrown when the stored record is missing or its PostcodeNumber differs from the value read
  ''' earlier.
  ''' </summary>
  <Serializable()> Public Class xPostcodesDataChangedException : Inherits DataChangedException
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String,
                   ByVal inner As Exception)
      MyBase.New(message,
                       inner)
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                      ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info,
                 context)
    End Sub
  End Class

  ''' <summary>
  ''' Thrown when a postcode cannot be deleted because xAddresses rows still reference it.
  ''' </summary>
  <Serializable()> Public Class xAddressesInvalidDeleteException : Inherits InvalidDeleteException
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String,
                   ByVal inner As Exception)
      MyBase.New(message,
                       inner)
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                      ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info,
                 context)
    End Sub
  End Class

#End Region

End Class
