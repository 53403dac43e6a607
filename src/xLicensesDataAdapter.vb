' Moves rows of the xLicenses table between a SQL Server database and the typed xLicensesDataSet
' through the IDataAdapter interface. Every public call starts with InitializeMembers, which
' builds a fresh DataStore and resets the shared state fields, and ends with Cleanup, which
' disposes that store, so one instance serves one call at a time. Reads build a SELECT in scmdbuf,
' copy each reader row into the shared rowxLicenses row and add it to the table through
' LoadDataXlicenses. Update walks the changed rows inside one transaction and chooses insert,
' update or delete for each. Each write compares stored values with the row's original ones and
' raises xLicensesUpdating before its statement and xLicensesUpdated after it.
Option Explicit On
Option Strict Off

Imports Deklarit.Data
Imports System.Data
Imports System.Data.Common
Imports System.Reflection
Imports Deklarit.Utils
Imports Deklarit
Imports System
Imports System.Resources

Public Class xLicensesDataAdapter
	Implements System.Data.IDataAdapter
	Implements IxLicensesDataAdapter
	
	' Data store object
	Private dsDefault As DataStore

	' Resource Manager
	Private resManager As System.Resources.ResourceManager
	''' <summary>
	''' Loaded from the assembly's "Tables" resources; its "xLicenses" entry is formatted into every
	''' exception message this adapter throws.
	''' </summary>
	Private resourceManagerTables As System.Resources.ResourceManager
	
	' Data Readers
	Private connxLicensesSelect1 As Deklarit.Data.ReadOnlyConnection
	''' <summary>
	''' The count query has its own connection, command and reader, separate from the Select4 set,
	''' so a paging scan can call GetInternalRecordCount while the scan connection is already open.
	''' </summary>
	Private cmxLicensesSelect1 As Deklarit.Data.ReadOnlyCommand
	Private xLicensesSelect1 as System.Data.IDataReader
	''' <summary>
	''' Opened only by Update and bound to daCurrentTransaction; the concurrency check and the
	''' insert, update and delete statements all run on it.
	''' </summary>
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private connxLicensesSelect4 As Deklarit.Data.ReadOnlyConnection
	Private cmxLicensesSelect4 As Deklarit.Data.ReadOnlyCommand
	Private xLicensesSelect4 as System.Data.IDataReader

	' Various state variables
	Private RcdFound19 as Short
	Private IsModified as Short
	Private recordCount as Int32
	''' <summary>
	''' The number of rows a requested page can still hold, computed by the scans from the table
	''' count; zero ends the scan early.
	''' </summary>
	Private m_TopRowCount As Int32
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String

	' DeletedAllowed
	Private _Gxremove As Boolean


	' Current State : mode_in \ Original Record Values : rowxLicenses["xx"] or rowxLicenses["xx", DataRowVersion.Original]
	Private Gx_mode as System.Data.StatementType
	''' <summary>
	''' Holds Gx_mode while it is overwritten for a moment, so the earlier mode can be put back
	''' afterwards.
	''' </summary>
	Private sMode19 as System.Data.StatementType
	''' <summary>
	''' Captured by ReadRowXlicenses and compared against the database row by
	''' CheckOptimisticConcurrencyXlicenses; for added rows these hold the current values.
	''' </summary>
	Private m__LicenseValueOriginal As Object
	Private m__LicenseDateOriginal As Object


	''' <summary>
	''' The column order here fixes the reader ordinals 0, 1 and 2 that ScanLoadXlicenses and
	''' GetByPrimaryKey read.
	''' </summary>
	Private ReadOnly m_SelectString19 as String = "TM1.[LicenseKey], TM1.[LicenseValue], TM1.[LicenseDate]"
	Private xLicensesSet As xLicensesDataSet
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' The single working row: scans write reader values into it before it is added, Update points
	''' it at each changed row, and every SQL parameter takes its value from it.
	''' </summary>
	Private rowxLicenses As xLicensesDataSet.xLicensesRow
	''' <summary>
	''' Created lazily by GetFillParameters; Fill(dataSet) uses the key only when this array exists
	''' and its first Value is set.
	''' </summary>
	Private fillDataParameters() As DbParameter
	
	''' <summary>
	''' Run at the start of every public operation; the DataStore it creates is disposed by the
	''' Cleanup that ends the same operation.
	''' </summary>
	Private Sub InitializeMembers()
		xLicensesSet = New xLicensesDataSet
		Initialize
		' Created after Initialize, so Transaction may already hold a transaction taken from the
		' thread's named data slot.
		dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	
	''' <summary>The transaction on which this data adapter is working on. Like all
	''' other objects in the Deklarit Architecture, if you started this data adapter
	''' inside a transaction you can safely assign a currently running transaction.
	''' This property is automatically updated when you begin a transaction from inside
	''' the data adapter when it is still empty.</summary>
	Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set (ByVal nTransaction As IDbTransaction)
			daCurrentTransaction = nTransaction
		End Set
	End Property
	

	''' <summary>Since we are using the Passthrough method, always return Passthrough
	''' as the MissingMappingAction. The passthrough method does not use the DataSet's
	''' schema and perform no transformation during the fill. It simply copies columns
	''' by names over to the dataset even if the schema differs.</summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set (ByVal Value As System.Data.MissingMappingAction)
		End Set
	End Property

	
	''' <summary>Always ignore any missing schema in the database. Simply use the
	''' schema as defined in the dataset.</summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set (ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			' A new empty collection on each call, so any mappings a caller adds to it are not
			' kept.
			Dim tableMapping As DataTableMappingCollection = New DataTableMappingCollection
			Return tableMapping
		End Get
	End Property
	
	''' <summary>This function currently does not do anything since there is no optional
	''' schema in the database.</summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
		' For a dataset with no tables, Count - 1 is -1, which declares a zero-length array.
		Dim dataTables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function
	
	
	Overridable Overloads Function Fill(ByVal dataSet As xLicensesDataSet, ByVal dataRecord As IDataRecord) As Integer
		' Only the LicenseKey column is read; a DBNull key makes the String conversion throw.
		Return Fill(dataSet,Ctype(dataRecord("LicenseKey"), System.String))
	End Function
	
	
	Overridable Overloads Function Fill(ByVal dataSet As xLicensesDataSet, ByVal dataRecord As DataRow) As Integer
		Return Fill(dataSet,CType(dataRecord("LicenseKey"), System.String))
	End Function
	
	
	''' <summary>
	''' Loads every row matching the key, with no paging, and throws xLicensesNotFoundException when
	''' none is found.
	''' </summary>
	Overridable Overloads Function Fill(ByVal dataSet As xLicensesDataSet, ByVal licenseKey As String) As Integer Implements IxLicensesDataAdapter.Fill
		' A missing key is an exception, not an empty result. The return value is the number
		' of rows added.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not FillByLicenseKey(dataSet, licenseKey )  Then
			Throw New xLicensesNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resManager.GetString("inex"), resourceManagerTables.GetString("xLicenses")))
		End If
		' The result is the growth of the first table; for example, 3 rows before plus 1 loaded
		' returns 1.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	
	
	Overridable Overloads Function Fill(ByVal dataSet as xLicensesDataSet) As Integer Implements IxLicensesDataAdapter.Fill
		' Fill data by primary key if parameters are provided
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' A parameter from GetFillParameters whose Value was never set falls through to loading
		' the whole table.
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			' Once GetFillParameters has created the parameter and its Value is set, Fill loads only
			' that key and throws if that key is missing.
			Fill(dataSet, fillDataParameters(0).Value.ToString)
		Else
			' Get records
			Try
				InitializeMembers
				xLicensesSet = dataSet
				' Start 0 and -1 mean no paging; LoadDataXlicenses's counter never equals -1, so
				' every row is loaded.
				LoadChildXlicenses (0, -1)
				' Accepting changes marks the loaded rows Unchanged, so a later Update does not
				' send them back as inserts.
				dataSet.AcceptChanges
			Finally
				Cleanup
			End Try
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	
	
	
	Overridable Overloads Function FillByLicenseKey(ByVal dataSet As xLicensesDataSet, ByVal licenseKey As String) As Boolean Implements IxLicensesDataAdapter.FillByLicenseKey
		InitializeMembers
		xLicensesSet = dataSet
		' This detached row only carries the key for ScanByLicenseKey to bind as its parameter;
		' reader values then overwrite it before it is added.
		rowxLicenses = xLicensesSet.xLicenses.NewxLicensesRow
		rowxLicenses.LicenseKey = licenseKey
		
		' Check if row is found
		Try
			LoadByLicenseKey (0, -1)
			dataSet.AcceptChanges
		Finally
			Cleanup
		End Try
		' LoadDataXlicenses leaves RcdFound19 at 1 when at least one row was added and 0 when none
		' was.
		If RcdFound19 = 0 Then
		Return False
		Else
		Return True
		End If
	End Function
	
	
	Overridable Overloads Function Fill(ByVal dataSet as DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxLicensesDataAdapter.Fill
		' TryCast gives Nothing for any dataset that is not an xLicensesDataSet.
		xLicensesSet = TryCast(dataSet, xLicensesDataSet)
		If Not xLicensesSet Is Nothing Then
			Return Fill(xLicensesSet)
		Else
			xLicensesSet = New xLicensesDataSet
			Fill(xLicensesSet)
			' Rows are loaded into a temporary typed set and merged into the caller's set; the
			' return value is the temporary set's row count.
			dataSet.Merge(xLicensesSet)
			Return xLicensesSet.Tables(0).Rows.Count
		End If
	End Function
	
	''' <summary>
	''' startRow is the number of rows skipped in LicenseKey order and maxRows the page size; a
	''' negative maxRows loads every row.
	''' </summary>
	Overridable Overloads Function FillPage(ByVal dataSet as xLicensesDataSet,ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IxLicensesDataAdapter.FillPage
		' Get records
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers
		xLicensesSet = dataSet
		Try
			LoadChildXlicenses (startRow, maxRows)
			dataSet.AcceptChanges
		Finally
			Cleanup
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Counts every row of the table, with no filter.
	''' </summary>
	Public Overridable Function GetRecordCount() As Integer Implements IxLicensesDataAdapter.GetRecordCount
		Dim recordCount As Int32
		Try
			InitializeMembers
			recordCount = GetInternalRecordCount
		Finally
			Cleanup
		End Try
		return recordCount
	End Function

	Private Function GetInternalRecordCount() As Int32
		connxLicensesSelect1 = dsDefault.GetReadOnlyConnection
		' The NOLOCK hint reads without taking shared locks, so the count can include uncommitted
		' changes of other transactions.
		cmxLicensesSelect1 = connxLicensesSelect1.GetCommand("SELECT COUNT(*) FROM [xLicenses] WITH (NOLOCK) ", false)
		xLicensesSelect1 = cmxLicensesSelect1.FetchData 
		' A NULL first column yields 0.
		If xLicensesSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xLicensesSelect1.GetInt32(0)
		End If
		xLicensesSelect1.Close
		dsDefault.CloseConnection(connxLicensesSelect1)
		return recordCount
	End Function
	
	''' <summary>You can use a dataset as a parameter to the FillByLicenseKey command
	''' so that you do not need to define each parameters manually. This saves you
	''' the trouble of defining parameters for stored procedures with many parameters.
	''' This method is also handy when you want to use this command as an embedded
	''' query of a bigger sql statement for a joined subquery.</summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		' Built once and cached; later calls return the same array.
		If fillDataParameters Is Nothing Then
			Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim parameter As DbParameter = factory.CreateParameter
			parameter.ParameterName = "LicenseKey"
			parameter.DbType = System.Data.DbType.AnsiString 
			' Because the same instance is returned each time, a caller can set its Value and
			' Fill(dataSet) will see it.
			fillDataParameters = New DbParameter(0) {parameter}
		End If
		Return fillDataParameters
	End Function
	
	
	Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxLicensesDataAdapter.Update
		' Update the records from the dataset
		Dim row As xLicensesDataSet.xLicensesRow
		InitializeMembers
		xLicensesSet = TryCast(dataSet, xLicensesDataSet)
		' The read-write connection joins daCurrentTransaction when one is set.
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		If Not (xLicensesSet Is Nothing) Then
			
			Try
				' One transaction covers every row; any exception in the loop, including one
				' thrown by an event handler, rolls back all rows written so far.
				connDefault.BeginTransaction
				For Each row In xLicensesSet.xLicenses 
					rowxLicenses = row
					' Rows that IsRowChanged does not report are left unwritten.
					If Helpers.IsRowChanged(rowxLicenses) Then
						' Must run before choosing the statement: it sets Gx_mode, the original
						' values and _Gxremove, and for deleted rows swaps rowxLicenses for a
						' clone.
						ReadRowXlicenses
						If rowxLicenses.RowState = DataRowState.Added Then
							InsertXlicenses
						Else
							If _Gxremove  Then
								Delete 
							Else
								UpdateXlicenses
							End If
						End If
					End If
				Next
				' Changes are accepted on the dataset before the database commit.
				dataSet.AcceptChanges
				connDefault.Commit
			Catch ex As Exception
				connDefault.Rollback
				Throw ex
			Finally
				Cleanup
			End Try
		Else
			Cleanup()
			Throw New ArgumentException(resManager.GetString("nulldset"))
		End If
		Return 0
	End Function
	
	Private Sub LoadRowXlicenses
		AddRowXlicenses
	End Sub
	
	''' <summary>
	''' Prepares the current row for writing: mode, original values for the concurrency check, and
	''' the delete flag.
	''' </summary>
	Private Sub ReadRowXlicenses
		Gx_mode = Utils.Mode.FromRowState(rowxLicenses.RowState)
		'Reset time-part of date
		if rowxLicenses.RowState <> DataRowState.Deleted then rowxLicenses("LicenseDate") = Utils.DateTimeUtil.ResetTimeObject(rowxLicenses("LicenseDate"))
		' Only rows that are not Added have an Original version; Added rows use their current
		' values.
		if rowxLicenses.RowState <> DataRowState.Added then
			m__LicenseValueOriginal = rowxLicenses("LicenseValue", DataRowVersion.Original)
			m__LicenseDateOriginal = rowxLicenses("LicenseDate", DataRowVersion.Original)
		Else
			m__LicenseValueOriginal = rowxLicenses("LicenseValue")
			m__LicenseDateOriginal = rowxLicenses("LicenseDate")
		End If
		_Gxremove = (rowxLicenses.RowState = DataRowState.Deleted)
		if rowxLicenses.RowState = DataRowState.Deleted then
			' A deleted DataRow's current values cannot be read, so the row is replaced by a clone
			' of its original values, from which Delete takes the key.
			rowxLicenses = Utils.DataSetUtil.CloneOriginalDataRow(rowxLicenses)
		End If
		
	End Sub
	
	
	''' <summary>
	''' Looks up the row whose key is in rowxLicenses, copies its columns into that row, and sets
	''' RcdFound19 to 1 when found and 0 when not.
	''' </summary>
	Private Sub GetByPrimaryKey
		Dim gxdp19 As DbParameter
		Dim cmGetByPrimaryKey19 As ReadOnlyCommand
		Dim dr19 As IDataReader
		Dim connGetByPrimaryKey19 As ReadOnlyConnection
		connGetByPrimaryKey19 = dsDefault.GetReadOnlyConnection
		' --  Main Select
		cmGetByPrimaryKey19 = connGetByPrimaryKey19.GetCommand("SELECT [LicenseKey], [LicenseValue], [LicenseDate] FROM [xLicenses] WITH (NOLOCK) WHERE [LicenseKey] = @LicenseKey ", false)
		' Parameters are added only when the command comes back with none, so a command that
		' already carries them does not get a second set.
		If cmGetByPrimaryKey19.IDbCommand.Parameters.Count = 0 then
			gxdp19 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString , 250)
			cmGetByPrimaryKey19.IDbCommand.Parameters.Add(gxdp19)
		End If
		
		cmGetByPrimaryKey19.SetParameter(0, rowxLicenses("LicenseKey"))
			
		dr19 = cmGetByPrimaryKey19.FetchData 
		If cmGetByPrimaryKey19.HasMoreRows Then 
			RcdFound19 = 1
			' -- Save query-read fields to memory
			rowxLicenses("LicenseKey") = dsDefault.Db.GetString(dr19, 0)
			rowxLicenses("LicenseValue") = dsDefault.Db.GetString(dr19, 1)
			rowxLicenses("LicenseDate") = dsDefault.Db.GetDateTime(dr19, 2)
			
			sMode19 = Gx_mode
			Gx_mode = System.Data.StatementType.Select
			Gx_mode = sMode19
		Else 
			RcdFound19 = 0
		End If 
		
		dr19.Close()
		dsDefault.CloseConnection(connGetByPrimaryKey19)
	End Sub
	
	
	''' <summary>
	''' Runs only when Gx_mode is not Insert: it reads the stored row under a lock and throws when
	''' the row is locked, missing or different from the captured originals.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyXlicenses
		Dim gxdp20 As DbParameter
		Dim cmCheckOptimisticConcurrencyXlicenses As ReadWriteCommand
		If Gx_mode <> System.Data.StatementType.Insert Then
			' UPDLOCK keeps an update lock on the row until the transaction ends, so another
			' writer cannot change it between this check and the write that follows.
			cmCheckOptimisticConcurrencyXlicenses = connDefault.GetCommand("SELECT [LicenseKey], [LicenseValue], [LicenseDate] FROM [xLicenses] WITH (UPDLOCK) WHERE [LicenseKey] = @LicenseKey ", false)
			If cmCheckOptimisticConcurrencyXlicenses.IDbCommand.Parameters.Count = 0 Then
				gxdp20 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString , 250)
				cmCheckOptimisticConcurrencyXlicenses.IDbCommand.Parameters.Add(gxdp20)
			End If
			
			cmCheckOptimisticConcurrencyXlicenses.SetParameter(0, rowxLicenses("LicenseKey"))
			Dim optimRdr As System.Data.IDataReader = cmCheckOptimisticConcurrencyXlicenses.FetchData 
			If cmCheckOptimisticConcurrencyXlicenses.Locked Then
				optimRdr.Close
				Throw New xLicensesDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resManager.GetString("lock"), resourceManagerTables.GetString("xLicenses")))
			End If
			' For example, an original LicenseValue of "A" against a stored "B" throws the changed
			' exception, as does a key that no longer exists.
			If Not cmCheckOptimisticConcurrencyXlicenses.HasMoreRows OrElse Not StringUtil.ObjectStringEquals(m__LicenseValueOriginal, dsDefault.Db.GetString(optimRdr, 1)) OrElse Not Utils.DateTimeUtil.ObjectDateEquals(m__LicenseDateOriginal, dsDefault.Db.GetDateTime(optimRdr, 2)) Then
				optimRdr.Close
				Throw New xLicensesDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resManager.GetString("waschg"), resourceManagerTables.GetString("xLicenses")))
			End If
			optimRdr.Close
		End If
	End Sub
	
	
	Private Sub InsertXlicenses
		Dim gxdp20 As DbParameter
		Dim cmInsertXlicenses As ReadWriteCommand
		' For an added row this check does nothing when ReadRowXlicenses set Gx_mode to Insert.
		CheckOptimisticConcurrencyXlicenses
		AfterConfirmXlicenses
		cmInsertXlicenses = connDefault.GetCommand("INSERT INTO [xLicenses] ([LicenseKey], [LicenseValue], [LicenseDate]) VALUES (@LicenseKey, @LicenseValue, @LicenseDate)", false)
		If cmInsertXlicenses.IDbCommand.Parameters.Count = 0 Then
			gxdp20 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString , 250)
			cmInsertXlicenses.IDbCommand.Parameters.Add(gxdp20)
			gxdp20 = dsDefault.GetDbParameter("@LicenseValue", System.Data.DbType.AnsiString , 250)
			cmInsertXlicenses.IDbCommand.Parameters.Add(gxdp20)
			gxdp20 = dsDefault.GetDbParameter("@LicenseDate", System.Data.DbType.Date )
			cmInsertXlicenses.IDbCommand.Parameters.Add(gxdp20)
		End If
		
		cmInsertXlicenses.ErrorMask = cmInsertXlicenses.ErrorMask Or CType(16, Deklarit.Data.ErrorMask)
		cmInsertXlicenses.SetParameter(0, rowxLicenses("LicenseKey"))
		cmInsertXlicenses.SetParameter(1, rowxLicenses("LicenseValue"))
		cmInsertXlicenses.SetParameterDateObject(2, rowxLicenses("LicenseDate"))
		cmInsertXlicenses.ExecuteStmt 
		' On a duplicate key the exception leaves Update's loop, so xLicensesUpdated is not raised
		' for this row and the whole transaction is rolled back.
		If cmInsertXlicenses.DupKey Then
			Throw New xLicensesDuplicateKeyException(resManager.GetString("noupdate"))
		End If
		OnxLicensesUpdated(new xLicensesEventArgs(rowxLicenses, System.Data.StatementType.Insert))
		EndLevelXlicenses
	End Sub
	
	
	Private Sub UpdateXlicenses
		Dim gxdp21 As DbParameter
		Dim cmUpdateXlicenses As ReadWriteCommand
		CheckOptimisticConcurrencyXlicenses
		AfterConfirmXlicenses
		' The key appears only in the WHERE clause; only the value and date columns are rewritten.
		cmUpdateXlicenses = connDefault.GetCommand("UPDATE [xLicenses] SET [LicenseValue]=@LicenseValue, [LicenseDate]=@LicenseDate  WHERE [LicenseKey] = @LicenseKey", false)
		If cmUpdateXlicenses.IDbCommand.Parameters.Count = 0 Then
			gxdp21 = dsDefault.GetDbParameter("@LicenseValue", System.Data.DbType.AnsiString , 250)
			cmUpdateXlicenses.IDbCommand.Parameters.Add(gxdp21)
			gxdp21 = dsDefault.GetDbParameter("@LicenseDate", System.Data.DbType.Date )
			cmUpdateXlicenses.IDbCommand.Parameters.Add(gxdp21)
			gxdp21 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString , 250)
			cmUpdateXlicenses.IDbCommand.Parameters.Add(gxdp21)
		End If
		
		' Parameter indices follow the order in which the parameters were added: value 0, date 1,
		' key 2.
		cmUpdateXlicenses.SetParameter(0, rowxLicenses("LicenseValue"))
		cmUpdateXlicenses.SetParameterDateObject(1, rowxLicenses("LicenseDate"))
		cmUpdateXlicenses.SetParameter(2, rowxLicenses("LicenseKey"))
		cmUpdateXlicenses.ExecuteStmt 
		OnxLicensesUpdated(new xLicensesEventArgs(rowxLicenses, System.Data.StatementType.Update))
		EndLevelXlicenses
	End Sub
	
	
	Private Sub Delete
		Dim gxdp22 As DbParameter
		Dim cmDelete As ReadWriteCommand
		' Forcing Delete mode makes the concurrency check run and gives the xLicensesUpdating
		' handlers Delete as the statement type.
		Gx_mode = System.Data.StatementType.Delete
		CheckOptimisticConcurrencyXlicenses
		AfterConfirmXlicenses
		cmDelete = connDefault.GetCommand("DELETE FROM [xLicenses]  WHERE [LicenseKey] = @LicenseKey", false)
		If cmDelete.IDbCommand.Parameters.Count = 0 Then
			gxdp22 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString , 250)
			cmDelete.IDbCommand.Parameters.Add(gxdp22)
		End If
		
		cmDelete.ErrorMask = cmDelete.ErrorMask Or CType(2, Deklarit.Data.ErrorMask)
		cmDelete.SetParameter(0, rowxLicenses("LicenseKey"))
		cmDelete.ExecuteStmt 
		OnxLicensesUpdated(new xLicensesEventArgs(rowxLicenses, System.Data.StatementType.Delete))
		' Deletes the row rowxLicenses holds at this point, after xLicensesUpdated has been raised
		' with it.
		rowxLicenses.Delete 
		' Gx_mode is saved and restored around EndLevelXlicenses, so the mode after Delete is the
		' one it had before these lines.
		sMode19 = Gx_mode
		Gx_mode = System.Data.StatementType.Delete
		EndLevelXlicenses
		Gx_mode = sMode19
	End Sub
	
	
	Private Sub EndLevelXlicenses
		IsModified = 0
	End Sub
	
	''' <summary>
	''' Builds and runs a SELECT limited to the key held in rowxLicenses, in one of three shapes:
	''' unpaged, first page with TOP, or a later page using nested TOP queries.
	''' </summary>
	Private Sub ScanByLicenseKey (ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim gxdp23 As DbParameter
		Dim count As Integer
		connxLicensesSelect4 = dsDefault.GetReadOnlyConnection

		m_WhereString = " WHERE TM1.[LicenseKey] = @LicenseKey"

		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString & "  " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey]"
			Else
				' Check if parameters are provided and add WHERE
				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				count = GetInternalRecordCount()
				' Example: a count of 25 with startRow 20 and maxRows 10 fails 25 >= 30, passes 25
				' >= 20 and gives 5; a count of 15 gives 0 and the scan stops.
				m_TopRowCount = IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0))

				If m_TopRowCount = 0 Then
					Exit Sub
				End If

				' With startRow 20 and maxRows 10, the innermost query takes the first 20 keys,
				' the middle query takes the next 10 keys not among them, and the outer query
				' returns those rows in key order.
				scmdbuf = "SELECT " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK) WHERE TM1.[LicenseKey] IN ( SELECT TOP " & maxRows.ToString & " TM1.[LicenseKey]  FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[LicenseKey] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[LicenseKey]  FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey]) ORDER BY TM1.[LicenseKey]) ORDER BY TM1.[LicenseKey]"
			End If
		Else
			scmdbuf = "SELECT " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey] "
		End If

		cmxLicensesSelect4 =  connxLicensesSelect4.GetCommand(scmdbuf, false)
		If cmxLicensesSelect4.IDbCommand.Parameters.Count = 0 Then
			gxdp23 = dsDefault.GetDbParameter("@LicenseKey", System.Data.DbType.AnsiString, 250)
			cmxLicensesSelect4.IDbCommand.Parameters.Add(gxdp23)
		End If

		' Binds the key carried by the detached row that FillByLicenseKey prepared.
		cmxLicensesSelect4.SetParameter(0, rowxLicenses("LicenseKey"))

		xLicensesSelect4 = cmxLicensesSelect4.FetchData

		RcdFound19 = 0
		' ScanLoadXlicenses copies the first reader row into rowxLicenses; LoadDataXlicenses then
		' adds it and walks the rest.
		ScanLoadXlicenses
		LoadDataXlicenses(maxRows)
	End Sub

	
	''' <summary>
	''' Same three query shapes as ScanByLicenseKey but with an empty WHERE, so the whole table is
	''' scanned in key order.
	''' </summary>
	Private Sub ScanStartXlicenses (ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim count as Integer
		connxLicensesSelect4 = dsDefault.GetReadOnlyConnection
		m_WhereString = ""
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString & "  " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey]"
			Else
				' Check if parameters are provided and add WHERE
				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				
				count = GetInternalRecordCount
				m_TopRowCount = IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow,count - startRow,0))
				If m_TopRowCount = 0 Then
					Exit Sub
				End If
				scmdbuf = "SELECT " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK) WHERE TM1.[LicenseKey] IN ( SELECT TOP " & maxRows.ToString & " TM1.[LicenseKey]  FROM [xLicenses] TM1 WITH (NOLOCK) WHERE TM1.[LicenseKey] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[LicenseKey]  FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey]) ORDER BY TM1.[LicenseKey]) ORDER BY TM1.[LicenseKey]"
			End If
		Else 
			scmdbuf = "SELECT " + m_SelectString19 + " FROM [xLicenses] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[LicenseKey] "
		End If
		cmxLicensesSelect4 =  connxLicensesSelect4.GetCommand(scmdbuf, false)
		
		xLicensesSelect4 = cmxLicensesSelect4.FetchData 
		RcdFound19 = 0
		ScanLoadXlicenses
		LoadDataXlicenses(maxRows)
	End Sub
	
	Private Sub ScanNextXlicenses
		' Read advances the reader and its result becomes HasMoreRows, which ScanLoadXlicenses
		' tests.
		cmxLicensesSelect4.HasMoreRows = xLicensesSelect4.Read
		RcdFound19 = 0
		ScanLoadXlicenses
	End Sub
	
	''' <summary>
	''' Copies the reader's current row into rowxLicenses and sets RcdFound19 to 1; with no current
	''' row it leaves RcdFound19 as the caller set it.
	''' </summary>
	Private Sub ScanLoadXlicenses
		Gx_mode = System.Data.StatementType.Select
		If cmxLicensesSelect4.HasMoreRows Then 
			RcdFound19 = 1
			' Save query-read fields to memory
			rowxLicenses("LicenseKey") = dsDefault.Db.GetString(xLicensesSelect4, 0)
			rowxLicenses("LicenseValue") = dsDefault.Db.GetString(xLicensesSelect4, 1)
			rowxLicenses("LicenseDate") = dsDefault.Db.GetDateTime(xLicensesSelect4, 2)
		End If
	End Sub
	
	''' <summary>
	''' Closes the scan reader and its connection; LoadDataXlicenses calls it once the rows are
	''' read.
	''' </summary>
	Private Sub ScanEndXlicenses()
		xLicensesSelect4.Close()
		'Close connection
		dsDefault.CloseConnection(connxLicensesSelect4)
	End Sub
	
	
	''' <summary>
	''' Raises xLicensesUpdating with the current row and mode, before the statement runs.
	''' </summary>
	Private Sub AfterConfirmXlicenses
		OnxLicensesUpdating(new xLicensesEventArgs(rowxLicenses, Gx_mode))
	End Sub
	
	Private Sub CreateNewRowXlicenses
		rowxLicenses = xLicensesSet.xLicenses.NewxLicensesRow()
	End Sub
	
	''' <summary>
	''' Starts from a fresh detached row, then loads the table with load mode on and restores the
	''' caller's EnforceConstraints setting.
	''' </summary>
	Private Sub LoadChildXlicenses(ByVal startRow As Integer, ByVal maxRows As Integer)
		CreateNewRowXlicenses
		Dim enforceConstraints As Boolean = xLicensesSet.EnforceConstraints
		' BeginLoadData turns off notifications, index maintenance and constraints while rows are
		' added; EndLoadData turns them back on and can throw a ConstraintException for bad rows.
		xLicensesSet.xLicenses.BeginLoadData
		ScanStartXlicenses(startRow, maxRows)
		xLicensesSet.xLicenses.EndLoadData
		xLicensesSet.EnforceConstraints = enforceConstraints
	End Sub
	
	''' <summary>
	''' Adds reader rows to the table until the reader ends or maxRows rows are added, then closes
	''' the scan.
	''' </summary>
	Private Sub LoadDataXlicenses(ByVal maxRows As Integer)
		Dim count As Integer = 0
		If RcdFound19 <> 0 Then 
			ScanLoadXlicenses
			' With maxRows 10 and 25 rows available the loop stops after 10; with maxRows -1 the
			' counter never matches, so it runs until the reader ends.
			Do While RcdFound19 <> 0 AndAlso count <> maxRows
				count += 1
				LoadRowXlicenses()
				' A new row is made after each add, so the next reader row is not written into the
				' row already in the table.
				CreateNewRowXlicenses
				ScanNextXlicenses
			Loop 
		End If
		' The loop ends with RcdFound19 at 0, so it is set back to 1 to report that rows were
		' loaded.
		If count > 0 Then 
			RcdFound19 = 1
		End If
		ScanEndXlicenses
		' Leaves rowxLicenses pointing at the last row of the table, not the extra detached row
		' made in the loop.
		If xLicensesSet.xLicenses.Count > 0 Then
			rowxLicenses = xLicensesSet.xLicenses.Item(xLicensesSet.xLicenses.Count - 1)
		End If
	End Sub
	
	''' <summary>
	''' Keyed counterpart of LoadChildXlicenses; it keeps the detached row FillByLicenseKey
	''' prepared, because the scan reads the key from it.
	''' </summary>
	Private Sub LoadByLicenseKey(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim enforceConstraints As Boolean = xLicensesSet.EnforceConstraints
		xLicensesSet.xLicenses.BeginLoadData
		ScanByLicenseKey(startRow, maxRows)
		xLicensesSet.xLicenses.EndLoadData
		xLicensesSet.EnforceConstraints = enforceConstraints
		If xLicensesSet.xLicenses.Count > 0 Then
			rowxLicenses = xLicensesSet.xLicenses.Item(xLicensesSet.xLicenses.Count - 1)
		End If
	End Sub
	
	Private Sub AddRowXlicenses
		xLicensesSet.xLicenses.AddxLicensesRow(rowxLicenses)
	End Sub
	
	''' <summary>Event Arguements for row-changed events for xLicenses</summary>
	Public Class xLicensesEventArgs
		Inherits EventArgs
		''' <summary>
		''' Filled by the constructor: for deletes the row is the clone that ReadRowXlicenses made,
		''' and the type is the mode at the time of raising.
		''' </summary>
		Private m_statementType As System.Data.StatementType
		Private m_dataRow As xLicensesDataSet.xLicensesRow

		''' <summary>The constructor which accepts the row and a value indiciating if
		''' a delete statement had been executed.</summary>
		Public Sub New(ByVal row As xLicensesDataSet.xLicensesRow, ByVal statementType as System.Data.StatementType)
			m_dataRow = row
			m_statementType = statementType
		End Sub

		''' <summary>This property indicates the executed statement type.</summary>
		Public ReadOnly Property StatementType() As System.Data.StatementType
			Get
				Return m_statementType
			End Get
		End Property

		''' <summary>This property indicates the resulting Row.</summary>
		Public Property Row() As xLicensesDataSet.xLicensesRow
			Get
				Return m_dataRow
			End Get
			Set (ByVal Value As xLicensesDataSet.xLicensesRow)
				m_dataRow = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Thrown by Fill when no row has the requested key.
	''' </summary>
	<Serializable()> Public Class xLicensesNotFoundException
		Inherits Deklarit.DataNotFoundException
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		
		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		
		''' <summary>
		''' Used by serialization to rebuild the exception from stored data.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by the concurrency check when the read of the stored row reports a lock.
	''' </summary>
	<Serializable()> Public Class xLicensesDataLockedException
		Inherits Deklarit.DataLockedException
		
		Public Sub New()
			MyBase.New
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
	''' Thrown when the stored row is missing or its value or date differs from the row's original
	''' values.
	''' </summary>
	<Serializable()> Public Class xLicensesDataChangedException
		Inherits Deklarit.DataChangedException
		
		Public Sub New()
			MyBase.New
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
	''' Thrown by the insert when the statement reports a duplicate key.
	''' </summary>
	<Serializable()> Public Class xLicensesDuplicateKeyException
		Inherits Deklarit.DuplicateKeyException
		
		Public Sub New()
			MyBase.New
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

	''' <summary>The row changed event to be defined for two-stage updates</summary>
	Public Event xLicensesUpdated As xLicensesUpdateEventHandler
	''' <summary>The row changed event to be defined for two-stage updates</summary>
	Public Delegate Sub xLicensesUpdateEventHandler (ByVal sender As Object, ByVal e As xLicensesEventArgs)

	''' <summary>
	''' Raised after a statement has run but before the transaction commits, so a handler exception
	''' still rolls back the whole Update.
	''' </summary>
	Private Sub OnxLicensesUpdated(ByVal e As xLicensesEventArgs)
		RaiseEvent xLicensesUpdated(Me, e)
	End Sub

	''' <summary>The row changing event to be defined for two-stage updates</summary>
	Public Event xLicensesUpdating As xLicensesUpdateEventHandler

	''' <summary>
	''' Raised inside Update's Try before each statement runs; a handler can throw to roll back the
	''' whole batch.
	''' </summary>
	Private Sub OnxLicensesUpdating(ByVal e As xLicensesEventArgs)
		RaiseEvent xLicensesUpdating(Me, e)
	End Sub
	
	
	''' <summary>
	''' Paired with InitializeMembers; each public operation calls it in a Finally block, or before
	''' throwing, so its DataStore is disposed.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose	
	End Sub
	
	
	''' <summary>
	''' Resets every state field between operations and picks up a transaction from the thread slot
	''' when none usable is set.
	''' </summary>
	Private Sub Initialize
		resManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables",System.Reflection.Assembly.GetExecutingAssembly)

		RcdFound19 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		' Placeholder objects that ReadRowXlicenses replaces before any comparison uses them.
		m__LicenseValueOriginal = New Object


		m__LicenseDateOriginal = New Object

		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""
		m_TopRowCount = 0
		' For backward-compatibility
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			' Takes the transaction stored in the thread's named data slot, which may be Nothing;
			' it is kept only when the current one is missing or has no connection.
			Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
		End If
	End Sub
	
End Class
