' Loads rows of the SQL Server table xDepartment into a typed xDepartmentDataSet and writes the
' set's added, modified and deleted rows back. Each public entry point first runs
' InitializeMembers, which creates a fresh DataStore and resets per-call fields, and ends by
' disposing that store in Cleanup. Reads run ScanStart or ScanBy, then ScanLoad, then the LoadData
' loop, copying each reader row into the shared rowxDepartment field before appending it. Update
' walks the changed rows inside one local transaction. Before each insert, update or delete it
' re-checks the stored row against the row's original values and raises xDepartmentUpdating, then
' raises xDepartmentUpdated after the statement runs. Every call overwrites the instance fields,
' so calls on one instance must not overlap.
Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

Imports System.Data
Imports System.Data.Common

Imports System.Resources
Imports System.Reflection
Imports System.Globalization
Imports System.Threading
Imports System.Runtime.Serialization

#Region " IxDepartmentDataAdapter "

''' <summary>
''' Implements IDataAdapter over a single table, plus the typed contract IxDepartmentDataAdapter.
''' </summary>
Public Class xDepartmentDataAdapter
	Implements IDataAdapter, IxDepartmentDataAdapter

#Region " Membervariables "
	''' <summary>
	''' Target dataset of the current call. Fill, FillPage and Update overwrite it on every call.
	''' </summary>
	Private xDepartmentSet as xDepartmentDataSet
	Private daCurrentTransaction As System.Data.IDbTransaction
	''' <summary>
	''' Row currently being loaded or written. The scan methods copy reader values into it, and the
	''' write methods read their parameters from it.
	''' </summary>
	Private rowxDepartment As xDepartmentDataSet.xDepartmentRow
	''' <summary>
	''' Created lazily by GetFillParameters. When its single parameter has a value, Fill(dataSet)
	''' loads only that department.
	''' </summary>
	Private fillDataParameters As DbParameter()

	' select clause for fetching table records 
	Private ReadOnly m_SelectString21 as String = "TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive]"
#End Region


#Region " Public Constructor "
	Public Sub New()
	End Sub

	Private Sub InitializeMembers()
		xDepartmentSet = new xDepartmentDataSet()
		Initialize()
		' A new store is built on each call. Cleanup disposes it, so every public method must run
		' InitializeMembers before it touches dsDefault.
		dsDefault = new DataStore(new SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

	End Sub

#End Region


#Region " Transaction "
	''' <summary>
	''' When this is left unset, or its Connection is Nothing, Initialize replaces it with the
	''' transaction stored in the thread's named data slot.
	''' </summary>
	Public Property Transaction As IDbTransaction
		Get
			Return Me.daCurrentTransaction
		End Get
		Set(value As IDbTransaction)
			Me.daCurrentTransaction = value
		End Set
	End Property
#End Region

#Region " IDataAdapter Members "
	''' <summary>
	''' Always reports Passthrough. The setter ignores its value.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set
		End Set
	End Property
	''' <summary>
	''' Always reports Ignore. The setter ignores its value.
	''' </summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set
		End Set
	End Property
	''' <summary>
	''' Returns a new, empty collection on each read, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Return New DataTableMappingCollection()
		End Get
	End Property
	''' <summary>
	''' Runs no database query and ignores schemaType. It only copies the dataset's existing tables
	''' into an array, sized Count - 1 as an upper bound.
	''' </summary>
	Public Overridable Function FillSchema(dataSet As System.Data.DataSet, schemaType As System.Data.SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
		Dim dataTables As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

	''' <summary>
	''' Reads DepartmentID from the record and casts it to Int64, then delegates to the key
	''' overload. That overload throws xDepartmentNotFoundException when no row matches.
	''' </summary>
	Public Overridable Overloads Function Fill(dataSet As xDepartmentDataSet, dataRecord As System.Data.IDataRecord) As Integer
		Return Fill(dataSet, CType(dataRecord.Item("DepartmentID"), Int64))
	End Function

	Public Overridable Overloads Function Fill(dataSet As xDepartmentDataSet, dataRecord As DataRow) As Integer
		Return Fill(dataSet, CType(dataRecord.Item("DepartmentID"), Int64))
	End Function

	''' <summary>
	''' Returns the number of rows added, measured as the table's row count after minus before. For
	''' example, 3 rows before and 4 after gives 1.
	''' </summary>
	Public Overridable Overloads Function Fill(dataSet As xDepartmentDataSet, departmentID As Int64) As Integer Implements IxDepartmentDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' FillByDepartmentID returns False when RcdFound21 stayed 0, meaning no row matched the
		' key.
		If Not FillByDepartmentID(dataSet, departmentID) Then
			Throw new xDepartmentNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xDepartment")))
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function

	Public Overridable Overloads Function Fill(dataSet As xDepartmentDataSet) As Integer Implements IxDepartmentDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' When a caller set a value on the parameter from GetFillParameters, the fill becomes a
		' single-key load. For example, a value of 42 is parsed from its text and calls
		' Fill(dataSet, 42). A Nothing or DBNull value loads the whole table instead.
		If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing AndAlso Not Convert.IsDBNull(fillDataParameters(0).Value) Then
			Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString()))
		Else
			Try
				InitializeMembers()
				xDepartmentSet = dataSet
				' StartRow 0 with maxRows -1 means no paging. The -1 never equals the loop counter
				' in LoadDataXdepartment, so every row is read.
				LoadChildXdepartment(0, -1)
				' Marks the loaded rows Unchanged, so a later Update does not write them back as
				' inserts.
				dataSet.AcceptChanges()
			Finally
				Cleanup()
			End Try
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	' Fill a single row given the primary key(s)
	Public Overridable Overloads Function FillByDepartmentID(dataSet As xDepartmentDataSet, departmentID As Int64) As Boolean Implements IxDepartmentDataAdapter.FillByDepartmentID
		InitializeMembers()
		xDepartmentSet = dataSet
		' This detached row only carries the key. ScanByDepartmentID reads its DepartmentID as the
		' query parameter, and ScanLoad overwrites it with the fetched columns.
		rowxDepartment = xDepartmentSet.xDepartment.NewxDepartmentRow()
		rowxDepartment.DepartmentID = departmentID
		Try
			LoadByDepartmentID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		' LoadDataXdepartment sets RcdFound21 to 1 when at least one row was appended.
		If RcdFound21 = 0 Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Overloads Overridable Function Fill(dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxDepartmentDataAdapter.Fill
		' A plain DataSet is filled through a temporary typed set, then merged. The return value
		' is then the temporary set's row count, which is every row loaded.
		xDepartmentSet = TryCast(dataSet, xDepartmentDataSet)
		If xDepartmentSet IsNot Nothing Then
			Return Fill(xDepartmentSet)
		Else
			xDepartmentSet = New xDepartmentDataSet()
			Fill(xDepartmentSet)
			dataSet.Merge(xDepartmentSet)
			Return xDepartmentSet.Tables(0).Rows.Count
		End If
	End Function


	''' <summary>
	''' StartRow is a zero-based offset in DepartmentID order and maxRows is the page size. A
	''' negative maxRows loads every row.
	''' </summary>
	Public Overridable Function FillPage(dataSet As xDepartmentDataSet, startRow As Integer, maxRows As Integer) As Integer Implements IxDepartmentDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		xDepartmentSet = dataSet
		Try
			LoadChildXdepartment(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function

#Region " GetRecordCount "
	' return total number of records in the database that satisfy a WHERE clause if any
	Public Overridable Function GetRecordCount() As Integer Implements IxDepartmentDataAdapter.GetRecordCount
		Try
			InitializeMembers()
			Return GetInternalRecordCount()
		Finally
			Cleanup()
		End Try

	End Function
#End Region

	''' <summary>
	''' Counts every row of the table without a filter. The caller must already have a live
	''' dsDefault.
	''' </summary>
	Private Function GetInternalRecordCount() As Integer
		connxDepartmentSelect1 = dsDefault.GetReadOnlyConnection()
		cmxDepartmentSelect1 = connxDepartmentSelect1.GetCommand("SELECT COUNT(*) FROM [xDepartment] WITH (NOLOCK) ", false)
		xDepartmentSelect1 = cmxDepartmentSelect1.FetchData()

		' A null count is treated as 0.
		If xDepartmentSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = CType(xDepartmentSelect1.GetInt32(0), Int32)
		End If

		xDepartmentSelect1.Close()
		dsDefault.CloseConnection(connxDepartmentSelect1)

		' Return Count
		Return recordCount
	End Function

#Region " GetFillParameters "

	''' <summary>
	''' Creates the Int64 parameter named DepartmentID once and caches it. Later calls return the
	''' same array, so a Value set on it persists for Fill(dataSet).
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
				Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
				Dim deparam As DbParameter = factory.CreateParameter()

				deparam.ParameterName = "DepartmentID"
				deparam.DbType = DbType.Int64

				fillDataParameters = New DbParameter() {deparam}
		End If
		Return fillDataParameters
	End Function
#End Region


	''' <summary>
	''' Accepts only an xDepartmentDataSet. Any other type triggers Cleanup and then an
	''' ArgumentException. Every changed row is written in one local transaction, so one failure
	''' rolls back all earlier rows of the same call.
	''' </summary>
	Public Overridable Overloads Function Update(dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxDepartmentDataAdapter.Update

		Dim row As xDepartmentDataSet.xDepartmentRow

		InitializeMembers()
		xDepartmentSet = TryCast(dataSet, xDepartmentDataSet)

		' The read-write connection is tied to the Transaction property, which may come from the
		' thread slot that Initialize consults.
		connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

		If xDepartmentSet IsNot Nothing Then
			Try
				' start a local transaction
				connDefault.BeginTransaction()
				For Each row In xDepartmentSet.xDepartment
					rowxDepartment = row
					' Unchanged rows are skipped entirely.
					If Helpers.IsRowChanged(rowxDepartment) Then
						' Must run before choosing the statement. It sets Gx_mode, the original
						' values used by the concurrency check, and _Gxremove.
						ReadRowXdepartment()
						If rowxDepartment.RowState = System.Data.DataRowState.Added Then
							InsertXdepartment()
						Else
							' Deleted rows do not have the Added state, so they reach this branch
							' and _Gxremove sends them to Delete.
							If _Gxremove Then
								[Delete]()
							Else
								UpdateXdepartment()
							End If
						End If
					End If
				Next

				' accept changes here so that IsDirty() will be reset for OnXXXUpdated events
				' also if the same DAL used again, the rows will have RowState = unchanged hence not updated again
				dataSet.AcceptChanges()
				' commit local transaction
				connDefault.Commit()
			Catch ex As System.Exception
				' roll back local transcation
				connDefault.Rollback()
				Throw ex
			Finally
				Cleanup()

			End Try

		Else
			Cleanup()
			Throw New ArgumentException(resourceManager.GetString("nulldset"))
		End If
		Return 0 ' for now, until some certain use for the record count...

	End Function

#End Region

#Region " Internals "

#Region " COMMON "
	'***********************************************;
	'*    Load Mode Subroutines                    *;
	'***********************************************;

	' LoadRow Routine for table xDepartment
	Private Sub LoadRowXdepartment()
		AddRowXdepartment()
	End Sub

#End Region

#Region " loadLevelXdepartment "

#Region " LoadLevel "

#Region " ReadRow "
	Private Sub ReadRowXdepartment()
		' Gx_mode becomes the statement type reported to Updating handlers. The concurrency check
		' also reads it to skip inserts.
		Gx_mode = Utils.Mode.FromRowState(rowxDepartment.RowState)
           ' Rows loaded from the database keep their loaded values in the Original version, and
           ' the concurrency check compares against those. Added rows have no Original version, so
           ' their current values are taken.
           If Not (rowxDepartment.RowState = DataRowState.Added) Then
				m__DepartmentCodeOriginal = rowxDepartment.Item("DepartmentCode", DataRowVersion.Original)
				m__DepartmentNameOriginal = rowxDepartment.Item("DepartmentName", DataRowVersion.Original)
				m__DepartmentIsActiveOriginal = rowxDepartment.Item("DepartmentIsActive", DataRowVersion.Original)
		Else
				m__DepartmentCodeOriginal = rowxDepartment.Item("DepartmentCode")
				m__DepartmentNameOriginal = rowxDepartment.Item("DepartmentName")
				m__DepartmentIsActiveOriginal = rowxDepartment.Item("DepartmentIsActive")
           End If


		_Gxremove = (rowxDepartment.RowState = DataRowState.Deleted)
		If _Gxremove Then
			' A deleted row's current values cannot be read through Item. The row is therefore
			' replaced by one rebuilt from its original values before the delete statement reads
			' DepartmentID.
			rowxDepartment = DirectCast(Utils.DataSetUtil.CloneOriginalDataRow(rowxDepartment), xDepartmentDataSet.xDepartmentRow)
		End If
	End Sub
#End Region

#Region " GetByPrimaryKey "
	''' <summary>
	''' Reads one row by the key in rowxDepartment and overwrites its columns. It sets RcdFound21 to
	''' 1 on a match and 0 otherwise.
	''' </summary>
	Private Sub GetByPrimaryKey()
		Dim cmxDepartmentSelect2 As ReadOnlyCommand
		Dim connxDepartmentSelect2 As ReadOnlyConnection

		Dim xDepartmentSelect2 As IDataReader
		connxDepartmentSelect2 = dsDefault.GetReadOnlyConnection()
		cmxDepartmentSelect2 = connxDepartmentSelect2.GetCommand("SELECT [DepartmentID], [DepartmentCode], [DepartmentName], [DepartmentIsActive]" + _
				" FROM [xDepartment] WITH (NOLOCK)" + _
				" WHERE [DepartmentID] = @DepartmentID ", False)
		' Parameters are added only while the command has none. A command returned with parameters
		' already in place is reused as is.
		If cmxDepartmentSelect2.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxDepartmentSelect2.SetParameter(0, rowxDepartment.Item("DepartmentID"))
		xDepartmentSelect2 = cmxDepartmentSelect2.FetchData()
		If cmxDepartmentSelect2.HasMoreRows Then
			RcdFound21 = 1
			rowxDepartment.Item("DepartmentID") = dsDefault.Db.GetInt64(xDepartmentSelect2, 0)
			rowxDepartment.Item("DepartmentCode") = dsDefault.Db.GetString(xDepartmentSelect2, 1)
			rowxDepartment.Item("DepartmentName") = dsDefault.Db.GetString(xDepartmentSelect2, 2)
			rowxDepartment.Item("DepartmentIsActive") = dsDefault.Db.GetBoolean(xDepartmentSelect2, 3)

			sMode21 = Gx_mode
			Gx_mode = System.Data.StatementType.Select
			Gx_mode = sMode21
		Else
			RcdFound21 = 0
           End If
		xDepartmentSelect2.Close()
		dsDefault.CloseConnection(connxDepartmentSelect2)
	End Sub
#End Region

#End Region

#Region " OptimisticConcurrencyCheck "

	''' <summary>
	''' Re-reads the stored row on the transaction's connection with UPDLOCK, so the row stays
	''' locked until commit or rollback. It throws DataChanged when the row is gone or any column
	''' differs from its original value. For example, if the row was loaded with DepartmentName "A"
	''' and another session changed it to "B", Update rolls back with
	''' xDepartmentDataChangedException.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyXdepartment()
		Dim cmxDepartmentSelect3 As ReadWriteCommand
		Dim xDepartmentSelect3 As IDataReader
		' Inserts have no stored row to compare, so the check is skipped.
		If Not (Gx_mode = System.Data.StatementType.Insert) Then
			cmxDepartmentSelect3 = connDefault.GetCommand("SELECT [DepartmentID], [DepartmentCode], [DepartmentName], [DepartmentIsActive]" + _
					" FROM [xDepartment] WITH (UPDLOCK)" + _
				" WHERE [DepartmentID] = @DepartmentID ", False)
			If cmxDepartmentSelect3.IDbCommand.Parameters.Count=0 Then
				cmxDepartmentSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
			End If
			cmxDepartmentSelect3.SetParameter(0, rowxDepartment.Item("DepartmentID"))
			xDepartmentSelect3 = cmxDepartmentSelect3.FetchData()
			' A row already locked elsewhere throws xDepartmentDataLockedException, after closing
			' the reader.
			If cmxDepartmentSelect3.Locked Then
				xDepartmentSelect3.Close()
				Throw new xDepartmentDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xDepartment")))
			End If
			If Not cmxDepartmentSelect3.HasMoreRows OrElse _
					Not Utils.StringUtil.ObjectStringEquals(m__DepartmentCodeOriginal, dsDefault.Db.GetString(xDepartmentSelect3, 1)) OrElse _
					Not Utils.StringUtil.ObjectStringEquals(m__DepartmentNameOriginal, dsDefault.Db.GetString(xDepartmentSelect3, 2)) OrElse _
					Not (m__DepartmentIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(xDepartmentSelect3, 3))) Then
				xDepartmentSelect3.Close()
				Throw new xDepartmentDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xDepartment")))
			End If
			xDepartmentSelect3.Close()
		End If
	End Sub
#End Region

#Region " Insert / Update / Delete "

#Region " Insert "
	Private Sub InsertXdepartment()
		CheckOptimisticConcurrencyXdepartment()
		AfterConfirmXdepartment()

		' DepartmentID is left out of the column list because the database generates it.
		' SCOPE_IDENTITY() returns that new value in the same batch.
		Dim QueryDef2 As String = "INSERT INTO [xDepartment] ([DepartmentCode], [DepartmentName], [DepartmentIsActive]) VALUES (@DepartmentCode, @DepartmentName, @DepartmentIsActive); SELECT SCOPE_IDENTITY()"
		Dim cmxDepartmentInsert2 As ReadWriteCommand



		cmxDepartmentInsert2 = connDefault.GetCommand(QueryDef2, False)
		If cmxDepartmentInsert2.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentInsert2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentCode", DbType.AnsiString, 50))
			cmxDepartmentInsert2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentName", DbType.AnsiString, 50))
			cmxDepartmentInsert2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentIsActive", DbType.Boolean))
		End If
		cmxDepartmentInsert2.ErrorMask = cmxDepartmentInsert2.ErrorMask Or Deklarit.Data.ErrorMask.InvalidInsert

		cmxDepartmentInsert2.SetParameter(0, rowxDepartment.Item("DepartmentCode"))
		cmxDepartmentInsert2.SetParameter(1, rowxDepartment.Item("DepartmentName"))
		cmxDepartmentInsert2.SetParameter(2, rowxDepartment.Item("DepartmentIsActive"))
		Dim insId As IDataReader = cmxDepartmentInsert2.FetchData()
		' SCOPE_IDENTITY() comes back as a decimal, hence GetDecimal and the Int64 conversion.
		' Writing it into the row means the dataset holds the real key after AcceptChanges.
		rowxDepartment.DepartmentID = Convert.ToInt64(insId.GetDecimal(0))
		insId.Close()
		' Raised only after the statement has run. Handlers see the row with its generated
		' DepartmentID.
		OnxDepartmentUpdated(new xDepartmentEventArgs(rowxDepartment, System.Data.StatementType.Insert))
		EndLevelXdepartment()
	End Sub
#End Region

#Region " Update "

	Private Sub UpdateXdepartment()
		CheckOptimisticConcurrencyXdepartment()
		AfterConfirmXdepartment()


		' Matches on the key alone. Protection against lost updates comes from the UPDLOCK check
		' that runs first.
		Dim QueryDef3 As String = "UPDATE [xDepartment] SET [DepartmentCode]=@DepartmentCode, [DepartmentName]=@DepartmentName, [DepartmentIsActive]=@DepartmentIsActive " + _
		  		" WHERE [DepartmentID] = @DepartmentID"
		Dim cmxDepartmentUpdate3 As ReadWriteCommand

		cmxDepartmentUpdate3 = connDefault.GetCommand(QueryDef3, False)
		If cmxDepartmentUpdate3.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentCode", DbType.AnsiString, 50))
			cmxDepartmentUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentName", DbType.AnsiString, 50))
			cmxDepartmentUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentIsActive", DbType.Boolean))
			cmxDepartmentUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If

		cmxDepartmentUpdate3.SetParameter(0, rowxDepartment.Item("DepartmentCode"))
		cmxDepartmentUpdate3.SetParameter(1, rowxDepartment.Item("DepartmentName"))
		cmxDepartmentUpdate3.SetParameter(2, rowxDepartment.Item("DepartmentIsActive"))
		cmxDepartmentUpdate3.SetParameter(3, rowxDepartment.Item("DepartmentID"))
		cmxDepartmentUpdate3.ExecuteStmt()
		OnxDepartmentUpdated(new xDepartmentEventArgs(rowxDepartment, System.Data.StatementType.Update))
		EndLevelXdepartment()
	End Sub
#End Region

#Region " Delete "

	Private Sub [Delete]()

		' Forces the mode to Delete, so the concurrency check runs and Updating handlers receive
		' StatementType.Delete.
		Gx_mode = System.Data.StatementType.Delete

		CheckOptimisticConcurrencyXdepartment()

		AfterConfirmXdepartment()

		Dim QueryDef4 As String = "DELETE FROM [xDepartment] " + _
		 " WHERE [DepartmentID] = @DepartmentID"
		Dim cmxDepartmentDelete4 As ReadWriteCommand

		cmxDepartmentDelete4 = connDefault.GetCommand(QueryDef4, False)
		If cmxDepartmentDelete4.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxDepartmentDelete4.ErrorMask = cmxDepartmentDelete4.ErrorMask Or Deklarit.Data.ErrorMask.InvalidDelete

		cmxDepartmentDelete4.SetParameter(0, rowxDepartment.Item("DepartmentID"))
		cmxDepartmentDelete4.ExecuteStmt()
		' When the delete hits a foreign key, this looks for a referencing xContacts row and
		' throws xContactsInvalidDeleteException if one exists.
		If cmxDepartmentDelete4.ForeignKeyError Then
			CheckDeleteErrorsXdepartment()
		End If
		' deleting
		OnxDepartmentUpdated(new xDepartmentEventArgs(rowxDepartment, System.Data.StatementType.Delete))
		rowxDepartment.Delete()
		' The mode is saved and restored around EndLevel, so Gx_mode is still Delete after this
		' method returns.
		sMode21 = Gx_mode
		Gx_mode = System.Data.StatementType.Delete
		EndLevelXdepartment()
		Gx_mode = sMode21

	End Sub

	Private Sub CheckDeleteErrorsXdepartment()
		Dim cmxDepartmentSelect5 As ReadOnlyCommand
		Dim xDepartmentSelect5 As IDataReader
		Dim connxDepartmentSelect5 As ReadOnlyConnection
		connxDepartmentSelect5 = dsDefault.GetReadOnlyConnection()
		' TOP 1 is enough, because only the existence of a referencing contact matters.
		cmxDepartmentSelect5 = connxDepartmentSelect5.GetCommand("SELECT TOP 1 [ContactID]" + _
						" FROM [xContacts] WITH (NOLOCK)" + _
						" WHERE [DepartmentID] = @DepartmentID ", False)
		If cmxDepartmentSelect5.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxDepartmentSelect5.SetParameter(0, rowxDepartment.Item("DepartmentID"))
		xDepartmentSelect5 = cmxDepartmentSelect5.FetchData()
		If cmxDepartmentSelect5.HasMoreRows Then
			xDepartmentSelect5.Close()
			dsDefault.CloseConnection(connxDepartmentSelect5)
			Throw new xContactsInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xContacts"))
		End If
		xDepartmentSelect5.Close()
		dsDefault.CloseConnection(connxDepartmentSelect5)
	End Sub
#End Region

#Region " EndLevel "
	Private Sub EndLevelXdepartment()
		IsModified = 0
	End Sub
#End Region

#End Region

#Region " Scan / Fetch / Read "

#Region " readByDepartmentID "
	''' <summary>
	''' Builds one of three queries. A negative maxRows selects every matching row. StartRow 0 adds
	''' TOP maxRows. Any other startRow nests a NOT IN subquery that skips the first startRow IDs in
	''' key order. For example, startRow 20 and maxRows 10 returns IDs ranked 21 to 30.
	''' </summary>
	Private Sub ScanByDepartmentID(startRow As Int32, maxRows As Int32)
		connxDepartmentSelect4 = dsDefault.GetReadOnlyConnection()
		m_WhereString = " WHERE TM1.[DepartmentID] = @DepartmentID"
		If Not (maxRows < 0) Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + _
					" ORDER BY TM1.[DepartmentID]"
			Else
				' An empty filter needs " WHERE " to start the skip condition. Here the key filter
				' is always present, so " AND " is chosen.
				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim cnt As Integer = GetInternalRecordCount()

				' Rows left for this page. With cnt 25, startRow 20 and maxRows 10, this gives 5.
				' With cnt 15 it gives 0, and the method returns without reading any row.
				m_TopRowCount = CInt(IIF(cnt >= startRow + maxRows, maxRows, IIF(cnt >= startRow, cnt - startRow, 0)))

				If m_TopRowCount = 0 Then
					 Return
				End If

				scmdbuf = "SELECT " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK) WHERE TM1.[DepartmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[DepartmentID] " + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[DepartmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DepartmentID] " + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[DepartmentID])" + _
					" ORDER BY TM1.[DepartmentID]) ORDER BY TM1.[DepartmentID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + _
					" ORDER BY TM1.[DepartmentID] "
		End If
		cmxDepartmentSelect4 = connxDepartmentSelect4.GetCommand(scmdbuf, False)
		If cmxDepartmentSelect4.IDbCommand.Parameters.Count=0 Then
			cmxDepartmentSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		' The key value comes from the row that FillByDepartmentID prepared.
		cmxDepartmentSelect4.SetParameter(0, rowxDepartment.Item("DepartmentID"))

		xDepartmentSelect4 = cmxDepartmentSelect4.FetchData()
		' RcdFound21 is reset so that ScanLoad raises it only when the reader has a first row.
		RcdFound21 = 0
		ScanLoadXdepartment()
		LoadDataXdepartment(maxRows)
	End Sub
#End Region

#Region " readStartXdepartment "
	''' <summary>
	''' Same paging scheme as ScanByDepartmentID but with no filter, so the command takes no
	''' parameters.
	''' </summary>
	Private Sub ScanStartXdepartment(startRow As Int32, maxRows As Int32)
		connxDepartmentSelect4 = dsDefault.GetReadOnlyConnection()
		m_WhereString = ""
		If Not (maxRows < 0) Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + _
					" ORDER BY TM1.[DepartmentID]"
			Else

				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim cnt As Integer = GetInternalRecordCount()

				m_TopRowCount = CInt(IIF(cnt >= startRow + maxRows, maxRows, IIF(cnt >= startRow, cnt - startRow, 0)))

				If m_TopRowCount = 0 Then
					 Return
				End If
				scmdbuf = "SELECT " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK) WHERE TM1.[DepartmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[DepartmentID] " + _
					" FROM [xDepartment] TM1 WITH (NOLOCK) WHERE TM1.[DepartmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DepartmentID] " + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[DepartmentID])" + _
					" ORDER BY TM1.[DepartmentID]) ORDER BY TM1.[DepartmentID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString21 + _
					" FROM [xDepartment] TM1 WITH (NOLOCK)" + m_WhereString + _
					" ORDER BY TM1.[DepartmentID] "
		End If
		cmxDepartmentSelect4 = connxDepartmentSelect4.GetCommand(scmdbuf, False)
		xDepartmentSelect4 = cmxDepartmentSelect4.FetchData()
		RcdFound21 = 0
		ScanLoadXdepartment()
		LoadDataXdepartment(maxRows)
	End Sub
#End Region

#Region " nextXdepartment "
	Private Sub ScanNextXdepartment()
		' Advances the reader. Read's result becomes HasMoreRows, and ScanLoad tests it next.
		cmxDepartmentSelect4.HasMoreRows = xDepartmentSelect4.Read()
		RcdFound21 = 0
		ScanLoadXdepartment()
	End Sub

#Region " loadXdepartment "
	''' <summary>
	''' Copies the reader's current row into rowxDepartment and sets RcdFound21 to 1. When the
	''' reader is exhausted, RcdFound21 stays 0, which ends the LoadData loop.
	''' </summary>
	Private Sub ScanLoadXdepartment()
		Gx_mode = System.Data.StatementType.Select
		If cmxDepartmentSelect4.HasMoreRows Then
			RcdFound21 = 1
			rowxDepartment.Item("DepartmentID") = dsDefault.Db.GetInt64(xDepartmentSelect4, 0)
			rowxDepartment.Item("DepartmentCode") = dsDefault.Db.GetString(xDepartmentSelect4, 1)
			rowxDepartment.Item("DepartmentName") = dsDefault.Db.GetString(xDepartmentSelect4, 2)
			rowxDepartment.Item("DepartmentIsActive") = dsDefault.Db.GetBoolean(xDepartmentSelect4, 3)
		End If
	End Sub
#End Region

#End Region

#Region " endXdepartment "
	''' <summary>
	''' Closes the scan reader and returns its connection to the store.
	''' </summary>
	Private Sub ScanEndXdepartment()
		xDepartmentSelect4.Close()
		dsDefault.CloseConnection(connxDepartmentSelect4)
	End Sub
#End Region

#End Region

#Region " AfterConfirm "

	''' <summary>
	''' Raised after the concurrency check and before the SQL statement. The event argument is not
	''' kept, so replacing its Row does not change what the adapter writes.
	''' </summary>
	Private Sub AfterConfirmXdepartment()
		OnxDepartmentUpdating(new xDepartmentEventArgs(rowxDepartment, Gx_mode))
	End Sub
#End Region

#Region " GeneralCreateNewRow "
	Private Sub CreateNewRowXdepartment()
		rowxDepartment = xDepartmentSet.xDepartment.NewxDepartmentRow()
	End Sub
#End Region

#Region " LoadChildXdepartment "
	''' <summary>
	''' A fresh detached row must exist before scanning, because ScanLoad writes straight into
	''' rowxDepartment.
	''' </summary>
	Private Sub LoadChildXdepartment(startRow As Int32, maxRows As Int32)
		' This method fetches all rows that satisfy the given where clause.
		CreateNewRowxDepartment()
		' BeginLoadData suspends notifications, index upkeep and constraints while rows are
		' appended. EnforceConstraints is saved beforehand and restored afterwards.
		Dim togEnf As Boolean = xDepartmentSet.EnforceConstraints
		xDepartmentSet.xDepartment.BeginLoadData()
		ScanStartXdepartment(startRow, maxRows)
		xDepartmentSet.xDepartment.EndLoadData()
		xDepartmentSet.EnforceConstraints = togEnf
	End Sub
#End Region

#Region " LoadDataXdepartment "
	''' <summary>
	''' Loops until the reader is exhausted or QRec reaches maxRows. Each pass appends the current
	''' row, creates a new detached row and advances the reader. For example, maxRows 2 with 5
	''' matching rows appends 2. A maxRows of -1 never matches QRec, so every row is appended.
	''' </summary>
	Private Sub LoadDataXdepartment(maxRows As Int32)
		'Load Data for child, and select group of records qualified with
		'the given where clause.
		Dim QRec As Integer = 0
			If  RcdFound21 <> 0 Then
				ScanLoadXdepartment()
				Do While RcdFound21 <> 0 AndAlso QRec <> maxRows
					QRec = QRec + 1
					LoadRowXdepartment()
					CreateNewRowxDepartment()
					ScanNextXdepartment()
				Loop
			End If
			' The loop leaves RcdFound21 at 0 once the reader runs out. Restoring it to 1 lets
			' FillByDepartmentID report success whenever any row was appended.
			If QRec > 0 Then
				RcdFound21 = 1
			End If
		ScanEndXdepartment()
		If xDepartmentSet.xDepartment.Count > 0 Then
			' Points rowxDepartment at the last appended row instead of the unused detached row
			' left over from the loop.
			rowxDepartment = xDepartmentSet.xDepartment(xDepartmentSet.xDepartment.Count - 1)
		End If
	End Sub
#End Region

#Region " WhereXdepartment "

	' load records based on the value of unique key properties passed
	' or used to access the current record

#Region " LoadByDepartmentID "
	''' <summary>
	''' Unlike LoadChildXdepartment, it creates no new row first. The key row prepared by
	''' FillByDepartmentID receives the first fetched row.
	''' </summary>
	Private Sub LoadByDepartmentID(startRow As Int32, maxRows As Int32)
		Dim togEnf As Boolean = xDepartmentSet.EnforceConstraints
		xDepartmentSet.xDepartment.BeginLoadData()
		ScanByDepartmentID(startRow, maxRows)
		xDepartmentSet.xDepartment.EndLoadData()
		xDepartmentSet.EnforceConstraints = togEnf
		If xDepartmentSet.xDepartment.Count > 0 Then
			rowxDepartment = xDepartmentSet.xDepartment(xDepartmentSet.xDepartment.Count - 1)
		End If
	End Sub
#End Region

#End Region

#Region " AddRow "

	''' <summary>
	''' Attaches the current detached row to the table. LoadData then creates a new row, so each
	''' appended row is a separate object.
	''' </summary>
	Private Sub AddRowXdepartment()
		xDepartmentSet.xDepartment.AddxDepartmentRow(rowxDepartment)
	End Sub
#End Region

#End Region

#Region " Event Mangement "

#Region " Update "
	Private Sub OnxDepartmentUpdated(e As xDepartmentEventArgs)
		RaiseEvent xDepartmentUpdated(Me, e)
	End Sub
#End Region

#Region " Updating "

	Private Sub OnxDepartmentUpdating(e As xDepartmentEventArgs)
		RaiseEvent xDepartmentUpdating(Me, e)
	End Sub
#End Region

#End Region

#Region " UTILS "

	''' <summary>
	''' Disposes the per-call DataStore. A later call works only because InitializeMembers builds a
	''' new one.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Resets every per-call field, so values from a previous call cannot leak into lookups, paging
	''' or concurrency checks.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
		RcdFound21 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		m__DepartmentCodeOriginal = New Object()
		m__DepartmentNameOriginal = New Object()
		m__DepartmentIsActiveOriginal = New Object()
		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""
		m_TopRowCount = 0

		 'if transaction has not been set then set to the transaction by
		 'consulting thread local storage
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			' Takes the transaction stored under the DeklaritTransaction slot name, which may be
			' Nothing. When it is Nothing, the read-write connection is used without an outer
			' transaction.
			Me.Transaction = DirectCast(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
		End If
	End Sub
#End Region

#End Region

#Region " Event Arguments "

	''' <summary>
	''' Passed to both update events and carries the row plus the statement type being executed.
	''' </summary>
	Public Class xDepartmentEventArgs
		Inherits EventArgs

		Public Sub New(row As xDepartmentDataSet.xDepartmentRow, statementType As System.Data.StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub

		Private m_statementType As System.Data.StatementType
		Public ReadOnly Property StatementType() As System.Data.StatementType
			Get
				Return m_statementType
			End Get
		End Property
		Private m_dataRow As xDepartmentDataSet.xDepartmentRow
		Public Property Row() As xDepartmentDataSet.xDepartmentRow
			Get
				Return m_dataRow
			End Get
			Set
				m_dataRow = Value
			End Set
		End Property
	End Class

#End Region

	''' <summary>
	''' Thrown by the key overload of Fill when no row has the requested DepartmentID. The protected
	''' constructor supports standard exception serialization.
	''' </summary>
	<Serializable()> _
	Public Class xDepartmentNotFoundException
		Inherits DataNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class
	''' <summary>
	''' Thrown by the concurrency check when the stored row is locked by another session.
	''' </summary>
	<Serializable()> _
	Public Class xDepartmentDataLockedException
		Inherits DataLockedException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class
	''' <summary>
	''' Thrown by the concurrency check when the stored row is missing or differs from the row's
	''' original values.
	''' </summary>
	<Serializable()> _
	Public Class xDepartmentDataChangedException
		Inherits DataChangedException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class
	''' <summary>
	''' Thrown when a delete is blocked by at least one xContacts row that still references the
	''' department.
	''' </summary>
	<Serializable()> _
	Public Class xContactsInvalidDeleteException
		Inherits InvalidDeleteException
		Public Sub New()
			MyBase.New()
		End Sub
		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class


#Region " Variables "

	''' <summary>
	''' Created in InitializeMembers and disposed in Cleanup on every public call.
	''' </summary>
	Private dsDefault As DataStore

	Private resourceManager As System.Resources.ResourceManager

	Private resourceManagerTables As System.Resources.ResourceManager

#Region " Read Operations	"

#Region " Select 1 "
	''' <summary>
	''' Used only by GetInternalRecordCount, which closes its reader and connection before
	''' returning.
	''' </summary>
	Private connxDepartmentSelect1 As ReadOnlyConnection
	Private cmxDepartmentSelect1 As ReadOnlyCommand
	Private xDepartmentSelect1 As IDataReader
	''' <summary>
	''' Read-write connection that owns the local transaction in Update. The concurrency check and
	''' every write statement run on it.
	''' </summary>
	Private connDefault As ReadWriteConnection
#End Region

#End Region

#Region " Read And Lock Operations	"

#Region " Select 4 "
	''' <summary>
	''' Reader state for the scan methods. It stays open from ScanStart or ScanBy until
	''' ScanEndXdepartment.
	''' </summary>
	Private connxDepartmentSelect4 As ReadOnlyConnection
	Private cmxDepartmentSelect4 As ReadOnlyCommand
	Private xDepartmentSelect4 As IDataReader
#End Region

#End Region

	Private sMode21 As System.Data.StatementType
	''' <summary>
	''' Statement type of the row being processed. It is read by AfterConfirm and by the concurrency
	''' check.
	''' </summary>
	Private Gx_mode As System.Data.StatementType
	''' <summary>
	''' 1 when the reader's current row has been copied into rowxDepartment, otherwise 0. After a
	''' load it means that at least one row was appended.
	''' </summary>
	Private RcdFound21 As Short
	Private IsModified As Short

	Private recordCount As Int32

	Private m_TopRowCount As Int32

	Private sWhereSep As String

	Private m_WhereString As String

	Private scmdbuf As String
	''' <summary>
	''' Set by ReadRowXdepartment for rows in the Deleted state. It sends them to Delete instead of
	''' UpdateXdepartment.
	''' </summary>
	Private _Gxremove As Boolean

	''' <summary>
	''' Column values as first loaded, captured per row by ReadRowXdepartment for the concurrency
	''' comparison.
	''' </summary>
	Private m__DepartmentCodeOriginal As Object
	Private m__DepartmentNameOriginal As Object
	Private m__DepartmentIsActiveOriginal As Object

#End Region

#Region " Events "

	''' <summary>
	''' Raised after each insert, update or delete statement, including the generated key on
	''' inserts.
	''' </summary>
	Public Event xDepartmentUpdated As xDepartmentUpdateEventHandler


	''' <summary>
	''' Raised before each write statement, after the concurrency check has passed.
	''' </summary>
	Public Event xDepartmentUpdating As xDepartmentUpdateEventHandler
	Public Delegate Sub xDepartmentUpdateEventHandler(sender As Object, e As xDepartmentEventArgs)

#End Region

End Class

#End Region
