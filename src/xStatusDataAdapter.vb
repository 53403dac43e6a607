' Moves rows of the xStatus table between SQL Server and a typed xStatusDataSet and implements
' IDataAdapter. Each loading, counting and updating entry point first calls InitializeMembers to
' build a new DataStore and reset the shared fields, does its work, then disposes the store
' through Cleanup. Because of this, the reader, connection and current-row fields only have
' meaning within one call. Reads open a reader in ScanStartXstatus or ScanByStatusID, and
' LoadDataXstatus walks that reader row by row into the table. Update writes each changed row
' inside one transaction; for each row it checks the stored StatusName under an update lock, then
' raises xStatusUpdating, runs the statement and raises xStatusUpdated.
Option Strict Off

Imports System.Globalization
Imports System.Text
Imports System.Reflection
Imports System.Data.Common

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.EnterpriseLibrary.Security

''' <summary>
''' All per-call state lives in instance fields that every entry point overwrites, so calls on one
''' instance must not overlap.
''' </summary>
Public Class xStatusDataAdapter
	Implements IDataAdapter, IxStatusDataAdapter

#Region "Member: DataSet"

	''' <summary>
	''' Target dataset of the current call. InitializeMembers replaces it with a new empty set, so
	''' each entry point assigns the caller's dataset only after calling InitializeMembers.
	''' </summary>
	Private xStatusSet As xStatusDataSet

#End Region

#Region "Defaults: Selects, Insert, Updates & Deletes"

	Public Delegate Sub xStatusUpdateEventHandler(sender As Object, e As xStatusEventArgs)

	''' <summary>
	''' Raised after each insert, update or delete statement has run, while the transaction is still
	''' open, so a later row's failure still rolls back the change this event reported.
	''' </summary>
	Public Event xStatusUpdated As xStatusUpdateEventHandler
	''' <summary>
	''' Raised just before each statement, after the concurrency check passes, with the row and the
	''' mode derived from its RowState.
	''' </summary>
	Public Event xStatusUpdating As xStatusUpdateEventHandler

#Region "Member: Transactions"

	''' <summary>
	''' Passed to GetReadWriteConnection in Update. When this is Nothing, Initialize takes a
	''' transaction from the thread's named data slot.
	''' </summary>
	Public Property Transaction() As System.Data.IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(Value As System.Data.IDbTransaction)
			daCurrentTransaction = Value

		End Set
	End Property
	''' <summary>
	''' The setter discards its value; the getter always reports Passthrough.
	''' </summary>
	Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(Value As MissingMappingAction)

		End Set
	End Property

	''' <summary>
	''' The setter discards its value; the getter always reports Ignore.
	''' </summary>
	Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(Value As MissingSchemaAction)

		End Set
	End Property
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Each read builds a new empty collection, so mappings added by a caller are not kept.
	''' </summary>
	ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			Dim tableMapCollection As DataTableMappingCollection = New DataTableMappingCollection()
			Return tableMapCollection
		End Get
	End Property

	''' <summary>
	''' Returns the dataset's current tables as an array without touching the database, and
	''' schemaType is not read. An empty dataset gives bound Count - 1 = -1, which is a zero-length
	''' array.
	''' </summary>
	Public Overridable Function FillSchema(dataSet As DataSet, schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
		Dim schemaTables(dataSet.Tables.Count - 1) As DataTable

		dataSet.Tables.CopyTo(schemaTables, 0)

		Return schemaTables
	End Function

	Public Overridable Function Fill(dataSet As xStatusDataSet, dataRecord As IDataRecord) As Integer
		' The record returned by the reader provides all the information required
		' by the plan to access the data directly and return the values for this query.
		Return Fill(dataSet, CLng(dataRecord("StatusID")))
	End Function

	Public Overridable Function Fill(dataSet As xStatusDataSet, dataRecord As DataRow) As Integer
		' Takes StatusID from the row's current version; CLng throws if the column holds DBNull.
		Return Fill(dataSet, CLng(dataRecord("StatusID")))
	End Function


	''' <summary>
	''' Returns how many rows the table gained; for example, 3 rows before plus one match loaded
	''' gives 4 - 3 = 1.
	''' </summary>
	Public Overridable Function Fill(dataSet As xStatusDataSet, statusID As Int64) As Integer Implements IxStatusDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If (Not FillByStatusID(dataSet, statusID)) Then
			' FillByStatusID returns False when no row matched, which surfaces here as an
			' exception rather than a zero count.
			Throw New xStatusNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManagerMessages.GetString("inex"), resourceManagerTables.GetString("xStatus")))
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function Fill(dataSet As xStatusDataSet) As Integer Implements IxStatusDataAdapter.Fill
		' Once GetFillParameters has been called, this overload loads only the row whose StatusID
		' is in parameter 0, when its Value is set. That Value must be a number. A missing row throws
		' xStatusNotFoundException.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
			Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
			Return dataSet.Tables(0).Rows.Count - rowsBefore
		End If

		Try
			InitializeMembers()
			xStatusSet = dataSet
			' startRow 0 with maxRows -1 builds a query without TOP, so every row is loaded.
			LoadChildXstatus(0, -1)
			' Marks the loaded rows Unchanged, so they carry no pending changes into a later
			' Update.
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' Loads the single row whose key matches statusID and reports whether one was found.
	''' </summary>
	Public Overridable Function FillByStatusID(dataSet As xStatusDataSet, statusID As Int64) As Boolean Implements IxStatusDataAdapter.FillByStatusID
		InitializeMembers()
		xStatusSet = dataSet
		' This detached row carries the key into ScanByStatusID's parameter. It is then
		' overwritten with the fetched values and added to the table as the first loaded row.
		rowxStatus = xStatusSet.xStatus.NewxStatusRow
		rowxStatus.StatusID = statusID
		Try
			LoadByStatusID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		' LoadDataXstatus leaves RcdFound4 at 1 whenever it added at least one row. Otherwise the
		' scan loop ends with it at 0.
		If RcdFound4 = 0 Then
			Return False
		Else
			Return True
		End If

	End Function

	Public Overridable Function Fill(dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxStatusDataAdapter.Fill
		xStatusSet = TryCast(dataSet, xStatusDataSet)

		If xStatusSet IsNot Nothing Then
			' A typified dataset has been passed in
			Return Fill(xStatusSet)
		Else
			' a generic dataset has been passed in,
			' use our typified data adapter to fill it with typified data,
			' then merge this into the user's dataset.
			xStatusSet = New xStatusDataSet
			' The new typed set starts empty, so after the merge its row count equals the number
			' of rows loaded.
			Fill(xStatusSet)
			dataSet.Merge(xStatusSet)
			Return xStatusSet.Tables(0).Rows.Count
		End If
	End Function

	' This is a paging enhancement to the Fill function. Paging allows for a select to return a subset of
	' the RecordSet, based on the provided bounds.
	' All other functionality, in terms of ADO.NET conventions, is retained.
	' the startRow parameter is the starting row number to return.
	' the maxRows parameter is the total number of rows to return, starting from the start row or row 0 if it is ommitted.
	Public Overridable Function FillPage(ByVal dataSet As xStatusDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxStatusDataAdapter.FillPage
		' Example: with 25 rows, startRow 20 and maxRows 10, the table gains the 21st to 25th rows
		' in StatusID order, and the method returns 5.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		xStatusSet = dataSet
		Try
			LoadChildXstatus(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	Public Overridable Function GetRecordCount() As Integer Implements IxStatusDataAdapter.GetRecordCount
		Dim recordCountRet As Integer
		Try
			InitializeMembers()
			' Counts every row of the table with NOLOCK, on a read-only connection separate from
			' the scan connection.
			recordCountRet = GetInternalRecordCount()
		Finally
			Cleanup()
		End Try

		Return recordCountRet
	End Function

	Private Function GetInternalRecordCount() As Integer
		connxStatusSelect1 = dsDefault.GetReadOnlyConnection
		cmxStatusSelect1 = connxStatusSelect1.GetCommand("SELECT COUNT(*) FROM [xStatus] WITH (NOLOCK) ", False)
		xStatusSelect1 = cmxStatusSelect1.FetchData

		' A NULL count is reported as 0.
		If xStatusSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xStatusSelect1.GetInt32(0)
		End If

		xStatusSelect1.Close()
		dsDefault.CloseConnection(connxStatusSelect1)
		Return recordCount
	End Function

	Private fillDataParameters() As DbParameter
	''' <summary>
	''' Creates the parameter array once and returns the same array on every call. A caller sets
	''' Value on element 0 and then calls Fill(dataSet) to load only that StatusID.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		' Fill parameters for  XStatus

		If (fillDataParameters Is Nothing) Then
			' The parameter's Value stays Nothing until a caller sets it, and while it does,
			' Fill(dataSet) loads every row.
			Dim dbFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

			Dim pStatusID As DbParameter = dbFactory.CreateParameter()
			pStatusID.ParameterName = "StatusID"
			pStatusID.DbType = System.Data.DbType.Int64
			fillDataParameters = New System.Data.Common.DbParameter() {pStatusID}
		End If

		Return fillDataParameters
	End Function


	'
	'  This is the total dataset transaction update function
	'
	Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxStatusDataAdapter.Update
		Dim xStatusRec As xStatusDataSet.xStatusRow

		' Must run before the cast below, because it overwrites xStatusSet with a new empty set.
		InitializeMembers()

		xStatusSet = TryCast(dataSet, xStatusDataSet)

		' The connection joins daCurrentTransaction when one is set.
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		If (Not (xStatusSet Is Nothing)) Then
			Try
				connDefault.BeginTransaction()
				For Each xStatusRec In xStatusSet.xStatus
					rowxStatus = xStatusRec
					' Unchanged rows are skipped. Each changed row is placed in rowxStatus because
					' the insert, update and delete helpers read it from that shared field.
					If Deklarit.Data.Helpers.IsRowChanged(rowxStatus) Then
						ReadRowXstatus()
						' Added rows are inserted, rows that ReadRowXstatus flagged as deleted are
						' deleted, and all other changed rows are updated.
						If (rowxStatus.RowState = DataRowState.Added) Then
							' No children will be added here from any level, this dictates the sequence of updaes
							InsertXstatus()
						ElseIf (_Gxremove = True) Then
							Delete()
						Else
							UpdateXstatus()
						End If
					End If
				Next
				' Changes are accepted only after the commit succeeds. Any exception during the loop
				' rolls back every row written so far.
				connDefault.Commit()
				dataSet.AcceptChanges()
			Catch ex As Exception
				connDefault.Rollback()
				Throw ex
			Finally
				Cleanup()
			End Try
		Else
			Cleanup()
			' Reached when the argument is Nothing or is not an xStatusDataSet.
			Throw New ArgumentException(resourceManagerMessages.GetString("nulldset"))
		End If

		Return 0
	End Function

#End Region

	Private Sub LoadRowXstatus()
		AddRowXstatus()
	End Sub

#Region "Concurrency Control (Optimistic Concurrency)"

	''' <summary>
	''' Sets Gx_mode from the row state and keeps the StatusName value that the concurrency check
	''' compares against.
	''' </summary>
	Private Sub ReadRowXstatus()
		' Set xStatus.controlRow with values from table's fields
		Gx_mode = Mode.FromRowState(rowxStatus.RowState)
		If (rowxStatus.RowState = DataRowState.Added) Then
			' An added row has no Original version, so its current StatusName is taken instead.
			m__StatusNameOriginal = rowxStatus("StatusName")
		Else
			m__StatusNameOriginal = rowxStatus("StatusName", DataRowVersion.Original)
		End If
		_Gxremove = (rowxStatus.RowState = DataRowState.Deleted)
		If _Gxremove Then
			' A deleted row's current values cannot be read in ADO.NET, so the helpers work on a
			' copy built from its original values.
			rowxStatus = DirectCast(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowxStatus), xStatusDataSet.xStatusRow)
		End If
	End Sub

	''' <summary>
	''' Reads the row whose key is in rowxStatus and copies its values back into that row, setting
	''' RcdFound4 to 1 or 0.
	''' </summary>
	Private Sub GetByPrimaryKey()
		Dim cmPrimaryKey As Deklarit.Data.ReadOnlyCommand

		Dim connPrimaryKey As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection
		cmPrimaryKey = connPrimaryKey.GetCommand("SELECT [StatusID], [StatusName] FROM [xStatus] WITH (NOLOCK) WHERE [StatusID] = @StatusID ", False)

		' Set parameters
		If cmPrimaryKey.IDbCommand.Parameters.Count = 0 Then
			cmPrimaryKey.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
		End If

		cmPrimaryKey.SetParameter(0, rowxStatus("StatusID"))

		Dim readerPrimaryKey As IDataReader = cmPrimaryKey.FetchData
		If cmPrimaryKey.HasMoreRows Then
			RcdFound4 = 1
			rowxStatus("StatusID") = dsDefault.Db.GetInt64(readerPrimaryKey, 0)
			rowxStatus("StatusName") = dsDefault.Db.GetString(readerPrimaryKey, 1)
			sMode4 = Gx_mode
			Gx_mode = StatementType.Select
			Gx_mode = sMode4
		Else
			RcdFound4 = 0
		End If
		readerPrimaryKey.Close()
		dsDefault.CloseConnection(connPrimaryKey)
	End Sub

	''' <summary>
	''' Inserts skip this check. For updates and deletes, the stored row is read under UPDLOCK on
	''' the transaction's connection, which holds the lock until commit or rollback.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyXstatus()
		Dim cmOptCC4 As Deklarit.Data.ReadWriteCommand
		Dim rOptCC4 As IDataReader
		Dim resMessage As String

		If Not Gx_mode = StatementType.Insert Then
			cmOptCC4 = connDefault.GetCommand("SELECT [StatusID], [StatusName] FROM [xStatus] WITH (UPDLOCK) WHERE [StatusID] = @StatusID ", False)
			If cmOptCC4.IDbCommand.Parameters.Count = 0 Then cmOptCC4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
			cmOptCC4.SetParameter(0, rowxStatus("StatusID"))
			rOptCC4 = cmOptCC4.FetchData
			' If the row is locked elsewhere, this throws xStatusDataLockedException, and Update's
			' Catch then rolls back the whole batch.
			If (cmOptCC4.Locked) Then
				' The dataReader was opened but an eventual Rollback() call has
				' closed the connection. Explicitly Closing the dataReader it's a good way
				' to prevent a second ConnectionClose event.
				rOptCC4.Close()

				resMessage = String.Format(CultureInfo.InvariantCulture, resourceManagerMessages.GetString("lock"), resourceManagerTables.GetString("xStatus"))
				Throw New xStatusDataLockedException(resMessage)
			End If
			' Passes only when the row still exists and its StatusName equals the value captured
			' by ReadRowXstatus. A deleted or edited row throws xStatusDataChangedException.
			If (cmOptCC4.HasMoreRows) AndAlso (StringUtil.ObjectStringEquals(m__StatusNameOriginal, dsDefault.Db.GetString(rOptCC4, 1))) Then
			Else
				' The dataReader was opened but an eventual Rollback() call has
				' closed the connection. Explicitly Closing the dataReader it's a good way
				' to prevent a second ConnectionClose event.
				rOptCC4.Close()

				resMessage = String.Format(CultureInfo.InvariantCulture, resourceManagerMessages.GetString("waschg"), resourceManagerTables.GetString("xStatus"))
				Throw New xStatusDataChangedException(resMessage)
			End If
			' The dataReader was opened but an eventual Rollback() call has
			' closed the connection. Explicitly Closing the dataReader it's a good way
			' to prevent a second ConnectionClose event.
			rOptCC4.Close()
		End If
	End Sub
#End Region

#Region "Insert, Update & Delete Record"

	Private Sub InsertXstatus()
		CheckOptimisticConcurrencyXstatus()
		AfterConfirmXstatus()

		' Insert Record
		Dim cmInsert3 As Deklarit.Data.ReadWriteCommand
		' SCOPE_IDENTITY returns the identity value generated by this insert, so StatusID is never
		' sent and the database assigns it.
		cmInsert3 = connDefault.GetCommand("INSERT INTO [xStatus] ([StatusName]) VALUES (@StatusName); SELECT SCOPE_IDENTITY()", False)
		If cmInsert3.IDbCommand.Parameters.Count = 0 Then cmInsert3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusName", System.Data.DbType.AnsiString, 50))
		cmInsert3.ErrorMask = cmInsert3.ErrorMask Or ErrorMask.IgnoreDupKeys
		cmInsert3.SetParameter(0, rowxStatus("StatusName"))
		Dim r As IDataReader = cmInsert3.FetchData
		' SQL Server returns SCOPE_IDENTITY as a decimal, which is converted to Int64 and written
		' back into the dataset row.
		rowxStatus.StatusID = Convert.ToInt64(r.GetDecimal(0))
		r.Close()
		OnxStatusUpdated(New xStatusEventArgs(rowxStatus, StatementType.Insert))
		EndLevelXstatus()

	End Sub

	Private Sub UpdateXstatus()
		CheckOptimisticConcurrencyXstatus()
		AfterConfirmXstatus()
		' Update Record
		Dim cmUpdate3 As Deklarit.Data.ReadWriteCommand
		' Only StatusName is written; StatusID identifies the row.
		cmUpdate3 = connDefault.GetCommand("UPDATE [xStatus] SET [StatusName]=@StatusName  WHERE [StatusID] = @StatusID", False)
		If cmUpdate3.IDbCommand.Parameters.Count = 0 Then
			cmUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusName", System.Data.DbType.AnsiString, 50))
			cmUpdate3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
		End If
		cmUpdate3.SetParameter(0, rowxStatus("StatusName"))
		cmUpdate3.SetParameter(1, rowxStatus("StatusID"))

		cmUpdate3.ExecuteStmt()
		OnxStatusUpdated(New xStatusEventArgs(rowxStatus, StatementType.Update))

		EndLevelXstatus()
	End Sub


	''' <summary>
	''' Deletes by key after the concurrency check, then raises xStatusUpdated with
	''' StatementType.Delete.
	''' </summary>
	Private Sub Delete()
		Gx_mode = StatementType.Delete
		CheckOptimisticConcurrencyXstatus()
		AfterConfirmXstatus()
		Dim cmDelete3 As Deklarit.Data.ReadWriteCommand
		cmDelete3 = connDefault.GetCommand("DELETE FROM [xStatus]  WHERE [StatusID] = @StatusID", False)
		If cmDelete3.IDbCommand.Parameters.Count = 0 Then
			cmDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
		End If
		cmDelete3.ErrorMask = cmDelete3.ErrorMask Or Deklarit.Data.ErrorMask.NotFoundOnDelete
		cmDelete3.SetParameter(0, rowxStatus("StatusID"))
		cmDelete3.ExecuteStmt()
		OnxStatusUpdated(New xStatusEventArgs(rowxStatus, StatementType.Delete))

		rowxStatus.Delete()
		sMode4 = Gx_mode
		Gx_mode = StatementType.Delete
		EndLevelXstatus()
		Gx_mode = sMode4
	End Sub

	Private Sub EndLevelXstatus()

		' Resets IsModified after each write.
		IsModified = 0

	End Sub
#End Region

#Region "Queries (Fill methods)"

#Region "Queries: ByPrimaryKey"

#Region "SELECT: PrimaryKey (StatusID)"

	''' <summary>
	''' Same query shapes as ScanStartXstatus, filtered to the StatusID held in rowxStatus.
	''' </summary>
	Private Sub ScanByStatusID(startRow As Integer, maxRows As Integer)
		' Using connxStatusSelect4
		connxStatusSelect4 = dsDefault.GetReadOnlyConnection
		m_WhereString = " WHERE TM1.[StatusID] = @StatusID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID]"
			Else
				If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				Dim recordCountRet As Integer = GetInternalRecordCount()
				' Example: with 25 rows, startRow 20 and maxRows 10, 25 < 30 and 25 >= 20 give 25
				' - 20 = 5. With 15 rows the result is 0 and the method returns before any query
				' runs.
				m_TopRowCount = CInt(IIf(recordCountRet >= startRow + maxRows, maxRows, IIf(recordCountRet >= startRow, recordCountRet - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				' The innermost TOP startRow list excludes the first startRow keys, and TOP
				' maxRows then takes the next keys in StatusID order. For example, startRow 20
				' with maxRows 10 yields the 21st to 30th rows.
				scmdbuf = "SELECT " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK) WHERE TM1.[StatusID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[StatusID]  FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[StatusID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[StatusID]  FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID]) ORDER BY TM1.[StatusID]) ORDER BY TM1.[StatusID]"
			End If
		Else
			scmdbuf = "SELECT " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID] "
		End If
		cmxStatusSelect4 = connxStatusSelect4.GetCommand(scmdbuf, False)
		If cmxStatusSelect4.IDbCommand.Parameters.Count = 0 Then cmxStatusSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
		cmxStatusSelect4.SetParameter(0, rowxStatus("StatusID"))
		xStatusSelect4 = cmxStatusSelect4.FetchData
		' RcdFound4 starts at 0, and ScanLoadXstatus sets it to 1 only if the reader has a first
		' row.
		RcdFound4 = 0
		ScanLoadXstatus()
		LoadDataXstatus(maxRows)

	End Sub

#End Region


#Region "SELECT: First Record"

	''' <summary>
	''' The column order here fixes the reader ordinals: 0 is StatusID and 1 is StatusName.
	''' </summary>
	Private ReadOnly m_SelectString4 As String = "TM1.[StatusID], TM1.[StatusName]"

	Private m_WhereString As String
	Private sWhereSep As String
	''' <summary>
	''' Rows available in the requested page. It is used only to decide whether to query at all.
	''' </summary>
	Private m_TopRowCount As Integer


	''' <summary>
	''' Opens the reader over the whole table for a page, or for all rows when maxRows is negative,
	''' and loads the rows it returns.
	''' </summary>
	Private Sub ScanStartXstatus(startRow As Integer, maxRows As Integer)
		connxStatusSelect4 = dsDefault.GetReadOnlyConnection
		m_WhereString = ""
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " + maxRows.ToString() + "  " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID]"
			Else
				If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCountRet As Integer = GetInternalRecordCount()
				m_TopRowCount = CInt(IIf(recordCountRet >= startRow + maxRows, maxRows, IIf(recordCountRet >= startRow, recordCountRet - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				scmdbuf = "SELECT " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK) WHERE TM1.[StatusID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[StatusID]  FROM [xStatus] TM1 WITH (NOLOCK) WHERE TM1.[StatusID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[StatusID]  FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID]) ORDER BY TM1.[StatusID]) ORDER BY TM1.[StatusID]"
			End If
		Else
			scmdbuf = "SELECT " + m_SelectString4 + " FROM [xStatus] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[StatusID] "
		End If

		cmxStatusSelect4 = connxStatusSelect4.GetCommand(scmdbuf, False)
		xStatusSelect4 = cmxStatusSelect4.FetchData
		RcdFound4 = 0
		ScanLoadXstatus()
		LoadDataXstatus(maxRows)
	End Sub

	Private Sub ScanNextXstatus()

		' Advances the reader; HasMoreRows becomes False past the last row, which makes
		' ScanLoadXstatus leave RcdFound4 at 0.
		cmxStatusSelect4.HasMoreRows = xStatusSelect4.Read
		RcdFound4 = 0
		ScanLoadXstatus()

	End Sub

	''' <summary>
	''' Copies the reader's current row into rowxStatus.
	''' </summary>
	Private Sub ScanLoadXstatus()

		Gx_mode = StatementType.Select
		If cmxStatusSelect4.HasMoreRows Then
			RcdFound4 = 1
			rowxStatus("StatusID") = dsDefault.Db.GetInt64(xStatusSelect4, 0)
			rowxStatus("StatusName") = dsDefault.Db.GetString(xStatusSelect4, 1)
		End If
	End Sub

	''' <summary>
	''' Closes the scan reader and releases its connection; LoadDataXstatus calls this after every
	''' scan.
	''' </summary>
	Private Sub ScanEndXstatus()
		xStatusSelect4.Close()
		dsDefault.CloseConnection(connxStatusSelect4)
	End Sub
#End Region

	Private Sub AfterConfirmXstatus()
		OnxStatusUpdating(New xStatusEventArgs(rowxStatus, Gx_mode))
	End Sub

#Region "Dataset/DataTable Manipulation Methods"

	Private Sub CreateNewRowXstatus()
		rowxStatus = xStatusSet.xStatus.NewxStatusRow
	End Sub
#End Region

	''' <summary>
	''' Loading happens with table notifications and index maintenance suspended, and EndLoadData
	''' re-enables them and checks constraints on the loaded rows.
	''' </summary>
	Private Sub LoadChildXstatus(startRow As Integer, maxRows As Integer)
		' Scan cursor for First Record
		CreateNewRowXstatus()

		' EnforceConstraints is saved and restored around the load.
		Dim wasEnforced As Boolean = xStatusSet.EnforceConstraints
		xStatusSet.xStatus.BeginLoadData()

		ScanStartXstatus(startRow, maxRows)

		xStatusSet.xStatus.EndLoadData()
		xStatusSet.EnforceConstraints = wasEnforced

	End Sub

	''' <summary>
	''' Adds at most maxRows rows from the open reader; a negative maxRows never equals m_Index, so
	''' that case has no limit.
	''' </summary>
	Private Sub LoadDataXstatus(maxRows As Integer)
		Dim m_Index As Integer = 0

		If RcdFound4 <> 0 Then
			' Copies the current reader row into rowxStatus again, so the first row added holds
			' the fetched values.
			ScanLoadXstatus()
			Do While ((RcdFound4 <> 0) AndAlso (m_Index <> maxRows))
				m_Index = m_Index + 1
				LoadRowXstatus()
				' A new detached row receives the next record, so the row just added is not
				' overwritten.
				CreateNewRowXstatus()
				ScanNextXstatus()
			Loop
		End If
		If m_Index > 0 Then
			RcdFound4 = 1
		End If
		ScanEndXstatus()
		' Level: xStatus - Table (id: 4)
		If xStatusSet.xStatus.Count > 0 Then
			' Leaves rowxStatus pointing at the last row in the table instead of the unused
			' detached row.
			rowxStatus = xStatusSet.xStatus.Item(xStatusSet.xStatus.Count - 1)
		End If

	End Sub

	''' <summary>
	''' Wraps ScanByStatusID in the same BeginLoadData, EndLoadData and EnforceConstraints handling
	''' as LoadChildXstatus.
	''' </summary>
	Private Sub LoadByStatusID(startRow As Integer, maxRows As Integer)
		' Using connxStatusSelect4
		Dim wasEnforced As Boolean = xStatusSet.EnforceConstraints
		xStatusSet.xStatus.BeginLoadData()

		ScanByStatusID(startRow, maxRows)

		xStatusSet.xStatus.EndLoadData()
		xStatusSet.EnforceConstraints = wasEnforced
		' Level: xStatus - Table (id: 4)
		If xStatusSet.xStatus.Count > 0 Then
			rowxStatus = xStatusSet.xStatus.Item(xStatusSet.xStatus.Count - 1)
		End If

	End Sub


	Private Sub AddRowXstatus()
		xStatusSet.xStatus.AddxStatusRow(rowxStatus)
	End Sub

#End Region

#End Region

#Region "Events"

	Private Sub OnxStatusUpdated(e As xStatusEventArgs)
		RaiseEvent xStatusUpdated(Me, e)
	End Sub

	Private Sub OnxStatusUpdating(e As xStatusEventArgs)
		RaiseEvent xStatusUpdating(Me, e)
	End Sub

#End Region

#End Region

#Region "Inner workings"

#Region "Cleanup Method"

	' This subroutine closes the current hold connection.

	Protected Sub Cleanup()
		' Disposes the DataStore built by InitializeMembers; the next call creates a new one.
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Resets every per-call field and loads the two resource managers used for error messages.
	''' </summary>
	Private Sub Initialize()
		resourceManagerMessages = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly)
		RcdFound4 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		m__StatusNameOriginal = New Object
		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""
		m_TopRowCount = 0

		' Make sure there is a working transaction if needed.
		If Transaction Is Nothing Then
			' Picks up a transaction that other code stored in the thread's named data slot, so
			' this adapter's writes can join it.
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
		End If

	End Sub
#End Region

#Region "Initialize Members"

	Private dsDefault As DataStore

	Private resourceManagerMessages As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager

	Private rowxStatus As xStatusDataSet.xStatusRow

	''' <summary>
	''' The Select1 fields serve the record count; the Select4 fields hold the reader that the Scan
	''' methods share across calls.
	''' </summary>
	Private connxStatusSelect1 As ReadOnlyConnection
	Private cmxStatusSelect1 As ReadOnlyCommand
	Private xStatusSelect1 As IDataReader
	Private connDefault As ReadWriteConnection
	Private connxStatusSelect4 As ReadOnlyConnection
	Private cmxStatusSelect4 As ReadOnlyCommand
	Private xStatusSelect4 As IDataReader

	''' <summary>
	''' 1 while rowxStatus holds a row read from the current reader, and 0 otherwise.
	''' </summary>
	Private RcdFound4 As Int16

	Private scmdbuf As String
	Private recordCount As Int32
	''' <summary>
	''' Set by ReadRowXstatus for rows in the Deleted state; Update uses it to route the row to
	''' Delete.
	''' </summary>
	Private _Gxremove As Boolean
	Private Gx_mode As StatementType
	''' <summary>
	''' Saves Gx_mode so it can be restored after a temporary change.
	''' </summary>
	Private sMode4 As StatementType
	''' <summary>
	''' StatusName as the row held it when loaded; the concurrency check compares the stored value
	''' against it.
	''' </summary>
	Private m__StatusNameOriginal As Object

	Private IsModified As Int16


	Private Sub InitializeMembers()
		xStatusSet = New xStatusDataSet
		Initialize()
		' The store's connection string comes from Configuration.ConnectionString, and it uses the
		' same thread slot name that Initialize reads.
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

#End Region

#End Region

#Region "Event Arguments & Exceptions"

	''' <summary>
	''' Carries the row being written and the statement type to xStatusUpdating and xStatusUpdated
	''' handlers.
	''' </summary>
	Public Class xStatusEventArgs
		Inherits System.EventArgs

		Private m_statementType As System.Data.StatementType
		Private m_dataRow As xStatusDataSet.xStatusRow

		Public Sub New(row As xStatusDataSet.xStatusRow, statementType As System.Data.StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub

		Public ReadOnly Property StatementType() As System.Data.StatementType
			Get
				Return m_statementType
			End Get
		End Property

		''' <summary>
		''' Handlers can replace the row, but the adapter keeps using its own rowxStatus field.
		''' </summary>
		Public Property Row() As xStatusDataSet.xStatusRow
			Get
				Return m_dataRow
			End Get
			Set(Value As xStatusDataSet.xStatusRow)
				m_dataRow = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Thrown by Fill when no row has the requested StatusID.
	''' </summary>
	<Serializable()>
	Public Class xStatusNotFoundException
		Inherits Deklarit.DataNotFoundException

		Public Sub New()
		End Sub

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub

		''' <summary>
		''' Serialization constructor, needed so the exception can be rebuilt after crossing a
		''' serialization boundary.
		''' </summary>
		Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when the update-locked read reports that another session holds the row.
	''' </summary>
	<Serializable()>
	Public Class xStatusDataLockedException
		Inherits Deklarit.DataLockedException

		Public Sub New()
		End Sub

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when the stored row is gone or its StatusName no longer matches the original value.
	''' </summary>
	<Serializable()>
	Public Class xStatusDataChangedException
		Inherits Deklarit.DataChangedException

		Public Sub New()
		End Sub

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(message As String, inner As Exception)
			MyBase.New(message, inner)
		End Sub

		Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

#End Region

End Class
