Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Resources

Imports Microsoft.Practices.EnterpriseLibrary.Common

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' An implementation of the <see cref="IxAddressTypesDataAdapter"/> interface.
''' </summary>
Public Class xAddressTypesDataAdapter
  Implements System.Data.IDataAdapter, IxAddressTypesDataAdapter

  Private xAddressTypesSet As xAddressTypesDataSet

  Private daCurrentTransaction As IDbTransaction

  Private rowxAddressTypes As xAddressTypesDataSet.xAddressTypesRow
  Private fillDataParameters() As DbParameter
  ''' <summary>
  ''' The column order here must match the reader ordinals 0, 1 and 2 used in ScanLoadXaddresstypes.
  ''' </summary>
  Private ReadOnly m_SelectString12 As String = "TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow]"
  Private RcdFound12 As Short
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
  Private connxAddressTypesSelect1 As ReadOnlyConnection
  Private cmxAddressTypesSelect1 As ReadOnlyCommand
  Private xAddressTypesSelect1 As IDataReader
  Private connDefault As ReadWriteConnection
  Private connxAddressTypesSelect4 As ReadOnlyConnection
  Private cmxAddressTypesSelect4 As ReadOnlyCommand
  Private xAddressTypesSelect4 As IDataReader
  Private Gx_mode As StatementType
  Private sMode12 As StatementType
  Private m__AddressTypeNameOriginal As Object
  Private m__AddressTypeShowOriginal As Object

  Private Sub InitializeMembers()
    xAddressTypesSet = New xAddressTypesDataSet
    Initialize()
    ' Each public call builds a new DataStore here, and Cleanup disposes it, so every entry point
    ' pairs InitializeMembers with Cleanup in a Finally.
    dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
  End Sub

  Public Property Transaction() As IDbTransaction
    Get
      Return Me.daCurrentTransaction
    End Get
    Set(ByVal value As IDbTransaction)
      Me.daCurrentTransaction = value
    End Set
  End Property

  Public Property MissingMappingAction() As System.Data.MissingMappingAction _
  Implements System.Data.IDataAdapter.MissingMappingAction
    Get
      Return System.Data.MissingMappingAction.Passthrough
    End Get
    Set(ByVal Value As System.Data.MissingMappingAction)
      ' Nothing, always passthrough
    End Set
  End Property

  Public Property MissingSchemaAction() As System.Data.MissingSchemaAction _
  Implements System.Data.IDataAdapter.MissingSchemaAction
    Get
      Return System.Data.MissingSchemaAction.Ignore
    End Get
    Set(ByVal Value As System.Data.MissingSchemaAction)
      ' Nothing, always ignore
    End Set
  End Property

  Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection _
 Implements System.Data.IDataAdapter.TableMappings
    Get
      ' A new empty collection is returned on each read, so mappings added to it are not kept.
      Dim mappings As DataTableMappingCollection = New DataTableMappingCollection()
      ' No actual table mapping
      Return mappings
    End Get
  End Property

  Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
    ' Returns the tables already in the set; no schema is read from the database.
    Dim results(dataSet.Tables.Count - 1) As DataTable
    dataSet.Tables.CopyTo(results, 0)
    Return results
  End Function


  ''' <summary>
  ''' Loads all records from this table into the specified DataSet
  ''' </summary>
  ''' <param name="dataSet">The <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> to load data into.</param>
  ''' <param name="dataRecord">An IDataRecord from which the ID value will be exctracted to used in
  '''  the where clause when loading the DataSet.</param>
  Public Overridable Overloads Function Fill( _
     ByVal dataSet As xAddressTypesDataSet, _
     ByVal dataRecord As IDataRecord _
         ) As Integer
    ' The record must hold a non-null AddressTypeID that converts to Long.
    Return Fill(dataSet, CLng(dataRecord("AddressTypeID")))
  End Function

  Public Overridable Overloads Function Fill( _
     ByVal dataSet As xAddressTypesDataSet, _
     ByVal dataRecord As DataRow _
         ) As Integer

    Return Fill(dataSet, CLng(dataRecord("AddressTypeID")))
  End Function


  ''' <summary>
  ''' Loads a single record from this table into the specified DataSet
  ''' </summary>
  ''' <param name="dataSet">The <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> to load data into.</param>
  ''' <param name="addressTypeID">The  AddressType ID of the record to load.</param>
  ''' <exception cref="DataNotFoundException">Thrown if the record sprcified cannot be found</exception>
  Public Overridable Overloads Function Fill( _
    ByVal dataSet As xAddressTypesDataSet, _
    ByVal addressTypeID As Long _
        ) As Integer Implements IxAddressTypesDataAdapter.Fill

    ' Unlike FillByAddressTypeID, this overload throws when the key is absent. Otherwise it
    ' returns the number of rows added.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    If Not FillByAddressTypeID(dataSet, addressTypeID) Then

      ' The current "xAddressTypes" record could not be found. So throw a DataNotfoundException.
      Throw New xAddressTypesNotFoundException(String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("inex"), Me.resourceManagerTables.GetString("xAddressTypes")))

    End If

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  '''<summary>
  '''Loads data into the specified DataSet
  '''</summary>
  '''<param name="dataSet">The <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> to load data into.</param>
  Public Overridable Overloads Function Fill( _
     ByVal dataSet As xAddressTypesDataSet _
        ) As Integer Implements IxAddressTypesDataAdapter.Fill

    ' Try and fill the  data set parameters, which may fail if the data set definion contains pasaing parameters.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then

      ' After GetFillParameters has been called, this overload loads only the record whose key is
      ' in the first parameter's Value. That Value must be set, because its text is parsed as a
      ' Long.
      Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))

    Else ' Fill the ADO.NET data set with the xaddresstypes record.

      Try

        InitializeMembers()
        Me.xAddressTypesSet = dataSet
        LoadChildXaddresstypes(0, -1)
        dataSet.AcceptChanges()

      Finally

        Cleanup()

      End Try
    End If

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function


  ''' <summary>
  ''' Loads a single record from this table into the specified DataSet
  ''' </summary>
  ''' <param name="dataSet">The <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> to load data into.</param>
  ''' <param name="addressTypeID"> The  AddressType ID of the record to load.</param>
  ''' <returns>True if the record exists; False otherwise.</returns>
  Public Overridable Overloads Function FillByAddressTypeID( _
    ByVal dataSet As xAddressTypesDataSet, _
    ByVal addressTypeID As Long _
        ) As Boolean Implements IxAddressTypesDataAdapter.FillByAddressTypeID

    InitializeMembers()
    Me.xAddressTypesSet = dataSet
    Me.rowxAddressTypes = Me.xAddressTypesSet.xAddressTypes.NewxAddressTypesRow()

    ' The scan reads its filter from this detached row, so the key must be set before
    ' LoadByAddressTypeID runs.
    Me.rowxAddressTypes.AddressTypeID = addressTypeID

    ' Fill the ADO.NET data set with the xAddressTypes record.

    Try

      LoadByAddressTypeID(0, -1)
      dataSet.AcceptChanges()

    Finally

      Cleanup()

    End Try

    If RcdFound12 = 0 Then
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' If the given DataSet is an <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> tries to fill its 
  ''' xAddressTypes table. Otherwise, calls Fill(dataSet as <see cref="DataSet"/>).
  ''' </summary>
  ''' <param name="dataSet">The <see cref="DataSet"/> to load data into.</param>
  Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxAddressTypesDataAdapter.Fill

    Me.xAddressTypesSet = TryCast(dataSet, xAddressTypesDataSet)
    If Not Me.xAddressTypesSet Is Nothing Then

      Return Fill(xAddressTypesSet)
    Else
      Me.xAddressTypesSet = New xAddressTypesDataSet()
      ' A plain DataSet receives the typed table through Merge, after it has been filled in a
      ' separate typed set.
      Fill(Me.xAddressTypesSet)
      dataSet.Merge(Me.xAddressTypesSet)
      Return xAddressTypesSet.Tables(0).Rows.Count
    End If
  End Function

  '''<summary>
  '''Fills a page with the specified starting row and number of rows
  '''</summary>
  '''<param name="dataSet">The <see cref="xAddressTypesDataSet">xAddressTypesDataSet</see> to fill with data.</param>
  '''<param name="startRow">The zero-based index of the first row to load.</param>
  '''<param name="maxRows">The maximum number of rows to load.</param>
  Public Overridable Overloads Function FillPage(ByVal dataSet As xAddressTypesDataSet, _
      ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IxAddressTypesDataAdapter.FillPage
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

    InitializeMembers()
    Me.xAddressTypesSet = dataSet

    ' Fill a  page from the result set.
    Try
      Me.LoadChildXaddresstypes(startRow, maxRows)
      dataSet.AcceptChanges()

    Finally

      Me.Cleanup()

    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  Public Overridable Function GetRecordCount() As Integer Implements IxAddressTypesDataAdapter.GetRecordCount
    Try

      InitializeMembers()
      Return Me.GetInternalRecordCount()

    Finally

      Cleanup()

    End Try
  End Function

  Private Function GetInternalRecordCount() As Integer

    Me.connxAddressTypesSelect1 = dsDefault.GetReadOnlyConnection()
    ' NOLOCK reads without shared locks, so the count may include uncommitted rows and can differ
    ' from what a later page query returns.
    Me.cmxAddressTypesSelect1 = Me.connxAddressTypesSelect1.GetCommand("SELECT COUNT(*) FROM [xAddressTypes] WITH (NOLOCK) ", False)
    Me.xAddressTypesSelect1 = Me.cmxAddressTypesSelect1.FetchData()
    If Me.xAddressTypesSelect1.IsDBNull(0) Then
      Me.recordCount = 0
    Else
      Me.recordCount = Me.xAddressTypesSelect1.GetInt32(0)
    End If
    Me.xAddressTypesSelect1.Close()
    Me.dsDefault.CloseConnection(Me.connxAddressTypesSelect1)

    Return Me.recordCount
  End Function

  ''' <summary>
  ''' Returns the parameters used for the Fill method. If no parameters are required, it returns nothing. 
  ''' This method is usefull in the implementation of paging and in the development of stored procedure
  ''' </summary>
  Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
    ' The parameter is created once and reused, so later Fill(dataSet) calls read their key from
    ' it.
    If Me.fillDataParameters Is Nothing Then

      Dim factory As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
      Dim parameter As System.Data.Common.DbParameter
      parameter = factory.CreateParameter()
      parameter.ParameterName = "AddressTypeID"
      parameter.DbType = DbType.Int64
      Me.fillDataParameters = New System.Data.Common.DbParameter() {parameter}
    End If
    Return Me.fillDataParameters
  End Function

  Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxAddressTypesDataAdapter.Update

    InitializeMembers()
    ' A DataSet of another type, or Nothing, reaches the ArgumentException below.
    Me.xAddressTypesSet = TryCast(dataSet, xAddressTypesDataSet)

    ' Get the read/write connection
    connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
    If Not Me.xAddressTypesSet Is Nothing Then

      Try

        connDefault.BeginTransaction()

        Dim row As xAddressTypesDataSet.xAddressTypesRow
        ' All changed rows are written in one transaction. An exception from any row, including
        ' one thrown by an event handler, rolls back the writes of every earlier row before it is
        ' rethrown.
        For Each row In Me.xAddressTypesSet.xAddressTypes
          Me.rowxAddressTypes = row
          If Deklarit.Data.Helpers.IsRowChanged(Me.rowxAddressTypes) Then

            ReadRowXaddresstypes()
            If Me.rowxAddressTypes.RowState = DataRowState.Added Then
              ' The current row was newly added, so insert it into the database.
              InsertXaddresstypes()
            Else
              If _Gxremove Then
                ' The current row was marked for deletion, so delete it from the database.
                Delete()
              Else
                ' The current row was modified, so update it in the database.
                UpdateXaddresstypes()
              End If
            End If

          End If

        Next

        ' The data set was succesfully updated so accept changes to the data set.
        connDefault.Commit()

        dataSet.AcceptChanges()

      Catch exception As System.Exception
        connDefault.Rollback()

        Throw exception
      Finally
        Cleanup()
      End Try
    Else
      Cleanup()
      Throw New ArgumentException(Me.resourceManager.GetString("nulldset"))
    End If

    Return 0
  End Function

  Private Sub LoadRowXaddresstypes()

    AddRowXaddresstypes()
  End Sub

  Private Sub ReadRowXaddresstypes()

    Gx_mode = Mode.FromRowState(Me.rowxAddressTypes.RowState)

    If Me.rowxAddressTypes.RowState <> DataRowState.Added Then
      ' These original values are what the concurrency check compares with the database. An Added
      ' row has no Original version, so its current values are taken instead.
      Me.m__AddressTypeNameOriginal = Me.rowxAddressTypes("AddressTypeName", DataRowVersion.Original)
      Me.m__AddressTypeShowOriginal = Me.rowxAddressTypes("AddressTypeShow", DataRowVersion.Original)
    Else
      Me.m__AddressTypeNameOriginal = Me.rowxAddressTypes("AddressTypeName")
      Me.m__AddressTypeShowOriginal = Me.rowxAddressTypes("AddressTypeShow")
    End If

    Me._Gxremove = (Me.rowxAddressTypes.RowState = DataRowState.Deleted)
    If Me._Gxremove Then
      ' The current values of a Deleted row cannot be read, so the following steps work on a clone
      ' of its original version.
      Me.rowxAddressTypes = CType(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(Me.rowxAddressTypes), xAddressTypesDataSet.xAddressTypesRow)
    End If

  End Sub

  Private Sub GetByPrimaryKey()

    Dim connection As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection()
    Dim command As ReadOnlyCommand = connection.GetCommand("SELECT [AddressTypeID], [AddressTypeName], [AddressTypeShow] FROM [xAddressTypes] WITH (NOLOCK) WHERE [AddressTypeID] = @AddressTypeID ", False)

    ' Parameters are added only when the command has none, so a command that comes back with its
    ' parameters in place does not get duplicates.
    If command.IDbCommand.Parameters.Count = 0 Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If

    command.SetParameter(0, Me.rowxAddressTypes("AddressTypeID"))

    Dim reader As IDataReader = command.FetchData

    If command.HasMoreRows Then
      Me.RcdFound12 = 1

      Me.rowxAddressTypes("AddressTypeID") = dsDefault.Db.GetInt64(reader, 0)
      Me.rowxAddressTypes("AddressTypeName") = dsDefault.Db.GetString(reader, 1)
      Me.rowxAddressTypes("AddressTypeShow") = dsDefault.Db.GetBoolean(reader, 2)

      Me.sMode12 = Me.Gx_mode
      Me.Gx_mode = StatementType.Select

      Me.Gx_mode = Me.sMode12
    Else
      Me.RcdFound12 = 0
    End If

    reader.Close()
    Me.dsDefault.CloseConnection(connection)

  End Sub

  ''' <summary>
  ''' Runs on the read/write connection so that its lock joins the current transaction. It does
  ''' nothing when Gx_mode is Insert, because a new row has no stored version to compare.
  ''' </summary>
  Private Sub CheckOptimisticConcurrencyXaddresstypes()
    ' Optimisitic Concurrency Control begin:

    If Not Me.Gx_mode = StatementType.Insert Then

      Dim connection As ReadWriteConnection = Me.connDefault
      ' UPDLOCK keeps the row locked inside the open transaction until commit or rollback, so no
      ' other writer can change it between this check and the UPDATE or DELETE that follows.
      Dim command As ReadWriteCommand = connection.GetCommand("SELECT [AddressTypeID], [AddressTypeName], [AddressTypeShow] FROM [xAddressTypes] WITH (UPDLOCK) WHERE [AddressTypeID] = @AddressTypeID ", False)

      If command.IDbCommand.Parameters.Count = 0 Then
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
      End If

      command.SetParameter(0, Me.rowxAddressTypes("AddressTypeID"))

      Dim reader As IDataReader = command.FetchData

      If command.Locked Then
        reader.Close()

        Throw New xAddressTypesDataLockedException(String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("lock"), Me.resourceManagerTables.GetString("xAddressTypes")))
      End If

      ' A missing row, or a name or show flag that differs from the value captured in
      ' ReadRowXaddresstypes, means the record was changed or deleted after it was loaded.
      If Not command.HasMoreRows OrElse _
        (Not StringUtil.ObjectStringEquals(Me.m__AddressTypeNameOriginal, dsDefault.Db.GetString(reader, 1)) OrElse _
        Not (Me.m__AddressTypeShowOriginal.Equals(dsDefault.Db.GetBoolean(reader, 2)))) Then
        reader.Close()

        Throw New xAddressTypesDataChangedException(String.Format(CultureInfo.InvariantCulture, Me.resourceManager.GetString("waschg"), Me.resourceManagerTables.GetString("xAddressTypes")))
      End If

      reader.Close()

    End If
    ' Optimistic Concurrency Control end

  End Sub

  Private Sub InsertXaddresstypes()

    'Check Optimistic Concurrency
    CheckOptimisticConcurrencyXaddresstypes()

    ' Then call the After Confirm from the events
    AfterConfirmXaddresstypes()

    Dim Command As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xAddressTypes] ([AddressTypeName], [AddressTypeShow]) VALUES (@AddressTypeName, @AddressTypeShow); SELECT SCOPE_IDENTITY()", False)

    If Command.IDbCommand.Parameters.Count = 0 Then
      ' AddressTypeName is sent as a non-Unicode string of up to 50 characters.
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeName", DbType.AnsiString, 50))
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeShow", DbType.Boolean))
    End If

    Command.ErrorMask = Command.ErrorMask Or ErrorMask.HasReadback

    Command.SetParameter(0, Me.rowxAddressTypes("AddressTypeName"))
    Command.SetParameter(1, Me.rowxAddressTypes("AddressTypeShow"))

    Dim reader As IDataReader = Command.FetchData

    ' SCOPE_IDENTITY returns a numeric value, so it is read as Decimal and converted. Writing it
    ' back gives the row its database key before the Updated event fires.
    Me.rowxAddressTypes.AddressTypeID = Convert.ToInt64(reader.GetDecimal(0))

    reader.Close()

    ' Updating fires before the write and Updated after it, both inside the open transaction.
    Me.OnxAddressTypesUpdated(New xAddressTypesEventArgs(Me.rowxAddressTypes, StatementType.Insert))

    EndLevelXaddresstypes()
  End Sub

  Private Sub UpdateXaddresstypes()

    'Check Optimistic Concurrency
    CheckOptimisticConcurrencyXaddresstypes()

    ' Then call the After Confirm from the events:
    AfterConfirmXaddresstypes()

    Dim Command As ReadWriteCommand = connDefault.GetCommand("UPDATE [xAddressTypes] SET [AddressTypeName]=@AddressTypeName, [AddressTypeShow]=@AddressTypeShow  WHERE [AddressTypeID] = @AddressTypeID", False)

    If Command.IDbCommand.Parameters.Count = 0 Then
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeName", DbType.AnsiString, 50))
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeShow", DbType.Boolean))
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If

    ' Parameter indexes follow the order of the Add calls above. The key is last because it
    ' belongs to the WHERE clause.
    Command.SetParameter(0, Me.rowxAddressTypes("AddressTypeName"))
    Command.SetParameter(1, Me.rowxAddressTypes("AddressTypeShow"))
    Command.SetParameter(2, Me.rowxAddressTypes("AddressTypeID"))
    Command.ExecuteStmt()

    Me.OnxAddressTypesUpdated(New xAddressTypesEventArgs(Me.rowxAddressTypes, StatementType.Update))

    EndLevelXaddresstypes()
  End Sub

  Private Sub Delete()

    Gx_mode = StatementType.Delete
    'Check Optimistic Concurrency
    CheckOptimisticConcurrencyXaddresstypes()

    ' Then call the After Confirm from the events
    AfterConfirmXaddresstypes()

    Dim Command As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xAddressTypes]  WHERE [AddressTypeID] = @AddressTypeID", False)

    If Command.IDbCommand.Parameters.Count = 0 Then
      Command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If

    Command.ErrorMask = Command.ErrorMask Or ErrorMask.HasForeignKeyCheck

    Command.SetParameter(0, Me.rowxAddressTypes("AddressTypeID"))
    Command.ExecuteStmt()

    ' A foreign-key failure on delete is turned into xAddressesInvalidDeleteException when an
    ' address still refers to this type.
    If Command.ForeignKeyError Then
      Me.CheckDeleteErrorsXaddresstypes()
    End If

    Me.OnxAddressTypesUpdated(New xAddressTypesEventArgs(Me.rowxAddressTypes, StatementType.Delete))

    Me.rowxAddressTypes.Delete()

    Me.sMode12 = Me.Gx_mode
    Me.Gx_mode = StatementType.Delete
    EndLevelXaddresstypes()
    Me.Gx_mode = Me.sMode12

  End Sub

  Private Sub CheckDeleteErrorsXaddresstypes()

    Dim connection As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection()
    ' TOP 1 is enough, because only the existence of a referencing address matters.
    Dim command As ReadOnlyCommand = connection.GetCommand("SELECT TOP 1 [AddressID] FROM [xAddresses] WITH (NOLOCK) WHERE [AddressTypeID] = @AddressTypeID ", False)

    If command.IDbCommand.Parameters.Count = 0 Then
      command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If

    command.SetParameter(0, Me.rowxAddressTypes("AddressTypeID"))

    Dim reader As IDataReader = command.FetchData

    If command.HasMoreRows Then

      reader.Close()
      Me.dsDefault.CloseConnection(connection)

      Throw New xAddressesInvalidDeleteException(String.Format(Me.resourceManager.GetString("del"), "xAddresses"))

    End If

    reader.Close()
    dsDefault.CloseConnection(connection)

  End Sub

  Private Sub EndLevelXaddresstypes()

    Me.IsModified = 0
  End Sub

  Private Sub ScanByAddressTypeID(ByVal startRow As Int32, ByVal maxRows As Int32)
    Me.connxAddressTypesSelect4 = Me.dsDefault.GetReadOnlyConnection()
    Me.m_WhereString = " WHERE TM1.[AddressTypeID] = @AddressTypeID"

    If maxRows >= 0 Then
      If startRow = 0 Then
        ' With startRow 0 a plain TOP is enough. A maxRows of 0 gives TOP 0 and so an empty
        ' result.
        Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[AddressTypeID]"
      Else
        If Me.m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
          Me.sWhereSep = " WHERE "
        Else
          Me.sWhereSep = " AND "
        End If

        Dim recordCount As Integer = Me.GetInternalRecordCount()

        ' Counts the rows left after skipping startRow, capped at maxRows. With 25 rows, startRow
        ' 20 and maxRows 10: 25 is less than 30 but at least 20, so 5 rows; with startRow 30 the
        ' result is 0 and no query is run.
        Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)

        If Me.m_TopRowCount = 0 Then
          ' No records to return.
          Return
        End If

        ' The innermost TOP startRow subquery picks the IDs to skip, the middle one takes the next
        ' maxRows IDs in key order, and the outer query returns their columns. With startRow 20
        ' and maxRows 10 this yields rows 21 to 30 by AddressTypeID. All three levels must keep
        ' the same ORDER BY, or the skipped and taken sets stop lining up.
        Me.scmdbuf = "SELECT " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK) WHERE TM1.[AddressTypeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AddressTypeID]  FROM [xAddressTypes] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[AddressTypeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AddressTypeID]  FROM [xAddressTypes] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressTypeID]) ORDER BY TM1.[AddressTypeID]) ORDER BY TM1.[AddressTypeID]"
      End If
    Else
      ' A negative maxRows means no limit, so every matching row is returned in key order.
      Me.scmdbuf = "SELECT " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[AddressTypeID] "
    End If

    Me.cmxAddressTypesSelect4 = Me.connxAddressTypesSelect4.GetCommand(scmdbuf, False)


    If Me.cmxAddressTypesSelect4.IDbCommand.Parameters.Count = 0 Then
      Me.cmxAddressTypesSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If

    ' The key comes from the row that FillByAddressTypeID prepared before the scan.
    Me.cmxAddressTypesSelect4.SetParameter(0, Me.rowxAddressTypes("AddressTypeID"))
    Me.xAddressTypesSelect4 = Me.cmxAddressTypesSelect4.FetchData
    Me.RcdFound12 = 0
    Me.ScanLoadXaddresstypes()
    LoadDataXaddresstypes(maxRows)
  End Sub


  Private Sub ScanStartXaddresstypes(ByVal startRow As Int32, ByVal maxRows As Int32)
    Me.connxAddressTypesSelect4 = Me.dsDefault.GetReadOnlyConnection()
    Me.m_WhereString = ""

    If maxRows >= 0 Then
      If startRow = 0 Then
        ' With startRow 0 a plain TOP is enough. A maxRows of 0 gives TOP 0 and so an empty
        ' result.
        Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[AddressTypeID]"
      Else
        If Me.m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
          Me.sWhereSep = " WHERE "
        Else
          Me.sWhereSep = " AND "
        End If

        Dim recordCount As Integer = Me.GetInternalRecordCount()

        ' Same page-size formula as the filtered scan: 25 rows, startRow 20 and maxRows 10 give 5
        ' rows; a start past the end gives 0 and an early return.
        Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)

        If Me.m_TopRowCount = 0 Then
          ' No records to return.
          Return
        End If

        ' Same skip-then-take nesting as the filtered scan: the inner TOP startRow IDs are
        ' excluded, then the next maxRows IDs in key order are returned.
        Me.scmdbuf = "SELECT " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK) WHERE TM1.[AddressTypeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AddressTypeID]  FROM [xAddressTypes] TM1 WITH (NOLOCK) WHERE TM1.[AddressTypeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AddressTypeID]  FROM [xAddressTypes] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressTypeID]) ORDER BY TM1.[AddressTypeID]) ORDER BY TM1.[AddressTypeID]"
      End If
    Else
      ' A negative maxRows means no limit. Fill passes -1 here to load every row.
      Me.scmdbuf = "SELECT " & m_SelectString12 & " FROM [xAddressTypes] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[AddressTypeID] "
    End If

    Me.cmxAddressTypesSelect4 = Me.connxAddressTypesSelect4.GetCommand(scmdbuf, False)
    Me.xAddressTypesSelect4 = Me.cmxAddressTypesSelect4.FetchData

    Me.RcdFound12 = 0
    Me.ScanLoadXaddresstypes()
    LoadDataXaddresstypes(maxRows)
  End Sub


  Private Sub ScanNextXaddresstypes()

    ' The Read result drives HasMoreRows, which ScanLoadXaddresstypes checks before it copies
    ' values.
    Me.cmxAddressTypesSelect4.HasMoreRows = Me.xAddressTypesSelect4.Read()
    Me.RcdFound12 = 0
    Me.ScanLoadXaddresstypes()
  End Sub

  ''' <summary>
  ''' RcdFound12 is set to 1 only when a row was read. Callers reset it to 0 first.
  ''' </summary>
  Private Sub ScanLoadXaddresstypes()

    Me.Gx_mode = StatementType.Select

    If Me.cmxAddressTypesSelect4.HasMoreRows Then
      Me.RcdFound12 = 1

      Me.rowxAddressTypes("AddressTypeID") = dsDefault.Db.GetInt64(Me.xAddressTypesSelect4, 0)
      Me.rowxAddressTypes("AddressTypeName") = dsDefault.Db.GetString(Me.xAddressTypesSelect4, 1)
      Me.rowxAddressTypes("AddressTypeShow") = dsDefault.Db.GetBoolean(Me.xAddressTypesSelect4, 2)
    End If
  End Sub

  Private Sub ScanEndXaddresstypes()

    Me.xAddressTypesSelect4.Close()
    Me.dsDefault.CloseConnection(Me.connxAddressTypesSelect4)
  End Sub

  Private Sub AfterConfirmXaddresstypes()

    ' Before Delete, Insert or Update we can call the business logic from the Events.
    OnxAddressTypesUpdating(New xAddressTypesEventArgs(Me.rowxAddressTypes, Me.Gx_mode))
  End Sub

  Private Sub CreateNewRowXaddresstypes()

    Me.rowxAddressTypes = Me.xAddressTypesSet.xAddressTypes.NewxAddressTypesRow()

  End Sub

  Private Sub LoadChildXaddresstypes(ByVal startRow As Int32, ByVal maxRows As Int32)

    CreateNewRowXaddresstypes()

    ' BeginLoadData suspends constraint checking. The saved setting is restored after EndLoadData.
    Dim enforceConstraints As Boolean = xAddressTypesSet.EnforceConstraints

    Me.xAddressTypesSet.xAddressTypes.BeginLoadData()
    Me.ScanStartXaddresstypes(startRow, maxRows)
    Me.xAddressTypesSet.xAddressTypes.EndLoadData()

    xAddressTypesSet.EnforceConstraints = enforceConstraints
  End Sub

  Private Sub LoadDataXaddresstypes(ByVal maxRows As Int32)
    Dim count As Integer = 0

    If Not Me.RcdFound12 = 0 Then
      ' Copies the reader's current row into rowxAddressTypes. The loop then adds it to the table
      ' and starts a fresh detached row for the next one.
      Me.ScanLoadXaddresstypes()

      ' With maxRows set to -1, count never equals it, so the loop runs until the reader is
      ' exhausted.
      Do While Not Me.RcdFound12 = 0 AndAlso Not count = maxRows
        count += 1

        Me.LoadRowXaddresstypes()
        Me.CreateNewRowXaddresstypes()

        Me.ScanNextXaddresstypes()
      Loop
    End If

    If count > 0 Then
      Me.RcdFound12 = 1
    End If

    Me.ScanEndXaddresstypes()

    If Me.xAddressTypesSet.xAddressTypes.Count > 0 Then
      ' The loop leaves a fresh row that was never added in rowxAddressTypes. Pointing it at the
      ' last added row keeps later code on a row that belongs to the table.
      Me.rowxAddressTypes = Me.xAddressTypesSet.xAddressTypes(Me.xAddressTypesSet.xAddressTypes.Count - 1)
    End If

  End Sub

  Private Sub LoadByAddressTypeID(ByVal startRow As Int32, ByVal maxRows As Int32)

    Dim enforceConstraints As Boolean = xAddressTypesSet.EnforceConstraints

    Me.xAddressTypesSet.xAddressTypes.BeginLoadData()
    Me.ScanByAddressTypeID(startRow, maxRows)
    Me.xAddressTypesSet.xAddressTypes.EndLoadData()

    xAddressTypesSet.EnforceConstraints = enforceConstraints

    If Me.xAddressTypesSet.xAddressTypes.Count > 0 Then
      Me.rowxAddressTypes = Me.xAddressTypesSet.xAddressTypes(Me.xAddressTypesSet.xAddressTypes.Count - 1)
    End If
  End Sub

  Private Sub AddRowXaddresstypes()

    Me.xAddressTypesSet.xAddressTypes.AddxAddressTypesRow(Me.rowxAddressTypes)
  End Sub

  ''' <summary>
  ''' Represents the method that handles the <see cref="xAddressTypesUpdated"/> and <see cref="xAddressTypesUpdating"/> events of the <see cref="xAddressTypesDataAdapter"/>
  ''' </summary>
  ''' <param name="sender">The source of the event.</param>
  ''' <param name="e">A <see cref="xAddressTypesEventArgs"/> that contains the event data.</param>
  Public Delegate Sub xAddressTypesUpdateEventHandler(ByVal sender As Object, ByVal e As xAddressTypesEventArgs)

  ''' <summary>
  ''' Raised after a Insert, Update, or Delete operation.
  ''' </summary>
  Public Event xAddressTypesUpdated As xAddressTypesUpdateEventHandler

  ''' <summary>
  ''' Raises the xAddressTypesUpdated event.
  ''' </summary>
  ''' <param name="e">A <see cref="xAddressTypesEventArgs"/> that contains the event data.</param>
  Private Sub OnxAddressTypesUpdated(ByVal e As xAddressTypesEventArgs)
    RaiseEvent xAddressTypesUpdated(Me, e)
  End Sub

  ''' <summary>
  ''' Raised before a Insert, Update, or Delete operation.
  ''' </summary>
  Public Event xAddressTypesUpdating As xAddressTypesUpdateEventHandler

  ''' <summary>
  ''' Raises the xAddressTypesUpdating event.
  ''' </summary>
  ''' <param name="e">A <see cref="xAddressTypesEventArgs"/> that contains the event data.</param>
  Private Sub OnxAddressTypesUpdating(ByVal e As xAddressTypesEventArgs)
    RaiseEvent xAddressTypesUpdating(Me, e)
  End Sub

  ''' <summary>
  ''' Provides data for the xAddressTypesUpdated and xAddressTypesUpdating events. Supports cancelation of xAddressTypesUpdating event. 
  ''' </summary>
  Public Class xAddressTypesEventArgs
    Inherits System.EventArgs

    Private m_statementType As StatementType
    Private m_dataRow As xAddressTypesDataSet.xAddressTypesRow

    ''' <summary>
    ''' Initializes a new instance of the <see cref="xAddressTypesEventArgs"/> class.
    ''' </summary>
    ''' <param name="row">A <see cref="xAddressTypesDataSet.xAddressTypesRow"/> being updated.</param>
    ''' <param name="statementType">One of the <see cref="StatementType"/> values that specifies the type of query executed.</param>
    Public Sub New(ByVal row As xAddressTypesDataSet.xAddressTypesRow, ByVal statementType As StatementType)
      m_dataRow = row
      m_statementType = statementType
    End Sub

    ''' <summary>
    ''' Gets the type of statement being executed.
    ''' </summary>
    ''' <value>The type of statement being executed.</value>
    ''' <returns>A <see cref="StatementType"/> value.</returns>
    Public ReadOnly Property StatementType() As StatementType
      Get
        Return Me.m_statementType
      End Get
    End Property

    ''' <summary>
    ''' Gets or sets the <see cref="xAddressTypesDataSet.xAddressTypesRow">xAddressTypesRow</see> being updated.
    ''' </summary>
    ''' <value>The <see cref="xAddressTypesDataSet.xAddressTypesRow">xAddressTypesRow</see> being updated.</value>
    ''' <returns>The <see cref="xAddressTypesDataSet.xAddressTypesRow">xAddressTypesRow</see> being updated.</returns>
    Public Property Row() As xAddressTypesDataSet.xAddressTypesRow
      Get
        Return Me.m_dataRow
      End Get
      Set(ByVal value As xAddressTypesDataSet.xAddressTypesRow)
        Me.m_dataRow = value
      End Set
    End Property
  End Class

  <Serializable()>
  Public Class xAddressTypesNotFoundException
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

  <Serializable()>
  Public Class xAddressTypesDataLockedException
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

  <Serializable()>
  Public Class xAddressTypesDataChangedException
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

  <Serializable()>
  Public Class xAddressesInvalidDeleteException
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

  Protected Sub Cleanup()

    ' Called from every Finally. The next public call builds a new store in InitializeMembers.
    Me.dsDefault.Dispose()

  End Sub

  Private Sub Initialize()

    Me.resourceManager = Deklarit.Utils.ResourceManager.Instance
    Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

    Me.RcdFound12 = 0
    Me.scmdbuf = ""
    Me.recordCount = 0
    Me._Gxremove = False
    Me.m__AddressTypeNameOriginal = New Object
    Me.m__AddressTypeShowOriginal = New Object
    Me.IsModified = 0
    Me.m_WhereString = ""
    Me.sWhereSep = ""
    Me.m_TopRowCount = 0
    ' When no transaction was assigned, one stored in the thread's named data slot is picked up,
    ' so work started by other code on the same thread joins it.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
      Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), _
       IDbTransaction)
    End If

  End Sub

End Class
