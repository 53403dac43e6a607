' Loads rows of the SQL Server table xSalutation into an xSalutationDataSet and writes that set's
' changes back. Each public call starts with InitializeMembers, which builds a fresh DataStore,
' and ends with Cleanup in a Finally block, which disposes it. Reads go through
' ScanStartXsalutation or ScanBySalutationID, which build the SQL and open a reader;
' LoadDataXsalutation then copies rows one at a time into the shared rowxSalutation field and adds
' each to the table. Update runs every changed row inside one transaction: a concurrency check,
' the Updating event, the SQL statement, then the Updated event, with a rollback on any exception.
Option Strict On
Option Explicit On

Imports System
Imports System.Resources
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports Deklarit.Data
Imports Deklarit.Utils


Public Class xSalutationDataAdapter
  Implements IDataAdapter, IxSalutationDataAdapter


  ' Fields
  Private xSalutationSet As xSalutationDataSet
  ''' <summary>
  ''' Transaction used for writes. When it is Nothing or has no Connection, Initialize replaces it
  ''' with the value stored in the current thread's named data slot.
  ''' </summary>
  Private daCurrentTransaction As IDbTransaction

  ''' <summary>
  ''' Row being filled during a scan or written during Update. Most private methods read and write
  ''' this field instead of taking a row argument, so their call order matters.
  ''' </summary>
  Private rowxSalutation As xSalutationDataSet.xSalutationRow
  ''' <summary>
  ''' Created on first use by GetFillParameters. Fill(xSalutationDataSet) reads only element 0.
  ''' </summary>
  Private fillDataParameters() As DbParameter

  ''' <summary>
  ''' Column list shared by every SELECT the scans build. The TM1 alias must match the FROM clause
  ''' of those queries.
  ''' </summary>
  Private ReadOnly m_SelectString14 As String = "TM1.[SalutationID], TM1.[SalutationName]"
  Public Event xSalutationUpdated As xSalutationUpdateEventHandler
  Public Event xSalutationUpdating As xSalutationUpdateEventHandler
  ''' <summary>
  ''' Set to 1 when the last lookup or scan step found a row and 0 otherwise. FillBySalutationID
  ''' turns it into its Boolean result.
  ''' </summary>
  Private RcdFound14 As Int16 'BOOLEAN
  Private IsModified As Int16 'SMALLINT
  Private recordCount As Integer
  ''' <summary>
  ''' Number of rows left for the requested page. It is used only to return early when that number
  ''' is zero.
  ''' </summary>
  Private m_TopRowCount As Integer
  Private scmdbuf As String
  Private m_WhereString As String
  Private sWhereSep As String
  Private _Gxremove As Boolean
  ' Table properties
  Private dsDefault As DataStore
  Private resourceManager As System.Resources.ResourceManager
  Private resourceManagerTables As System.Resources.ResourceManager
  Private connxSalutationSelect1 As ReadOnlyConnection
  Private cmxSalutationSelect1 As ReadOnlyCommand
  Private xSalutationSelect1 As IDataReader
  Private connDefault As ReadWriteConnection
  Private connxSalutationSelect4 As ReadOnlyConnection
  Private cmxSalutationSelect4 As ReadOnlyCommand
  Private xSalutationSelect4 As IDataReader
  ''' <summary>
  ''' Statement kind for the current row. It is passed to the Updating event and decides whether the
  ''' concurrency check runs.
  ''' </summary>
  Private Gx_mode As StatementType
  Private sMode14 As StatementType
  ''' <summary>
  ''' SalutationName as loaded, or the current value for added rows. The concurrency check compares
  ''' it with the value now stored in the database.
  ''' </summary>
  Private m__SalutationNameOriginal As Object

  ' Methods
  Private Sub InitializeMembers()
    xSalutationSet = New xSalutationDataSet
    Initialize()
    ' Each call creates a new store, and Cleanup disposes it at the end of every public operation.
    ' InitializeMembers must therefore run again before the next database access.
    dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
  End Sub

  Public Property Transaction() As IDbTransaction
    Get
      Return daCurrentTransaction
    End Get
    Set(ByVal Value As IDbTransaction)
      daCurrentTransaction = Value
    End Set
  End Property

  Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
    Get
      Return MissingMappingAction.Passthrough
    End Get
    Set(ByVal Value As MissingMappingAction)
    End Set
  End Property

  Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
    Get
      Return MissingSchemaAction.Ignore
    End Get
    Set(ByVal Value As MissingSchemaAction)
    End Set
  End Property

  Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
    Get
      Return New DataTableMappingCollection
    End Get
  End Property

  Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
    ' Returns the tables already in the data set without querying the database, and schemaType is
    ' ignored. A set with no tables gives an array of length zero, because its upper bound is -1.
    Dim dataTables(dataSet.Tables.Count - 1) As DataTable
    dataSet.Tables.CopyTo(dataTables, 0)
    Return dataTables
  End Function
  Public Overridable Overloads Function Fill(ByVal dataSet As xSalutationDataSet, ByVal dataRecord As IDataRecord) As Integer
    ' The column value must convert to Long. A DBNull value makes CType throw before any query
    ' runs.
    Return Fill(dataSet, CType(dataRecord("SalutationID"), Long))
  End Function

  Public Overridable Overloads Function Fill(ByVal dataSet As xSalutationDataSet, ByVal dataRecord As DataRow) As Integer
    ' Same as the IDataRecord overload: only the SalutationID column of the row is read.
    Return Fill(dataSet, CType(dataRecord("SalutationID"), Long))
  End Function

  Public Overridable Overloads Function Fill(ByVal dataSet As xSalutationDataSet, ByVal salutationID As Long) As Integer Implements IxSalutationDataAdapter.Fill
    ' The result is the number of rows this call added. For example, 5 rows before and 6 after
    ' returns 1.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    ' No match throws, and the message is the "inex" resource formatted with the table's display
    ' name.
    If (Not FillBySalutationID(dataSet, salutationID)) Then
      Throw (New xSalutationNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), New Object() {resourceManagerTables.GetString("xSalutation")})))
    End If
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  Public Overridable Overloads Function Fill(ByVal dataSet As xSalutationDataSet) As Integer Implements IxSalutationDataAdapter.Fill
    ' After GetFillParameters has been called, Fill loads the single row whose SalutationID is
    ' the parameter's Value, when it is set. That Value must parse as Long.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    ' The Value goes through ToString and Long.Parse. For example, a Value of 42 loads ID 42, and
    ' a non-numeric Value throws.
    If (Not (fillDataParameters) Is Nothing AndAlso Not (fillDataParameters(0).Value) Is Nothing) Then
      Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
    Else
      Try
        InitializeMembers()
        xSalutationSet = dataSet
        ' A startRow of 0 with maxRows of -1 takes the unpaged branch of the scan and loads every
        ' row.
        LoadChildXsalutation(0, -1)
        ' Marks the loaded rows Unchanged so that a later Update does not write them back.
        dataSet.AcceptChanges()
      Finally
        Cleanup()
      End Try
    End If
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function


  Public Overridable Overloads Function FillBySalutationID(ByVal dataSet As xSalutationDataSet, ByVal salutationID As Long) As Boolean Implements IxSalutationDataAdapter.FillBySalutationID
    InitializeMembers()
    xSalutationSet = dataSet
    ' This detached row carries the key into the query parameter. When a match exists,
    ' LoadDataXsalutation fills it and adds it to the table.
    rowxSalutation = xSalutationSet.xSalutation.NewxSalutationRow()
    rowxSalutation.SalutationID = salutationID
    Try
      LoadBySalutationID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try
    ' LoadDataXsalutation leaves RcdFound14 at 1 whenever at least one row was loaded.
    If (RcdFound14 = 0) Then
      Return False
    End If
    Return True
  End Function

  Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxSalutationDataAdapter.Fill
    ' A typed set is filled directly. Any other DataSet receives a temporary typed set through
    ' Merge.
    xSalutationSet = (TryCast(dataSet, xSalutationDataSet))
    If Not (xSalutationSet Is Nothing) Then
      Return Fill(xSalutationSet)
    End If
    xSalutationSet = New xSalutationDataSet
    Fill(xSalutationSet)
    dataSet.Merge(xSalutationSet)
    ' The temporary set starts empty, so its row count equals the number of rows loaded.
    Return xSalutationSet.Tables(0).Rows.Count
  End Function

  ''' <summary>
  ''' startRow is the number of rows to skip in SalutationID order, and a negative maxRows loads all
  ''' rows. For example, startRow 20 with maxRows 10 loads the 21st through 30th rows.
  ''' </summary>
  Public Overridable Function FillPage(ByVal dataSet As xSalutationDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxSalutationDataAdapter.FillPage
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xSalutationSet = dataSet
    Try
      LoadChildXsalutation(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  Public Overridable Function GetRecordCount() As Integer Implements IxSalutationDataAdapter.GetRecordCount
    Dim rowCount As Int32
    Try
      InitializeMembers()
      rowCount = GetInternalRecordCount()
    Finally
      Cleanup()
    End Try
    Return rowCount
  End Function

  Private Function GetInternalRecordCount() As Integer
    connxSalutationSelect1 = dsDefault.GetReadOnlyConnection
    ' NOLOCK reads without shared locks, so the count can include uncommitted changes made by
    ' other transactions.
    cmxSalutationSelect1 = connxSalutationSelect1.GetCommand("SELECT COUNT(*) FROM [xSalutation] WITH (NOLOCK) ", False)
    xSalutationSelect1 = cmxSalutationSelect1.FetchData
    ' A null result is reported as 0.
    If xSalutationSelect1.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xSalutationSelect1.GetInt32(0)
    End If
    xSalutationSelect1.Close()
    dsDefault.CloseConnection(connxSalutationSelect1)
    Return recordCount
  End Function

  Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
    ' Built once and cached, so callers can set the Value of the returned parameter before calling
    ' Fill(dataSet).
    If fillDataParameters Is Nothing Then
      Dim providerFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
      Dim parameter As DbParameter = providerFactory.CreateParameter
      parameter.ParameterName = "SalutationID"
      ' Int64 matches the Long.Parse that Fill applies to the Value.
      parameter.DbType = DbType.Int64
      fillDataParameters = New DbParameter() {parameter}
    End If
    Return fillDataParameters
  End Function

  Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxSalutationDataAdapter.Update
    InitializeMembers()
    ' A DataSet that is not typed becomes Nothing here, which leads to the ArgumentException
    ' branch below.
    xSalutationSet = TryCast(dataSet, xSalutationDataSet)
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    Dim row As xSalutationDataSet.xSalutationRow
    Dim updateError As Exception
    If (Not (xSalutationSet) Is Nothing) Then
      Try
        ' Every row's write shares this transaction. Any exception rolls back all of them and is
        ' thrown again to the caller.
        connDefault.BeginTransaction()
        Dim enumerator As IEnumerator = xSalutationSet.xSalutation.GetEnumerator
        Try
          Do While enumerator.MoveNext
            row = CType(enumerator.Current, xSalutationDataSet.xSalutationRow)
            rowxSalutation = row
            ' Rows that have not changed are skipped entirely.
            If Helpers.IsRowChanged(rowxSalutation) Then
              ' Sets Gx_mode, the original name and _Gxremove. For a deleted row it also swaps
              ' rowxSalutation for a copy of the row's original values, because ADO.NET refuses
              ' access to the current values of a deleted row.
              ReadRowXsalutation()
              If (rowxSalutation.RowState = DataRowState.Added) Then
                InsertXsalutation()
              ElseIf _Gxremove Then
                Me.Delete()
              Else
                UpdateXsalutation()
              End If
            End If
          Loop
        Finally
          ' Releases the enumerator even when a row write throws.
          If (TypeOf enumerator Is IDisposable) Then
            CType(enumerator, IDisposable).Dispose()
          End If
        End Try
        connDefault.Commit()
        ' Runs only after Commit, so rows stay marked as changed if the transaction fails.
        dataSet.AcceptChanges()
      Catch caughtException As Exception
        updateError = caughtException
        connDefault.Rollback()
        Throw updateError
      Finally
        Cleanup()
      End Try
    Else
      Cleanup()
      Throw New ArgumentException(resourceManager.GetString("nulldset"))
    End If
    ' Returns 0 whatever the number of rows written.
    Return 0
  End Function


  Private Sub LoadRowXsalutation()
    AddRowXsalutation()
  End Sub

  Private Sub ReadRowXsalutation()
    Gx_mode = Mode.FromRowState(rowxSalutation.RowState)
    If (Not (rowxSalutation.RowState = DataRowState.Added)) Then
      ' Modified and deleted rows compare against the Original version, which holds the value as
      ' it was loaded.
      m__SalutationNameOriginal = rowxSalutation("SalutationName", DataRowVersion.Original)
    Else
      m__SalutationNameOriginal = rowxSalutation("SalutationName")
    End If
    _Gxremove = (rowxSalutation.RowState = DataRowState.Deleted)
    If _Gxremove Then
      ' From here on, the delete path reads key values from this copy.
      rowxSalutation = CType(DataSetUtil.CloneOriginalDataRow(rowxSalutation), xSalutationDataSet.xSalutationRow)
    End If
  End Sub

  Private Sub GetByPrimaryKey()
    Dim command As ReadOnlyCommand
    Dim connection As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    command = connection.GetCommand("SELECT [SalutationID], [SalutationName] FROM [xSalutation] WITH (NOLOCK) WHERE [SalutationID] = @SalutationID ", False)
    ' The parameter is added only when the command has none. SetParameter then fills it by index.
    If (command.IDbCommand.Parameters.Count = 0) Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
    End If
    command.SetParameter(0, rowxSalutation("SalutationID"))
    Dim reader As IDataReader = command.FetchData
    If command.HasMoreRows Then
      RcdFound14 = 1
      rowxSalutation("SalutationID") = dsDefault.Db.GetInt64(reader, 0)
      rowxSalutation("SalutationName") = dsDefault.Db.GetString(reader, 1)
      sMode14 = Gx_mode
      Gx_mode = StatementType.Select
      Gx_mode = sMode14
    Else
      RcdFound14 = 0
    End If
    reader.Close()
    dsDefault.CloseConnection(connection)
  End Sub


  Private Sub CheckOptimisticConcurrencyXsalutation()
    Dim command As ReadWriteCommand
    Dim reader As IDataReader
    ' Inserts skip the check, because there is no stored row to compare against.
    If (Not (Gx_mode = StatementType.Insert)) Then
      ' UPDLOCK keeps an update lock on the row until the transaction ends, so other writers
      ' cannot change it between this check and the write.
      command = connDefault.GetCommand("SELECT [SalutationID], [SalutationName] FROM [xSalutation] WITH (UPDLOCK) WHERE [SalutationID] = @SalutationID ", False)
      If (command.IDbCommand.Parameters.Count = 0) Then
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
      End If
      command.SetParameter(0, rowxSalutation("SalutationID"))
      reader = command.FetchData
      If command.Locked Then
        reader.Close()
        ' Message is built from the "lock" resource and the table display name.
        Throw (New xSalutationDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), New Object() {resourceManagerTables.GetString("xSalutation")})))
      End If
      ' Throws when the row is gone or its name differs from the loaded value. For example, a row
      ' loaded as "Mr" that another user changed to "Mr." throws, and Update rolls back.
      If Not ((command.HasMoreRows) AndAlso StringUtil.ObjectStringEquals(m__SalutationNameOriginal, dsDefault.Db.GetString(reader, 1))) Then
        reader.Close()
        Throw (New xSalutationDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), New Object() {resourceManagerTables.GetString("xSalutation")})))
      End If
      reader.Close()
    End If
  End Sub

  Private Sub InsertXsalutation()
    CheckOptimisticConcurrencyXsalutation()
    AfterConfirmXsalutation()
    ' The server generates the ID. SCOPE_IDENTITY returns a numeric value, which is why it is read
    ' with GetDecimal and converted to Int64 below.
    Dim command As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xSalutation] ([SalutationName]) VALUES (@SalutationName); SELECT SCOPE_IDENTITY()", False)
    If (command.IDbCommand.Parameters.Count = 0) Then
      ' Declared as a 50-character ANSI string.
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationName", DbType.AnsiString, 50))
    End If
    command.ErrorMask = CType(command.ErrorMask Or ErrorMask.REQUIRED_DEPENDENCY_CHECK_ERROR, ErrorMask)
    command.SetParameter(0, rowxSalutation("SalutationName"))
    Dim reader As IDataReader = command.FetchData
    ' Writes the server-assigned key back into the row, so after AcceptChanges the row holds its
    ' database ID.
    rowxSalutation.SalutationID = Convert.ToInt64(reader.GetDecimal(0))
    reader.Close()
    ' Updated is raised after the statement runs, and Updating is raised before it through
    ' AfterConfirmXsalutation.
    OnxSalutationUpdated(New xSalutationEventArgs(rowxSalutation, StatementType.Insert))
    EndLevelXsalutation()
  End Sub

  Private Sub UpdateXsalutation()
    CheckOptimisticConcurrencyXsalutation()
    ' Handlers of the Updating event run before SetParameter, so changes they make to the row's
    ' fields reach the UPDATE statement.
    AfterConfirmXsalutation()
    Dim command As ReadWriteCommand = connDefault.GetCommand("UPDATE [xSalutation] SET [SalutationName]=@SalutationName  WHERE [SalutationID] = @SalutationID", False)
    If (command.IDbCommand.Parameters.Count = 0) Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationName", DbType.AnsiString, 50))
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
    End If
    command.SetParameter(0, rowxSalutation("SalutationName"))
    command.SetParameter(1, rowxSalutation("SalutationID"))
    command.ExecuteStmt()
    OnxSalutationUpdated(New xSalutationEventArgs(rowxSalutation, StatementType.Update))
    EndLevelXsalutation()
  End Sub

  Private Sub Delete()
    ' Set explicitly so that the check and the events report a delete.
    Gx_mode = StatementType.Delete
    CheckOptimisticConcurrencyXsalutation()
    AfterConfirmXsalutation()
    Dim command As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xSalutation]  WHERE [SalutationID] = @SalutationID", False)
    If (command.IDbCommand.Parameters.Count = 0) Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
    End If
    command.ErrorMask = CType(command.ErrorMask Or ErrorMask.ON_DELETE_RESTRICT_ERROR, ErrorMask)
    command.SetParameter(0, rowxSalutation("SalutationID"))
    command.ExecuteStmt()
    ' After a foreign-key failure, the cause is looked up in xContacts. If no referencing row is
    ' found, the delete continues and the Updated event is raised.
    If command.ForeignKeyError Then
      CheckDeleteErrorsXsalutation()
    End If
    OnxSalutationUpdated(New xSalutationEventArgs(rowxSalutation, StatementType.Delete))
    rowxSalutation.Delete()
    sMode14 = Gx_mode
    Gx_mode = StatementType.Delete
    EndLevelXsalutation()
    Gx_mode = sMode14
  End Sub


  Private Sub CheckDeleteErrorsXsalutation()
    Dim command As ReadOnlyCommand
    Dim connection As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    ' TOP 1 is enough, because only the existence of a referencing contact matters.
    command = connection.GetCommand("SELECT TOP 1 [ContactID] FROM [xContacts] WITH (NOLOCK) WHERE [SalutationID] = @SalutationID ", False)
    If (command.IDbCommand.Parameters.Count = 0) Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
    End If
    command.SetParameter(0, rowxSalutation("SalutationID"))
    Dim reader As IDataReader = command.FetchData
    If command.HasMoreRows Then
      reader.Close()
      dsDefault.CloseConnection(connection)
      ' Releases the reader and the connection before throwing, which the normal path below does
      ' too.
      Throw (New xContactsInvalidDeleteException(String.Format(resourceManager.GetString("del"), New Object() {"xContacts"})))
    End If
    reader.Close()
    dsDefault.CloseConnection(connection)
  End Sub

  Private Sub EndLevelXsalutation()
    ' Also reset by Initialize at the start of each call.
    IsModified = 0
  End Sub

  ''' <summary>
  ''' Builds the same query shapes as ScanStartXsalutation plus a filter on the current row's
  ''' SalutationID. FillBySalutationID passes maxRows of -1, so it takes the unpaged branch.
  ''' </summary>
  Private Sub ScanBySalutationID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxSalutationSelect4 = dsDefault.GetReadOnlyConnection
    m_WhereString = " WHERE TM1.[SalutationID] = @SalutationID"
    ' There are three cases: a negative maxRows selects every match, a startRow of 0 uses TOP
    ' maxRows, and any other startRow uses nested NOT IN subqueries.
    If (Not (maxRows < 0)) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID]"
      Else
        ' The filter text is not empty here, so the page condition is joined with " AND ".
        If (String.Compare(m_WhereString.TrimEnd(" "C), "".TrimEnd(" "C), False, CultureInfo.CurrentCulture) = 0) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Counts the whole table, not only the rows matching the filter.
        Dim totalCount As Integer = Me.GetInternalRecordCount
        ' Worked example: with a total of 25, startRow 20 and maxRows 10, 25 >= 30 is false and 25
        ' >= 20 is true, which gives 5. With a total of 15, the result is 0 and the method returns
        ' before any query runs.
        m_TopRowCount = CInt(IIf((totalCount >= (startRow + maxRows)), maxRows, IIf((totalCount >= startRow), (totalCount - startRow), 0)))
        If (m_TopRowCount = 0) Then
          Return
        End If
        ' The innermost query takes the first startRow IDs and the middle query the next maxRows
        ' IDs outside them. The outer query then loads those rows' columns, all sorted by
        ' SalutationID.
        scmdbuf = "SELECT " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK) WHERE TM1.[SalutationID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[SalutationID]  FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[SalutationID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[SalutationID]  FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID]) ORDER BY TM1.[SalutationID]) ORDER BY TM1.[SalutationID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID] "
    End If
    cmxSalutationSelect4 = connxSalutationSelect4.GetCommand(scmdbuf, False)
    If (cmxSalutationSelect4.IDbCommand.Parameters.Count = 0) Then
      cmxSalutationSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
    End If
    ' Binds the key stored in the current row, which FillBySalutationID set before the scan.
    cmxSalutationSelect4.SetParameter(0, rowxSalutation("SalutationID"))
    xSalutationSelect4 = cmxSalutationSelect4.FetchData
    RcdFound14 = 0
    ' ScanLoadXsalutation reads the reader's current row without calling Read, so this copies the
    ' first row. ScanNextXsalutation advances the reader later.
    ScanLoadXsalutation()
    LoadDataXsalutation(maxRows)
  End Sub

  Private Sub ScanStartXsalutation(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxSalutationSelect4 = dsDefault.GetReadOnlyConnection
    ' An empty filter means every row is eligible.
    m_WhereString = ""
    If (Not (maxRows < 0)) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID]"
      Else
        If (String.Compare(m_WhereString.TrimEnd(" "C), "".TrimEnd(" "C), False, CultureInfo.CurrentCulture) = 0) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        Dim totalCount As Integer = Me.GetInternalRecordCount
        m_TopRowCount = CInt(IIf((totalCount >= (startRow + maxRows)), maxRows, IIf((totalCount >= startRow), (totalCount - startRow), 0)))
        If (m_TopRowCount = 0) Then
          Return
        End If
        ' For example, startRow 40 with maxRows 20 loads rows 41 to 60 in SalutationID order.
        scmdbuf = "SELECT " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK) WHERE TM1.[SalutationID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[SalutationID]  FROM [xSalutation] TM1 WITH (NOLOCK) WHERE TM1.[SalutationID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[SalutationID]  FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID]) ORDER BY TM1.[SalutationID]) ORDER BY TM1.[SalutationID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString14 & " FROM [xSalutation] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[SalutationID] "
    End If
    cmxSalutationSelect4 = connxSalutationSelect4.GetCommand(scmdbuf, False)
    xSalutationSelect4 = cmxSalutationSelect4.FetchData
    RcdFound14 = 0
    ScanLoadXsalutation()
    LoadDataXsalutation(maxRows)
  End Sub

  Private Sub ScanNextXsalutation()
    ' Read advances the reader, and its result is stored where ScanLoadXsalutation checks for
    ' another row.
    cmxSalutationSelect4.HasMoreRows = xSalutationSelect4.Read
    RcdFound14 = 0
    ScanLoadXsalutation()
  End Sub

  Private Sub ScanLoadXsalutation()
    ' Every scanned row is marked as a Select.
    Gx_mode = StatementType.Select
    If cmxSalutationSelect4.HasMoreRows Then
      RcdFound14 = 1
      rowxSalutation("SalutationID") = dsDefault.Db.GetInt64(xSalutationSelect4, 0)
      rowxSalutation("SalutationName") = dsDefault.Db.GetString(xSalutationSelect4, 1)
    End If
  End Sub

  Private Sub ScanEndXsalutation()
    ' Must run after every scan to release the reader and its connection; LoadDataXsalutation
    ' calls it on each path that opened a reader.
    xSalutationSelect4.Close()
    dsDefault.CloseConnection(connxSalutationSelect4)
  End Sub

  Private Sub AfterConfirmXsalutation()
    ' Handlers receive the row and statement kind before any SQL for that row runs.
    OnxSalutationUpdating(New xSalutationEventArgs(rowxSalutation, Gx_mode))
  End Sub

  Private Sub CreateNewRowXsalutation()
    ' A new detached row that becomes the target of the next ScanLoadXsalutation.
    rowxSalutation = xSalutationSet.xSalutation.NewxSalutationRow()
  End Sub


  Private Sub LoadChildXsalutation(ByVal startRow As Integer, ByVal maxRows As Integer)
    CreateNewRowXsalutation()
    ' BeginLoadData suspends notifications, index maintenance and constraints during the load. The
    ' set's EnforceConstraints is saved and restored around it.
    Dim oldEnforceConstraints As Boolean = xSalutationSet.EnforceConstraints
    xSalutationSet.xSalutation.BeginLoadData()
    ScanStartXsalutation(startRow, maxRows)
    xSalutationSet.xSalutation.EndLoadData()
    xSalutationSet.EnforceConstraints = oldEnforceConstraints
  End Sub

  Private Sub LoadDataXsalutation(ByVal maxRows As Integer)
    Dim loadedRows As Integer = 0
    If (Not (RcdFound14 = 0)) Then
      ScanLoadXsalutation()
      ' The loop stops when a step finds no row or after maxRows rows. A maxRows of -1 never
      ' equals the non-negative counter, so the load is unlimited; with maxRows 10 it stops after
      ' ten rows.
      Do While ((Not (RcdFound14 = 0)) AndAlso (Not (loadedRows = maxRows)))
        loadedRows = (loadedRows + 1)
        ' The current row is added first, then a new row is created and the next record read into
        ' it. The last row created stays detached.
        LoadRowXsalutation()
        CreateNewRowXsalutation()
        ScanNextXsalutation()
      Loop
    End If
    ' ScanNextXsalutation clears the flag at the end of the reader, so it is restored to 1 here
    ' when anything was loaded.
    If (loadedRows > 0) Then
      RcdFound14 = 1
    End If
    ScanEndXsalutation()
    ' Leaves rowxSalutation pointing at the table's last row, which may be a row that existed
    ' before this fill.
    If (xSalutationSet.xSalutation.Count > 0) Then
      rowxSalutation = xSalutationSet.xSalutation.Item((xSalutationSet.xSalutation.Count - 1))
    End If
  End Sub


  Private Sub LoadBySalutationID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim oldEnforceConstraints As Boolean = xSalutationSet.EnforceConstraints
    xSalutationSet.xSalutation.BeginLoadData()
    ScanBySalutationID(startRow, maxRows)
    xSalutationSet.xSalutation.EndLoadData()
    xSalutationSet.EnforceConstraints = oldEnforceConstraints
    ' Same repositioning as in LoadDataXsalutation. The key row passed in becomes the last row
    ' when the lookup added it.
    If (xSalutationSet.xSalutation.Count > 0) Then
      rowxSalutation = xSalutationSet.xSalutation.Item((xSalutationSet.xSalutation.Count - 1))
    End If
  End Sub

  Private Sub AddRowXsalutation()
    xSalutationSet.xSalutation.AddxSalutationRow(rowxSalutation)
  End Sub

  Private Sub OnxSalutationUpdated(ByVal e As xSalutationEventArgs)
    RaiseEvent xSalutationUpdated(Me, e)
  End Sub


  Private Sub OnxSalutationUpdating(ByVal e As xSalutationEventArgs)
    RaiseEvent xSalutationUpdating(Me, e)
  End Sub

  Protected Sub Cleanup()
    ' Every public Fill and Update calls this in a Finally block.
    dsDefault.Dispose()
  End Sub

  Private Sub Initialize()
    resourceManager = Deklarit.Utils.ResourceManager.Instance
    ' Table display names come from the "Tables" resource of this assembly and are used in
    ' exception messages.
    resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
    RcdFound14 = 0
    scmdbuf = ""
    recordCount = 0
    _Gxremove = False
    ' ReadRowXsalutation overwrites this before any concurrency check reads it.
    m__SalutationNameOriginal = (New Object)
    IsModified = 0
    m_WhereString = ""
    sWhereSep = ""
    m_TopRowCount = 0
    If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
      ' Takes the transaction stored in the thread slot whose name the DataStore also receives.
      Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End If
  End Sub

  ' Nested Types
  Public Class xSalutationEventArgs : Inherits EventArgs

    ' Methods
    Public Sub New(ByVal row As xSalutationDataSet.xSalutationRow, ByVal statementType As StatementType)
      MyBase.New()
      m_dataRow = row
      m_statementType = statementType
    End Sub

    ' Properties
    Public ReadOnly Property StatementType() As StatementType
      Get
        Return m_statementType
      End Get
    End Property

    ''' <summary>
    ''' Settable, so a handler can replace the row object carried by the event arguments.
    ''' </summary>
    Public Property Row() As xSalutationDataSet.xSalutationRow
      Get
        Return m_dataRow
      End Get
      Set(ByVal Value As xSalutationDataSet.xSalutationRow)
        m_dataRow = Value
      End Set
    End Property


    ' Fields
    Private m_statementType As StatementType
    Private m_dataRow As xSalutationDataSet.xSalutationRow
  End Class

  ''' <summary>
  ''' Thrown by Fill(dataSet, salutationID) when no row has the requested ID.
  ''' </summary>
  <Serializable()> _
  Public Class xSalutationNotFoundException : Inherits Deklarit.DataNotFoundException
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub
    ''' <summary>
    ''' Serialization constructor, which lets the exception be rebuilt from serialized data.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub
  End Class

  ''' <summary>
  ''' Thrown by the concurrency check when the command reports the row as locked.
  ''' </summary>
  <Serializable()> _
  Public Class xSalutationDataLockedException : Inherits Deklarit.DataLockedException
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
  ''' Thrown by the concurrency check when the stored row is missing or its name differs from the
  ''' loaded value.
  ''' </summary>
  <Serializable()> _
  Public Class xSalutationDataChangedException : Inherits Deklarit.DataChangedException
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
  ''' Thrown by CheckDeleteErrorsXsalutation when an xContacts row still references the salutation
  ''' being deleted.
  ''' </summary>
  <Serializable()> _
  Public Class xContactsInvalidDeleteException : Inherits Deklarit.InvalidDeleteException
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
  ''' Shared signature for both the Updating and the Updated events.
  ''' </summary>
  Public Delegate Sub xSalutationUpdateEventHandler(ByVal sender As Object, ByVal e As xSalutationEventArgs)
End Class
