' Loads rows of the xCompanyTypes table (CompanyTypeID, CompanyTypeName, CompanyTypeShow) into a
' typed xCompanyTypesDataSet and writes added, changed and deleted rows back to SQL Server. Each
' public operation first calls InitializeMembers, which creates a fresh DataStore, and ends with
' Cleanup, which disposes it, so the adapter can be reused between calls. Reads run as a scan: a
' ScanStart or ScanByCompanyTypeID step builds the SQL and opens a reader, ScanLoad copies the
' current record into the shared rowxCompanyTypes, LoadData adds that row and advances with
' ScanNext, and ScanEnd closes the reader. Writes run in one transaction in Update. For each
' changed row, ReadRow captures the original values, a locking re-read checks that the stored row
' still matches them, the xCompanyTypesUpdating event fires, the statement runs, and then
' xCompanyTypesUpdated fires. The private steps pass their state through fields: the current row,
' Gx_mode and the RcdFound6 found flag.
Option Strict On
Option Explicit On 

Imports System
Imports System.Resources
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.Common

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class xCompanyTypesDataAdapter
  Implements System.Data.IDataAdapter, IxCompanyTypesDataAdapter

#Region "Members / InitializeMembers"

#Region "Members"
  ''' <summary>
  ''' Typed dataset that every load and update step reads from and writes into. Callers replace it
  ''' right after InitializeMembers with the dataset they passed in.
  ''' </summary>
  Private xCompanyTypesSet As xCompanyTypesDataSet
  ''' <summary>
  ''' Passed to GetReadWriteConnection in Update. If it is unset or has lost its connection,
  ''' Initialize takes it from the thread's named data slot.
  ''' </summary>
  Private daCurrentTransaction As IDbTransaction
  ''' <summary>
  ''' Row that the private steps share. Scans fill it before it is added to the table, and Update
  ''' points it at each changed row in turn.
  ''' </summary>
  Private rowxCompanyTypes As xCompanyTypesDataSet.xCompanyTypesRow
  ''' <summary>
  ''' Created lazily by GetFillParameters. A value in element 0 makes the parameterless typed Fill
  ''' load that single ID.
  ''' </summary>
  Private fillDataParameters As DbParameter()

  ''' <summary>
  ''' Column list in the order that ScanLoad reads by ordinal: 0 is the ID, 1 is the name and 2 is
  ''' the show flag.
  ''' </summary>
  Private ReadOnly m_SelectString6 As String = "TM1.[CompanyTypeID], " + _
                                      "TM1.[CompanyTypeName], " + _
                                      "TM1.[CompanyTypeShow]"


  Public Event xCompanyTypesUpdated As xCompanyTypesUpdateEventHandler
  Public Event xCompanyTypesUpdating As xCompanyTypesUpdateEventHandler

  ''' <summary>
  ''' Set to 1 when the current scan position or key lookup produced a record and 0 when it did not.
  ''' LoadData and FillByCompanyTypeID branch on it.
  ''' </summary>
  Private RcdFound6 As Short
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
  Private connxCompanyTypesSelect1 As ReadOnlyConnection
  Private cmxCompanyTypesSelect1 As ReadOnlyCommand
  Private xCompanyTypesSelect1 As IDataReader
  Private connDefault As ReadWriteConnection
  Private connxCompanyTypesSelect4 As ReadOnlyConnection
  Private cmxCompanyTypesSelect4 As ReadOnlyCommand
  Private xCompanyTypesSelect4 As IDataReader
  ''' <summary>
  ''' Statement kind for the current row. It decides whether the concurrency check runs (it is
  ''' skipped for Insert) and is passed to the Updating event.
  ''' </summary>
  Private Gx_mode As StatementType
  Private sMode6 As StatementType
  ''' <summary>
  ''' Original name and show values of the row being written. The concurrency check compares them
  ''' with what is stored in the database.
  ''' </summary>
  Private m__CompanyTypeNameOriginal As Object
  Private m__CompanyTypeShowOriginal As Object
#End Region

  ''' <summary>
  ''' Resets per-operation state and opens a new DataStore. It must run before any connection is
  ''' requested, because Cleanup disposes the previous store.
  ''' </summary>
  Private Sub InitializeMembers()
      Me.xCompanyTypesSet = New xCompanyTypesDataSet()

      Me.Initialize()

      ' Connects through the SqlClient provider with the configured connection string, and uses
      ' the same transaction slot name that Initialize reads from.
      dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName) ' Creates the data store instance
  End Sub

#End Region

#Region "Transaction"

  Public Property Transaction() As IDbTransaction
      Get
          Return Me.daCurrentTransaction
      End Get
      Set(ByVal Value As System.Data.IDbTransaction)
          Me.daCurrentTransaction = Value
      End Set
  End Property

#End Region

#Region "IDataAdapter Implementation"

  ''' <summary>
  ''' Fixed at Passthrough. The setter discards any value assigned to it.
  ''' </summary>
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

  ''' <summary>
  ''' Returns a new, empty collection on each call. Mappings added to it are not kept.
  ''' </summary>
  Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
      Get
          Dim result As New DataTableMappingCollection()
          Return result
      End Get
  End Property

  ''' <summary>
  ''' Returns the dataset's existing tables without changing its schema. schemaType is not used.
  ''' </summary>
  Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
      Dim result(dataSet.Tables.Count - 1) As DataTable
      dataSet.Tables.CopyTo(result, 0)
      Return result
  End Function

#End Region

#Region "Fill*"

  ''' <summary>
  ''' Reads the key from the record and loads that single row. A missing column or a DBNull value
  ''' makes the conversion to Long throw.
  ''' </summary>
  Public Overridable Function Fill(ByVal dataSet As xCompanyTypesDataSet, ByVal dataRecord As IDataRecord) As Integer
      Return Me.Fill(dataSet, CType(dataRecord.Item("CompanyTypeID"), Long))
  End Function

  Public Overridable Function Fill(ByVal dataSet As xCompanyTypesDataSet, ByVal dataRecord As DataRow) As Integer
      Return Me.Fill(dataSet, CType(dataRecord.Item("CompanyTypeID"), Long))
  End Function

  ''' <summary>
  ''' Loads one row by key and returns the number of rows it added. For example, a table that
  ''' already holds 3 rows and gains 1 returns 1. If the key matches nothing, it throws the
  ''' not-found exception.
  ''' </summary>
  Public Overridable Function Fill(ByVal dataSet As xCompanyTypesDataSet, ByVal companyTypeID As Long) As Integer Implements IxCompanyTypesDataAdapter.Fill
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      If Not Me.FillByCompanyTypeID(dataSet, companyTypeID) Then
          Throw New xCompanyTypesNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCompanyTypes")))
      End If
      Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function ' Fill

  ''' <summary>
  ''' Without a fill parameter it loads every row in ID order (startRow 0, maxRows -1 means no
  ''' limit) and returns how many rows were added.
  ''' </summary>
  Public Overridable Function Fill(ByVal dataSet As xCompanyTypesDataSet) As Integer Implements IxCompanyTypesDataAdapter.Fill
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
          ' Once GetFillParameters has been called and a value set, Fill loads only the row whose ID
          ' is in parameter 0. Its Value must convert to text that parses as a Long, or this throws.
          Return Me.Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
      End If
      Try
          ' Must come before the dataset is assigned, because InitializeMembers replaces
          ' xCompanyTypesSet with a new dataset.
          Me.InitializeMembers()
          Me.xCompanyTypesSet = dataSet
          Me.LoadChildXcompanytypes(0, -1)
          ' Marks the loaded rows as Unchanged, so that a later Update does not treat them as
          ' inserts.
          dataSet.AcceptChanges()
      Finally
          Me.Cleanup()
      End Try
      Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function ' Fill

  ''' <summary>
  ''' Returns True when the key was found. The blank row created here carries the key into
  ''' ScanByCompanyTypeID as its query parameter, and is added to the table only if a record is read
  ''' into it.
  ''' </summary>
  Public Overridable Function FillByCompanyTypeID(ByVal dataSet As xCompanyTypesDataSet, ByVal companyTypeID As Long) As Boolean Implements IxCompanyTypesDataAdapter.FillByCompanyTypeID
      Me.InitializeMembers()
      Me.xCompanyTypesSet = dataSet
      Me.rowxCompanyTypes = xCompanyTypesSet.xCompanyTypes.NewxCompanyTypesRow()

      Me.rowxCompanyTypes.CompanyTypeID = companyTypeID
      Try
          Me.LoadByCompanyTypeID(0, -1)
          dataSet.AcceptChanges()
      Finally
          Me.Cleanup()
      End Try
      If Me.RcdFound6 = 0 Then Return False
      Return True
  End Function ' FillByPrimaryKey

  ''' <summary>
  ''' A typed dataset is filled directly. Any other dataset receives the rows through Merge from a
  ''' new typed set, and the result is then that set's total row count.
  ''' </summary>
  Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxCompanyTypesDataAdapter.Fill
      Me.xCompanyTypesSet = TryCast(dataSet, xCompanyTypesDataSet)
      If (Not (Me.xCompanyTypesSet) Is Nothing) Then
          Return Me.Fill(Me.xCompanyTypesSet)
      Else
          Me.xCompanyTypesSet = New xCompanyTypesDataSet()
          Me.Fill(Me.xCompanyTypesSet)
          dataSet.Merge(Me.xCompanyTypesSet)
          Return xCompanyTypesSet.Tables(0).Rows.Count
      End If
  End Function

  ''' <summary>
  ''' Loads up to maxRows rows after skipping startRow rows in ID order. For example, startRow 20
  ''' and maxRows 10 load the rows in positions 21 to 30. The return value is the number of rows
  ''' added.
  ''' </summary>
  Public Overridable Function FillPage(ByVal dataSet As xCompanyTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxCompanyTypesDataAdapter.FillPage
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      Me.InitializeMembers()
      Me.xCompanyTypesSet = dataSet
      Try
          Me.LoadChildXcompanytypes(startRow, maxRows)
          dataSet.AcceptChanges()
      Finally
          Me.Cleanup()
      End Try
      Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function ' FillPage

#End Region

#Region "Count-Record"

  ''' <summary>
  ''' Counts all rows in the table on a fresh DataStore and disposes the store afterwards.
  ''' </summary>
  Public Overridable Function GetRecordCount() As Integer Implements IxCompanyTypesDataAdapter.GetRecordCount
      Try
          Me.InitializeMembers()
          Return Me.GetInternalRecordCount()
      Finally
          Me.Cleanup()
      End Try
  End Function

  ''' <summary>
  ''' Opens its own read-only connection, separate from the scan connection. The paging branches
  ''' call it while a scan connection is already held, and it closes its connection before
  ''' returning.
  ''' </summary>
  Private Function GetInternalRecordCount() As Integer
      connxCompanyTypesSelect1 = dsDefault.GetReadOnlyConnection()
      cmxCompanyTypesSelect1 = connxCompanyTypesSelect1.GetCommand("SELECT COUNT(*) FROM [xCompanyTypes] WITH (NOLOCK) ", False)
      xCompanyTypesSelect1 = cmxCompanyTypesSelect1.FetchData()
      ' A DBNull result is reported as 0 rows.
      If xCompanyTypesSelect1.IsDBNull(0) Then
          recordCount = 0
      Else
          recordCount = xCompanyTypesSelect1.GetInt32(0)
      End If
      xCompanyTypesSelect1.Close()

      dsDefault.CloseConnection(connxCompanyTypesSelect1)

      Return recordCount
  End Function ' GetInternalRecordCount

#End Region

#Region "GetFillParameters"

  ''' <summary>
  ''' Builds the single Int64 parameter named CompanyTypeID once, then returns the same array on
  ''' later calls. A value a caller sets on element 0 therefore steers the next parameterless Fill.
  ''' </summary>
  Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters

      If (fillDataParameters Is Nothing) Then

          Dim dbProvider As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
          Dim p1 As DbParameter = dbProvider.CreateParameter()
          p1.ParameterName = "CompanyTypeID"
          p1.DbType = DbType.Int64

          Me.fillDataParameters = New DbParameter() {p1}
      End If
      Return Me.fillDataParameters
  End Function

#End Region

#Region "Update"

  ''' <summary>
  ''' Writes every row for which Helpers.IsRowChanged is true, inside one transaction, and always
  ''' returns 0. Any exception rolls the whole batch back and is rethrown. The dataset is marked
  ''' accepted only after a successful commit.
  ''' </summary>
  Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxCompanyTypesDataAdapter.Update
      Me.InitializeMembers()
      Me.xCompanyTypesSet = TryCast(dataSet, xCompanyTypesDataSet)
      ' Gets the connection before the dataset type is checked, so the non-typed branch below
      ' still goes through Cleanup.
      connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
      If Not Me.xCompanyTypesSet Is Nothing Then
          Try
              connDefault.BeginTransaction()
              Dim row As xCompanyTypesDataSet.xCompanyTypesRow
              For Each row In xCompanyTypesSet.xCompanyTypes
                  Me.rowxCompanyTypes = row
                  If Helpers.IsRowChanged(Me.rowxCompanyTypes) Then
                      ' Must run before the branch below, because it sets Gx_mode and _Gxremove
                      ' and, for deleted rows, replaces rowxCompanyTypes with a clone.
                      Me.ReadRowXcompanytypes()
                      If Me.rowxCompanyTypes.RowState = DataRowState.Added Then
                          Me.InsertXcompanytypes()
                      Else
                          If Me._Gxremove Then
                              Me.Delete()
                          Else
                              Me.UpdateXcompanytypes()
                          End If
                      End If
                  End If
              Next
              connDefault.Commit()
              dataSet.AcceptChanges()

          Catch ex As Exception
              connDefault.Rollback()
              Throw ex
          Finally
              Me.Cleanup()
          End Try
      Else
          Cleanup()
          Throw New ArgumentException(resourceManager.GetString("nulldset"))
      End If
      Return 0
  End Function

#Region "LoadRow"
  Private Sub LoadRowXcompanytypes()
      Me.AddRowXcompanytypes()
  End Sub ' LoadRowXcompanytypes
#End Region

#Region "Read/Check/Insert/Update/Delete-Table xCompanyTypes"

  ''' <summary>
  ''' Records the statement kind and the values that the concurrency check compares. Added rows have
  ''' no original version, so their current values are stored instead. The insert path skips the
  ''' comparison anyway.
  ''' </summary>
  Private Sub ReadRowXcompanytypes()
      Me.Gx_mode = Utils.Mode.FromRowState(Me.rowxCompanyTypes.RowState)
      If (Me.rowxCompanyTypes.RowState <> DataRowState.Added) Then
          Me.m__CompanyTypeNameOriginal = Me.rowxCompanyTypes("CompanyTypeName", DataRowVersion.Original)
          Me.m__CompanyTypeShowOriginal = Me.rowxCompanyTypes("CompanyTypeShow", DataRowVersion.Original)

      Else
          Me.m__CompanyTypeNameOriginal = Me.rowxCompanyTypes("CompanyTypeName")
          Me.m__CompanyTypeShowOriginal = Me.rowxCompanyTypes("CompanyTypeShow")

      End If
      Me._Gxremove = (Me.rowxCompanyTypes.RowState = DataRowState.Deleted)

      If Me._Gxremove Then
          ' A deleted DataRow refuses reads of its current values. The clone of its original
          ' version lets Delete and the events still read CompanyTypeID.
          Me.rowxCompanyTypes = CType(DataSetUtil.CloneOriginalDataRow(rowxCompanyTypes), xCompanyTypesDataSet.xCompanyTypesRow)
      End If
  End Sub


#Region "Get-By-PrimaryKey"
  ' Read By PrimaryKey: CompanyTypeID
  Private Sub GetByPrimaryKey()
      Dim connxCompanyTypes As ReadOnlyConnection
      Dim cmxCompanyTypes As ReadOnlyCommand

      connxCompanyTypes = Me.dsDefault.GetReadOnlyConnection()
      ' Single-row lookup by key. RcdFound6 becomes 1 and the row's fields are overwritten when
      ' the record exists, and 0 otherwise.
      cmxCompanyTypes = connxCompanyTypes.GetCommand("SELECT [CompanyTypeID], [CompanyTypeName], [CompanyTypeShow] FROM [xCompanyTypes] WITH (" & "NOLOCK" & ") WHERE [CompanyTypeID] = @CompanyTypeID ", False)
      If cmxCompanyTypes.IDbCommand.Parameters.Count = 0 Then
          cmxCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
      End If
      cmxCompanyTypes.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeID"))
      Dim xCompanyTypesRecord As IDataReader = cmxCompanyTypes.FetchData()
      If cmxCompanyTypes.HasMoreRows Then
          Me.RcdFound6 = 1
          Me.rowxCompanyTypes("CompanyTypeID") = Me.dsDefault.Db.GetInt64(xCompanyTypesRecord, 0)
          Me.rowxCompanyTypes("CompanyTypeName") = Me.dsDefault.Db.GetString(xCompanyTypesRecord, 1)
          Me.rowxCompanyTypes("CompanyTypeShow") = Me.dsDefault.Db.GetBoolean(xCompanyTypesRecord, 2)
          Me.sMode6 = Me.Gx_mode
          Me.Gx_mode = StatementType.Select
          Me.Gx_mode = Me.sMode6
      Else
          Me.RcdFound6 = 0
      End If
      xCompanyTypesRecord.Close()

      Me.dsDefault.CloseConnection(connxCompanyTypes)
  End Sub
#End Region

#Region "CheckOptimisticConcurrency"
  ''' <summary>
  ''' Re-reads the stored row with UPDLOCK on the write connection. The lock lasts for the rest of
  ''' the transaction, so no other writer can change the row between this check and the write. A
  ''' locked row throws the locked exception. A missing row, or a name or show value that differs
  ''' from the captured originals, throws the changed exception.
  ''' </summary>
  Private Sub CheckOptimisticConcurrencyXcompanytypes()
      If Not ((Me.Gx_mode = StatementType.Insert)) Then
          Dim cmdOptimisticConcurrencyxCompanyTypes As ReadWriteCommand
          cmdOptimisticConcurrencyxCompanyTypes = Me.connDefault.GetCommand("SELECT [CompanyTypeID], [CompanyTypeName], [CompanyTypeShow] FROM [xCompanyTypes] WITH (UPDLOCK) WHERE [CompanyTypeID] = @CompanyTypeID ", False)
          If cmdOptimisticConcurrencyxCompanyTypes.IDbCommand.Parameters.Count = 0 Then
              cmdOptimisticConcurrencyxCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
          End If
          cmdOptimisticConcurrencyxCompanyTypes.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeID"))

          Dim xCompanyTypesReader As IDataReader = cmdOptimisticConcurrencyxCompanyTypes.FetchData()
          If cmdOptimisticConcurrencyxCompanyTypes.Locked Then
              xCompanyTypesReader.Close()
              Throw New xCompanyTypesDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xCompanyTypes")))
          End If


          ' OrElse stops at a missing row, so no column is read from an empty reader in that case.
          If Not (cmdOptimisticConcurrencyxCompanyTypes.HasMoreRows) OrElse ( _
          Not (StringUtil.ObjectStringEquals(Me.m__CompanyTypeNameOriginal, Me.dsDefault.Db.GetString(xCompanyTypesReader, 1)))) OrElse ( _
          Not (Me.m__CompanyTypeShowOriginal.Equals(Me.dsDefault.Db.GetBoolean(xCompanyTypesReader, 2)))) Then
              xCompanyTypesReader.Close()
              Throw New xCompanyTypesDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xCompanyTypes")))
          End If
          xCompanyTypesReader.Close()
      End If
  End Sub
#End Region

#Region "Insert"
  ''' <summary>
  ''' The concurrency call returns at once here, because Gx_mode is Insert for added rows. The ID is
  ''' generated by the database.
  ''' </summary>
  Private Sub InsertXcompanytypes()
      CheckOptimisticConcurrencyXcompanytypes()
      AfterConfirmXcompanytypes()
      Const cmdStr As String = ("INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES (@CompanyTypeName, @CompanyTypeShow); SELECT SCOPE_IDENTITY()")
      Dim cmdInsertxCompanyTypes As ReadWriteCommand = Me.connDefault.GetCommand(cmdStr, False)
      If cmdInsertxCompanyTypes.IDbCommand.Parameters.Count = 0 Then
          cmdInsertxCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeName", DbType.AnsiString, 50))
          cmdInsertxCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeShow", DbType.Boolean))
      End If
      cmdInsertxCompanyTypes.ErrorMask = cmdInsertxCompanyTypes.ErrorMask Or ErrorMask.ReturnNullOnConstraintError

      cmdInsertxCompanyTypes.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeName"))
      cmdInsertxCompanyTypes.SetParameter(1, Me.rowxCompanyTypes("CompanyTypeShow"))
      Dim xCompanyTypesRecord As IDataReader = cmdInsertxCompanyTypes.FetchData()
      ' SCOPE_IDENTITY() returns a decimal. It is converted and written into the row so that the
      ' new key appears in the dataset after the commit.
      Me.rowxCompanyTypes.CompanyTypeID = CType(xCompanyTypesRecord.GetDecimal(0), Long)
      xCompanyTypesRecord.Close()
      Me.OnxCompanyTypesUpdated(New xCompanyTypesEventArgs(Me.rowxCompanyTypes, StatementType.Insert))
      Me.EndLevelXcompanytypes()
  End Sub
#End Region

#Region "Update"
  ''' <summary>
  ''' Checks concurrency first, then raises Updating, and sets the name and show flag by key. The
  ''' parameter order matches the placeholders: name, show, ID.
  ''' </summary>
  Private Sub UpdateXcompanytypes()
      CheckOptimisticConcurrencyXcompanytypes()
      AfterConfirmXcompanytypes()
      Const cmdStr As String = "UPDATE [xCompanyTypes] SET [CompanyTypeName]=@CompanyTypeName, [CompanyTypeShow]=@CompanyTypeShow  WHERE [CompanyTypeID] = @CompanyTypeID"

      Dim cmdUpdatexCompanyTypes As ReadWriteCommand = Me.connDefault.GetCommand(cmdStr, False)
      If cmdUpdatexCompanyTypes.IDbCommand.Parameters.Count = 0 Then
          cmdUpdatexCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeName", DbType.AnsiString, 50))
          cmdUpdatexCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeShow", DbType.Boolean))
          cmdUpdatexCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
      End If

      cmdUpdatexCompanyTypes.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeName"))
      cmdUpdatexCompanyTypes.SetParameter(1, Me.rowxCompanyTypes("CompanyTypeShow"))
      cmdUpdatexCompanyTypes.SetParameter(2, Me.rowxCompanyTypes("CompanyTypeID"))
      cmdUpdatexCompanyTypes.ExecuteStmt()
      Me.OnxCompanyTypesUpdated(New xCompanyTypesEventArgs(Me.rowxCompanyTypes, StatementType.Update))
      Me.EndLevelXcompanytypes()
  End Sub
#End Region

#Region "Delete"
  ''' <summary>
  ''' Sets the mode to Delete before the concurrency check so that the check runs. A foreign key
  ''' failure is reported through the command's ForeignKeyError flag instead of stopping at once.
  ''' </summary>
  Private Sub Delete()
      Me.Gx_mode = StatementType.Delete
      CheckOptimisticConcurrencyXcompanytypes()
      AfterConfirmXcompanytypes()
      Const cmdStr As String = "DELETE FROM [xCompanyTypes]  WHERE [CompanyTypeID] = @CompanyTypeID"

      Dim cmdDeletexCompanyTypes As ReadWriteCommand = Me.connDefault.GetCommand(cmdStr, False)
      If cmdDeletexCompanyTypes.IDbCommand.Parameters.Count = 0 Then
          cmdDeletexCompanyTypes.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
      End If
      cmdDeletexCompanyTypes.ErrorMask = cmdDeletexCompanyTypes.ErrorMask Or ErrorMask.ForeignKeyError
      cmdDeletexCompanyTypes.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeID"))
      cmdDeletexCompanyTypes.ExecuteStmt()
      If cmdDeletexCompanyTypes.ForeignKeyError Then
          ' Turns a foreign key failure into a specific exception when an xCompanies row still
          ' refers to this type.
          CheckDeleteErrorsXcompanytypes()
      End If
      Me.OnxCompanyTypesUpdated(New xCompanyTypesEventArgs(Me.rowxCompanyTypes, StatementType.Delete))
      ' Deletes the cloned row made in ReadRow, not the row that Update is iterating over.
      Me.rowxCompanyTypes.Delete()
      sMode6 = Me.Gx_mode
      Me.Gx_mode = StatementType.Delete
      Me.EndLevelXcompanytypes()
      Me.Gx_mode = sMode6
  End Sub
#End Region

#Region "CheckDeleteErrors"
  ''' <summary>
  ''' Looks for one xCompanies row that references the key being deleted. If one is found, it closes
  ''' the reader and connection, then throws the invalid-delete exception. Otherwise it returns
  ''' normally.
  ''' </summary>
  Private Sub CheckDeleteErrorsXcompanytypes()
      Dim connxCompanies As ReadOnlyConnection
      Dim cmxCompanies As ReadOnlyCommand
      connxCompanies = Me.dsDefault.GetReadOnlyConnection()
      cmxCompanies = connxCompanies.GetCommand("SELECT TOP 1 [CompanyID] FROM [xCompanies] WITH (" & "NOLOCK" & ") WHERE [CompanyTypeID] = @CompanyTypeID ", False)
      If cmxCompanies.IDbCommand.Parameters.Count = 0 Then
          cmxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
      End If
      cmxCompanies.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeID"))

      Dim xCompaniesReader As IDataReader = cmxCompanies.FetchData()
      If cmxCompanies.HasMoreRows Then
          xCompaniesReader.Close()
          Me.dsDefault.CloseConnection(connxCompanies)
          Throw New xCompaniesInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xCompanies"))
      End If
      xCompaniesReader.Close()
      Me.dsDefault.CloseConnection(connxCompanies)
  End Sub
#End Region

#Region "EndLevel"
  Private Sub EndLevelXcompanytypes()
      Me.IsModified = 0
  End Sub
#End Region

#End Region

#End Region

#Region "Load-Selects"

#Region "Select-By-Primary-Keys"
  ' SELECT BY CompanyTypeID
  Private Sub ScanByCompanyTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
      ' Key lookup used by FillByCompanyTypeID. The parameter value comes from rowxCompanyTypes,
      ' so that row must already hold the wanted ID.
      Me.connxCompanyTypesSelect4 = Me.dsDefault.GetReadOnlyConnection()
      Me.m_WhereString = " WHERE TM1.[CompanyTypeID] = @CompanyTypeID"

      ' A maxRows of 0 or more pages the result. A negative value selects all matching rows.
      If (maxRows >= 0) Then
          If startRow = 0 Then
              scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID]"
          Else
              ' sWhereSep joins the skip condition to the WHERE clause. Because the key filter is
              ' present here, it is " AND ".
              If (Me.m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                  sWhereSep = " WHERE "
              Else
                  sWhereSep = " AND "
              End If
              Dim recordCount As Integer = Me.GetInternalRecordCount()

              ' Number of rows the page can hold. For example, with 25 rows in total, startRow 20
              ' and maxRows 10 give 5, and startRow 30 gives 0. The count covers the whole table,
              ' not only the rows matching the filter.
              Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
              ' An empty page returns before any reader is opened, so no rows are added.
              If m_TopRowCount = 0 Then Exit Sub

              ' The inner NOT IN drops the first startRow IDs, TOP maxRows takes the next IDs in
              ' ID order, and the outer query returns their columns.
              scmdbuf = "SELECT " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & " WHERE TM1.[CompanyTypeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & "" & Me.sWhereSep & "TM1.[CompanyTypeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID]) ORDER BY TM1.[CompanyTypeID]) ORDER BY TM1.[CompanyTypeID]"
          End If

      Else
          scmdbuf = "SELECT " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID] "
      End If
      cmxCompanyTypesSelect4 = connxCompanyTypesSelect4.GetCommand(scmdbuf, False)
      If Me.cmxCompanyTypesSelect4.IDbCommand.Parameters.Count = 0 Then
          Me.cmxCompanyTypesSelect4.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
      End If
      Me.cmxCompanyTypesSelect4.SetParameter(0, Me.rowxCompanyTypes("CompanyTypeID"))
      Me.xCompanyTypesSelect4 = Me.cmxCompanyTypesSelect4.FetchData()
      ' Cleared so that ScanLoad alone decides whether the first record exists.
      Me.RcdFound6 = 0

      Me.ScanLoadXcompanytypes()

      Me.LoadDataXcompanytypes(maxRows)

  End Sub ' ScanByCompanyTypeID

#End Region

#Region "Select-Initial-Start"
' SELECT START
Private Sub ScanStartXcompanytypes(ByVal startRow As Integer, ByVal maxRows As Integer)
' Full-table scan used by Fill and FillPage. The paging rules are the same as in
' ScanByCompanyTypeID, with no filter.
Me.connxCompanyTypesSelect4 = Me.dsDefault.GetReadOnlyConnection()
Me.m_WhereString = ""
If (maxRows >= 0) Then
	If startRow = 0 Then
		SCmdBuf = "SELECT TOP " & maxRows.ToString() & "  " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID]"
	Else
		If (Me.m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
			sWhereSep = " WHERE "
		Else
			sWhereSep = " AND "
		End If
		Dim recordCount As Integer = Me.GetInternalRecordCount()

		' Same page-size rule as the key scan. For example, 8 rows, startRow 5 and maxRows 10 give
		' 3.
		Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
		If m_TopRowCount = 0 Then Exit Sub
		' With no filter, the skip subquery begins its own WHERE clause.
		SCmdBuf = "SELECT " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & " WHERE TM1.[CompanyTypeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & " WHERE TM1.[CompanyTypeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID]) ORDER BY TM1.[CompanyTypeID]) ORDER BY TM1.[CompanyTypeID]"
	End If
Else
	SCmdBuf = "SELECT " + m_SelectString6 & " FROM [xCompanyTypes] TM1 WITH (" & "NOLOCK" & ")" & Me.m_WhereString & " ORDER BY TM1.[CompanyTypeID] "
End If
cmxCompanyTypesSelect4 = connxCompanyTypesSelect4.GetCommand(SCmdBuf, False)
Me.xCompanyTypesSelect4 = cmxCompanyTypesSelect4.FetchData()
Me.RcdFound6 = 0

Me.ScanLoadXcompanytypes()

Me.LoadDataXcompanytypes(maxRows)
End Sub ' ScanStart
#End Region

#Region "Select-Next"
Private Sub ScanNextXcompanytypes()
' Moves the reader to the next record. The flag it sets is the one ScanLoad checks.
Me.cmxCompanyTypesSelect4.HasMoreRows = Me.xCompanyTypesSelect4.Read()
Me.RcdFound6 = 0

Me.ScanLoadXcompanytypes()
End Sub ' ScanNext
#End Region

#Region "Load-Record"
''' <summary>
''' Copies the reader's current record into rowxCompanyTypes by ordinal and sets RcdFound6. When the
''' reader is exhausted, the row is left untouched and RcdFound6 stays 0.
''' </summary>
Private Sub ScanLoadXcompanytypes()
Me.Gx_mode = StatementType.Select
If cmxCompanyTypesSelect4.HasMoreRows Then
	Me.RcdFound6 = 1
	Me.rowxCompanyTypes("CompanyTypeID") = Me.dsDefault.db.GetInt64(xCompanyTypesSelect4, 0)
	Me.rowxCompanyTypes("CompanyTypeName") = Me.dsDefault.db.GetString(xCompanyTypesSelect4, 1)
	Me.rowxCompanyTypes("CompanyTypeShow") = Me.dsDefault.db.GetBoolean(xCompanyTypesSelect4, 2)
End If
End Sub ' ScanLoad
#End Region

#Region "End-Select"
Private Sub ScanEndXcompanytypes()
xCompanyTypesSelect4.Close()
Me.dsDefault.CloseConnection(connxCompanyTypesSelect4)
End Sub ' ScanEnd	
#End Region

#Region "AfterConfirm"
''' <summary>
''' Raises Updating with the row and mode just before a write statement runs. An exception thrown by
''' a handler aborts the Update and rolls it back.
''' </summary>
Private Sub AfterConfirmXcompanytypes()
Me.OnxCompanyTypesUpdating(New xCompanyTypesEventArgs(Me.rowxCompanyTypes, Me.Gx_mode))
End Sub
#End Region

#Region "Create-Data-Row"

''' <summary>
''' Gives the next scanned record a new detached row to fill.
''' </summary>
Private Sub CreateNewRowXcompanytypes()
Me.rowxCompanyTypes = xCompanyTypesSet.xCompanyTypes.NewxCompanyTypesRow()
End Sub
#End Region

#Region "Children"
''' <summary>
''' Prepares the first blank row, then runs the full-table scan with BeginLoadData suspending
''' notifications and constraints. The dataset's EnforceConstraints setting is restored afterwards.
''' </summary>
Private Sub LoadChildXcompanytypes(ByVal startRow As Integer, ByVal maxRows As Integer)
  Me.CreateNewRowXcompanytypes()
Dim oldsEC As Boolean
oldsEC = xCompanyTypesSet.EnforceConstraints
Me.xCompanyTypesSet.xCompanyTypes.BeginLoadData()
Me.ScanStartXcompanytypes(startRow, maxRows)
Me.xCompanyTypesSet.xCompanyTypes.EndLoadData()
Me.xCompanyTypesSet.EnforceConstraints = oldsEC
End Sub
#End Region

#Region "LoadData"
''' <summary>
''' Adds rows until the reader runs out or count reaches maxRows. A negative maxRows never equals
''' count, so every row is loaded. For example, maxRows 2 over 5 records adds 2 rows and then closes
''' the reader.
''' </summary>
Private Sub LoadDataXcompanytypes(ByVal maxRows As Integer)
Dim count As Integer = 0
If Me.RcdFound6 <> 0 Then
	Me.ScanLoadXcompanytypes()
	Do While Me.RcdFound6 <> 0 AndAlso (count <> maxRows)
		count = count +1
		Me.LoadRowXcompanytypes()
		Me.CreateNewRowXcompanytypes()
		Me.ScanNextXcompanytypes()
	Loop
End If
' Exhausting the reader leaves RcdFound6 at 0, so it is set back to 1 when any row was added.
' Callers read it as the found result.
If count > 0 Then
	Me.RcdFound6 = 1
End If
Me.ScanEndXcompanytypes()
If Me.xCompanyTypesSet.xCompanyTypes.Count > 0 Then
	' Leaves the shared row pointing at the last row in the table.
	Me.rowxCompanyTypes = Me.xCompanyTypesSet.xCompanyTypes(Me.xCompanyTypesSet.xCompanyTypes.Count - 1)
End If
End Sub
#End Region

#Region "LoadByCompanyTypeID"
''' <summary>
''' Runs the key scan with the same load-mode bracketing as the full load. The row created by
''' FillByCompanyTypeID is the first row filled.
''' </summary>
Private Sub LoadByCompanyTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
Dim oldsEC As Boolean
oldsEC = xCompanyTypesSet.EnforceConstraints
Me.xCompanyTypesSet.xCompanyTypes.BeginLoadData()
Me.ScanByCompanyTypeID(startRow, maxRows)
Me.xCompanyTypesSet.xCompanyTypes.EndLoadData()
Me.xCompanyTypesSet.EnforceConstraints = oldsEC
If Me.xCompanyTypesSet.xCompanyTypes.Count > 0 Then
	Me.rowxCompanyTypes = Me.xCompanyTypesSet.xCompanyTypes(Me.xCompanyTypesSet.xCompanyTypes.Count - 1)
End If
End Sub


#End Region

#Region "AddRow"
Private Sub AddRowXcompanytypes()
Me.xCompanyTypesSet.xCompanyTypes.AddxCompanyTypesRow(Me.rowxCompanyTypes)
End Sub
#End Region

#End Region

#Region "On-Updated"

''' <summary>
''' Event data for both events: the affected row and the statement kind. For Updating, the kind is
''' the current Gx_mode.
''' </summary>
Public Class xCompanyTypesEventArgs
Inherits EventArgs
Private m_statementType As StatementType
Private m_dataRow As xCompanyTypesDataSet.xCompanyTypesRow
Public Sub New(ByVal row As xCompanyTypesDataSet.xCompanyTypesRow, ByVal statementType As StatementType)
	Me.m_dataRow = row
	Me.m_statementType = statementType
End Sub
Public ReadOnly Property StatementType() As StatementType
	Get
		Return Me.m_statementType
	End Get
End Property
Public Property Row() As xCompanyTypesDataSet.xCompanyTypesRow
	Get
		Return Me.m_dataRow
	End Get
	Set(ByVal Value As xCompanyTypesDataSet.xCompanyTypesRow)
		Me.m_dataRow = Value
	End Set
End Property
End Class


''' <summary>
''' Fires after a write statement has run but before the commit, so a later failure can still roll
''' the change back.
''' </summary>
Private Sub OnxCompanyTypesUpdated(ByVal e As xCompanyTypesEventArgs)
If Not (xCompanyTypesUpdatedEvent Is Nothing) Then
	RaiseEvent xCompanyTypesUpdated(Me, e)
End If
End Sub 'OnUpdated

  ''' <summary>
  ''' Thrown by the key-based Fill when no row has the requested ID.
  ''' </summary>
  <Serializable()> Public Class xCompanyTypesNotFoundException
      Inherits DataNotFoundException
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
  ''' Thrown by the concurrency check when its command reports the row as locked.
  ''' </summary>
  <Serializable()> Public Class xCompanyTypesDataLockedException
      Inherits DataLockedException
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
  ''' Thrown when the stored row is gone or its name or show value no longer matches the original.
  ''' </summary>
  <Serializable()> Public Class xCompanyTypesDataChangedException
      Inherits DataChangedException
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
  ''' Thrown when a delete fails because an xCompanies row still refers to the type.
  ''' </summary>
  <Serializable()> Public Class xCompaniesInvalidDeleteException
      Inherits InvalidDeleteException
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
  ''' Handler signature shared by the Updating and Updated events.
  ''' </summary>
  Public Delegate Sub xCompanyTypesUpdateEventHandler(ByVal sender As Object, ByVal e As xCompanyTypesEventArgs)

#End Region

#Region "On-Updating"

  ''' <summary>
  ''' Fires before each insert, update or delete statement, inside the open transaction.
  ''' </summary>
  Private Sub OnxCompanyTypesUpdating(ByVal e As xCompanyTypesEventArgs)
      If Not (xCompanyTypesUpdatingEvent Is Nothing) Then
          RaiseEvent xCompanyTypesUpdating(Me, e)
      End If
  End Sub 'OnUpdating

#End Region


#Region "Cleanup and Initialize"
  ''' <summary>
  ''' Disposes the DataStore made by InitializeMembers. The next operation builds a new one.
  ''' </summary>
  Protected Sub Cleanup()
      dsDefault.Dispose()
  End Sub

  ''' <summary>
  ''' Resets the scan, paging and concurrency fields so that no state carries over between
  ''' operations. The originals start as empty Object placeholders.
  ''' </summary>
  Private Sub Initialize()
      Me.resourceManager = Deklarit.Utils.ResourceManager.Instance
      Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
      Me.RcdFound6 = 0
      Me.scmdbuf = ""
      Me.recordCount = 0
      Me._Gxremove = False
      Me.m__CompanyTypeNameOriginal = New [Object]()
      Me.m__CompanyTypeShowOriginal = New [Object]()
      Me.IsModified = 0
      Me.m_WhereString = ""
      Me.sWhereSep = ""
      Me.m_TopRowCount = 0
      ' Adopts the transaction stored in the thread's named slot when none is set, or when the
      ' current one has no Connection.
      If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
          Me.Transaction = CType(System.Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
  End Sub
#End Region

End Class
