' Loads and saves rows of the xSuburbs SQL Server table through a typed xSuburbsDataSet and
' implements IDataAdapter. Each loading or saving call first rebuilds the data store and resets
' state with InitializeMembers. It then works through shared fields such as xSuburbsSet and
' rowxSuburbs, and disposes the store in Cleanup. Reads start in a Scan routine that builds the
' SELECT, and LoadDataXsuburbs copies each reader row into rowxSuburbs and adds it to the table.
' Update walks the changed rows inside one transaction, checks each non-insert row against the
' value it was loaded with, raises xSuburbsUpdating before and xSuburbsUpdated after each
' statement, and rolls back on any failure. Option Strict Off lets the Object results of IIf be
' assigned to Integer fields without casts.
Option Strict Off
Imports Deklarit.Data
Imports System.Data.SqlClient
Imports Deklarit.Utils
Imports System.Resources
Imports System.Reflection

Public Class xSuburbsDataAdapter
	Implements System.Data.IDataAdapter, IxSuburbsDataAdapter

#Region "Variables Declaration"

	''' <summary>
	''' Typed dataset the current call reads into or writes from. Each entry point replaces it with
	''' the caller's dataset right after InitializeMembers creates a throwaway one.
	''' </summary>
	Dim xSuburbsSet As xSuburbsDataSet

#End Region

#Region "Aligns Implementation"

	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Row being filled by the scan code or written by Update. After a load it points at the
	''' table's last row. For a deleted row it is replaced by a copy built from original values.
	''' </summary>
	Private rowxSuburbs As xSuburbsDataSet.xSuburbsRow

	''' <summary>
	''' Created lazily by GetFillParameters. When its single value is set, Fill(xSuburbsDataSet)
	''' loads just that key.
	''' </summary>
	Private fillDataParameters As System.Data.Common.DbParameter() = Nothing
	''' <summary>
	''' Column list shared by every SELECT built in the scan methods; those queries alias xSuburbs
	''' as TM1 to match it.
	''' </summary>
	Private ReadOnly m_SelectString11 As String = "TM1.[SuburbID], TM1.[SuburbName]"


	Public Event xSuburbsUpdated As xSuburbsUpdateEventHandler

	Public Event xSuburbsUpdating As xSuburbsUpdateEventHandler

	''' <summary>
	''' Set to 1 when the latest read produced a row and 0 otherwise; FillBySuburbID turns it into
	''' its Boolean result.
	''' </summary>
	Private RcdFound11 As Short
	Private IsModified As Short
	Private recordCount As Integer
	Private m_TopRowCount As Integer
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	Private _Gxremove As Boolean

	Private dsDefault As DataStore
	Private resourceManager, resourceManagerTables As System.Resources.ResourceManager

	Private connxSuburbsSelect1 As ReadOnlyConnection
	Private cmxSuburbsSelect1 As ReadOnlyCommand
	Private xSuburbsSelect1 As IDataReader
	Private connDefault As ReadWriteConnection
	Private connxSuburbsSelect4 As ReadOnlyConnection
	Private cmxSuburbsSelect4 As ReadOnlyCommand
	Private xSuburbsSelect4 As IDataReader
	Private Gx_mode As StatementType
	Private sMode11 As StatementType
	''' <summary>
	''' SuburbName as it was loaded, compared with the stored value before an update or delete to
	''' detect a change made by another writer.
	''' </summary>
	Private m__SuburbNameOriginal As Object

#End Region

	Private Sub InitializeMembers()
		xSuburbsSet = New xSuburbsDataSet
		Initialize()
		' Every call gets a fresh store bound to the configured connection string and to the
		' thread slot that can carry an ambient transaction; Cleanup disposes it.
		dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	Property Transaction() As System.Data.IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	''' <summary>
	''' The setter ignores its value; the getter always reports Passthrough.
	''' </summary>
	Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return MissingMappingAction.Passthrough
		End Get
		Set(ByVal value As MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' The setter ignores its value; the getter always reports Ignore.
	''' </summary>
	Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return MissingSchemaAction.Ignore
		End Get
		Set(ByVal value As MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' A new, empty mapping collection is built on each read, so mappings added through this
	''' property are not kept.
	''' </summary>
	ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get


			Dim tableMappingArray As System.Data.Common.DataTableMappingCollection = _
				New System.Data.Common.DataTableMappingCollection

			Return tableMappingArray

		End Get
	End Property

	''' <summary>
	''' No schema is read from the database; the method only returns the tables the dataset already
	''' holds. For a dataset with no tables the upper bound is -1, giving an empty array.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema

		Dim dataTableArray As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}

		'  now copy the tables

		dataSet.Tables.CopyTo(dataTableArray, 0)


		Return dataTableArray


	End Function

	''' <summary>
	''' Takes the key from the record's SuburbID column and loads that one suburb; a key with no
	''' stored row throws xSuburbsNotFoundException.
	''' </summary>
	Overridable Function Fill(ByVal dataSet As xSuburbsDataSet, ByVal dataRecord As IDataRecord) As Integer

		Return Fill(dataSet, CType(dataRecord.Item("SuburbID"), System.Int64))
	End Function

	Overridable Function Fill(ByVal dataSet As xSuburbsDataSet, ByVal dataRecord As DataRow) As Integer

		Return Fill(dataSet, CType(dataRecord.Item("SuburbID"), System.Int64))
	End Function

	''' <summary>
	''' Returns the growth of the first table's row count, measured around the load. A False result
	''' from FillBySuburbID becomes an exception carrying the localized not-found message.
	''' </summary>
	Overridable Function Fill(ByVal dataSet As xSuburbsDataSet, ByVal suburbID As System.Int64) As Integer Implements IxSuburbsDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		If FillBySuburbID(dataSet, suburbID) = False Then
			Throw New xSuburbsNotFoundException(String.Format(Globalization.CultureInfo.InvariantCulture(), resourceManager.GetString("inex"), New Object() {resourceManagerTables.GetString("xSuburbs")}))
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Overridable Function Fill(ByVal dataSet As xSuburbsDataSet) As Integer Implements IxSuburbsDataAdapter.Fill

		' Once GetFillParameters has been called and a value set, Fill loads only the suburb whose
		' key is in that parameter. Its value must parse as Int64.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' A parameter array whose value is Nothing falls through to the full load below.
		If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
			Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString))
		Else
			Try
				InitializeMembers()
				xSuburbsSet = dataSet
				' startRow 0 with maxRows -1 selects every row ordered by SuburbID, with no TOP
				' clause.
				LoadChildXsuburbs(0, -1)
				dataSet.AcceptChanges()
			Finally
				Cleanup()
			End Try
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	Overridable Function FillBySuburbID(ByVal dataSet As xSuburbsDataSet, ByVal suburbID As System.Int64) As Boolean Implements IxSuburbsDataAdapter.FillBySuburbID

		InitializeMembers()
		xSuburbsSet = dataSet

		' Seeds a new row that is not yet in the table with the key, so ScanBySuburbID can bind it
		' as @SuburbID; LoadDataXsuburbs then adds the fetched row.
		rowxSuburbs = xSuburbsSet.xSuburbs.NewxSuburbsRow()

		' Initialize key values

		rowxSuburbs.SuburbID = suburbID


		Try
			LoadBySuburbID(0, -1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		' RcdFound11 stays 0 when the query returned nothing and is 1 once at least one row was
		' loaded.
		If RcdFound11 = System.Convert.ToInt16(0) Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' A typed dataset is filled directly. Any other dataset gets its rows through a temporary
	''' typed set that is merged in. In that case the return is that set's total row count, not the
	''' growth of the caller's table.
	''' </summary>
	Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxSuburbsDataAdapter.Fill

		xSuburbsSet = TryCast(dataSet, xSuburbsDataSet)
		If Not xSuburbsSet Is Nothing Then
			Return Fill(xSuburbsSet)
		Else
			xSuburbsSet = New xSuburbsDataSet
			Fill(xSuburbsSet)
			dataSet.Merge(xSuburbsSet)
			Return xSuburbsSet.Tables(0).Rows.Count
		End If

	End Function

	''' <summary>
	''' startRow is zero-based and counted in SuburbID order; a negative maxRows loads every row and
	''' ignores startRow.
	''' </summary>
	Overridable Function FillPage(ByVal dataSet As xSuburbsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxSuburbsDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		InitializeMembers()
		xSuburbsSet = dataSet

		Try
			LoadChildXsuburbs(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Counts the whole table, which paging callers can pair with FillPage.
	''' </summary>
	Overridable Function GetRecordCount() As Integer Implements IxSuburbsDataAdapter.GetRecordCount
		Try
			InitializeMembers()
			Return GetInternalRecordCount()
		Finally
			Cleanup()
		End Try
	End Function

	Private Function GetInternalRecordCount() As Integer

		connxSuburbsSelect1 = dsDefault.GetReadOnlyConnection()

		cmxSuburbsSelect1 = connxSuburbsSelect1.GetCommand("SELECT COUNT(*) FROM [xSuburbs] WITH (NOLOCK) ", False)
		xSuburbsSelect1 = CType(cmxSuburbsSelect1.FetchData(), IDataReader)
		' A NULL count is read as 0.
		If xSuburbsSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xSuburbsSelect1.GetInt32(0)
		End If
		xSuburbsSelect1.Close()
		dsDefault.CloseConnection(connxSuburbsSelect1)

		Return recordCount
	End Function

	''' <summary>
	''' Returns the same array on every call, so a value set on the returned parameter is picked up
	''' by the next Fill.
	''' </summary>
	Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters

		If fillDataParameters Is Nothing Then
			Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

			Dim p1 As System.Data.Common.DbParameter = factory.CreateParameter()
			p1.ParameterName = "SuburbID"
			p1.DbType = System.Data.DbType.Int64

			fillDataParameters = New System.Data.Common.DbParameter() {p1}

		End If

		Return fillDataParameters

	End Function


	''' <summary>
	''' Rows must belong to an xSuburbsDataSet; any other dataset makes the method throw
	''' ArgumentException. The return value is always 0, not the number of rows written.
	''' </summary>
	Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxSuburbsDataAdapter.Update

		InitializeMembers()
		xSuburbsSet = TryCast(dataSet, xSuburbsDataSet)

		' Uses the Transaction property, which Initialize may have taken from the thread's data
		' slot.
		connDefault = dsDefault.GetReadWriteConnection(Transaction)

		If Not (xSuburbsSet Is Nothing) Then
			Try
				connDefault.BeginTransaction()

				For Each rowxSuburbs As xSuburbsDataSet.xSuburbsRow In xSuburbsSet.xSuburbs
					Me.rowxSuburbs = rowxSuburbs
					' Unchanged rows are skipped. ReadRowXsuburbs must run before the dispatch
					' because it sets Gx_mode, captures the original name and sets _Gxremove.
					If Helpers.IsRowChanged(Me.rowxSuburbs) Then
						ReadRowXsuburbs()

						' Added rows are inserted, deleted rows removed, and any other changed row
						' updated.
						If Me.rowxSuburbs.RowState = DataRowState.Added Then
							InsertXsuburbs()
						ElseIf _Gxremove Then ' Delete
							Delete()
						Else
							UpdateXsuburbs()
						End If
					End If
				Next
				' Changes are accepted after the commit, so the row states are cleared only when
				' every row was written and committed. A failure leaves them pending for a retry.
				connDefault.Commit()
				dataSet.AcceptChanges()
			Catch ex As Exception
				' Any failure, including a concurrency or delete-check exception, undoes every
				' statement already sent in this call before the exception is rethrown.
				connDefault.Rollback()
				Throw ex
			Finally
				Cleanup()
			End Try
		Else
			Cleanup()
			Throw New ArgumentException(resourceManager.GetString("nulldset"))
		End If
		Return 0
	End Function


	Private Sub LoadRowXsuburbs()

		AddRowXsuburbs()

	End Sub

	Private Sub ReadRowXsuburbs()
		Gx_mode = Deklarit.Utils.Mode.FromRowState(rowxSuburbs.RowState)


		If Not (rowxSuburbs.RowState = DataRowState.Added) Then

			' For loaded rows the Original version holds the name as last read from the database,
			' which is what the concurrency check compares.
			m__SuburbNameOriginal = rowxSuburbs("SuburbName", DataRowVersion.Original)

		Else
			' Added rows have no Original version in ADO.NET, so the current value is taken
			' instead.
			m__SuburbNameOriginal = rowxSuburbs("SuburbName")


		End If
		_Gxremove = (rowxSuburbs.RowState = DataRowState.Deleted)
		' A deleted row's current values can't be read in ADO.NET, so the row is swapped for one
		' built from its original values before SuburbID is bound.
		If _Gxremove Then
			rowxSuburbs = CType(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowxSuburbs), xSuburbsDataSet.xSuburbsRow)
		End If

	End Sub

	''' <summary>
	''' Reads one row by key into rowxSuburbs and sets RcdFound11 to 1 or 0.
	''' </summary>
	Private Sub GetByPrimaryKey()
		Dim connectionSuburbsSuburbID As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

		Dim cmSuburbsSuburbID As ReadOnlyCommand = connectionSuburbsSuburbID.GetCommand("SELECT [SuburbID], [SuburbName] FROM [xSuburbs] WITH (NOLOCK) WHERE [SuburbID] = @SuburbID ", False)

		If cmSuburbsSuburbID.IDbCommand.Parameters.Count = 0 Then
			cmSuburbsSuburbID.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		cmSuburbsSuburbID.SetParameter(0, rowxSuburbs("SuburbID"))

		Dim reader As IDataReader = cmSuburbsSuburbID.FetchData()

		If cmSuburbsSuburbID.HasMoreRows Then
			RcdFound11 = 1

			rowxSuburbs("SuburbID") = dsDefault.Db.GetInt64(reader, 0)

			rowxSuburbs("SuburbName") = dsDefault.Db.GetString(reader, 1)

			sMode11 = Gx_mode
			Gx_mode = StatementType.Select
			Gx_mode = sMode11
		Else
			RcdFound11 = System.Convert.ToInt16(0)
		End If

		reader.Close()
		dsDefault.CloseConnection(connectionSuburbsSuburbID)

	End Sub

	Private Sub CheckOptimisticConcurrencyXsuburbs()
		If CType(Gx_mode, StatementType) <> CType(StatementType.Insert, StatementType) Then

			' UPDLOCK on the write connection holds the row until the transaction ends, so the
			' value compared here can't change before the following UPDATE or DELETE runs.
			Dim cmOptimisticConcurrencyXsuburbs As ReadWriteCommand = connDefault.GetCommand("SELECT [SuburbID], [SuburbName] FROM [xSuburbs] WITH (UPDLOCK) WHERE [SuburbID] = @SuburbID ", False)
			If cmOptimisticConcurrencyXsuburbs.IDbCommand.Parameters.Count = 0 Then
				cmOptimisticConcurrencyXsuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
			End If

			cmOptimisticConcurrencyXsuburbs.SetParameter(0, rowxSuburbs("SuburbID"))

			Dim reader As IDataReader = cmOptimisticConcurrencyXsuburbs.FetchData()

			' A row locked by someone else aborts the whole Update with
			' xSuburbsDataLockedException.
			If cmOptimisticConcurrencyXsuburbs.Locked Then
				reader.Close()
				Throw New xSuburbsDataLockedException(String.Format(Globalization.CultureInfo.InvariantCulture(), resourceManager.GetString("lock"), New Object() {resourceManagerTables.GetString("xSuburbs")}))
			Else
				' A missing row, or a name that differs from the one loaded, raises
				' xSuburbsDataChangedException. For example, a row loaded as 'Central' but stored
				' now as 'Central East' means another writer changed it.
				If Not (cmOptimisticConcurrencyXsuburbs.HasMoreRows AndAlso Deklarit.Utils.StringUtil.ObjectStringEquals(m__SuburbNameOriginal, dsDefault.Db.GetString(reader, 1))) Then
					reader.Close()
					Throw New xSuburbsDataChangedException(String.Format(Globalization.CultureInfo.InvariantCulture(), resourceManager.GetString("waschg"), New Object() {resourceManagerTables.GetString("xSuburbs")}))
				End If
			End If
			reader.Close()
		End If
	End Sub

	Private Sub InsertXsuburbs()

		' The check runs first but does nothing when Gx_mode is Insert.
		CheckOptimisticConcurrencyXsuburbs()
		' xSuburbsUpdating fires before the parameters are bound, so a handler's edits to the row
		' are what gets written.
		AfterConfirmXsuburbs()
		Dim cmInsertXsuburbs As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xSuburbs] ([SuburbName]) VALUES (@SuburbName); SELECT SCOPE_IDENTITY()", False)

		If cmInsertXsuburbs.IDbCommand.Parameters.Count = 0 Then
			cmInsertXsuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbName", DbType.AnsiString, 50))
		End If

		cmInsertXsuburbs.ErrorMask = cmInsertXsuburbs.ErrorMask Or Deklarit.Data.ErrorMask.ErrorOnNullParameters
		cmInsertXsuburbs.SetParameter(0, rowxSuburbs("SuburbName"))

		Dim datareader As IDataReader = cmInsertXsuburbs.FetchData()

		' SCOPE_IDENTITY() returns a decimal. Converting it to Int64 writes the database-generated
		' key back into the caller's row; for example, 42D becomes SuburbID 42.
		rowxSuburbs.SuburbID = Convert.ToInt64(datareader.GetDecimal(0))
		datareader.Close()

		OnxSuburbsUpdated(New xSuburbsEventArgs(rowxSuburbs, StatementType.Insert))


		EndLevelXsuburbs()

	End Sub

	Private Sub UpdateXsuburbs()
		CheckOptimisticConcurrencyXsuburbs()
		AfterConfirmXsuburbs()

		' Only SuburbName is written; SuburbID selects the row.
		Dim cmUpdateXsuburbs As ReadWriteCommand = connDefault.GetCommand("UPDATE [xSuburbs] SET [SuburbName]=@SuburbName  WHERE [SuburbID] = @SuburbID", False)

		If cmUpdateXsuburbs.IDbCommand.Parameters.Count = 0 Then
			cmUpdateXsuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbName", DbType.AnsiString, 50))
			cmUpdateXsuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		cmUpdateXsuburbs.SetParameter(0, rowxSuburbs("SuburbName"))
		cmUpdateXsuburbs.SetParameter(1, rowxSuburbs("SuburbID"))

		cmUpdateXsuburbs.ExecuteStmt()

		OnxSuburbsUpdated(New xSuburbsEventArgs(rowxSuburbs, StatementType.Update))


		EndLevelXsuburbs()

	End Sub

	Private Sub Delete()
		Gx_mode = StatementType.Delete

		CheckOptimisticConcurrencyXsuburbs()

		AfterConfirmXsuburbs()


		Dim cmXsuburbsDelete As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xSuburbs]  WHERE [SuburbID] = @SuburbID", False)

		If cmXsuburbsDelete.IDbCommand.Parameters.Count = 0 Then
			cmXsuburbsDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		' Asks the command to report a foreign key violation through ForeignKeyError instead of
		' throwing, so the follow-up query can name the referencing table.
		cmXsuburbsDelete.ErrorMask = cmXsuburbsDelete.ErrorMask Or Deklarit.Data.ErrorMask.ReturnOnForeignKeyError
		cmXsuburbsDelete.SetParameter(0, rowxSuburbs("SuburbID"))
		cmXsuburbsDelete.ExecuteStmt()
		' If xAddresses still holds a row for this suburb, the check throws
		' xAddressesInvalidDeleteException and Update rolls back. Otherwise execution goes on to
		' the event.
		If cmXsuburbsDelete.ForeignKeyError Then
			CheckDeleteErrorsXsuburbs()
		End If

		OnxSuburbsUpdated(New xSuburbsEventArgs(rowxSuburbs, StatementType.Delete))


		' Marks the row held in rowxSuburbs as deleted once the database delete and its event are
		' done.
		rowxSuburbs.Delete()

		sMode11 = Gx_mode
		Gx_mode = StatementType.Delete
		EndLevelXsuburbs()
		Gx_mode = sMode11


	End Sub


	Private Sub CheckDeleteErrorsXsuburbs()

		Dim connDeleteXsuburbs As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmDeleteXsuburbs As ReadOnlyCommand

		' TOP 1 is enough, because only whether any address still refers to the suburb matters.
		cmDeleteXsuburbs = connDeleteXsuburbs.GetCommand("SELECT TOP 1 [AddressID] FROM [xAddresses] WITH (NOLOCK) WHERE [SuburbID] = @SuburbID ", False)

		If cmDeleteXsuburbs.IDbCommand.Parameters.Count = 0 Then
			cmDeleteXsuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		cmDeleteXsuburbs.SetParameter(0, rowxSuburbs("SuburbID"))

		Dim reader As IDataReader = cmDeleteXsuburbs.FetchData()
		If (cmDeleteXsuburbs.HasMoreRows) Then
			reader.Close()
			dsDefault.CloseConnection(connDeleteXsuburbs)
			Throw New xAddressesInvalidDeleteException(String.Format(resourceManager.GetString("del"), New Object() {"xAddresses"}))
		Else
			reader.Close()
			dsDefault.CloseConnection(connDeleteXsuburbs)
		End If

	End Sub

	Private Sub EndLevelXsuburbs()
		IsModified = 0

	End Sub

	Private Sub ScanBySuburbID(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxSuburbsSelect4 = dsDefault.GetReadOnlyConnection
		m_WhereString = " WHERE TM1.[SuburbID] = @SuburbID"


		' maxRows -1 means no limit, and startRow 0 needs only TOP. Any other start uses nested
		' TOP and NOT IN subqueries to skip the earlier keys.
		If maxRows >= 0 Then
			If startRow = 0 Then

				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID]"
			Else
				If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				Dim recordCount As Integer = GetInternalRecordCount()

				' Clamps the page to the rows that exist. For example, with 25 rows, startRow 20
				' and maxRows 10: 25 < 30 but 25 >= 20, so the result is 5. With startRow 30 it is
				' 0, and the method returns before any query runs, leaving the table unchanged.
				m_TopRowCount = IIf(recordCount >= (startRow + maxRows), maxRows, IIf(recordCount >= startRow, (recordCount - startRow), 0))
				If m_TopRowCount = 0 Then
					Return
				End If

				' Same nesting as in ScanStartXsuburbs, with the key filter repeated at each
				' level.
				Me.scmdbuf = "SELECT " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK) WHERE TM1.[SuburbID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[SuburbID]  FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + sWhereSep + "TM1.[SuburbID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[SuburbID]  FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID]) ORDER BY TM1.[SuburbID]) ORDER BY TM1.[SuburbID]"
			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID] "
		End If
		cmxSuburbsSelect4 = connxSuburbsSelect4.GetCommand(Me.scmdbuf, False)

		If cmxSuburbsSelect4.IDbCommand.Parameters.Count = 0 Then
			cmxSuburbsSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		' Binds the key that FillBySuburbID seeded into rowxSuburbs.
		cmxSuburbsSelect4.SetParameter(0, rowxSuburbs("SuburbID"))

		xSuburbsSelect4 = cmxSuburbsSelect4.FetchData()

		' Reset before ScanLoadXsuburbs, which sets it to 1 only if the command reports a row.
		RcdFound11 = 0


		ScanLoadXsuburbs()
		LoadDataXsuburbs(maxRows)


	End Sub

	Private Sub ScanStartXsuburbs(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxSuburbsSelect4 = dsDefault.GetReadOnlyConnection
		m_WhereString = ""

		If maxRows >= 0 Then
			If startRow = 0 Then
				Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID]"
			Else
				If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				Dim recordCount As Integer = GetInternalRecordCount()
				m_TopRowCount = IIf(recordCount >= (startRow + maxRows), maxRows, IIf(recordCount >= startRow, (recordCount - startRow), 0))
				If m_TopRowCount = 0 Then
					Return
				End If

				' Example with startRow 20 and maxRows 10: the innermost query takes the first 20
				' keys in SuburbID order, and the middle one the next 10 keys not among them. The
				' outer query returns those rows ordered by key, which are rows 21 to 30.
				Me.scmdbuf = "SELECT " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK) WHERE TM1.[SuburbID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[SuburbID]  FROM [xSuburbs] TM1 WITH (NOLOCK) WHERE TM1.[SuburbID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[SuburbID]  FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID]) ORDER BY TM1.[SuburbID]) ORDER BY TM1.[SuburbID]"
			End If
		Else
			Me.scmdbuf = "SELECT " + Me.m_SelectString11 + " FROM [xSuburbs] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[SuburbID] "
		End If
		cmxSuburbsSelect4 = connxSuburbsSelect4.GetCommand(Me.scmdbuf, False)

		xSuburbsSelect4 = cmxSuburbsSelect4.FetchData()

		RcdFound11 = 0


		ScanLoadXsuburbs()
		LoadDataXsuburbs(maxRows)


	End Sub

	Private Sub ScanNextXsuburbs()

		' Advances the reader and records whether a row was read, so ScanLoadXsuburbs and the loop
		' in LoadDataXsuburbs see the end of data.
		cmxSuburbsSelect4.HasMoreRows = xSuburbsSelect4.Read()
		RcdFound11 = 0
		ScanLoadXsuburbs()

	End Sub

	Private Sub ScanLoadXsuburbs()

		Gx_mode = StatementType.Select


		' Copies the reader's current row into rowxSuburbs; the row reaches the table only when
		' LoadRowXsuburbs adds it.
		If cmxSuburbsSelect4.HasMoreRows Then
			RcdFound11 = 1

			rowxSuburbs("SuburbID") = dsDefault.Db.GetInt64(xSuburbsSelect4, 0)

			rowxSuburbs("SuburbName") = dsDefault.Db.GetString(xSuburbsSelect4, 1)

		End If


	End Sub

	Private Sub ScanEndXsuburbs()

		' Closes the reader before handing the connection back.
		xSuburbsSelect4.Close()
		dsDefault.CloseConnection(connxSuburbsSelect4)

	End Sub

	Private Sub AfterConfirmXsuburbs()

		' Gx_mode tells handlers whether an insert, update or delete follows; Delete sets it to
		' Delete before getting here.
		OnxSuburbsUpdating(New xSuburbsEventArgs(rowxSuburbs, Gx_mode))

	End Sub

	Private Sub CreateNewRowXsuburbs()

		' Create new Datarow
		rowxSuburbs = xSuburbsSet.xSuburbs.NewxSuburbsRow()

	End Sub

	Private Sub LoadChildXsuburbs(ByVal startRow As Integer, ByVal maxRows As Integer)

		CreateNewRowXsuburbs()
		Dim savedConstraint As Boolean = xSuburbsSet.EnforceConstraints
		' BeginLoadData suspends notifications, index upkeep and constraints while many rows are
		' added. EndLoadData turns them back on, and the saved EnforceConstraints setting is put
		' back.
		xSuburbsSet.xSuburbs.BeginLoadData()
		ScanStartXsuburbs(startRow, maxRows)
		xSuburbsSet.xSuburbs.EndLoadData()
		xSuburbsSet.EnforceConstraints = savedConstraint

	End Sub

	Private Sub LoadDataXsuburbs(ByVal maxRows As Integer)
		Dim i11 As Integer = 0
		Dim found As Boolean

		If RcdFound11 <> 0 Then
			ScanLoadXsuburbs()
			' Continues while a row was read and fewer than maxRows have been added. With maxRows
			' 10 it stops after 10 rows even if the reader has more; with -1 the count never
			' matches, so every row is loaded.
			Do While If(RcdFound11 = 0 OrElse i11 = maxRows, 0, 1) <> 0
				i11 += 1

				LoadRowXsuburbs()
				' A fresh row is needed each time because the previous one now belongs to the
				' table.
				CreateNewRowXsuburbs()

				ScanNextXsuburbs()
			Loop
		End If

		' At end of data the last ScanNextXsuburbs leaves RcdFound11 at 0, so it is set back to 1
		' when anything was loaded.
		If i11 > 0 Then
			RcdFound11 = 1
		End If

		ScanEndXsuburbs()

		found = (xSuburbsSet.xSuburbs.Count > 0)
		If found Then
			' Leaves rowxSuburbs on the table's last row, which may be one that was already there
			' before this load.
			rowxSuburbs = xSuburbsSet.xSuburbs(xSuburbsSet.xSuburbs.Count - 1)
		End If

	End Sub

	Private Sub LoadBySuburbID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim found As Boolean
		Dim savedConstraint As Boolean = xSuburbsSet.EnforceConstraints
		xSuburbsSet.xSuburbs.BeginLoadData()
		ScanBySuburbID(startRow, maxRows)
		xSuburbsSet.xSuburbs.EndLoadData()
		xSuburbsSet.EnforceConstraints = savedConstraint

		found = (xSuburbsSet.xSuburbs.Count > 0)
		If found Then
			rowxSuburbs = xSuburbsSet.xSuburbs(xSuburbsSet.xSuburbs.Count - 1)
		End If

	End Sub

	Private Sub AddRowXsuburbs()
		xSuburbsSet.xSuburbs.AddxSuburbsRow(rowxSuburbs)

	End Sub


	Private Sub OnxSuburbsUpdated(ByVal e As xSuburbsEventArgs)
		' xSuburbsUpdatedEvent is the delegate field VB generates for the event; it is Nothing
		' while no handler is attached.
		If Not xSuburbsUpdatedEvent Is Nothing Then
			RaiseEvent xSuburbsUpdated(Me, e)
		End If
	End Sub


	Private Sub OnxSuburbsUpdating(ByVal e As xSuburbsEventArgs)
		If Not xSuburbsUpdatingEvent Is Nothing Then
			RaiseEvent xSuburbsUpdating(Me, e)
		End If
	End Sub

	''' <summary>
	''' Disposes the store built by InitializeMembers; the next public call builds a new one.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
		RcdFound11 = System.Convert.ToInt16(0)
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		' A fresh Object placeholder until ReadRowXsuburbs stores the real original name.
		m__SuburbNameOriginal = New Object()
		IsModified = System.Convert.ToInt16(0)
		m_WhereString = ""
		sWhereSep = ""

		m_TopRowCount = 0

		' When there is no transaction or its connection is gone, the one stored in the named
		' thread slot is adopted, so work joins a transaction begun elsewhere on the same thread.
		' An empty slot leaves Transaction as Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub
	''' <summary>
	''' Passed to both update events. Row is the row being written. StatementType is Gx_mode for
	''' xSuburbsUpdating, or the statement just run for xSuburbsUpdated.
	''' </summary>
	Public Class xSuburbsEventArgs
		Inherits EventArgs
		Private m_statementType As Data.StatementType
		Private m_dataRow As xSuburbsDataSet.xSuburbsRow

		Public Sub New(ByVal row As xSuburbsDataSet.xSuburbsRow, ByVal statementType As Data.StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub
		ReadOnly Property StatementType() As StatementType
			Get
				Return m_statementType
			End Get
		End Property
		Property Row() As xSuburbsDataSet.xSuburbsRow
			Get
				Return m_dataRow
			End Get
			Set(ByVal Value As xSuburbsDataSet.xSuburbsRow)
				m_dataRow = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Raised by Fill when no suburb has the requested key; the protected constructor supports
	''' deserialization.
	''' </summary>
	<Serializable()> Public Class xSuburbsNotFoundException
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
	''' Raised when the concurrency check finds the row locked.
	''' </summary>
	<Serializable()> Public Class xSuburbsDataLockedException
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
	''' Raised when the stored row is gone or its name no longer matches the loaded one.
	''' </summary>
	<Serializable()> Public Class xSuburbsDataChangedException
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
	''' Raised when a delete is refused because xAddresses rows still reference the suburb.
	''' </summary>
	<Serializable()> Public Class xAddressesInvalidDeleteException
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
	''' Signature shared by xSuburbsUpdating and xSuburbsUpdated.
	''' </summary>
	Public Delegate Sub xSuburbsUpdateEventHandler(ByVal sender As Object, ByVal e As xSuburbsEventArgs)

End Class
