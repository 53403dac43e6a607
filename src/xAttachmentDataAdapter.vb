' Moves rows of the xAttachment table between SQL Server and a typed xAttachmentDataSet,
' implementing IDataAdapter plus the entity's own adapter interface. Every public fill or count
' call first runs InitializeMembers to build a fresh DataStore, points the shared rowxAttachment
' field at a parameter row, runs a Scan* query whose reader LoadDataXattachment drains into the
' table, and ends with Cleanup disposing that store. Update walks the changed rows inside one
' read-write transaction, checks each update or delete against the stored values under an update
' lock, and raises xAttachmentUpdating before and xAttachmentUpdated after each write. Queries,
' the current row and counters live in instance fields, so overlapping calls on one instance would
' overwrite each other's state.
Option Strict On
Option Explicit On

Imports System.Data.Common
Imports System.Resources
Imports System.Reflection
Imports System.Runtime.Serialization

Imports Deklarit.Data
Imports Deklarit.ErrorHandler
Imports Deklarit.Utils
Imports Deklarit

''' <summary>
''' Each public entry point creates and disposes its own DataStore, so an instance holds no open
''' connection between calls; only the Transaction and the fill parameters persist.
''' </summary>
Public Class xAttachmentDataAdapter
	Implements IDataAdapter
	Implements IxAttachmentDataAdapter
	
	#Region " Data members "
	''' <summary>
	''' Typed dataset being filled or saved; each public call reassigns it to the caller's dataset.
	''' </summary>
	Private xAttachmentSet As xAttachmentDataSet
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Current row shared by scans and writes: it carries the filter value into a scan, receives
	''' each fetched record, and is the row being written during Update.
	''' </summary>
	Private rowxAttachment As xAttachmentDataSet.xAttachmentRow
	''' <summary>
	''' Created lazily by GetFillParameters; element 0 holds the AttachmentID that Fill(dataSet)
	''' filters on.
	''' </summary>
	Private fillDataParameters() As DbParameter
	''' <summary>
	''' Column list used by every scan; its order fixes the ordinals 0 to 3 read in
	''' ScanLoadXattachment.
	''' </summary>
	Private ReadOnly m_SelectString23 As String = "TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentFileName], TM1.[AttachmentTypeID]"
	''' <summary>
	''' 1 when the last read found a row, 0 otherwise.
	''' </summary>
	Private RcdFound23 As Short
	Private IsModified As Short
	Private recordCount As Integer
	''' <summary>
	''' Rows the current page can hold, computed before a paged query; 0 ends the scan early.
	''' </summary>
	Private m_TopRowCount As Integer
	''' <summary>
	''' SQL text built by the scan methods, together with the where clause and separator below.
	''' </summary>
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	Private _Gxremove As Boolean
	Private dsDefault As DataStore
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager
	''' <summary>
	''' Reader set 1 serves the per-type count, set 2 the table count and set 5 the scans; a count
	''' can run while a scan's connection is open, so each needs its own fields.
	''' </summary>
	Private connxAttachmentSelect1 As ReadOnlyConnection
	Private cmxAttachmentSelect1 As ReadOnlyCommand
	Private xAttachmentSelect1 As IDataReader
	Private connxAttachmentSelect2 As ReadOnlyConnection
	Private cmxAttachmentSelect2 As ReadOnlyCommand
	Private xAttachmentSelect2 As IDataReader
	Private connDefault As ReadWriteConnection
	Private connxAttachmentSelect5 As ReadOnlyConnection
	Private cmxAttachmentSelect5 As ReadOnlyCommand
	Private xAttachmentSelect5 As IDataReader
	''' <summary>
	''' Kind of statement in progress; set from the row state in Update and reported in
	''' xAttachmentUpdating.
	''' </summary>
	Private Gx_mode As StatementType
	Private sMode23 As StatementType
	''' <summary>
	''' Values the row had when loaded, compared against the database by the concurrency check.
	''' </summary>
	Private m__ForeignIDOriginal As Object
	Private m__AttachmentFileNameOriginal As Object
	Private m__AttachmentTypeIDOriginal As Object
	#End Region

	#Region " Constructors "
	''' <summary>
	''' Does no setup; InitializeMembers runs at the start of each fill, count and update call
	''' instead.
	''' </summary>
	Sub New()
	End Sub
	#End Region
	
	#Region " Member functions "
	''' <summary>
	''' Resets the per-call state and creates the DataStore over the SqlClient provider and the
	''' configured connection string, also passing the name of the thread data slot that Initialize
	''' reads the ambient transaction from. Cleanup disposes this store, so each public method pairs
	''' the two.
	''' </summary>
	Private Sub InitializeMembers()
		xAttachmentSet = New xAttachmentDataSet()
		Initialize()
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub
	#End Region

	#Region " IDataAdapter Implementation "
	''' <summary>
	''' Not part of either interface; Update hands this transaction to GetReadWriteConnection, and
	''' Initialize fills it from the thread's named data slot when it is unset or its connection is
	''' gone.
	''' </summary>
	Public Property Transaction() As IDbTransaction
		Get
			Transaction = daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = value
		End Set
	End Property

	''' <summary>
	''' Always reports Passthrough and ignores assignments; the adapter maps columns by itself and
	''' never consults this value.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			MissingMappingAction = System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' Always reports Ignore and ignores assignments.
	''' </summary>
	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			MissingSchemaAction = System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' Returns a new empty collection on each read, so mappings added to it are lost and never
	''' affect a fill.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			TableMappings = New DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' Returns the tables already in the dataset without touching their schema; schemaType is
	''' ignored. An empty dataset gives a zero-length array, since the upper bound Count - 1 is -1.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim dataTables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(dataTables, 0)
		FillSchema = dataTables
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentDataSet, ByVal dataRecord As IDataRecord) As Integer
		' Reads the AttachmentID column of the record and delegates to the id overload; CType
		' throws if the value is DBNull or cannot convert to Long.
		Fill = Fill(dataSet, CType(dataRecord("AttachmentID"), Long))
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As xAttachmentDataSet, ByVal dataRecord As DataRow) As Integer
		Fill = Fill(dataSet, CType(dataRecord("AttachmentID"), Long))
	End Function

	''' <summary>
	''' Throws xAttachmentNotFoundException when no row has this id. Otherwise it returns the number of rows added.
	''' </summary>
	Overridable Overloads Function Fill(ByVal dataSet As xAttachmentDataSet, ByVal attachmentID As Long) As Integer Implements IxAttachmentDataAdapter.Fill
		' Rows are counted before and after, so rows already in the table are not included in the
		' result.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not FillByAttachmentID(dataSet, attachmentID) Then
			' The message is the 'inex' resource text formatted with the localized table name from
			' the Tables resource.
			Throw New xAttachmentNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), New Object() {resourceManagerTables.GetString("xAttachment")}))
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Overridable Overloads Function Fill(ByVal dataSet As xAttachmentDataSet) As Integer Implements IxAttachmentDataAdapter.Fill
		' Once GetFillParameters has been called, this overload loads only the record whose id is
		' in that parameter's Value instead of every row, when that Value is set.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Example: after GetFillParameters()(0).Value = 42, this calls Fill(dataSet, 42), which
		' throws xAttachmentNotFoundException if no such row exists; with Value left Nothing every
		' row is loaded.
		If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
			Fill(dataSet, long.Parse(fillDataParameters(0).Value.ToString()))
		Else
			Try
				InitializeMembers()
				xAttachmentSet = dataSet
				' Paging arguments (0, -1) mean start at the first row with no row limit, which
				' makes the scan issue a plain unpaged SELECT.
				LoadChildXattachment(0, -1)
				' AcceptChanges marks the loaded rows Unchanged so a later Update does not treat
				' them as inserts.
				dataSet.AcceptChanges()
			Finally
				Cleanup()
			End Try
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function FillByAttachmentID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentID As Long) As Boolean Implements IxAttachmentDataAdapter.FillByAttachmentID
		InitializeMembers()
		xAttachmentSet = dataSet
		' The new row is never added to the table; it only carries the AttachmentID that
		' ScanByAttachmentID binds as the query parameter.
		rowxAttachment = xAttachmentSet.xAttachment.NewxAttachmentRow()
		rowxAttachment.AttachmentID = attachmentID
		Try
			LoadByAttachmentID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		' LoadDataXattachment leaves RcdFound23 at 1 when at least one row was added, and 0
		' otherwise.
		If RcdFound23 = 0 Then
			FillByAttachmentID = False
			Exit Function
		End If
		FillByAttachmentID = True
	End Function

	''' <summary>
	''' Returns the number of rows added for the given type; unlike the id lookup, no match simply
	''' returns 0.
	''' </summary>
	Public Overridable Function FillByAttachmentTypeID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentTypeID As Long) As Integer Implements IxAttachmentDataAdapter.FillByAttachmentTypeID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		xAttachmentSet = dataSet
		rowxAttachment = xAttachmentSet.xAttachment.NewxAttachmentRow()
		rowxAttachment.AttachmentTypeID = attachmentTypeID
		Try
			LoadByAttachmentTypeID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Same as FillByAttachmentTypeID but pages the rows in AttachmentID order: startRow rows are
	''' skipped and at most maxRows are added, with a negative maxRows meaning no limit.
	''' </summary>
	Public Overridable Function FillPageByAttachmentTypeID(ByVal dataSet As xAttachmentDataSet, ByVal attachmentTypeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAttachmentDataAdapter.FillPageByAttachmentTypeID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		xAttachmentSet = dataSet
		rowxAttachment = xAttachmentSet.xAttachment.NewxAttachmentRow()
		rowxAttachment.AttachmentTypeID = attachmentTypeID
		Try
			LoadByAttachmentTypeID(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function GetRecordCountByAttachmentTypeID(ByVal attachmentTypeID As Long) As Integer Implements IxAttachmentDataAdapter.GetRecordCountByAttachmentTypeID
		Try
			InitializeMembers()
			GetRecordCountByAttachmentTypeID = GetInternalRecordCountByAttachmentTypeID(attachmentTypeID)
		Finally
			Cleanup()
		End Try	
	End Function

	''' <summary>
	''' Counts with NOLOCK, so the figure can include uncommitted rows of other transactions and may
	''' differ from what a following scan reads.
	''' </summary>
	Private Function GetInternalRecordCountByAttachmentTypeID(ByVal attachmentTypeID As Long) As Integer
        connxAttachmentSelect1 = dsDefault.GetReadOnlyConnection()
        cmxAttachmentSelect1 = connxAttachmentSelect1.GetCommand("SELECT COUNT(*) " & _
            "FROM [xAttachment] WITH (NOLOCK) " & _
            "WHERE [AttachmentTypeID] = @AttachmentTypeID ", False)
        ' The parameter is added only when the command has none, so a command handed back with
        ' parameters already attached is not given a second one.
        If cmxAttachmentSelect1.IDbCommand.Parameters.Count = 0 Then cmxAttachmentSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
        cmxAttachmentSelect1.SetParameter(0, attachmentTypeID)
        xAttachmentSelect1 = cmxAttachmentSelect1.FetchData()
        ' COUNT(*) never returns NULL, but a DBNull is still mapped to 0 before the Int32 is read.
        If xAttachmentSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xAttachmentSelect1.GetInt32(0)
        End If
        ' Closed here, not in Cleanup, because ScanByAttachmentTypeID calls this helper in the
        ' middle of building a paged query.
        xAttachmentSelect1.Close()
        dsDefault.CloseConnection(connxAttachmentSelect1)
		Return recordCount
	End Function
	
	''' <summary>
	''' Accepts any DataSet: a typed xAttachmentDataSet goes straight to the typed overload, while
	''' any other dataset gets a temporary typed set that is filled and merged into it.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill,
		IxAttachmentDataAdapter.Fill
		xAttachmentSet = TryCast(dataSet, xAttachmentDataSet)
		If Not xAttachmentSet Is Nothing Then
			Return Fill(xAttachmentSet)
		Else
			xAttachmentSet = New xAttachmentDataSet()
			Fill(xAttachmentSet)
			dataSet.Merge(xAttachmentSet)
			' On the merge path the result is the total number of rows loaded into the temporary
			' set, not the growth of the caller's dataset.
			Return xAttachmentSet.Tables(0).Rows.Count
		End If
	End Function

	''' <summary>
	''' Loads one page of all rows in AttachmentID order; ScanStartXattachment turns startRow and
	''' maxRows into SQL.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As xAttachmentDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAttachmentDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		xAttachmentSet = dataSet
		Try
			LoadChildXattachment(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function GetRecordCount() As Integer Implements IxAttachmentDataAdapter.GetRecordCount
		Try
			InitializeMembers()
			GetRecordCount = GetInternalRecordCount()
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Counts every row of the table; ScanStartXattachment and ScanByAttachmentID use it to bound a
	''' page.
	''' </summary>
	Private Function GetInternalRecordCount() As Integer
        connxAttachmentSelect2 = dsDefault.GetReadOnlyConnection()
        cmxAttachmentSelect2 = connxAttachmentSelect2.GetCommand("SELECT COUNT(*) " & _
                "FROM [xAttachment] WITH (NOLOCK) ", False)
        xAttachmentSelect2 = cmxAttachmentSelect2.FetchData()
        If xAttachmentSelect2.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = xAttachmentSelect2.GetInt32(0)
        End If
        xAttachmentSelect2.Close()
        dsDefault.CloseConnection(connxAttachmentSelect2)
		Return recordCount
	End Function

	''' <summary>
	''' Creates the single Int64 parameter once and returns the same array on every call, so a Value
	''' the caller sets is what Fill(dataSet) later reads.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
			Dim Factory As DbProviderFactory =  DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim AttachmentIDFillParameter As DbParameter = Factory.CreateParameter()
			AttachmentIDFillParameter.ParameterName = "AttachmentID"
			AttachmentIDFillParameter.DbType = System.Data.DbType.Int64
			fillDataParameters = New DbParameter() {AttachmentIDFillParameter }
		End If
		GetFillParameters = fillDataParameters
	End Function

	Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, 
		IxAttachmentDataAdapter.Update
		' InitializeMembers also resolves daCurrentTransaction from the thread slot before the
		' read-write connection is obtained with it.
		InitializeMembers()
		xAttachmentSet = TryCast(dataSet, xAttachmentDataSet)
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		If Not xAttachmentSet Is Nothing Then
			Try
				' All row writes and the concurrency checks run inside this one transaction; any
				' exception rolls all of them back.
				connDefault.BeginTransaction()
				Dim rowAttachment As xAttachmentDataSet.xAttachmentRow
				For Each rowAttachment In xAttachmentSet.xAttachment
					rowxAttachment = rowAttachment
					' Unchanged rows are skipped; for the rest, ReadRowXattachment sets Gx_mode,
					' the original values and _Gxremove before the branch is chosen.
					If Helpers.IsRowChanged(rowxAttachment) Then
						ReadRowXattachment()
						' Added rows go to the insert, Deleted rows to Delete, and any other
						' changed row to UpdateXattachment.
						If rowxAttachment.RowState = DataRowState.Added Then
							InsertXattachment()
						ElseIf _Gxremove Then
							Delete()
						Else
							UpdateXattachment()
						End If
					End If
				Next 
				' Commit comes before AcceptChanges, so if the commit throws the dataset keeps its
				' pending changes for a retry.
				connDefault.Commit()
				dataSet.AcceptChanges()
			Catch ex as Exception
				' Rollback runs before Cleanup disposes the store; the exception is rethrown so
				' callers see the failure with the dataset changes still pending.
				connDefault.Rollback()
				Throw ex
			Finally
				Cleanup()
			End Try
		Else
			' Reached when the dataset is Nothing or of another DataSet type.
			Cleanup()
			Throw new ArgumentException(resourceManager.GetString("nulldset"))
		End If
		' Always returns 0, not the number of rows written.
		Return 0
	End Function

	''' <summary>
	''' Adds the current row to the table; LoadDataXattachment calls it once per fetched record.
	''' </summary>
	Private Sub LoadRowXattachment()
        AddRowXattachment()
    End Sub

	Private Sub ReadRowXattachment()
		' Gx_mode is derived from the row state and later passed to xAttachmentUpdating through
		' AfterConfirmXattachment.
		Gx_mode = Utils.Mode.FromRowState(rowxAttachment.RowState)
		' Original values are what CheckOptimisticConcurrencyXattachment compares with the
		' database; an Added row has no original version, so its current values are taken.
		If Not (rowxAttachment.RowState = DataRowState.Added) Then
			m__ForeignIDOriginal = rowxAttachment("ForeignID",DataRowVersion.Original)
			m__AttachmentFileNameOriginal = rowxAttachment("AttachmentFileName",DataRowVersion.Original)
			m__AttachmentTypeIDOriginal = rowxAttachment("AttachmentTypeID",DataRowVersion.Original)
		Else
			m__ForeignIDOriginal = rowxAttachment("ForeignID")
			m__AttachmentFileNameOriginal = rowxAttachment("AttachmentFileName")
			m__AttachmentTypeIDOriginal = rowxAttachment("AttachmentTypeID")
		End If

		_Gxremove = (rowxAttachment.RowState = DataRowState.Deleted)
		If _Gxremove Then
			' A deleted row's current values cannot be read, so the row is replaced by the row
			' CloneOriginalDataRow returns, from which Delete takes AttachmentID.
			rowxAttachment = CType(DataSetUtil.CloneOriginalDataRow(rowxAttachment),xAttachmentDataSet.xAttachmentRow)
		End If
    End Sub

    ''' <summary>
    ''' Called only after a write reports a foreign key error, and throws on both paths: the
    ''' type-specific exception when the AttachmentTypeID is missing from xAttachmentType, otherwise
    ''' the general ForeignKeyNotFoundException with the 'refinterror' text.
    ''' </summary>
    Private Sub CheckIntegrityErrorsXattachment()
		
		Dim connectionIntegrity1 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim command1 As ReadOnlyCommand = connectionIntegrity1.GetCommand("SELECT [AttachmentTypeID] " & _
				"FROM [xAttachmentType] WITH (NOLOCK) " & _
				"WHERE [AttachmentTypeID] = @AttachmentTypeID ", False)
		If command1.IDbCommand.Parameters.Count = 0 Then command1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
        command1.SetParameter(0, rowxAttachment("AttachmentTypeID"))
        Dim dataReaderIntegrity1 As IDataReader = command1.FetchData()
		' No row means the referenced type does not exist; reader and connection are closed before
		' throwing because no Finally does it.
		If Not command1.HasMoreRows Then
			dataReaderIntegrity1.Close()
			dsDefault.CloseConnection(connectionIntegrity1)
			Throw New xAttachmentTypeForeignKeyNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), New Object() {resourceManagerTables.GetString("xAttachmentType")}))
		End If
		dataReaderIntegrity1.Close()
		dsDefault.CloseConnection(connectionIntegrity1)
		Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
	End Sub

    ''' <summary>
    ''' Reads one row by its AttachmentID into rowxAttachment and sets RcdFound23 to 1 or 0.
    ''' </summary>
    Private Sub GetByPrimaryKey() 
        Dim connectionPrimaryKey As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        Dim commandPrimaryKey As ReadOnlyCommand = connectionPrimaryKey.GetCommand("SELECT [AttachmentID], [ForeignID], [AttachmentFileName], [AttachmentTypeID] " & _
            "FROM [xAttachment] WITH (NOLOCK) " & _
            "WHERE [AttachmentID] = @AttachmentID ", False)
        Dim readerPrimaryKey As IDataReader
        If commandPrimaryKey.IDbCommand.Parameters.Count = 0 Then commandPrimaryKey.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))
        commandPrimaryKey.SetParameter(0, rowxAttachment("AttachmentID"))
        readerPrimaryKey = commandPrimaryKey.FetchData()
        If commandPrimaryKey.HasMoreRows Then
            RcdFound23 = 1
            rowxAttachment("AttachmentID") = dsDefault.Db.GetInt64(readerPrimaryKey, 0)
            rowxAttachment("ForeignID") = dsDefault.Db.GetInt16(readerPrimaryKey, 1)
            rowxAttachment("AttachmentFileName") = dsDefault.Db.GetString(readerPrimaryKey, 2)
            rowxAttachment("AttachmentTypeID") = dsDefault.Db.GetInt64(readerPrimaryKey, 3)
            sMode23 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode23
        Else
            RcdFound23 = 0
        End If
        readerPrimaryKey.Close()
        dsDefault.CloseConnection(connectionPrimaryKey)
    End Sub

    ''' <summary>
    ''' Skipped for inserts. For updates and deletes the stored row is read with UPDLOCK on the
    ''' transaction's connection, so it stays locked until commit or rollback, and each non-key
    ''' column must equal the value captured by ReadRowXattachment.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXattachment()
        If (Gx_mode <> StatementType.Insert) Then
            Dim checkCommand1 As ReadWriteCommand = connDefault.GetCommand("SELECT [AttachmentID], [ForeignID], [AttachmentFileName], [AttachmentTypeID] " & _
                                                                          "FROM [xAttachment] WITH (UPDLOCK) " & _
                                                                          "WHERE [AttachmentID] = @AttachmentID ", False)
            If checkCommand1.IDbCommand.Parameters.Count = 0 Then checkCommand1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))
            checkCommand1.SetParameter(0, rowxAttachment("AttachmentID"))
            Dim checkReader1 As IDataReader = checkCommand1.FetchData()
            ' A lock the command could not obtain is reported as xAttachmentDataLockedException
            ' before any value is compared.
            If checkCommand1.Locked Then
                checkReader1.Close()
                Throw New xAttachmentDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), New Object() {resourceManagerTables.GetString("xAttachment")}))
            End If
            ' The empty Then branch is the success path; a missing row or any differing column
            ' falls to Else. Example: original file name 'a.pdf' against stored 'b.pdf' throws
            ' xAttachmentDataChangedException even when both ids match. Equals compares boxed
            ' values, so the originals must be a Short for ForeignID and a Long for
            ' AttachmentTypeID.
            If (checkCommand1.HasMoreRows) _
  AndAlso (m__ForeignIDOriginal.Equals(dsDefault.Db.GetInt16(checkReader1, 1))) _
  AndAlso (Utils.StringUtil.ObjectStringEquals(m__AttachmentFileNameOriginal, dsDefault.Db.GetString(checkReader1, 2))) _
  AndAlso (m__AttachmentTypeIDOriginal.Equals(dsDefault.Db.GetInt64(checkReader1, 3))) Then
            Else
                checkReader1.Close()
                Throw New xAttachmentDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), New Object() {resourceManagerTables.GetString("xAttachment")}))
            End If
            checkReader1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Inserts without AttachmentID, letting the database assign it, then writes the new identity
    ''' back into the row so the dataset and the Updated event see the real key.
    ''' </summary>
    Private Sub InsertXattachment()
        Dim tempScopeIdentity As String
		CheckOptimisticConcurrencyXattachment()
        ' xAttachmentUpdating fires before the parameters are bound, so handlers can still change
        ' the row values written below.
        AfterConfirmXattachment()
		Dim insertCommand As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xAttachment] ([ForeignID], [AttachmentFileName], [AttachmentTypeID]) " & _
			"VALUES (@ForeignID, @AttachmentFileName, @AttachmentTypeID); SELECT SCOPE_IDENTITY()", False)
		If insertCommand.IDbCommand.Parameters.Count = 0 Then 
			insertCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ForeignID", DbType.Int16))
			' The file name is sent as a non-Unicode string of at most 250 characters.
			insertCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentFileName", DbType.AnsiString, 250))
			insertCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
		End If		

        ' These mask bits let a foreign key or duplicate key failure be reported through the
        ' ForeignKeyError and DupKey flags checked below.
        insertCommand.ErrorMask = (insertCommand.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyInsert)
        insertCommand.ErrorMask = (insertCommand.ErrorMask Or Deklarit.Data.ErrorMask.DupKeyInsert)

        insertCommand.SetParameter(0, rowxAttachment("ForeignID"))
        insertCommand.SetParameter(1, rowxAttachment("AttachmentFileName"))
        insertCommand.SetParameter(2, rowxAttachment("AttachmentTypeID"))

        ' The batch returns SCOPE_IDENTITY(), the identity created by this insert in this scope,
        ' as a decimal.
        Dim readerInsert As IDataReader = insertCommand.FetchData()
        If Not ((insertCommand.ForeignKeyError OrElse insertCommand.DupKey)) Then
            tempScopeIdentity = "1"
        Else
            tempScopeIdentity = "0"
        End If
        ' Example: with no error a first column of 1234 as a decimal becomes AttachmentID 1234; on
        ' an error the reader is not read here.
        If tempScopeIdentity = "1" Then
            rowxAttachment.AttachmentID = Convert.ToInt64(readerInsert.GetDecimal(0))
            readerInsert.Close()
        End If

        ' A duplicate key throws at once; a foreign key error goes to
        ' CheckIntegrityErrorsXattachment, which throws, so the Updated event is raised only for a
        ' successful insert.
        If (insertCommand.DupKey) Then
            readerInsert.Close()
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If

        If (insertCommand.ForeignKeyError) Then
            CheckIntegrityErrorsXattachment()
        End If

        OnxAttachmentUpdated(New xAttachmentEventArgs(rowxAttachment, StatementType.Insert))
        EndLevelXattachment()

    End Sub

    ''' <summary>
    ''' Updates the non-key columns by AttachmentID after the concurrency check has locked the row;
    ''' parameters are bound after xAttachmentUpdating so handler changes to the row are written.
    ''' </summary>
    Private Sub UpdateXattachment()
        CheckOptimisticConcurrencyXattachment()
        AfterConfirmXattachment()
        Dim updateCommand As ReadWriteCommand = connDefault.GetCommand("UPDATE [xAttachment] SET [ForeignID]=@ForeignID, [AttachmentFileName]=@AttachmentFileName, [AttachmentTypeID]=@AttachmentTypeID  WHERE [AttachmentID] = @AttachmentID", False)
        If updateCommand.IDbCommand.Parameters.Count = 0 Then
            updateCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ForeignID", DbType.Int16))
            updateCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentFileName", DbType.AnsiString, 250))
            updateCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
            updateCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))
        End If
        ' Only the foreign key bit is set; a foreign key failure is passed to
        ' CheckIntegrityErrorsXattachment below, which throws.
        updateCommand.ErrorMask = updateCommand.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyInsert

        updateCommand.SetParameter(0, rowxAttachment("ForeignID"))
        updateCommand.SetParameter(1, rowxAttachment("AttachmentFileName"))
        updateCommand.SetParameter(2, rowxAttachment("AttachmentTypeID"))
        updateCommand.SetParameter(3, rowxAttachment("AttachmentID"))
        ' The number of affected rows is not checked; the earlier UPDLOCK read has already
        ' confirmed the row exists.
        updateCommand.ExecuteStmt()

        If (updateCommand.ForeignKeyError) Then
            CheckIntegrityErrorsXattachment()
        End If

        OnxAttachmentUpdated(New xAttachmentEventArgs(rowxAttachment, StatementType.Update))
        EndLevelXattachment()
	End Sub
	
	Private Sub Delete()
        ' Gx_mode is forced to Delete so the concurrency check runs and the Updating event reports
        ' a delete.
        Gx_mode = StatementType.Delete
		CheckOptimisticConcurrencyXattachment()
		AfterConfirmXattachment()
		Dim deleteCommand As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xAttachment]  WHERE [AttachmentID] = @AttachmentID", False)
		
		If deleteCommand.IDbCommand.Parameters.Count = 0 Then
			deleteCommand.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))
		End If

        deleteCommand.ErrorMask = (deleteCommand.ErrorMask Or Deklarit.Data.ErrorMask.ForeignKeyInsert)
		deleteCommand.SetParameter(0, rowxAttachment("AttachmentID"))
		deleteCommand.ExecuteStmt()

		' xAttachmentUpdated is raised before the row is marked deleted, so handlers can still
		' read its values.
		OnxAttachmentUpdated(New xAttachmentEventArgs(rowxAttachment, StatementType.Delete))
		
		rowxAttachment.Delete()
		sMode23 = Gx_mode
		Gx_mode = StatementType.Delete
		EndLevelXattachment()
		Gx_mode = sMode23
	End Sub
	
    ''' <summary>
    ''' Only clears IsModified; no other state is reset between rows.
    ''' </summary>
    Private Sub EndLevelXattachment()
        IsModified = 0
    End Sub

    ''' <summary>
    ''' Loads rows whose AttachmentID equals the one held in rowxAttachment: maxRows below 0 gives
    ''' an unpaged query, startRow 0 a TOP query, and any other startRow the nested IN / NOT IN page
    ''' query.
    ''' </summary>
    Private Sub ScanByAttachmentID(ByVal startRow As Integer, ByVal maxRows As Integer)
        'scan by AttachmentID
        connxAttachmentSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[AttachmentID] = @AttachmentID"
        Dim localRowCount As Integer
        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & _
                    m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]"
            Else
                ' m_WhereString is non-blank here, so the page's extra condition is joined with
                ' AND.
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The count that bounds the page is taken from GetInternalRecordCount over the
                ' whole table, on its own connection while connection 5 is already open.
                localRowCount = GetInternalRecordCount()
                ' Clamps the page to the rows available. Example: 25 rows, startRow 20, maxRows 10
                ' gives 5; startRow 30 gives 0.
                m_TopRowCount = CType(IIf((localRowCount >= (startRow + maxRows)), maxRows, IIf((localRowCount >= startRow), (localRowCount - startRow), 0)), Integer)
                ' An empty page returns before a command is created, leaving RcdFound23 at 0 so
                ' nothing is added and the id lookup reports not found.
                If (m_TopRowCount = 0) Then Exit Sub
                ' Example: startRow 20, maxRows 10 takes the ids of the first 20 rows in
                ' AttachmentID order, excludes them, keeps the next 10 ids, and returns those rows
                ' ordered by AttachmentID.
                scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    " WHERE TM1.[AttachmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    Me.m_WhereString & "" & Me.sWhereSep & "TM1.[AttachmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]"
            End If
        Else
            scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID] "
        End If
        cmxAttachmentSelect5 = connxAttachmentSelect5.GetCommand(scmdbuf, False)
        If cmxAttachmentSelect5.IDbCommand.Parameters.Count = 0 Then cmxAttachmentSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))     
        ' The id comes from the parameter row that FillByAttachmentID prepared.
        cmxAttachmentSelect5.SetParameter(0, rowxAttachment("AttachmentID"))
        xAttachmentSelect5 = cmxAttachmentSelect5.FetchData()
        ' RcdFound23 is reset and then set from the first fetched row; LoadDataXattachment uses it
        ' to decide whether to read at all.
        RcdFound23 = 0
        ScanLoadXattachment()
        LoadDataXattachment(maxRows)
    End Sub

    ''' <summary>
    ''' Same query shapes as ScanByAttachmentID, filtered on the AttachmentTypeID held in
    ''' rowxAttachment.
    ''' </summary>
    Private Sub ScanByAttachmentTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        'scan by AttachmentTypeID
        connxAttachmentSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[AttachmentTypeID] = @AttachmentTypeID"
        Dim localRowCount As Integer
        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & _
                    m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Here the page is bounded by the count for this type only. Example: 12 rows of
                ' the type, startRow 10, maxRows 5 gives m_TopRowCount 2.
                localRowCount = GetInternalRecordCountByAttachmentTypeID(rowxAttachment.AttachmentTypeID)
                m_TopRowCount = CType(IIf((localRowCount >= (startRow + maxRows)), maxRows, IIf((localRowCount >= startRow), (localRowCount - startRow), 0)), Integer)
                If (m_TopRowCount = 0) Then Exit Sub
                scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    " WHERE TM1.[AttachmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    Me.m_WhereString & "" & Me.sWhereSep & "TM1.[AttachmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]"
            End If
        Else
            scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID] "
        End If
        cmxAttachmentSelect5 = connxAttachmentSelect5.GetCommand(scmdbuf, False)
        If cmxAttachmentSelect5.IDbCommand.Parameters.Count = 0 Then cmxAttachmentSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))     
        cmxAttachmentSelect5.SetParameter(0, rowxAttachment("AttachmentTypeID"))
        xAttachmentSelect5 = cmxAttachmentSelect5.FetchData()
        RcdFound23 = 0
        ScanLoadXattachment()
        LoadDataXattachment(maxRows)
    End Sub

    ''' <summary>
    ''' Unfiltered scan behind Fill and FillPage; with m_WhereString blank, the page query writes
    ''' its own WHERE before the NOT IN.
    ''' </summary>
    Private Sub ScanStartXattachment(ByVal startRow As Integer, ByVal maxRows As Integer)
        'scan no filter
        connxAttachmentSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = ""
        Dim localRowCount As Integer
        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & _
                    m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                localRowCount = GetInternalRecordCount()
                m_TopRowCount = CType(IIf((localRowCount >= (startRow + maxRows)), maxRows, IIf((localRowCount >= startRow), (localRowCount - startRow), 0)), Integer)
                If (m_TopRowCount = 0) Then Exit Sub
                scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    " WHERE TM1.[AttachmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    " WHERE TM1.[AttachmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AttachmentID] " & _
                                    " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]) ORDER BY TM1.[AttachmentID]"
            End If
        Else
            scmdbuf = "SELECT " & Me.m_SelectString23 & " FROM [xAttachment] TM1 WITH (NOLOCK)" & _
                    Me.m_WhereString & " ORDER BY TM1.[AttachmentID] "
        End If
        cmxAttachmentSelect5 = connxAttachmentSelect5.GetCommand(scmdbuf, False)
        xAttachmentSelect5 = cmxAttachmentSelect5.FetchData()
        RcdFound23 = 0
        ScanLoadXattachment()
        LoadDataXattachment(maxRows)
    End Sub

    ''' <summary>
    ''' Moves the reader on and stores whether a row was read in the command's HasMoreRows, which
    ''' ScanLoadXattachment reads.
    ''' </summary>
    Private Sub ScanNextXattachment()
        cmxAttachmentSelect5.HasMoreRows = xAttachmentSelect5.Read()
        RcdFound23 = 0
        ScanLoadXattachment()
    End Sub

    ''' <summary>
    ''' Copies the reader's current row into rowxAttachment by ordinal, in the column order of
    ''' m_SelectString23, and sets RcdFound23 to 1; when no row is there, rowxAttachment is left as
    ''' it was.
    ''' </summary>
    Private Sub ScanLoadXattachment()
        Gx_mode = StatementType.Select
        If cmxAttachmentSelect5.HasMoreRows Then
            RcdFound23 = 1
            rowxAttachment("AttachmentID") = dsDefault.Db.GetInt64(xAttachmentSelect5, 0)
            rowxAttachment("ForeignID") = dsDefault.Db.GetInt16(xAttachmentSelect5, 1)
            rowxAttachment("AttachmentFileName") = dsDefault.Db.GetString(xAttachmentSelect5, 2)
            rowxAttachment("AttachmentTypeID") = dsDefault.Db.GetInt64(xAttachmentSelect5, 3)
        End If
    End Sub

    ''' <summary>
    ''' Closes the scan reader and its read-only connection; LoadDataXattachment calls it once at
    ''' the end.
    ''' </summary>
    Private Sub ScanEndXattachment()
        xAttachmentSelect5.Close()
        dsDefault.CloseConnection(connxAttachmentSelect5)
    End Sub


    ''' <summary>
    ''' Raises xAttachmentUpdating with the current row and mode; each write calls it after its
    ''' concurrency check and before its command.
    ''' </summary>
    Private Sub AfterConfirmXattachment()
        OnxAttachmentUpdating(New xAttachmentEventArgs(rowxAttachment, Gx_mode))
    End Sub

    Private Sub CreateNewRowXattachment()
        rowxAttachment = xAttachmentSet.xAttachment.NewxAttachmentRow()
    End Sub

    ''' <summary>
    ''' Starts with a blank row for ScanLoadXattachment to fill, and wraps the scan in BeginLoadData
    ''' and EndLoadData so notifications, index upkeep and constraint checks are held until all rows
    ''' are in; the dataset's EnforceConstraints is put back afterwards.
    ''' </summary>
    Private Sub LoadChildXattachment(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowXattachment()
        Dim enforceConstraints1 As Boolean = xAttachmentSet.EnforceConstraints
        xAttachmentSet.xAttachment.BeginLoadData()
        ScanStartXattachment(startRow, maxRows)
        xAttachmentSet.xAttachment.EndLoadData()
        xAttachmentSet.EnforceConstraints = enforceConstraints1
    End Sub

    ''' <summary>
    ''' The scan has already copied the first record, so ScanLoadXattachment repeats that copy; each
    ''' pass then adds the filled row, makes a fresh one and reads the next. The count test stops
    ''' after maxRows rows: -1 never equals count, so every row is read, and 0 adds none.
    ''' </summary>
    Private Sub LoadDataXattachment(ByVal maxRows As Integer)
        Dim count As Integer = 0
        If Not (RcdFound23 = 0) Then
            ScanLoadXattachment()
            Do While ((RcdFound23 <> 0) _
                AndAlso (count <> maxRows))
                count = (count + 1)
                LoadRowXattachment()
                CreateNewRowXattachment()
                ScanNextXattachment()
            Loop
        End If
        ' After the loop RcdFound23 is 0 from the final read, so it is set back to 1 when any row
        ' was added; FillByAttachmentID relies on this.
        If (count > 0) Then RcdFound23 = 1
        ScanEndXattachment()
        ' rowxAttachment is left pointing at the last row of the table, which may be a row that
        ' was there before this fill.
        If (xAttachmentSet.xAttachment.Count > 0) Then
            rowxAttachment = xAttachmentSet.xAttachment(xAttachmentSet.xAttachment.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same load wrapper as LoadChildXattachment, but keeps the parameter row prepared by the
    ''' caller instead of creating a blank one, because the scan binds its AttachmentID.
    ''' </summary>
    Private Sub LoadByAttachmentID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints1 As Boolean = xAttachmentSet.EnforceConstraints
        xAttachmentSet.xAttachment.BeginLoadData()
        ScanByAttachmentID(startRow, maxRows)
        xAttachmentSet.xAttachment.EndLoadData()
        xAttachmentSet.EnforceConstraints = enforceConstraints1
        If (xAttachmentSet.xAttachment.Count > 0) Then
            rowxAttachment = xAttachmentSet.xAttachment(xAttachmentSet.xAttachment.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Type-filtered counterpart of LoadByAttachmentID; the caller's row supplies AttachmentTypeID.
    ''' </summary>
    Private Sub LoadByAttachmentTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints1 As Boolean = xAttachmentSet.EnforceConstraints
        xAttachmentSet.xAttachment.BeginLoadData()
        ScanByAttachmentTypeID(startRow, maxRows)
        xAttachmentSet.xAttachment.EndLoadData()
        xAttachmentSet.EnforceConstraints = enforceConstraints1
        If (xAttachmentSet.xAttachment.Count > 0) Then
            rowxAttachment = xAttachmentSet.xAttachment(xAttachmentSet.xAttachment.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' A DataRow can belong to a table only once, which is why LoadDataXattachment creates a fresh
    ''' row after each add.
    ''' </summary>
    Private Sub AddRowXattachment()
        xAttachmentSet.xAttachment.AddxAttachmentRow(rowxAttachment)
	End Sub	

	#Region " Events "
	''' <summary>
	''' Raised after each insert, update or delete command inside the Update transaction, before
	''' commit.
	''' </summary>
	Public Event xAttachmentUpdated As xAttachmentUpdateEventHandler

	Private Sub OnxAttachmentUpdated(ByVal e As xAttachmentEventArgs)
		RaiseEvent xAttachmentUpdated(Me, e)
	End Sub

	''' <summary>
	''' Raised before each write with the row about to be sent; an exception from a handler aborts
	''' Update and rolls the transaction back.
	''' </summary>
	Public Event xAttachmentUpdating As xAttachmentUpdateEventHandler

	Private Sub OnxAttachmentUpdating(ByVal e As xAttachmentEventArgs)
		RaiseEvent xAttachmentUpdating(Me, e)
	End Sub
	#End Region

	''' <summary>
	''' Disposes the DataStore built by InitializeMembers; every public method calls it in Finally
	''' or before throwing, so each call builds a new store.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Resets per-call state; the Original fields get placeholder objects until ReadRowXattachment
	''' fills them.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
		RcdFound23 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		m__ForeignIDOriginal = New Object()
		m__AttachmentFileNameOriginal = New Object()
		m__AttachmentTypeIDOriginal = New Object()
		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""
		m_TopRowCount = 0
		' An assigned transaction with a live connection is kept; otherwise the one stored in the
		' thread's named data slot is used, which may be Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
	End Sub
	
	#End Region

    'Event Arguments
    Public Class xAttachmentEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Carries the row being written and the kind of statement; Row is settable, but the
        ''' adapter keeps writing through its own rowxAttachment reference.
        ''' </summary>
        Sub New(ByVal row As xAttachmentDataSet.xAttachmentRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        #Region " Properties "
        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As xAttachmentDataSet.xAttachmentRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As xAttachmentDataSet.xAttachmentRow)
                m_dataRow = Value
            End Set
        End Property
        #End Region

        #Region " Class Members "
        Private m_statementType As StatementType
        Private m_dataRow As xAttachmentDataSet.xAttachmentRow
		#End Region
	End Class

	#Region " Custom Exceptions "
	''' <summary>
	''' Thrown by Fill when no row has the requested AttachmentID; the four constructors follow the
	''' usual exception pattern, including the protected one for serialization.
	''' </summary>
	<Serializable()> _
	Public Class xAttachmentNotFoundException
		Inherits DataNotFoundException
	
		Sub New()
			MyBase.New()
		End Sub
		
		Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		Protected Sub New(ByVal info as SerializationInfo, ByVal context As StreamingContext) 
			MyBase.New(info, context)
		End Sub
	End Class
	
	''' <summary>
	''' Thrown when an insert or update names an AttachmentTypeID that has no row in
	''' xAttachmentType.
	''' </summary>
	<Serializable()> _
	Public Class xAttachmentTypeForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException
	
		Sub New()
			MyBase.New()
		End Sub
		
		Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		Protected Sub New(ByVal info as SerializationInfo, ByVal context As StreamingContext) 
			MyBase.New(info, context)
		End Sub
	End Class
	
	''' <summary>
	''' Thrown by CheckIntegrityErrorsXattachment when the database reports a foreign key error
	''' although the referenced type exists.
	''' </summary>
	<Serializable()> _
	Public Class ForeignKeyNotFoundException
		Inherits Deklarit.ForeignKeyNotFoundException
	
		Sub New()
			MyBase.New()
		End Sub
		
		Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		Protected Sub New(ByVal info as SerializationInfo, ByVal context As StreamingContext) 
			MyBase.New(info, context)
		End Sub
	End Class
	
	''' <summary>
	''' Thrown when the concurrency check cannot obtain the update lock on the row.
	''' </summary>
	<Serializable()> _
	Public Class xAttachmentDataLockedException
		Inherits DataLockedException
	
		Sub New()
			MyBase.New()
		End Sub
		
		Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		Protected Sub New(ByVal info as SerializationInfo, ByVal context As StreamingContext) 
			MyBase.New(info, context)
		End Sub
	End Class
	
	''' <summary>
	''' Thrown when the stored row is gone or differs from the values the dataset originally loaded.
	''' </summary>
	<Serializable()> _
	Public Class xAttachmentDataChangedException
		Inherits DataChangedException
	
		Sub New()
			MyBase.New()
		End Sub
		
		Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		Protected Sub New(ByVal info as SerializationInfo, ByVal context As StreamingContext) 
			MyBase.New(info, context)
		End Sub
	End Class
	#End Region

	''' <summary>
	''' Signature of both update events; e.Row is the adapter's current row at the time of the
	''' write.
	''' </summary>
	Public Delegate Sub xAttachmentUpdateEventHandler(ByVal sender As Object, ByVal e As xAttachmentEventArgs)

End Class
