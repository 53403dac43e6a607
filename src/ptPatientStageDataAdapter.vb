' Loads rows of the ptPatientStage SQL Server table into a typed ptPatientStageDataSet and writes
' changed rows back, acting as an IDataAdapter. Each public fill, page or count method pairs
' InitializeMembers, which builds a fresh DataStore and resets shared state, with Cleanup, which
' disposes it. Loading goes from a Fill method through a LoadBy or LoadChild method to a Scan
' method that builds the SQL. LoadDataPtpatientstage then copies each reader row into the shared
' rowptPatientStage and adds it to the table. Update walks the changed rows in one transaction and
' sends each to insert, update or delete, which check optimistic concurrency first and raise the
' Updating and Updated events around the SQL.
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports Deklarit.Data

''' <summary>
''' Per-call working state lives in instance fields: the current row, the scan reader, the mode and
''' the original values. The methods share this state instead of passing it, so calls on one
''' instance must not overlap.
''' </summary>
Public Class ptPatientStageDataAdapter
   Implements IDataAdapter, IptPatientStageDataAdapter

   ' Fields
   Private ptPatientStageSet As ptPatientStageDataSet
   ''' <summary>
   ''' Passed to GetReadWriteConnection by Update. Initialize fills it from the thread's named data
   ''' slot when it is unset or has no connection.
   ''' </summary>
   Private daCurrentTransaction As IDbTransaction
   ''' <summary>
   ''' The row being loaded or written. During a scan it is a detached new row filled from the
   ''' reader and then added. During Update it is the row being saved, or a clone of the original
   ''' values for a deleted row. Its key and foreign key fields also carry the filter values that
   ''' the Scan methods read.
   ''' </summary>
   Private rowptPatientStage As ptPatientStageDataSet.ptPatientStageRow
   ''' <summary>
   ''' Created lazily by GetFillParameters and kept for the adapter's lifetime, so a Value the
   ''' caller sets stays visible to Fill(dataSet).
   ''' </summary>
   Private fillDataParameters As DbParameter()
   ''' <summary>
   ''' Column list shared by every scan query. ScanLoadPtpatientstage reads ordinals 0 to 6 in
   ''' exactly this order, so the two must change together.
   ''' </summary>
   Private ReadOnly m_SelectString31 As String = "TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID]"
   ' Properties
   Public Property Transaction() As IDbTransaction
      Get
         Return daCurrentTransaction
      End Get
      Set(ByVal Value As IDbTransaction)
         daCurrentTransaction = Value
      End Set
   End Property

   ''' <summary>
   ''' Fixed at Passthrough; the setter drops any value it is given.
   ''' </summary>
   Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
      Get
         Return MissingMappingAction.Passthrough
      End Get
      Set(ByVal Value As MissingMappingAction)
      End Set
   End Property

   ''' <summary>
   ''' Fixed at Ignore; the setter drops any value it is given.
   ''' </summary>
   Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
      Get
         Return MissingSchemaAction.Ignore
      End Get
      Set(ByVal Value As MissingSchemaAction)
      End Set
   End Property

   Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
      Get
         ' Each read returns a new empty collection, so mappings added to it are not kept and play
         ' no part in Fill.
         Dim o_tm As New DataTableMappingCollection()
         Return o_tm
      End Get
   End Property


   ' Methods
   Public Overloads Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
      ' Returns the set's existing tables as an array without touching the database. schemaType is
      ' not used and no schema is added.
      Dim o_t(dataSet.Tables.Count - 1) As DataTable
      dataSet.Tables.CopyTo(o_t, 0)
      Return o_t
   End Function

   ''' <summary>
   ''' Takes the key from the record's PatientStageID column. CLng throws if that column holds
   ''' DBNull or a non-numeric value.
   ''' </summary>
   Public Overloads Overridable Function Fill(ByVal dataSet As ptPatientStageDataSet, ByVal dataRecord As IDataRecord) As Integer
      Return Fill(dataSet, CLng(dataRecord("PatientStageID")))
   End Function ' Fill

   ''' <summary>
   ''' Same as the IDataRecord overload, reading the key from a DataRow's current value.
   ''' </summary>
   Public Overloads Overridable Function Fill(ByVal dataSet As ptPatientStageDataSet, ByVal dataRecord As DataRow) As Integer
      Return Fill(dataSet, CLng(dataRecord("PatientStageID")))
   End Function ' Fill

   ''' <summary>
   ''' Loads one row by key into the caller's set and returns the change in the table's row count. A
   ''' key with no row raises ptPatientStageNotFoundException instead of returning 0.
   ''' </summary>
   Public Overloads Overridable Function Fill(ByVal dataSet As ptPatientStageDataSet, ByVal patientStageID As Long) As Integer Implements IptPatientStageDataAdapter.Fill
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      ' FillByPatientStageID returns False when the scan added no row; that is what turns a miss
      ' into the exception here.
      If Not (FillByPatientStageID(dataSet, patientStageID)) Then
         ' The message is the inex resource string, formatted with the localized table name from
         ' the Tables resources.
         Throw New ptPatientStageNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatientStage")))
      End If

      ' Returns the number of rows loaded.
      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   Public Overloads Overridable Function Fill(ByVal dataSet As ptPatientStageDataSet) As Integer Implements IptPatientStageDataAdapter.Fill
      ' Once GetFillParameters has created the parameter, this overload loads the single row whose
      ' key is that parameter's value, when it is set, not the whole table.
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      ' Only the first parameter is examined. Its Value goes through ToString and Long.Parse, so a
      ' non-numeric value throws FormatException before any query runs.
      If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
         Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
         Return dataSet.Tables(0).Rows.Count - rowsBefore
      End If

      Try
         ' InitializeMembers must run before the set is assigned, because it replaces
         ' ptPatientStageSet with a new empty set.
         InitializeMembers()
         Me.ptPatientStageSet = dataSet

         ' startRow 0 and maxRows -1 load the whole table. -1 never equals the load counter, so
         ' LoadDataPtpatientstage reads until the reader is exhausted.
         Me.LoadChildPtpatientstage(0, -1)

         ' AcceptChanges marks the loaded rows Unchanged, so a later Update skips them unless they
         ' are edited. It also accepts any edits already pending anywhere in the caller's set.
         dataSet.AcceptChanges()
      Finally
         ' Cleanup runs even when the scan throws, disposing the DataStore that InitializeMembers
         ' created.
         Cleanup()
      End Try
      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   ' Fill by primary key
   Public Overloads Overridable Function FillByPatientStageID(ByVal dataSet As ptPatientStageDataSet, ByVal patientStageID As Long) As Boolean Implements IptPatientStageDataAdapter.FillByPatientStageID
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      ' The key goes on a detached new row that is never added as is. ScanByPatientStageID reads
      ' its filter value from this row, not from a method parameter.
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      Me.rowptPatientStage.PatientStageID = patientStageID

      Try
         ' maxRows -1 means no TOP clause and no load limit, so all rows with this key are loaded.
         Me.LoadByPatientStageID(0, -1)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      ' LoadDataPtpatientstage leaves RcdFound31 at 1 when at least one row was added and at 0
      ' when the reader had no rows.
      If RcdFound31 = 0 Then Return False

      Return True
   End Function


   ''' <summary>
   ''' Loads every row whose PatientID matches into the caller's set and returns how many rows the
   ''' table gained.
   ''' </summary>
   Public Overloads Overridable Function FillByPatientID(ByVal dataSet As ptPatientStageDataSet, ByVal patientID As Long) As Integer Implements IptPatientStageDataAdapter.FillByPatientID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      ' Only the filter column is set on the detached row. ScanByPatientID and its paging count
      ' both read the filter value from there.
      Me.rowptPatientStage.PatientID = patientID

      Try
         Me.LoadByPatientID(0, -1)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   ''' <summary>
   ''' Like FillByPatientID, but loads at most maxRows matches after skipping startRow of them, in
   ''' PatientStageID order. A negative maxRows loads every match and ignores startRow.
   ''' </summary>
   Public Overloads Overridable Function FillPageByPatientID(ByVal dataSet As ptPatientStageDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientStageDataAdapter.FillPageByPatientID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      Me.rowptPatientStage.PatientID = patientID

      Try
         Me.LoadByPatientID(startRow, maxRows)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function


   ''' <summary>
   ''' Opens its own DataStore for the count, so it needs no prior Fill. Cleanup disposes it even
   ''' when the query throws.
   ''' </summary>
   Public Overloads Overridable Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer Implements IptPatientStageDataAdapter.GetRecordCountByPatientID
      Try
         InitializeMembers()
         Return GetInternalRecordCountByPatientID(patientID)
      Finally
         Cleanup()
      End Try
   End Function

   Private Overloads Function GetInternalRecordCountByPatientID(ByVal patientID As Long) As Integer
      connptPatientStageSelect1 = dsDefault.GetReadOnlyConnection
      cmptPatientStageSelect1 = connptPatientStageSelect1.GetCommand("SELECT COUNT(*) FROM [ptPatientStage] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
      If cmptPatientStageSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
      End If
      
      cmptPatientStageSelect1.SetParameter(0, patientID)
      ptPatientStageSelect1 = cmptPatientStageSelect1.FetchData

      ' A DBNull result is taken as 0 rather than passed to GetInt32.
      If ptPatientStageSelect1.IsDBNull(0) Then
         recordCount = 0
      Else
         recordCount = ptPatientStageSelect1.GetInt32(0)
      End If
      ptPatientStageSelect1.Close()
      dsDefault.CloseConnection(connptPatientStageSelect1)
      Return recordCount
   End Function

   ''' <summary>
   ''' Loads every row whose OutcomeID matches into the caller's set and returns how many rows the
   ''' table gained.
   ''' </summary>
   Public Overloads Overridable Function FillByOutcomeID(ByVal dataSet As ptPatientStageDataSet, ByVal outcomeID As Long) As Integer Implements IptPatientStageDataAdapter.FillByOutcomeID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      ' ScanByOutcomeID and its paging count read the filter from this detached row.
      Me.rowptPatientStage.OutcomeID = outcomeID

      Try
         Me.LoadByOutcomeID(0, -1)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   ''' <summary>
   ''' Paged form of FillByOutcomeID. For example, startRow 10 and maxRows 5 load the 11th to 15th
   ''' matching rows by PatientStageID.
   ''' </summary>
   Public Overloads Overridable Function FillPageByOutcomeID(ByVal dataSet As ptPatientStageDataSet, ByVal outcomeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientStageDataAdapter.FillPageByOutcomeID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      Me.rowptPatientStage.OutcomeID = outcomeID

      Try
         Me.LoadByOutcomeID(startRow, maxRows)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function


   ''' <summary>
   ''' Counts rows for one OutcomeID on a DataStore that exists only for this call.
   ''' </summary>
   Public Overloads Overridable Function GetRecordCountByOutcomeID(ByVal outcomeID As Long) As Integer Implements IptPatientStageDataAdapter.GetRecordCountByOutcomeID
      Try
         InitializeMembers()
         Return GetInternalRecordCountByOutcomeID(outcomeID)
      Finally
         Cleanup()
      End Try
   End Function

   Private Overloads Function GetInternalRecordCountByOutcomeID(ByVal outcomeID As Long) As Integer
      connptPatientStageSelect2 = dsDefault.GetReadOnlyConnection
      cmptPatientStageSelect2 = connptPatientStageSelect2.GetCommand("SELECT COUNT(*) FROM [ptPatientStage] WITH (NOLOCK) WHERE [OutcomeID] = @OutcomeID ", False)
      If cmptPatientStageSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
      End If
      
      cmptPatientStageSelect2.SetParameter(0, outcomeID)
      ptPatientStageSelect2 = cmptPatientStageSelect2.FetchData

      If ptPatientStageSelect2.IsDBNull(0) Then
         recordCount = 0
      Else
         recordCount = ptPatientStageSelect2.GetInt32(0)
      End If
      ptPatientStageSelect2.Close()
      dsDefault.CloseConnection(connptPatientStageSelect2)
      Return recordCount
   End Function

   ''' <summary>
   ''' Loads every row whose StageID matches into the caller's set and returns how many rows the
   ''' table gained.
   ''' </summary>
   Public Overloads Overridable Function FillByStageID(ByVal dataSet As ptPatientStageDataSet, ByVal stageID As Long) As Integer Implements IptPatientStageDataAdapter.FillByStageID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      ' ScanByStageID and its paging count read the filter from this detached row.
      Me.rowptPatientStage.StageID = stageID

      Try
         Me.LoadByStageID(0, -1)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   ''' <summary>
   ''' Paged form of FillByStageID; a negative maxRows loads all matches.
   ''' </summary>
   Public Overloads Overridable Function FillPageByStageID(ByVal dataSet As ptPatientStageDataSet, ByVal stageID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientStageDataAdapter.FillPageByStageID
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet
      Me.rowptPatientStage = Me.ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
      Me.rowptPatientStage.StageID = stageID

      Try
         Me.LoadByStageID(startRow, maxRows)
         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try

      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function


   ''' <summary>
   ''' Counts rows for one StageID on a DataStore that exists only for this call.
   ''' </summary>
   Public Overloads Overridable Function GetRecordCountByStageID(ByVal stageID As Long) As Integer Implements IptPatientStageDataAdapter.GetRecordCountByStageID
      Try
         InitializeMembers()
         Return GetInternalRecordCountByStageID(stageID)
      Finally
         Cleanup()
      End Try
   End Function

   Private Overloads Function GetInternalRecordCountByStageID(ByVal stageID As Long) As Integer
      connptPatientStageSelect3 = dsDefault.GetReadOnlyConnection
      cmptPatientStageSelect3 = connptPatientStageSelect3.GetCommand("SELECT COUNT(*) FROM [ptPatientStage] WITH (NOLOCK) WHERE [StageID] = @StageID ", False)
      If cmptPatientStageSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
      End If
      
      cmptPatientStageSelect3.SetParameter(0, stageID)
      ptPatientStageSelect3 = cmptPatientStageSelect3.FetchData

      If ptPatientStageSelect3.IsDBNull(0) Then
         recordCount = 0
      Else
         recordCount = ptPatientStageSelect3.GetInt32(0)
      End If
      ptPatientStageSelect3.Close()
      dsDefault.CloseConnection(connptPatientStageSelect3)
      Return recordCount
   End Function


   ''' <summary>
   ''' IDataAdapter entry point. A typed set is filled directly; any other DataSet gets its rows
   ''' through a temporary typed set that is then merged in.
   ''' </summary>
   Public Overloads Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IptPatientStageDataAdapter.Fill, IDataAdapter.Fill
      Me.ptPatientStageSet = TryCast(dataSet, ptPatientStageDataSet)

      If Me.ptPatientStageSet IsNot Nothing Then
         Return Fill(Me.ptPatientStageSet)
      Else
         Me.ptPatientStageSet = New ptPatientStageDataSet()

         ' The temporary set goes through Fill(ptPatientStageDataSet). When GetFillParameters was
         ' called and its Value set, only that one row is loaded here too.
         Fill(Me.ptPatientStageSet)

         dataSet.Merge(Me.ptPatientStageSet)
         ' Returns the temporary table's row count, which is the number of rows read, not the
         ' change in the caller's set after Merge.
         Return ptPatientStageSet.Tables(0).Rows.Count
      End If

   End Function


   ''' <summary>
   ''' Pages over the whole table ordered by PatientStageID. For example, startRow 20 and maxRows 10
   ''' load the 21st to 30th rows.
   ''' </summary>
   Public Overloads Overridable Function FillPage(ByVal dataSet As ptPatientStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientStageDataAdapter.FillPage
      Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
      InitializeMembers()
      Me.ptPatientStageSet = dataSet

      Try
         ' The rows are added to the caller's set; nothing already in it is cleared first.
         Me.LoadChildPtpatientstage(startRow, maxRows)

         dataSet.AcceptChanges()
      Finally
         Cleanup()
      End Try
      Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function

   ''' <summary>
   ''' Counts the whole table on a DataStore that exists only for this call.
   ''' </summary>
   Public Overloads Overridable Function GetRecordCount() As Integer Implements IptPatientStageDataAdapter.GetRecordCount
      Try
         InitializeMembers()
         Return GetInternalRecordCount()
      Finally
         Cleanup()
      End Try
   End Function

   ''' <summary>
   ''' Counts all rows. ScanStartPtpatientstage and ScanByPatientStageID use this count to size a
   ''' page. Unlike the filtered counts, it binds no parameter.
   ''' </summary>
   Private Overloads Function GetInternalRecordCount() As Integer
      connptPatientStageSelect4 = dsDefault.GetReadOnlyConnection
      cmptPatientStageSelect4 = connptPatientStageSelect4.GetCommand("SELECT COUNT(*) FROM [ptPatientStage] WITH (NOLOCK) ", False)
      ptPatientStageSelect4 = cmptPatientStageSelect4.FetchData

      If ptPatientStageSelect4.IsDBNull(0) Then
         recordCount = 0
      Else
         recordCount = ptPatientStageSelect4.GetInt32(0)
      End If
      ptPatientStageSelect4.Close()
      dsDefault.CloseConnection(connptPatientStageSelect4)
      Return recordCount
   End Function

   ''' <summary>
   ''' Builds the single PatientStageID parameter on the first call and returns the same array
   ''' afterwards. Setting its Value and then calling Fill(dataSet) loads just that row.
   ''' </summary>
   Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
      If Me.fillDataParameters Is Nothing Then

         ' GetFactory throws if the System.Data.SqlClient provider is not registered in the
         ' provider configuration.
         Dim factory As DbProviderFactory = _
            DbProviderFactories.GetFactory("System.Data.SqlClient")

         Dim parameter As DbParameter = factory.CreateParameter()
         parameter.ParameterName = "PatientStageID"
         parameter.DbType = DbType.Int64
      
         Me.fillDataParameters = New DbParameter() {parameter}
      End If
      
      Return fillDataParameters
   End Function

   ''' <summary>
   ''' Saves every changed row of the typed set in one transaction. It always returns 0, whatever
   ''' the number of rows written.
   ''' </summary>
   Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IptPatientStageDataAdapter.Update, IDataAdapter.Update
      InitializeMembers()
      Me.ptPatientStageSet = TryCast(dataSet, ptPatientStageDataSet)
      ' The write connection is taken before the type check, using the transaction in
      ' daCurrentTransaction, which Initialize may have taken from the thread slot.
      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
      If Not (Me.ptPatientStageSet Is Nothing) Then
         Try
            ' Every row statement runs inside this transaction, so a failure on any row also
            ' undoes the rows already written in this call.
            connDefault.BeginTransaction()
            Dim rowptPatientStage As ptPatientStageDataSet.ptPatientStageRow
            For Each rowptPatientStage In Me.ptPatientStageSet.ptPatientStage
               Me.rowptPatientStage = rowptPatientStage
               ' Rows for which IsRowChanged is false are skipped without touching the database.
               If Deklarit.Data.Helpers.IsRowChanged(Me.rowptPatientStage) Then
                  ' ReadRowPtpatientstage must run first. It sets Gx_mode and captures the
                  ' original values for the concurrency check. For a deleted row it swaps in a
                  ' clone, which is why the tests below read Me.rowptPatientStage.
                  ReadRowPtpatientstage()
                  If Me.rowptPatientStage.RowState = DataRowState.Added Then
                     Me.InsertPtpatientstage()
                  ElseIf _Gxremove Then
                     Me.Delete()
                  Else
                     Me.UpdatePtpatientstage()
                  End If
               End If
            Next

            ' Commit comes before AcceptChanges. If the commit fails, the set keeps its pending
            ' row states and the same rows can be sent again.
            connDefault.Commit()
            dataSet.AcceptChanges()
         Catch e As Exception
            ' Any exception rolls back the whole batch before it is rethrown, including the
            ' concurrency and foreign key exceptions raised per row.
            connDefault.Rollback()
            Throw e
         Finally
            Cleanup()
         End Try
      Else
         ' Cleanup is called here because the Finally above only covers the typed-set branch.
         Cleanup()
         Throw New ArgumentException(resourceManager.GetString("nulldset"))
      End If
      Return 0
   End Function

   Private Sub LoadRowPtpatientstage()
      Me.AddRowPtpatientstage()
   End Sub ' LoadRow

   ''' <summary>
   ''' Prepares the current row for writing. It sets Gx_mode from the row state, normalises both
   ''' dates, records the values the concurrency check compares against, and flags and clones
   ''' deleted rows.
   ''' </summary>
   Private Sub ReadRowPtpatientstage()

      ' CheckOptimisticConcurrencyPtpatientstage reads Gx_mode later and skips its check for
      ' Insert. The Updating event also receives Gx_mode.
      Gx_mode = Deklarit.Utils.Mode.FromRowState(Me.rowptPatientStage.RowState)

      ' Deleted rows are skipped here because the current version of a deleted DataRow cannot be
      ' read or set.
      If Me.rowptPatientStage.RowState <> DataRowState.Deleted Then
         ' Both dates pass through DateTimeUtil.ResetTimeObject before they are written. The
         ' insert and update statements bind them as DbType.Date.
         Me.rowptPatientStage.Item("PatientStageDate") = Deklarit.Utils.DateTimeUtil.ResetTimeObject(rowptPatientStage.Item("PatientStageDate"))
         Me.rowptPatientStage.Item("PatientStageDueDate") = Deklarit.Utils.DateTimeUtil.ResetTimeObject(rowptPatientStage.Item("PatientStageDueDate"))
      End If

      ' An Added row has no Original version, so its current values stand in. For other rows the
      ' Original version holds what was last loaded or accepted, which is what the database is
      ' expected to still hold.
      If Me.rowptPatientStage.RowState <> DataRowState.Added Then
         m__PatientStageDateOriginal = Me.rowptPatientStage.Item("PatientStageDate", DataRowVersion.Original)
         m__PatientStageDueDateOriginal = Me.rowptPatientStage.Item("PatientStageDueDate", DataRowVersion.Original)
         m__PatientStageNoteOriginal = Me.rowptPatientStage.Item("PatientStageNote", DataRowVersion.Original)
         m__PatientIDOriginal = Me.rowptPatientStage.Item("PatientID", DataRowVersion.Original)
         m__OutcomeIDOriginal = Me.rowptPatientStage.Item("OutcomeID", DataRowVersion.Original)
         m__StageIDOriginal = Me.rowptPatientStage.Item("StageID", DataRowVersion.Original)
      Else
         m__PatientStageDateOriginal = Me.rowptPatientStage.Item("PatientStageDate")
         m__PatientStageDueDateOriginal = Me.rowptPatientStage.Item("PatientStageDueDate")
         m__PatientStageNoteOriginal = Me.rowptPatientStage.Item("PatientStageNote")
         m__PatientIDOriginal = Me.rowptPatientStage.Item("PatientID")
         m__OutcomeIDOriginal = Me.rowptPatientStage.Item("OutcomeID")
         m__StageIDOriginal = Me.rowptPatientStage.Item("StageID")
      End If

      ' _Gxremove drives the choice of Delete in Update.
      Me._Gxremove = Me.rowptPatientStage.RowState = DataRowState.Deleted
      If Me._Gxremove Then
         ' A deleted row's fields can only be read through its Original version. The clone exposes
         ' those values as current values, so Delete and the concurrency check can read
         ' PatientStageID and the other columns.
         Me.rowptPatientStage = Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(Me.rowptPatientStage)
      End If

   End Sub

   ''' <summary>
   ''' Called only after the database reported a foreign key error on insert or update, to name the
   ''' missing parent. It checks ptPatient, then ptStage, then ptOutcome, and throws the specific
   ''' exception for the first parent not found. If all three exist, it throws the generic
   ''' ForeignKeyNotFoundException with the refinterror message.
   ''' </summary>
   Private Sub CheckIntegrityErrorsPtpatientstage()

      Dim connptPatientSelectIntegrity As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
      ' Each lookup uses its own read-only connection with NOLOCK, separate from the write
      ' connection of the transaction.
      Dim cmdptPatientSelectIntegrity as ReadOnlyCommand = connptPatientSelectIntegrity.GetCommand("SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
      If cmdptPatientSelectIntegrity.IDbCommand.Parameters.Count = 0 Then cmdptPatientSelectIntegrity.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
      cmdptPatientSelectIntegrity.SetParameter (0, Me.rowptPatientStage.Item("PatientID"))
      Dim ptPatientSelectIntegrity As IDataReader = cmdptPatientSelectIntegrity.FetchData()
      ' No row means no ptPatient row with this PatientID. The reader and connection are closed
      ' before the throw.
      If Not cmdptPatientSelectIntegrity.HasMoreRows Then
         ptPatientSelectIntegrity.Close()
         dsDefault.CloseConnection(connptPatientSelectIntegrity)
         Throw New ptPatientForeignKeyNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatient")))
      End If
      ptPatientSelectIntegrity.Close()
      dsDefault.CloseConnection(connptPatientSelectIntegrity)

      Dim connptStageSelectIntegrity As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
      Dim cmdptStageSelectIntegrity as ReadOnlyCommand = connptStageSelectIntegrity.GetCommand("SELECT [StageID] FROM [ptStage] WITH (NOLOCK) WHERE [StageID] = @StageID ", False)
      If cmdptStageSelectIntegrity.IDbCommand.Parameters.Count = 0 Then cmdptStageSelectIntegrity.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
      cmdptStageSelectIntegrity.SetParameter (0, Me.rowptPatientStage.Item("StageID"))
      Dim ptStageSelectIntegrity As IDataReader = cmdptStageSelectIntegrity.FetchData()
      ' No row means no ptStage row with this StageID.
      If Not cmdptStageSelectIntegrity.HasMoreRows Then
         ptStageSelectIntegrity.Close()
         dsDefault.CloseConnection(connptStageSelectIntegrity)
         Throw New ptStageForeignKeyNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptStage")))
      End If
      ptStageSelectIntegrity.Close()
      dsDefault.CloseConnection(connptStageSelectIntegrity)

      Dim connptOutcomeSelectIntegrity As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
      Dim cmdptOutcomeSelectIntegrity as ReadOnlyCommand = connptOutcomeSelectIntegrity.GetCommand("SELECT [OutcomeID] FROM [ptOutcome] WITH (NOLOCK) WHERE [OutcomeID] = @OutcomeID ", False)
      If cmdptOutcomeSelectIntegrity.IDbCommand.Parameters.Count = 0 Then cmdptOutcomeSelectIntegrity.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
      cmdptOutcomeSelectIntegrity.SetParameter (0, Me.rowptPatientStage.Item("OutcomeID"))
      Dim ptOutcomeSelectIntegrity As IDataReader = cmdptOutcomeSelectIntegrity.FetchData()
      ' No row means no ptOutcome row with this OutcomeID.
      If Not cmdptOutcomeSelectIntegrity.HasMoreRows Then
         ptOutcomeSelectIntegrity.Close()
         dsDefault.CloseConnection(connptOutcomeSelectIntegrity)
         Throw New ptOutcomeForeignKeyNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptOutcome")))
      End If
      ptOutcomeSelectIntegrity.Close()
      dsDefault.CloseConnection(connptOutcomeSelectIntegrity)

      ' Reached when all three referenced parents exist, so the reported foreign key error is not
      ' explained by these lookups. Every path through this method ends in an exception.
      Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))

   End Sub


   ' Get by primary key
   Private Sub GetByPrimaryKey()
      ' Reads one row by PatientStageID into rowptPatientStage and sets RcdFound31 to 1 on a hit
      ' and 0 on a miss. Columns are read by ordinal in the SELECT's order.
      Dim connptPatientStageSelect as ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
      Dim cmdptPatientStageSelect as ReadOnlyCommand = connptPatientStageSelect.GetCommand("SELECT [PatientStageID], [PatientStageDate], [PatientStageDueDate], [PatientStageNote], [PatientID], [OutcomeID], [StageID] FROM [ptPatientStage] WITH (NOLOCK) WHERE [PatientStageID] = @PatientStageID ", False)
      Dim ptPatientStageSelect As IDataReader
      If cmdptPatientStageSelect.IDbCommand.Parameters.Count = 0 Then cmdptPatientStageSelect.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
      cmdptPatientStageSelect.SetParameter (0, Me.rowptPatientStage.Item("PatientStageID"))
      ptPatientStageSelect = cmdptPatientStageSelect.FetchData()
      If cmdptPatientStageSelect.HasMoreRows Then
         RcdFound31 = 1
         Me.rowptPatientStage.Item("PatientStageID") = dsDefault.Db.GetInt64(ptPatientStageSelect, 0)
         Me.rowptPatientStage.Item("PatientStageDate") = dsDefault.Db.GetDateTime(ptPatientStageSelect, 1)
         Me.rowptPatientStage.Item("PatientStageDueDate") = dsDefault.Db.GetDateTime(ptPatientStageSelect, 2)
         Me.rowptPatientStage.Item("PatientStageNote") = dsDefault.Db.GetString(ptPatientStageSelect, 3)
         Me.rowptPatientStage.Item("PatientID") = dsDefault.Db.GetInt64(ptPatientStageSelect, 4)
         Me.rowptPatientStage.Item("OutcomeID") = dsDefault.Db.GetInt64(ptPatientStageSelect, 5)
         Me.rowptPatientStage.Item("StageID") = dsDefault.Db.GetInt64(ptPatientStageSelect, 6)
         ' Gx_mode is saved, set to Select and restored, so it ends as it was.
         sMode31 = Gx_mode
         Gx_mode = StatementType.Select
         Gx_mode = sMode31
      Else
         RcdFound31 = 0
      End If
      ptPatientStageSelect.Close()
      dsDefault.CloseConnection(connptPatientStageSelect)
   End Sub

   ''' <summary>
   ''' Compares the captured original values with the stored row. The row is read with UPDLOCK on
   ''' the write connection, so SQL Server holds the lock until the transaction ends and the write
   ''' that follows sees the row as checked.
   ''' </summary>
   Private Sub CheckOptimisticConcurrencyPtpatientstage()

      Dim cmdSelect As ReadWriteCommand
      ' An insert has no stored row to compare, so the check runs only in update and delete modes.
      If Gx_mode <> StatementType.Insert Then

         cmdSelect = connDefault.GetCommand("SELECT [PatientStageID], [PatientStageDate], [PatientStageDueDate], [PatientStageNote], [PatientID], [OutcomeID], [StageID] FROM [ptPatientStage] WITH (UPDLOCK) WHERE [PatientStageID] = @PatientStageID ", False)
         If cmdSelect.IDbCommand.Parameters.Count = 0 Then cmdSelect.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
         cmdSelect.SetParameter (0, Me.rowptPatientStage.Item("PatientStageID"))
         Dim reader As IDataReader = cmdSelect.FetchData()
         
         ' When the command's Locked flag is set, the operation stops with
         ' ptPatientStageDataLockedException.
         If cmdSelect.Locked = True Then
            reader.Close()
            Throw New ptPatientStageDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptPatientStage")))
         End If

         _Condition = False
         ' A missing row, or any difference in date, due date, note, PatientID or OutcomeID, sets
         ' _Condition. For example, a row loaded with OutcomeID 5 that has since been changed to 6
         ' in the database fails here. OrElse stops at a missing row, so no column is read from an
         ' empty reader.
         If Not cmdSelect.HasMoreRows OrElse Not Deklarit.Utils.DateTimeUtil.ObjectDateEquals(m__PatientStageDateOriginal, dsDefault.Db.GetDateTime(reader, 1)) _
            OrElse Not Deklarit.Utils.DateTimeUtil.ObjectDateEquals(m__PatientStageDueDateOriginal, dsDefault.Db.GetDateTime(reader, 2)) _
            OrElse Not Deklarit.Utils.StringUtil.ObjectStringEquals(m__PatientStageNoteOriginal, dsDefault.Db.GetString(reader, 3)) _
            OrElse Not m__PatientIDOriginal.Equals(dsDefault.Db.GetInt64(reader, 4)) _
            OrElse Not m__OutcomeIDOriginal.Equals(dsDefault.Db.GetInt64(reader, 5)) Then
            _Condition = True
         End If

         ' StageID is compared separately with the same effect. A mismatch here, or _Condition,
         ' throws ptPatientStageDataChangedException with the waschg message.
         If _Condition OrElse Not ( m__StageIDOriginal.Equals(dsDefault.Db.GetInt64(reader, 6)) ) Then
            reader.Close()
            Throw New ptPatientStageDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptPatientStage")))
         End If
         reader.Close()
      End If
   End Sub

   ''' <summary>
   ''' Writes a new row and copies the generated PatientStageID back into it.
   ''' </summary>
   Private Sub InsertPtpatientstage()
      ' With Gx_mode Insert the check does nothing, but the call keeps the same sequence as update
      ' and delete.
      Me.CheckOptimisticConcurrencyPtpatientstage()
      ' The Updating event fires before any parameter is read from the row, so changes a handler
      ' makes to the row are what gets inserted.
      Me.AfterConfirmPtpatientstage()
      Dim cmdInsert As ReadWriteCommand

      ' PatientStageID is left out of the column list because the database generates it.
      ' SCOPE_IDENTITY returns that value in the same batch.
      cmdInsert = connDefault.GetCommand("INSERT INTO [ptPatientStage] ([PatientStageDate], [PatientStageDueDate], [PatientStageNote], [PatientID], [OutcomeID], [StageID]) VALUES (@PatientStageDate, @PatientStageDueDate, @PatientStageNote, @PatientID, @OutcomeID, @StageID); SELECT SCOPE_IDENTITY()", False)
      Dim readerKeys as IDataReader
      If cmdInsert.IDbCommand.Parameters.Count = 0 Then
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageDate", DbType.Date))
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageDueDate", DbType.Date))
         ' The note is sent as a non-Unicode string of size 500.
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageNote", DbType.AnsiString, 500))
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
         cmdInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
      End If
      ' The code reads DupKey and ForeignKeyError after FetchData for these two kinds of failure.
      cmdInsert.ErrorMask = cmdInsert.ErrorMask Or ErrorMask.Duplicate Or ErrorMask.ForeignKey
      ' Dates are bound with SetParameterDateObject and the rest with SetParameter. Indexes follow
      ' the order in which the parameters were added.
      cmdInsert.SetParameterDateObject (0, Me.rowptPatientStage.Item("PatientStageDate"))
      cmdInsert.SetParameterDateObject (1, Me.rowptPatientStage.Item("PatientStageDueDate"))
      cmdInsert.SetParameter (2, Me.rowptPatientStage.Item("PatientStageNote"))
      cmdInsert.SetParameter (3, Me.rowptPatientStage.Item("PatientID"))
      cmdInsert.SetParameter (4, Me.rowptPatientStage.Item("OutcomeID"))
      cmdInsert.SetParameter (5, Me.rowptPatientStage.Item("StageID"))
      readerKeys = cmdInsert.FetchData()

      If Not cmdInsert.ForeignKeyError AndAlso Not cmdInsert.DupKey Then
         ' SCOPE_IDENTITY yields a numeric value, so it is read as Decimal and converted. A
         ' returned 1234 becomes the Long 1234 on the row.
         Me.rowptPatientStage.PatientStageID =  Convert.ToInt64(readerKeys.GetDecimal(0))
         readerKeys.Close()
      End If

      ' A duplicate key becomes DuplicateKeyException with the noupdate message, and Update rolls
      ' the batch back.
      If cmdInsert.DupKey Then
         readerKeys.Close()
         Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
      End If

      ' CheckIntegrityErrorsPtpatientstage always ends in an exception, so an insert with a
      ' foreign key error never reaches the Updated event.
      If cmdInsert.ForeignKeyError Then
         CheckIntegrityErrorsPtpatientstage()
      End If
      ' Updated fires after the statement, with the row now holding its generated key.
      Me.OnptPatientStageUpdated(New ptPatientStageEventArgs(Me.rowptPatientStage, StatementType.Insert))

      Me.EndLevelPtpatientstage()
   End Sub

   ''' <summary>
   ''' Overwrites the stored row with the current values, after the concurrency check has confirmed
   ''' that the stored row still matches the originals.
   ''' </summary>
   Private Sub UpdatePtpatientstage()

      ' Optimistic concurrency control
      Me.CheckOptimisticConcurrencyPtpatientstage()

      Dim cmdUpdate As ReadWriteCommand

      ' Updating fires after the concurrency check has passed and before the parameters are bound
      ' from the row.
      Me.AfterConfirmPtpatientstage()

      ' Every non-key column is written, not only the changed ones. The key is the last parameter,
      ' at index 6.
      cmdUpdate = connDefault.GetCommand("UPDATE [ptPatientStage] SET [PatientStageDate]=@PatientStageDate, [PatientStageDueDate]=@PatientStageDueDate, [PatientStageNote]=@PatientStageNote, [PatientID]=@PatientID, [OutcomeID]=@OutcomeID, [StageID]=@StageID  WHERE [PatientStageID] = @PatientStageID", False)
      If cmdUpdate.IDbCommand.Parameters.Count = 0 Then
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageDate", DbType.Date))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageDueDate", DbType.Date))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageNote", DbType.AnsiString, 500))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
         cmdUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
      End If
      ' Only ForeignKey is added to the mask, and ForeignKeyError is the only flag checked after
      ' the statement.
      cmdUpdate.ErrorMask = cmdUpdate.ErrorMask Or ErrorMask.ForeignKey
      cmdUpdate.SetParameterDateObject (0, Me.rowptPatientStage.Item("PatientStageDate"))
      cmdUpdate.SetParameterDateObject (1, Me.rowptPatientStage.Item("PatientStageDueDate"))
      cmdUpdate.SetParameter (2, Me.rowptPatientStage.Item("PatientStageNote"))
      cmdUpdate.SetParameter (3, Me.rowptPatientStage.Item("PatientID"))
      cmdUpdate.SetParameter (4, Me.rowptPatientStage.Item("OutcomeID"))
      cmdUpdate.SetParameter (5, Me.rowptPatientStage.Item("StageID"))
      cmdUpdate.SetParameter (6, Me.rowptPatientStage.Item("PatientStageID"))
      cmdUpdate.ExecuteStmt()

      If cmdUpdate.ForeignKeyError Then
         ' As with insert, this always throws, so the Updated event is not raised.
         CheckIntegrityErrorsPtpatientstage()
      End If
      Me.OnptPatientStageUpdated(New ptPatientStageEventArgs(Me.rowptPatientStage, StatementType.Update))

      Me.EndLevelPtpatientstage()
   End Sub

   ' Delete records
   Private Sub Delete()
      ' Gx_mode is set to Delete so that the concurrency check runs and the Updating event reports
      ' Delete.
      Gx_mode = StatementType.Delete
      Dim cmdDelete As ReadWriteCommand
      ' Optimistic concurrency control
      Me.CheckOptimisticConcurrencyPtpatientstage()
      Me.AfterConfirmPtpatientstage()

      cmdDelete = connDefault.GetCommand("DELETE FROM [ptPatientStage] " & " WHERE [PatientStageID] = @PatientStageID", False)
      If cmdDelete.IDbCommand.Parameters.Count = 0 Then
         cmdDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
      End If
      cmdDelete.ErrorMask = cmdDelete.ErrorMask Or ErrorMask.ForeignKey
      ' The key comes from the clone taken in ReadRowPtpatientstage, which holds the deleted row's
      ' original values.
      cmdDelete.SetParameter (0, Me.rowptPatientStage.Item("PatientStageID"))
      cmdDelete.ExecuteStmt()
      ' Handlers receive the clone, not the caller's table row.
      Me.OnptPatientStageUpdated(New ptPatientStageEventArgs(Me.rowptPatientStage, StatementType.Delete))
      ' This acts on the clone. The caller's table row is already Deleted and is removed when
      ' Update calls AcceptChanges.
      Me.rowptPatientStage.Delete
      ' Gx_mode is saved and restored around EndLevelPtpatientstage and is Delete both before and
      ' after.
      sMode31 = Gx_mode
      Gx_mode = StatementType.Delete
      EndLevelPtpatientstage( )
      Gx_mode = sMode31
   End Sub ' Delete

   ''' <summary>
   ''' Resets IsModified to 0 after each insert, update or delete.
   ''' </summary>
   Private Sub EndLevelPtpatientstage( )
      Me.IsModified = 0
   End Sub ' EndLevel

   ' Scanning routines
   Private Sub ScanByPatientStageID(ByVal startRow As Integer, ByVal maxRows As Integer)
      ' Builds and runs the query for one key, then hands the open reader to
      ' LoadDataPtpatientstage. A negative maxRows uses no TOP clause. startRow 0 uses a plain TOP
      ' maxRows. Otherwise a nested TOP and NOT IN query skips startRow keys.
      Me.connptPatientStageSelect7 = dsDefault.GetReadOnlyConnection()
      m_WhereString = " WHERE TM1.[PatientStageID] = @PatientStageID"
      If maxRows >= 0 Then
         If startRow = 0 Then
            scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]"
         Else
            ' The filter is compared with an empty string to choose the joiner. Here the filter is
            ' never empty, so sWhereSep becomes AND.
            If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
               sWhereSep = " WHERE "
            Else
               sWhereSep = " AND "
            End If
            Dim recordCount As Integer = Me.GetInternalRecordCount()
            ' m_TopRowCount is the number of rows the page can still hold. With 25 rows, startRow
            ' 20 and maxRows 10, it is 5. With startRow 30, it is 0.
            Me.m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
            ' An empty page returns before any reader is opened, so nothing is loaded and
            ' RcdFound31 keeps the 0 set by Initialize.
            If Me.m_TopRowCount = 0 Then Return
            ' The innermost query takes the first startRow keys in key order. The middle query
            ' takes the next maxRows keys not among them. The outer query returns their full rows
            ' in key order. The numbers are written into the SQL text, while the filter value
            ' stays a parameter.
            scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]"
         End If
      Else
         scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID] "
      End If
      cmptPatientStageSelect7 = connptPatientStageSelect7.GetCommand(scmdbuf, False)
      If cmptPatientStageSelect7.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
      End If
      
      ' The filter value comes from the detached row that the calling Fill method set up.
      cmptPatientStageSelect7.SetParameter(0, rowptPatientStage.Item("PatientStageID"))
      ptPatientStageSelect7 = cmptPatientStageSelect7.FetchData
   
      ' RcdFound31 is cleared so that only a row actually read by ScanLoadPtpatientstage sets it
      ' to 1.
      Me.RcdFound31 = 0
   
      Me.ScanLoadPtpatientstage()

      ' LoadDataPtpatientstage adds the rows, stops at maxRows, and closes the reader and
      ' connection.
      LoadDataPtpatientstage(maxRows)
   End Sub

   ''' <summary>
   ''' Same query shapes as ScanByPatientStageID, filtered on StageID.
   ''' </summary>
   Private Sub ScanByStageID(ByVal startRow As Integer, ByVal maxRows As Integer)
      Me.connptPatientStageSelect7 = dsDefault.GetReadOnlyConnection()
      m_WhereString = " WHERE TM1.[StageID] = @StageID"
      If maxRows >= 0 Then
         If startRow = 0 Then
            scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]"
         Else
            If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
               sWhereSep = " WHERE "
            Else
               sWhereSep = " AND "
            End If
            ' The page is sized with the count for this StageID, read from the detached row.
            Dim recordCount As Integer = Me.GetInternalRecordCountByStageID(rowptPatientStage.StageID)
            Me.m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
            If Me.m_TopRowCount = 0 Then Return
            ' The middle query joins the StageID filter and the NOT IN clause with AND.
            scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]"
         End If
      Else
         scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID] "
      End If
      cmptPatientStageSelect7 = connptPatientStageSelect7.GetCommand(scmdbuf, False)
      If cmptPatientStageSelect7.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
      End If
      
      cmptPatientStageSelect7.SetParameter(0, rowptPatientStage.Item("StageID"))
      ptPatientStageSelect7 = cmptPatientStageSelect7.FetchData
   
      Me.RcdFound31 = 0
   
      Me.ScanLoadPtpatientstage()

      LoadDataPtpatientstage(maxRows)
   End Sub

   ''' <summary>
   ''' Same query shapes as ScanByPatientStageID, filtered on OutcomeID.
   ''' </summary>
   Private Sub ScanByOutcomeID(ByVal startRow As Integer, ByVal maxRows As Integer)
      Me.connptPatientStageSelect7 = dsDefault.GetReadOnlyConnection()
      m_WhereString = " WHERE TM1.[OutcomeID] = @OutcomeID"
      If maxRows >= 0 Then
         If startRow = 0 Then
            scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]"
         Else
            If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
               sWhereSep = " WHERE "
            Else
               sWhereSep = " AND "
            End If
            ' The page is sized with the count for this OutcomeID, read from the detached row.
            Dim recordCount As Integer = Me.GetInternalRecordCountByOutcomeID(rowptPatientStage.OutcomeID)
            Me.m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
            If Me.m_TopRowCount = 0 Then Return
            scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]"
         End If
      Else
         scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID] "
      End If
      cmptPatientStageSelect7 = connptPatientStageSelect7.GetCommand(scmdbuf, False)
      If cmptPatientStageSelect7.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
      End If
      
      cmptPatientStageSelect7.SetParameter(0, rowptPatientStage.Item("OutcomeID"))
      ptPatientStageSelect7 = cmptPatientStageSelect7.FetchData
   
      Me.RcdFound31 = 0
   
      Me.ScanLoadPtpatientstage()

      LoadDataPtpatientstage(maxRows)
   End Sub

   ''' <summary>
   ''' Same query shapes as ScanByPatientStageID, filtered on PatientID.
   ''' </summary>
   Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
      Me.connptPatientStageSelect7 = dsDefault.GetReadOnlyConnection()
      m_WhereString = " WHERE TM1.[PatientID] = @PatientID"
      If maxRows >= 0 Then
         If startRow = 0 Then
            scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]"
         Else
            If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
               sWhereSep = " WHERE "
            Else
               sWhereSep = " AND "
            End If
            ' The page is sized with the count for this PatientID, read from the detached row.
            Dim recordCount As Integer = Me.GetInternalRecordCountByPatientID(rowptPatientStage.PatientID)
            Me.m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
            If Me.m_TopRowCount = 0 Then Return
            scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + Me.sWhereSep + "TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]"
         End If
      Else
         scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID] "
      End If
      cmptPatientStageSelect7 = connptPatientStageSelect7.GetCommand(scmdbuf, False)
      If cmptPatientStageSelect7.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
      End If
      
      cmptPatientStageSelect7.SetParameter(0, rowptPatientStage.Item("PatientID"))
      ptPatientStageSelect7 = cmptPatientStageSelect7.FetchData
   
      Me.RcdFound31 = 0
   
      Me.ScanLoadPtpatientstage()

      LoadDataPtpatientstage(maxRows)
   End Sub


   Private Sub ScanStartPtpatientstage(ByVal startRow As Integer, ByVal maxRows As Integer)
      ' Same query shapes as the filtered scans, but over the whole table and with no parameter to
      ' bind.
      Me.connptPatientStageSelect7 = dsDefault.GetReadOnlyConnection()
      Me.m_WhereString = ""
      If maxRows >= 0 Then
         If startRow = 0 Then
            scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]"
         Else
            If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
               sWhereSep = " WHERE "
            Else
               sWhereSep = " AND "
            End If
            ' The whole-table count sizes the page, so the query is skipped when startRow is at or
            ' past the last row.
            Dim recordCount As Integer = Me.GetInternalRecordCount()
            Me.m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
            If Me.m_TopRowCount = 0 Then Return
            ' The middle query writes its own WHERE before NOT IN, because there is no filter to
            ' join with AND.
            scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]) ORDER BY TM1.[PatientStageID]"
         End If
      Else
         scmdbuf = "SELECT " + m_SelectString31 + " FROM [ptPatientStage] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[PatientStageID] "
      End If
      cmptPatientStageSelect7 = connptPatientStageSelect7.GetCommand(scmdbuf, False)
      ptPatientStageSelect7 = cmptPatientStageSelect7.FetchData

      Me.RcdFound31 = 0

      Me.ScanLoadPtpatientstage()

      LoadDataPtpatientstage(maxRows)
   End Sub ' ScanStart

   ''' <summary>
   ''' Moves the reader forward and stores whether it is on a row. ScanLoadPtpatientstage then
   ''' copies that row, or leaves RcdFound31 at 0, which ends the load loop.
   ''' </summary>
   Private Sub ScanNextPtpatientstage()
      cmptPatientStageSelect7.HasMoreRows = ptPatientStageSelect7.Read()
      Me.RcdFound31 = 0
      Me.ScanLoadPtpatientstage()
   End Sub ' ScanNext

   ''' <summary>
   ''' Copies the reader's current row into rowptPatientStage by ordinal, in m_SelectString31's
   ''' order, and sets RcdFound31 to 1. Nothing changes when HasMoreRows is false.
   ''' </summary>
   Private Overloads Sub ScanLoadPtpatientstage()
      ' Gx_mode Select marks the row as coming from a read.
      Gx_mode = StatementType.Select
      If cmptPatientStageSelect7.HasMoreRows Then
         RcdFound31 = 1
         Me.rowptPatientStage.Item("PatientStageID") = dsDefault.Db.GetInt64(ptPatientStageSelect7, 0)
         Me.rowptPatientStage.Item("PatientStageDate") = dsDefault.Db.GetDateTime(ptPatientStageSelect7, 1)
         Me.rowptPatientStage.Item("PatientStageDueDate") = dsDefault.Db.GetDateTime(ptPatientStageSelect7, 2)
         Me.rowptPatientStage.Item("PatientStageNote") = dsDefault.Db.GetString(ptPatientStageSelect7, 3)
         Me.rowptPatientStage.Item("PatientID") = dsDefault.Db.GetInt64(ptPatientStageSelect7, 4)
         Me.rowptPatientStage.Item("OutcomeID") = dsDefault.Db.GetInt64(ptPatientStageSelect7, 5)
         Me.rowptPatientStage.Item("StageID") = dsDefault.Db.GetInt64(ptPatientStageSelect7, 6)
      End If
   End Sub ' ScanLoad

   ''' <summary>
   ''' Closes the scan reader and hands its connection back. LoadDataPtpatientstage calls this once,
   ''' after its loop.
   ''' </summary>
   Private Overloads Sub ScanEndPtpatientstage()
      ptPatientStageSelect7.Close()
      dsDefault.CloseConnection(connptPatientStageSelect7)
   End Sub ' ScanEnd

   ' After Trn routines
   Private Sub AfterConfirmPtpatientstage()
      ' Raised with the current Gx_mode before each insert, update or delete statement, while the
      ' write transaction is open.
      Me.OnptPatientStageUpdating(New ptPatientStageEventArgs(Me.rowptPatientStage, Gx_mode))
   End Sub ' After Confirm

   Private Sub CreateNewRowPtpatientstage()
      ' A detached row from the table's factory. It only joins the table when AddRowPtpatientstage
      ' is called.
      Me.rowptPatientStage = ptPatientStageSet.ptPatientStage.NewptPatientStageRow()
   End Sub ' CreateNewRow

   ''' <summary>
   ''' Loads the whole table or one page of it. EnforceConstraints is saved and restored around
   ''' BeginLoadData and EndLoadData, which suspend index maintenance and constraint checks during
   ''' the bulk add.
   ''' </summary>
   Private Sub LoadChildPtpatientstage( startRow As Integer, maxRows As Integer)
      ' A fresh detached row must exist before the scan, because ScanLoadPtpatientstage writes
      ' into it.
      Me.CreateNewRowPtpatientstage()
      Dim enforceConstraints As Boolean = ptPatientStageSet.EnforceConstraints
      ptPatientStageSet.ptPatientStage.BeginLoadData()
      Me.ScanStartPtpatientstage(startRow, maxRows)
      ptPatientStageSet.ptPatientStage.EndLoadData()
      ptPatientStageSet.EnforceConstraints = enforceConstraints
   End Sub

   ' Load Data
   Private Sub LoadDataPtpatientstage( maxRows As Integer)
      ' Adds scanned rows until the reader is exhausted or maxRows rows have been added. maxRows
      ' -1 never matches loadCount, so the limit is off. With 3 matching rows and maxRows 2, the
      ' loop adds 2 rows and stops with the third unread.
      Dim loadCount As Integer = 0
      If Me.RcdFound31 <> 0 Then
         ' The Scan method already copied the first row. Copying it again gives the same values
         ' because the reader has not moved.
         Me.ScanLoadPtpatientstage()
         Do While (Me.RcdFound31 <> 0) AndAlso (loadCount <> maxRows)
            loadCount += 1
            ' The order matters: the filled row is added, then a new detached row replaces it,
            ' then the reader moves on and fills the new row.
            Me.LoadRowPtpatientstage()
            Me.CreateNewRowPtpatientstage()
            Me.ScanNextPtpatientstage()
         Loop
      End If
      ' RcdFound31 ends at 1 whenever something was added, which FillByPatientStageID reads as
      ' found.
      If loadCount > 0 Then
         Me.RcdFound31 = 1
      End If
      Me.ScanEndPtpatientstage()
      ' Afterwards rowptPatientStage points at the table's last row, not at the unused detached
      ' row left by the loop.
      If ptPatientStageSet.ptPatientStage.Count > 0 Then
         rowptPatientStage = ptPatientStageSet.ptPatientStage.Item(ptPatientStageSet.ptPatientStage.Count - 1)
      End If
   End Sub

   ' Get Record
   Private Sub LoadByPatientStageID( startRow As Integer, maxRows As Integer)
      ' Same load framing as LoadChildPtpatientstage. The caller already made the detached row
      ' that carries the key, so no new row is created here.
      Dim enforceConstraints As Boolean = ptPatientStageSet.EnforceConstraints
      ptPatientStageSet.ptPatientStage.BeginLoadData()
   
      Me.ScanByPatientStageID(startRow, maxRows)
      ptPatientStageSet.ptPatientStage.EndLoadData()
      ptPatientStageSet.EnforceConstraints = enforceConstraints
      If ptPatientStageSet.ptPatientStage.Count > 0 Then
         rowptPatientStage = ptPatientStageSet.ptPatientStage.Item(ptPatientStageSet.ptPatientStage.Count - 1)
      End If
   End Sub
   ''' <summary>
   ''' Load framing for ScanByPatientID. The detached row carrying PatientID comes from the caller.
   ''' </summary>
   Private Sub LoadByPatientID( startRow As Integer, maxRows As Integer)
      Dim enforceConstraints As Boolean = ptPatientStageSet.EnforceConstraints
      ptPatientStageSet.ptPatientStage.BeginLoadData()
   
      Me.ScanByPatientID(startRow, maxRows)
      ptPatientStageSet.ptPatientStage.EndLoadData()
      ptPatientStageSet.EnforceConstraints = enforceConstraints
      If ptPatientStageSet.ptPatientStage.Count > 0 Then
         rowptPatientStage = ptPatientStageSet.ptPatientStage.Item(ptPatientStageSet.ptPatientStage.Count - 1)
      End If
   End Sub
   ''' <summary>
   ''' Load framing for ScanByOutcomeID. The detached row carrying OutcomeID comes from the caller.
   ''' </summary>
   Private Sub LoadByOutcomeID( startRow As Integer, maxRows As Integer)
      Dim enforceConstraints As Boolean = ptPatientStageSet.EnforceConstraints
      ptPatientStageSet.ptPatientStage.BeginLoadData()
   
      Me.ScanByOutcomeID(startRow, maxRows)
      ptPatientStageSet.ptPatientStage.EndLoadData()
      ptPatientStageSet.EnforceConstraints = enforceConstraints
      If ptPatientStageSet.ptPatientStage.Count > 0 Then
         rowptPatientStage = ptPatientStageSet.ptPatientStage.Item(ptPatientStageSet.ptPatientStage.Count - 1)
      End If
   End Sub
   ''' <summary>
   ''' Load framing for ScanByStageID. The detached row carrying StageID comes from the caller.
   ''' </summary>
   Private Sub LoadByStageID( startRow As Integer, maxRows As Integer)
      Dim enforceConstraints As Boolean = ptPatientStageSet.EnforceConstraints
      ptPatientStageSet.ptPatientStage.BeginLoadData()
   
      Me.ScanByStageID(startRow, maxRows)
      ptPatientStageSet.ptPatientStage.EndLoadData()
      ptPatientStageSet.EnforceConstraints = enforceConstraints
      If ptPatientStageSet.ptPatientStage.Count > 0 Then
         rowptPatientStage = ptPatientStageSet.ptPatientStage.Item(ptPatientStageSet.ptPatientStage.Count - 1)
      End If
   End Sub

   Private Overloads Sub AddRowPtpatientstage()
      ' The detached row enters the table as Added. The AcceptChanges after the load makes it
      ' Unchanged.
      ptPatientStageSet.ptPatientStage.AddptPatientStageRow(Me.rowptPatientStage)
   End Sub

   ' Events
   Public Event ptPatientStageUpdated As ptPatientStageUpdateEventHandler
   ''' <summary>
   ''' Raised after each statement succeeds, with the row and the statement type.
   ''' </summary>
   Private Sub OnptPatientStageUpdated( e As ptPatientStageEventArgs)
      RaiseEvent ptPatientStageUpdated(Me, e)
   End Sub
   Public Event ptPatientStageUpdating As ptPatientStageUpdateEventHandler
   ''' <summary>
   ''' Raised before each statement, from AfterConfirmPtpatientstage.
   ''' </summary>
   Private Sub OnptPatientStageUpdating( e As ptPatientStageEventArgs)
      RaiseEvent ptPatientStageUpdating(Me, e)
   End Sub
  
   ' Utility Methods
   Protected Sub Cleanup()
      ' Disposes the DataStore built by InitializeMembers. Each public method that calls
      ' InitializeMembers reaches this in a Finally or before throwing.
      dsDefault.Dispose()
   End Sub ' CleanUp

   ' Initialization Methods
   Private Sub Initialize()
      ' Resets all per-operation state. InitializeMembers calls it before creating the DataStore.
      Me.resourceManager = Deklarit.Utils.ResourceManager.Instance
      Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
      Me.RcdFound31 = 0
      Me.scmdbuf = ""
      Me.recordCount = 0
      Me._Gxremove = False
      ' The originals start as placeholder objects. ReadRowPtpatientstage overwrites them before
      ' any comparison.
      Me.m__PatientStageDateOriginal = New Object()
      Me.m__PatientStageDueDateOriginal = New Object()
      Me.m__PatientStageNoteOriginal = New Object()
      Me.m__PatientIDOriginal = New Object()
      Me.m__OutcomeIDOriginal = New Object()
      Me.m__StageIDOriginal = New Object()
      _Condition = False
      Me.IsModified = 0
      Me.m_WhereString = ""
      Me.sWhereSep = ""
      Me.m_TopRowCount = 0
      ' An explicitly set transaction with a live connection is kept. Otherwise the one stored in
      ' the thread's named data slot is used, and it may be Nothing.
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
   End Sub


   ' Initialization Methods
   Private Sub InitializeMembers()
      ' A new empty typed set is assigned first. The calling method then replaces it with the
      ' caller's set.
      ptPatientStageSet = New ptPatientStageDataSet()
      Initialize()
      ' Each operation gets its own DataStore on the configured connection string, with the same
      ' thread slot name for transactions. Cleanup disposes it.
      dsDefault = New Deklarit.Data.DataStore( New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName )
   End Sub

   ' Fields -------------------------------------------------------------------------------------------------------------------
   Private RcdFound31 As Short
   ''' <summary>
   ''' Set to 0 by Initialize and EndLevelPtpatientstage and read nowhere else.
   ''' </summary>
   Private IsModified As Short
   ''' <summary>
   ''' SQL text of the current scan, rebuilt by every Scan method.
   ''' </summary>
   Private scmdbuf As String
   ''' <summary>
   ''' Shared result holder for all the count methods.
   ''' </summary>
   Private recordCount As Integer
   ''' <summary>
   ''' Rows the requested page can still hold. Its only use is to end a page scan early when it is
   ''' 0.
   ''' </summary>
   Private m_TopRowCount As Integer
   ''' <summary>
   ''' Filter clause of the current scan. It is empty for whole-table scans.
   ''' </summary>
   Private m_WhereString As String
   Private sWhereSep As String
   ' Member fields
   Private _Gxremove As Boolean
   ''' <summary>
   ''' Set when the stored row is missing or one of the first five compared columns differs.
   ''' </summary>
   Private _Condition As Boolean
   ' Stores working mode
   Dim Gx_mode As StatementType
   ''' <summary>
   ''' Holds Gx_mode while it is switched temporarily.
   ''' </summary>
   Dim sMode31 As StatementType
   ' Key originals
   Private m__PatientStageDateOriginal As Object
   ''' <summary>
   ''' The original values captured by ReadRowPtpatientstage for
   ''' CheckOptimisticConcurrencyPtpatientstage, one field per non-key column.
   ''' </summary>
   Private m__PatientStageDueDateOriginal As Object
   Private m__PatientStageNoteOriginal As Object
   Private m__PatientIDOriginal As Object
   Private m__OutcomeIDOriginal As Object
   Private m__StageIDOriginal As Object
   
   ' Generic DataStore Components
   Dim dsDefault As Deklarit.Data.DataStore
   ''' <summary>
   ''' Supplies the message templates inex, lock, waschg, noupdate, refinterror and nulldset.
   ''' </summary>
   Dim resourceManager As System.Resources.ResourceManager
   ''' <summary>
   ''' Supplies localized table names for exception messages.
   ''' </summary>
   Dim resourceManagerTables As System.Resources.ResourceManager
   ' Select Components
   Dim connptPatientStageSelect1 As ReadOnlyConnection
   ''' <summary>
   ''' Command and reader sets 1 to 4 each belong to one count query. Set 7 belongs to the current
   ''' scan and stays open from its Scan method until ScanEndPtpatientstage.
   ''' </summary>
   Dim cmptPatientStageSelect1   As ReadOnlyCommand
   Dim ptPatientStageSelect1 As IDataReader
   Dim connptPatientStageSelect2 As ReadOnlyConnection
   Dim cmptPatientStageSelect2   As ReadOnlyCommand
   Dim ptPatientStageSelect2 As IDataReader
   Dim connptPatientStageSelect3 As ReadOnlyConnection
   Dim cmptPatientStageSelect3   As ReadOnlyCommand
   Dim ptPatientStageSelect3 As IDataReader
   Dim connptPatientStageSelect4 As ReadOnlyConnection
   Dim cmptPatientStageSelect4   As ReadOnlyCommand
   Dim ptPatientStageSelect4 As IDataReader
   ' ReadWrite Components
   Dim connDefault As ReadWriteConnection
   ' Scan Components
   Dim connptPatientStageSelect7 As ReadOnlyConnection
   Dim cmptPatientStageSelect7   As ReadOnlyCommand
   Dim ptPatientStageSelect7 As IDataReader
   

   ' Nested Classes -----------------------------------------------------------------------------------------------------------
   Public Class ptPatientStageEventArgs
      Inherits EventArgs

      ' Fields -------------------------------------------------------------------------------------------------------------
      Private m_statementType As StatementType
      ''' <summary>
      ''' The row the statement acted on. For a delete it is the clone holding the original values.
      ''' </summary>
      Private m_dataRow As ptPatientStageDataSet.ptPatientStageRow

      ' Constructors --------------------------------------------------------------------------------------------------------
      Public Sub New(ByVal row As ptPatientStageDataSet.ptPatientStageRow, ByVal statementType As StatementType)
         m_dataRow = row
         m_statementType = statementType
      End Sub

      ' Instance Properties -------------------------------------------------------------------------------------------------
      Public ReadOnly Property StatementType() As StatementType
         Get
            Return m_statementType
         End Get
      End Property

      ''' <summary>
      ''' A handler can replace the row through this setter.
      ''' </summary>
      Public Property Row() As ptPatientStageDataSet.ptPatientStageRow
         Get
            Return m_dataRow
         End Get
         Set(ByVal Value As ptPatientStageDataSet.ptPatientStageRow)
            m_dataRow = Value
         End Set
      End Property
   End Class ' ptPatientStageEventArgs

   ''' <summary>
   ''' Raised by Fill when no row has the requested PatientStageID.
   ''' </summary>
   <Serializable()> _
   Public Class ptPatientStageNotFoundException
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

      ''' <summary>
      ''' Serialization constructor, used when an instance of this Serializable exception is
      ''' deserialized.
      ''' </summary>
      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised when the row's PatientID has no ptPatient row.
   ''' </summary>
   <Serializable()> _
   Public Class ptPatientForeignKeyNotFoundException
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised when the row's StageID has no ptStage row.
   ''' </summary>
   <Serializable()> _
   Public Class ptStageForeignKeyNotFoundException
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised when the row's OutcomeID has no ptOutcome row.
   ''' </summary>
   <Serializable()> _
   Public Class ptOutcomeForeignKeyNotFoundException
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised when the database reports a foreign key error but all three parents exist. Inside this
   ''' adapter, the unqualified name refers to this nested class, not to the Deklarit class it
   ''' inherits from.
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised by the concurrency check when the command's Locked flag is set.
   ''' </summary>
   <Serializable()> _
   Public Class ptPatientStageDataLockedException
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ''' <summary>
   ''' Raised when the stored row is missing or differs from the captured original values.
   ''' </summary>
   <Serializable()> _
   Public Class ptPatientStageDataChangedException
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

      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
         MyBase.New(info, context)
      End Sub
   End Class

   ' Delegates ----------------------------------------------------------------------------------------------------------------
   Public Delegate Sub ptPatientStageUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientStageEventArgs)

End Class ' ptPatientStageDataAdapter
