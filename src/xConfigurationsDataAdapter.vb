' Loads and saves rows of the xConfigurations SQL Server table (ConfigurationKey,
' ConfigurationValue, ConfigurationPC) through a typed xConfigurationsDataSet, and implements
' IDataAdapter for it. The Fill, FillPage, GetRecordCount and Update paths each start with
' InitializeMembers, which builds a fresh DataStore, and end with Cleanup, which disposes it.
' Between those two calls they share instance fields such as rowxConfigurations, RcdFound3 and
' Gx_mode, so calls on one instance must not overlap. Reads go through the Scan methods: they open
' a reader, copy each record into rowxConfigurations and add it to the table. Update walks the
' changed rows inside one transaction, compares each with the values now in the database, raises
' Updating and Updated events around each statement, and rolls back on any exception.
Option Strict On
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.EventArgs
Imports System.Resources
Imports Microsoft.VisualBasic
Imports Deklarit
Public Class xConfigurationsDataAdapter
Implements System.Data.IDataAdapter, IxConfigurationsDataAdapter
''' <summary>
''' The typed DataSet that the current call reads into or saves from; Fill, FillPage,
''' FillByConfigurationKey and Update reassign it at the start of each call.
''' </summary>
Private xConfigurationsSet As xConfigurationsDataSet
''' <summary>
''' Transaction handed to GetReadWriteConnection in Update; Initialize replaces it with the one
''' stored in the thread's named data slot when it is Nothing or has no connection.
''' </summary>
Private daCurrentTransaction As IDbTransaction
#Region "DataAdapter Members"
   ''' <summary>
   ''' Working row shared by the scan, load and save methods: scans copy reader values into it, and
   ''' the save methods read their parameters from it.
   ''' </summary>
   Private rowxConfigurations As xConfigurationsDataSet.xConfigurationsRow
''' <summary>
''' Created lazily by GetFillParameters; when its single parameter has a Value,
''' Fill(xConfigurationsDataSet) loads only that key.
''' </summary>
Private fillDataParameters() as DbParameter
''' <summary>
''' Column list, using the TM1 table alias, that every scan query selects; it must stay in the order
''' the readers index: key 0, value 1, PC 2.
''' </summary>
Private ReadOnly m_SelectString3 as String = "TM1.[ConfigurationKey], TM1.[ConfigurationValue], TM1.[ConfigurationPC]" 
#End Region
''' <summary>
''' Resets the per-call state and creates the DataStore on the SQL Server provider. It must run
''' before any query, because Cleanup disposes the previous store at the end of every public call.
''' </summary>
Private Sub InitializeMembers()
	xConfigurationsSet = new xConfigurationsDataSet
	Initialize()
	dsDefault = new Deklarit.Data.DataStore(new Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", _
									Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
  	End Sub

   ''' <summary>
   ''' Not part of IDataAdapter. A caller can set it to enlist Update in an existing transaction;
   ''' otherwise Initialize fills it from the thread slot.
   ''' </summary>
   Public Property Transaction() As IDbTransaction
       Get
           Return daCurrentTransaction
       End Get
       Set(ByVal value As IDbTransaction)
           daCurrentTransaction = value
       End Set
   End Property

   ''' <summary>
   ''' Fixed at Passthrough; assignments are ignored because the setter is empty.
   ''' </summary>
   Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
       Get
           Return System.Data.MissingMappingAction.Passthrough
       End Get
       Set(ByVal Value As MissingMappingAction)
       End Set
   End Property
   ''' <summary>
   ''' Fixed at Ignore; assignments are ignored because the setter is empty.
   ''' </summary>
   Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
       Get
           Return System.Data.MissingSchemaAction.Ignore
       End Get
       Set(ByVal Value As MissingSchemaAction)
       End Set
   End Property
   ''' <summary>
   ''' Returns a new, empty collection on every call, so mappings added through it are not kept.
   ''' </summary>
   Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
       Get
           Dim objDataTableMappingCollection As DataTableMappingCollection = New DataTableMappingCollection
           Return objDataTableMappingCollection
       End Get
   End Property
   ''' <summary>
   ''' Adds no schema and ignores schemaType; it only returns the tables the DataSet already holds,
   ''' in collection order, or an empty array when there are none.
   ''' </summary>
   Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
       Dim dataTables(dataSet.Tables.Count - 1) As DataTable
       dataSet.Tables.CopyTo(dataTables, 0)
       Return dataTables
   End Function

''' <summary>
''' Takes the key from the record's ConfigurationKey column; a DBNull there fails the CType
''' conversion to String before any query runs.
''' </summary>
Public Overridable Function Fill(ByVal dataSet As xConfigurationsDataSet, ByVal dataRecord as IDataRecord) as Integer 
	'Defining a Fill method overloading that receives a DataRecord as an arguments
	return Fill(dataSet,CType(dataRecord("ConfigurationKey"),String))
End Function

  	Public Overridable Function Fill(ByVal dataSet As xConfigurationsDataSet, ByVal dataRecord as DataRow) as Integer 
	'Defining a Fill method overloading that receives a DataRow as an arguments
	return Fill(dataSet,CType(dataRecord("ConfigurationKey"),String))
End Function

''' <summary>
''' Returns the number of rows the table gained. When no row with the key exists, it throws
''' xConfigurationsNotFoundException, whose message is formatted from the "inex" resource and the
''' table's display name.
''' </summary>
Public Overridable Function Fill(ByVal dataSet As xConfigurationsDataSet, ByVal configurationKey As String) As Integer Implements IxConfigurationsDataAdapter.Fill
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	If Not FillByConfigurationKey(dataSet,configurationKey) THEN
		Throw New xConfigurationsDataAdapter.xConfigurationsNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourcemanagerTables.GetString("xConfigurations")))
	End If 
	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

' Fills a ConfigurationsDataSet
   Public Overridable Function Fill(ByVal dataSet As xConfigurationsDataSet) As Integer Implements IxConfigurationsDataAdapter.Fill
	' After GetFillParameters, Fill loads only the key in the parameter's Value, when it is
	' set.
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	' Both checks are needed: fillDataParameters exists only after GetFillParameters has been
	' called, and its Value stays Nothing until the caller sets it.
	If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
		' The keyed Fill's own return value is discarded; the row-count difference computed below
		' gives the same figure.
		Fill(dataSet,fillDataParameters(0).Value.ToString)      'this calls the primary-key Fill method
	Else
	Try
			InitializeMembers()
		xConfigurationsSet = dataSet
		' startRow 0 with maxRows -1 selects the unpaged query, so every row of the table is
		' loaded in key order.
		LoadChildXconfigurations(0,-1)
		' Marks the loaded rows as Unchanged, so a later Update does not write them back as
		' inserts.
		dataSet.AcceptChanges()
       Finally
		Cleanup()
       End Try
	End If
	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

''' <summary>
''' Returns True when at least one row with the key was read, and False otherwise; the DataSet is
''' left unchanged when nothing matches.
''' </summary>
Public Overridable Function FillByConfigurationKey(ByVal dataSet As xConfigurationsDataSet, configurationKey As String) As Boolean Implements IxConfigurationsDataAdapter.FillByConfigurationKey
	InitializeMembers()
	xConfigurationsSet = dataSet
	' This detached row only carries the key into ScanByConfigurationKey's parameter; it is added
	' to the table only if a record is found.
	rowxConfigurations = xConfigurationsSet.xConfigurations.NewxConfigurationsRow()
	rowxConfigurations.ConfigurationKey = configurationKey
	Try
		LoadByConfigurationKey(0,-1)
		dataSet.AcceptChanges()
	Finally
		Cleanup()
	End Try
	' RcdFound3 is set by the scan and kept by LoadDataXconfigurations; it is 1 once any row has
	' been loaded.
	If RcdFound3 = 0 Then
		Return False
	Else
		Return True
	End If
End Function

   ''' <summary>
   ''' A typed xConfigurationsDataSet is filled directly. Any other DataSet receives the rows
   ''' through Merge from a temporary typed set.
   ''' </summary>
   Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxConfigurationsDataAdapter.Fill
	xConfigurationsSet = TryCast(dataSet, xConfigurationsDataSet) 
	If Not xConfigurationsSet is Nothing Then
		return Fill(xConfigurationsSet)
	Else
		xConfigurationsSet = new xConfigurationsDataSet
		Fill(xConfigurationsSet)
		dataSet.Merge(xConfigurationsSet)
		' Returns the size of the temporary set, which is every row read, not the change in the
		' caller's table; rows that already existed and were merged over are counted too.
		Return xConfigurationsSet.Tables(0).Rows.Count
	End If
   End Function

   'This method fills the dataset according to specified paging parameters.
Public Overridable Function FillPage(ByVal dataSet As xConfigurationsDataSet,ByVal startRow as Integer, ByVal maxRows as Integer) As Integer Implements IxConfigurationsDataAdapter.FillPage
	' The returned count is the change in row count, so rows already in the table before the call
	' are not counted.
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	InitializeMembers()
	xConfigurationsSet = dataSet
	Try
		' Paging is by ConfigurationKey order: startRow rows are skipped and at most maxRows are
		' loaded; ScanStartXconfigurations has a worked example.
		LoadChildXconfigurations(startRow, maxRows)
		dataSet.AcceptChanges()
	Finally
		Cleanup()
	End Try
	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

' Return records count 
Public Overridable Function GetRecordCount() As Integer Implements IxConfigurationsDataAdapter.GetRecordCount
	Dim count as Integer
	Try
		InitializeMembers()
           count = GetInternalRecordCount()
        Finally
           Cleanup()
        End Try
        Return count
End Function
''' <summary>
''' Counts every row of the table, read with NOLOCK, so uncommitted rows from other transactions can
''' be included. The callers must have set up dsDefault first.
''' </summary>
Private Function GetInternalRecordCount() As Integer
	connxConfigurationsSelect1 = dsDefault.GetReadOnlyConnection()
	cmxConfigurationsSelect1 = connxConfigurationsSelect1.GetCommand("SELECT COUNT(*) FROM [xConfigurations] WITH (NOLOCK) ",False)
	xConfigurationsSelect1 = cmxConfigurationsSelect1.FetchData()
	' A NULL result is treated as 0 rows.
	If xConfigurationsSelect1.IsDBNull(0) Then
		recordCount = 0
	Else
		recordCount = xConfigurationsSelect1.GetInt32(0)
	End If
	xConfigurationsSelect1.Close()
	dsDefault.CloseConnection(connxConfigurationsSelect1)
	Return recordCount
End Function

''' <summary>
''' Returns the same single-element array on every call, so a Value the caller sets on it persists
''' and affects later Fill(xConfigurationsDataSet) calls on this instance.
''' </summary>
Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
	if IsNothing(fillDataParameters) Then
		Dim lFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
		Dim  configurationKeyParam As DbParameter = lFactory.CreateParameter()
			configurationKeyParam.ParameterName = "ConfigurationKey"
			configurationKeyParam.DbType = DbType.AnsiString

		Me.fillDataParameters = New DbParameter(0) {configurationKeyParam}
	End If
	Return fillDataParameters
End Function

   ' Updates the XconfigurationsDataSet using the given data adapator
   Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxConfigurationsDataAdapter.Update
	InitializeMembers()
   	' A DataSet of another type, or Nothing, reaches the ArgumentException below.
   	xConfigurationsSet = TryCast(dataSet, xConfigurationsDataSet)
	connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
	If Not xConfigurationsSet is Nothing Then
		Try
			connDefault.BeginTransaction
			' Each changed row goes through ReadRowXconfigurations first, because the choice
			' between insert, delete and update reads the _Gxremove flag and the original values
			' that it sets.
			For Each xConfigurationsSetRow As xConfigurationsDataSet.xConfigurationsRow In xConfigurationsSet.xConfigurations
				rowxConfigurations = xConfigurationsSetRow
					' Unchanged rows send no statement to the database and raise no events.
					If Not Deklarit.Data.Helpers.IsRowChanged(rowxConfigurations) Then
					Continue For
				End If
				ReadRowXconfigurations()
                   If rowxConfigurations.RowState = DataRowState.Added Then
					InsertXconfigurations()
				ElseIf _Gxremove Then 
					Delete()
				Else
					UpdateXconfigurations()
				End If
			Next
			' Commit comes before AcceptChanges, so if the commit fails the rows keep their Added,
			' Modified or Deleted states and the same DataSet can be saved again.
			connDefault.Commit()
			dataSet.AcceptChanges()
           Catch e As Exception
			' Rolls back every statement sent in this call, including those for rows handled
			' before the failing one, and then rethrows.
			connDefault.Rollback()
			Throw e
		Finally
			Cleanup()
		End Try
	Else
		Cleanup()
		Throw New ArgumentException(resourceManager.GetString("nulldset"))
	End If
	Return 0
End Function

#Region "Stored Procedures for the Table"

   ''' <summary>
   ''' Adds the row that the scan has just filled to the typed table.
   ''' </summary>
   Private Sub LoadRowXconfigurations()
	AddRowXconfigurations()
End Sub

''' <summary>
''' Captures the values that the concurrency check compares against the database. Rows that exist
''' already use their Original version; a newly added row has no Original version, so its current
''' values are used.
''' </summary>
Private Sub ReadRowXconfigurations()
	Gx_mode = Deklarit.Utils.Mode.FromRowState(rowxConfigurations.RowState)
       If rowxConfigurations.RowState <> DataRowState.Added Then
           m__ConfigurationValueOriginal = rowxConfigurations("ConfigurationValue", DataRowVersion.Original)
           m__ConfigurationPCOriginal = rowxConfigurations("ConfigurationPC", DataRowVersion.Original)
       Else
           m__ConfigurationValueOriginal = rowxConfigurations("ConfigurationValue")
           m__ConfigurationPCOriginal = rowxConfigurations("ConfigurationPC")
       End If
	' The current values of a deleted DataRow cannot be read, so later steps work on the row
	' returned by DataSetUtil.CloneOriginalDataRow instead.
	_Gxremove = rowxConfigurations.RowState = DataRowState.Deleted
       If _Gxremove Then
           rowxConfigurations = CType(DeKlarit.Utils.DataSetUtil.CloneOriginalDataRow(rowxConfigurations), xConfigurationsDataSet.xConfigurationsRow)
       End If
   End Sub

''' <summary>
''' Reads one row by key into rowxConfigurations and sets RcdFound3 to 1 or 0. Gx_mode is saved,
''' switched to Select and restored, so its value is the same afterwards.
''' </summary>
Private Sub GetByPrimaryKey()
	Dim cm As Deklarit.Data.ReadOnlyCommand
	Dim connection As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
	cm = connection.GetCommand("SELECT [ConfigurationKey], [ConfigurationValue], [ConfigurationPC] FROM [xConfigurations] WITH (NOLOCK) WHERE [ConfigurationKey] = @ConfigurationKey ",False)
	Dim xConfigurationsSelect5 As IDataReader
	' The command can come back with its parameter already added, so it is only added when the
	' collection is empty; the same test appears before every statement in this class.
	If cm.IDbCommand.Parameters.Count = 0 Then
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString,50))
	End If
	cm.SetParameter(0, rowxConfigurations("ConfigurationKey"))
	xConfigurationsSelect5 = cm.FetchData()
	If cm.HasMoreRows Then
		RcdFound3 = 1
			rowxConfigurations("ConfigurationKey") = dsDefault.Db.GetString(xConfigurationsSelect5, 0) 
			rowxConfigurations("ConfigurationValue") = dsDefault.Db.GetString(xConfigurationsSelect5, 1) 
			rowxConfigurations("ConfigurationPC") = dsDefault.Db.GetString(xConfigurationsSelect5, 2) 
		sMode3 = Gx_mode
		Gx_mode = System.Data.StatementType.Select
		GX_mode = sMode3
	Else
		RcdFound3 = 0
	End If
	xConfigurationsSelect5.Close()
	dsDefault.CloseConnection(connection)
   End Sub

''' <summary>
''' Skipped for inserts. For other statements it reads the row with UPDLOCK on the write connection,
''' so the lock holds until the transaction ends, and rejects the change when the row is locked,
''' gone, or has values other than those captured in ReadRowXconfigurations.
''' </summary>
Private Sub CheckOptimisticConcurrencyXconfigurations()
	If Gx_mode <> System.Data.StatementType.Insert Then
		Dim ConfigurationsOcCm As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("SELECT [ConfigurationKey], [ConfigurationValue], [ConfigurationPC] FROM [xConfigurations] WITH (UPDLOCK) WHERE [ConfigurationKey] = @ConfigurationKey ",False)
		If ConfigurationsOcCm.IDbCommand.Parameters.Count = 0 Then
			ConfigurationsOcCm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString,50))
		End If
		ConfigurationsOcCm.SetParameter(0, rowxConfigurations("ConfigurationKey"))
		Dim ConfigurationsOcReader As IDataReader = ConfigurationsOcCm.FetchData()
		If ConfigurationsOcCm.Locked Then
			ConfigurationsOcReader.Close()
			Throw New xConfigurationsDataAdapter.xConfigurationsDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xConfigurations")))
		End If
		' A missing row counts as a change. Example: another user deleted key "A" after it was
		' loaded, so HasMoreRows is False and xConfigurationsDataChangedException is thrown.
		If (Not (ConfigurationsOcCm.HasMoreRows) OrElse (Not (Deklarit.Utils.StringUtil.ObjectStringEquals(m__ConfigurationValueOriginal, (CType(dsDefault.Db.GetString(ConfigurationsOcReader, 1), string))) OrElse Not (Deklarit.Utils.StringUtil.ObjectStringEquals(m__ConfigurationPCOriginal, (CType(dsDefault.Db.GetString(ConfigurationsOcReader, 2), string))))))) Then
			ConfigurationsOcReader.Close()
			Throw New xConfigurationsDataAdapter.xConfigurationsDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xConfigurations")))
		End If
		ConfigurationsOcReader.Close()
	End If
End Sub

''' <summary>
''' Order of steps: concurrency check, Updating event, INSERT, duplicate-key test, Updated event. An
''' exception from any step reaches Update's catch block and rolls back the whole batch.
''' </summary>
Private Sub InsertXconfigurations()
	CheckOptimisticConcurrencyXconfigurations()
	AfterConfirmXconfigurations()
	Dim cm As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xConfigurations] ([ConfigurationKey], [ConfigurationValue], [ConfigurationPC]) VALUES (@ConfigurationKey, @ConfigurationValue, @ConfigurationPC)",False)
	If cm.IDbCommand.Parameters.Count=0 Then
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString,50))
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationValue", DbType.AnsiString,250))
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationPC", DbType.AnsiString,50))
	End If
	' With DupKey in the error mask, a primary-key clash is reported through cm.DupKey and becomes
	' xConfigurationsDuplicateKeyException.
	cm.ErrorMask = cm.ErrorMask Or Deklarit.Data.ErrorMask.DupKey
	cm.SetParameter(0, rowxConfigurations("ConfigurationKey"))
	cm.SetParameter(1, rowxConfigurations("ConfigurationValue"))
	cm.SetParameter(2, rowxConfigurations("ConfigurationPC"))
       cm.ExecuteStmt()
	If cm.DupKey Then
		Throw New xConfigurationsDataAdapter.xConfigurationsDuplicateKeyException(resourceManager.GetString("noupdate"))
	End If
	OnxConfigurationsUpdated(New xConfigurationsEventArgs(rowxConfigurations, System.Data.StatementType.Insert))
	EndLevelXconfigurations()
End Sub

Private Sub UpdateXconfigurations()
	CheckOptimisticConcurrencyXconfigurations()
	AfterConfirmXconfigurations()
	' Parameter positions follow the SQL text, with the two SET values first and the WHERE key
	' last; they must match the SetParameter indexes below.
	Dim cm As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("UPDATE [xConfigurations] SET [ConfigurationValue]=@ConfigurationValue, [ConfigurationPC]=@ConfigurationPC " & " WHERE [ConfigurationKey] = @ConfigurationKey",False) 
	If cm.IDbCommand.Parameters.Count = 0 Then
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationValue", DbType.AnsiString,250))
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationPC", DbType.AnsiString,50))
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString,50))
	End If
	cm.SetParameter(0, rowxConfigurations("ConfigurationValue"))
	cm.SetParameter(1, rowxConfigurations("ConfigurationPC"))
	cm.SetParameter(2, rowxConfigurations("ConfigurationKey"))
	cm.ExecuteStmt()
	OnxConfigurationsUpdated(New xConfigurationsDataAdapter.xConfigurationsEventArgs(rowxConfigurations, System.Data.StatementType.Update))
	EndLevelXconfigurations()
End Sub

''' <summary>
''' Sets Gx_mode to Delete before the concurrency check so that the check runs and the Updating
''' event reports a delete.
''' </summary>
Private Sub Delete()
	GX_mode = System.Data.StatementType.Delete
	CheckOptimisticConcurrencyXconfigurations()
	AfterConfirmXconfigurations()
	Dim cm As Deklarit.Data.ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xConfigurations] " & " WHERE [ConfigurationKey] = @ConfigurationKey",False) 
	If cm.IDbCommand.Parameters.Count = 0 Then
			cm.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString,50))
	End If
       cm.ErrorMask = cm.ErrorMask Or Deklarit.Data.ErrorMask.NotFound
	cm.SetParameter(0, rowxConfigurations("ConfigurationKey"))
       cm.ExecuteStmt()

	' Updated is raised before the working row is marked deleted, so handlers still see its
	' values.
	OnxConfigurationsUpdated(New xConfigurationsDataAdapter.xConfigurationsEventArgs(rowxConfigurations, System.Data.StatementType.Delete))
	rowxConfigurations.Delete()

     sMode3 = GX_mode
     GX_mode = System.Data.StatementType.Delete
	EndLevelXconfigurations()
     GX_mode = sMode3
   End Sub 

Private Sub EndLevelXconfigurations()
	IsModified = 0
   End Sub
   'Load for ByConfiguraionKey
   Private Sub ScanByConfigurationKey(ByVal startRow As Integer, ByVal maxRows As Integer)
       connxConfigurationsSelect4 = dsDefault.GetReadOnlyConnection()
       m_whereString = " WHERE TM1.[ConfigurationKey] = @ConfigurationKey"
       Dim recordCount As Integer

       ' maxRows below 0 means no paging: the final branch builds an unpaged query.
       If maxRows >= 0 Then
           If startRow = 0 Then
			scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)"  + m_whereString + " ORDER BY TM1.[ConfigurationKey]"
		Else
			If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                   sWhereSep = " WHERE "
               Else
                   sWhereSep = " AND "
               End If
               recordCount = GetInternalRecordCount()
			' Number of rows that can still be returned after skipping. Example: 25 rows, startRow
			' 20, maxRows 10: 25 >= 30 is false and 25 >= 20 is true, so 5; with 15 rows it is 0.
			m_TopRowCount = CType(IIf(recordCount>=(startRow+maxRows), maxRows, IIf(recordCount>=startRow, recordCount-startRow, 0)),Integer)
			' The method returns here before any query runs, so the table gets no rows and
			' RcdFound3 stays 0.
			If m_TopRowCount = 0 Then Return 
			scmdbuf = "SELECT " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)" + " WHERE TM1.[ConfigurationKey] IN ( SELECT TOP " & maxRows.ToString & " TM1.[ConfigurationKey]  FROM [xConfigurations] TM1 WITH (NOLOCK)" + m_WhereString + "" + sWhereSep + "TM1.[ConfigurationKey] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[ConfigurationKey]  FROM [xConfigurations] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[ConfigurationKey]) ORDER BY TM1.[ConfigurationKey]) ORDER BY TM1.[ConfigurationKey]"
		End If    
       Else
		scmdbuf = "SELECT " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)" + m_whereString + " ORDER BY TM1.[ConfigurationKey] " 
	End If
	cmxConfigurationsSelect4 = connxConfigurationsSelect4.GetCommand( scmdbuf,False)
	If cmxConfigurationsSelect4.IDbCommand.Parameters.Count=0 Then
			cmxConfigurationsSelect4.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString, 50))
	 End If
	cmxConfigurationsSelect4.SetParameter(0, rowxConfigurations("ConfigurationKey"))
       xConfigurationsSelect4 = cmxConfigurationsSelect4.FetchData()  
       ' RcdFound3 is cleared so that ScanLoadXconfigurations sets it only when the reader
       ' actually returned a row.
       RcdFound3 = 0
       ScanLoadXconfigurations()
       LoadDataXconfigurations(maxRows)
   End Sub
   'Load for StartXconfigurations
   Private Sub ScanStartXconfigurations(ByVal startRow As Integer, ByVal maxRows As Integer)
       connxConfigurationsSelect4 = dsDefault.GetReadOnlyConnection()
       m_whereString = ""
       Dim recordCount As Integer

       If maxRows >= 0 Then
           If startRow = 0 Then
			scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)"  + m_whereString + " ORDER BY TM1.[ConfigurationKey]"
		Else
			If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                   sWhereSep = " WHERE "
               Else
                   sWhereSep = " AND "
               End If
               recordCount = GetInternalRecordCount()
			m_TopRowCount = CType(IIf(recordCount>=(startRow+maxRows), maxRows, IIf(recordCount>=startRow, recordCount-startRow, 0)),Integer)
			If m_TopRowCount = 0 Then Return 
			scmdbuf = "SELECT " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)" + " WHERE TM1.[ConfigurationKey] IN ( SELECT TOP " & maxRows.ToString & " TM1.[ConfigurationKey]  FROM [xConfigurations] TM1 WITH (NOLOCK)" + " WHERE TM1.[ConfigurationKey] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[ConfigurationKey]  FROM [xConfigurations] TM1 WITH (NOLOCK)" + m_WhereString + " ORDER BY TM1.[ConfigurationKey]) ORDER BY TM1.[ConfigurationKey]) ORDER BY TM1.[ConfigurationKey]"
		End If    
       Else
		scmdbuf = "SELECT " & m_SelectString3 & " FROM [xConfigurations] TM1 WITH (NOLOCK)" + m_whereString + " ORDER BY TM1.[ConfigurationKey] " 
	End If
	cmxConfigurationsSelect4 = connxConfigurationsSelect4.GetCommand( scmdbuf,False)
	xConfigurationsSelect4 = cmxConfigurationsSelect4.FetchData()  
    	RcdFound3 = 0
       ScanLoadXconfigurations()
       LoadDataXconfigurations(maxRows)
   End Sub

   ''' <summary>
   ''' Moves the reader one record forward and copies that record into rowxConfigurations when there
   ''' is one.
   ''' </summary>
   Private Sub ScanNextXconfigurations()
   	cmxConfigurationsSelect4.HasMoreRows = xConfigurationsSelect4.Read()
   	RcdFound3 = 0
    ScanLoadXconfigurations()
   End Sub

''' <summary>
''' Copies the current reader record into rowxConfigurations when HasMoreRows is set; otherwise the
''' row is left as it is and RcdFound3 keeps its value.
''' </summary>
Private Sub ScanLoadXconfigurations()
	 Gx_mode = System.Data.StatementType.Select
	If cmxConfigurationsSelect4.HasMoreRows Then
		RcdFound3 = 1
		rowxConfigurations("ConfigurationKey") = dsDefault.Db.GetString(xConfigurationsSelect4, 0) 
		rowxConfigurations("ConfigurationValue") = dsDefault.Db.GetString(xConfigurationsSelect4, 1) 
		rowxConfigurations("ConfigurationPC") = dsDefault.Db.GetString(xConfigurationsSelect4, 2) 
	End If
    End Sub

 ''' <summary>
 ''' Closes the reader and releases its read-only connection; every scan that ran a query reaches it
 ''' through LoadDataXconfigurations.
 ''' </summary>
 Private Sub ScanEndXconfigurations()
	xConfigurationsSelect4.Close()
	dsDefault.CloseConnection(connxConfigurationsSelect4)
   End Sub
	
''' <summary>
''' Raised before each INSERT, UPDATE or DELETE with the current Gx_mode, after the concurrency
''' check has passed.
''' </summary>
Private Sub AfterConfirmXconfigurations()
	OnxConfigurationsUpdating(New xConfigurationsDataAdapter.xConfigurationsEventArgs(rowxConfigurations, Gx_mode))
   End Sub   

#End Region

#Region "Internal Methods"

Private Sub CreateNewRowXconfigurations()
	rowxConfigurations = xConfigurationsSet.xConfigurations.NewxConfigurationsRow()
End Sub

''' <summary>
''' BeginLoadData turns off notifications, index maintenance and constraints while the rows are
''' loaded, and EnforceConstraints is put back to the value it had before the load.
''' </summary>
Private Sub LoadChildXconfigurations(ByVal startRow As Integer, ByVal maxRows as Integer)
	CreateNewRowXconfigurations()
	Dim lEnforceConstraints As Boolean = xConfigurationsSet.EnforceConstraints

	xConfigurationsSet.xConfigurations.BeginLoadData()
	ScanStartXconfigurations(startRow, maxRows)
	xConfigurationsSet.xConfigurations.EndLoadData()

	xConfigurationsSet.EnforceConstraints = lEnforceConstraints
End Sub

''' <summary>
''' Adds each scanned record to the table until the reader runs out or maxRows rows have been added.
''' maxRows -1 never equals the counter, so it loads every row. Afterwards the last row of the table
''' becomes the working row, even if that row was there before the call.
''' </summary>
Private Sub LoadDataXconfigurations(ByVal maxRows As Integer)
	Dim tableRecordCount As Integer = 0
	If RcdFound3 <> 0 Then
		' The first record was already copied by the scan method; copying it again leaves the row
		' unchanged.
		ScanLoadXconfigurations()
		Do While Not RcdFound3 = 0 AndAlso Not tableRecordCount = maxRows 
			tableRecordCount += 1
			LoadRowXconfigurations()
			' A new detached row is needed for every record, because the row just added now
			' belongs to the table.
			CreateNewRowXconfigurations()
			ScanNextXconfigurations()
		Loop
	End If
	If tableRecordCount > 0 Then
		RcdFound3 = 1
	End If
	ScanEndXconfigurations()
	If xConfigurationsSet.xConfigurations.Count > 0 Then 
		rowxConfigurations = xConfigurationsSet.xConfigurations.Item(xConfigurationsSet.xConfigurations.Count - 1)
	End If
End Sub

''' <summary>
''' Same loading sequence as LoadChildXconfigurations, but the query is limited to the key held in
''' rowxConfigurations.
''' </summary>
Private Sub LoadByConfigurationKey(ByVal startRow As Integer, ByVal maxRows as Integer)
	Dim lEnforceConstraints As Boolean = xConfigurationsSet.EnforceConstraints
	xConfigurationsSet.xConfigurations.BeginLoadData()
	ScanByConfigurationKey(startRow, maxRows)
	xConfigurationsSet.xConfigurations.EndLoadData()
	xConfigurationsSet.EnforceConstraints = lEnforceConstraints
	If xConfigurationsSet.xConfigurations.Count > 0 Then 
		rowxConfigurations = xConfigurationsSet.xConfigurations.Item(xConfigurationsSet.xConfigurations.Count - 1)
	End If
End Sub

Private Sub AddRowXconfigurations()
	xConfigurationsSet.xConfigurations.AddxConfigurationsRow(rowxConfigurations)
End Sub

#End Region

#Region "Events"

''' <summary>
''' Handler signature shared by the Updating and Updated events.
''' </summary>
Public Delegate Sub xConfigurationsUpdateEventHandler(ByVal sender As Object, ByVal e As xConfigurationsEventArgs)

#Region "xConfigurationsUpdated"
''' <summary>
''' Raised after each successful INSERT, UPDATE or DELETE, inside the still-open transaction.
''' </summary>
Public Event xConfigurationsUpdated As xConfigurationsUpdateEventHandler

Private Sub OnxConfigurationsUpdated(ByVal e As xConfigurationsEventArgs)
		If Not xConfigurationsUpdatedEvent Is Nothing Then
			RaiseEvent xConfigurationsUpdated(Me, e)
		End If
End Sub
#End Region

#Region "xConfigurationsUpdating"
''' <summary>
''' Raised before each statement. A handler that throws makes Update roll back the whole batch.
''' </summary>
Public Event xConfigurationsUpdating As xConfigurationsUpdateEventHandler

Private Sub OnxConfigurationsUpdating(ByVal e As xConfigurationsEventArgs)
		If Not xConfigurationsUpdatingEvent Is Nothing Then
			RaiseEvent xConfigurationsUpdating(Me, e)
		End If
End Sub
#End Region 

#End Region

#Region "xConfigurationsEventArgs"
''' <summary>
''' Carries the row being saved and the statement type to event handlers. Row is settable, but the
''' adapter does not read it back after raising an event.
''' </summary>
Public Class xConfigurationsEventArgs
	Inherits System.EventArgs
	Private m_statementType As System.Data.StatementType
	Private m_dataRow As xConfigurationsDataSet.xConfigurationsRow

	Public Sub New(ByVal row As xConfigurationsDataSet.xConfigurationsRow, ByVal statementType As System.Data.StatementType) 
		m_dataRow = row
		m_statementType = statementType
	End Sub

	Public ReadOnly Property StatementType() As System.Data.StatementType 
		Get
			Return Me.m_statementType
		End Get
	End Property

	Public Property Row() As xConfigurationsDataSet.xConfigurationsRow
		Get
			Return Me.m_dataRow
		End Get
		Set (ByVal value As xConfigurationsDataSet.xConfigurationsRow)
			m_dataRow = value
		End Set
	End Property

End Class
#End Region

#Region "Exceptions"
''' <summary>
''' Each of the four exception types wraps a DeKlarit base type so that callers can catch errors for
''' this table. The protected constructor taking SerializationInfo lets serialized instances be
''' rebuilt.
''' </summary>
<Serializable()> _
Public Class xConfigurationsNotFoundException
Inherits DeKlarit.DataNotFoundException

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

<Serializable()> _
Public Class xConfigurationsDataLockedException
Inherits DeKlarit.DataLockedException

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

<Serializable()> _
Public Class xConfigurationsDataChangedException
Inherits DeKlarit.DataChangedException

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

<Serializable()> _
Public Class xConfigurationsDuplicateKeyException
Inherits DeKlarit.DuplicateKeyException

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


#End Region

#Region "Variables"
''' <summary>
''' True while the row being saved is a deleted one, so Update routes it to Delete.
''' </summary>
Private _Gxremove As Boolean
''' <summary>
''' Data store for the current call; created in InitializeMembers and disposed in Cleanup.
''' </summary>
Dim dsDefault as Deklarit.Data.DataStore
Private resourceManager As System.Resources.ResourceManager
Private resourceManagerTables As System.Resources.ResourceManager
Dim connxConfigurationsSelect1 as  Deklarit.Data.ReadOnlyConnection
Dim cmxConfigurationsSelect1 as  Deklarit.Data.ReadOnlyCommand 
Dim xConfigurationsSelect1 as IDataReader 
Dim connDefault as  Deklarit.Data.ReadWriteConnection
Dim connxConfigurationsSelect4 as  Deklarit.Data.ReadOnlyConnection
Dim cmxConfigurationsSelect4 as  Deklarit.Data.ReadOnlyCommand 
Dim xConfigurationsSelect4 as IDataReader 
''' <summary>
''' Statement type of the row being saved; it also travels with the Updating events.
''' </summary>
Dim Gx_mode as System.Data.StatementType
''' <summary>
''' 1 when the latest scan or key lookup loaded a row, 0 otherwise.
''' </summary>
Dim RcdFound3 as Int16 
Dim IsModified as Int16 
Dim scmdbuf as String 
Dim recordCount as Integer  

Dim sMode3 As System.Data.StatementType 

''' <summary>
''' Original column values captured per row by ReadRowXconfigurations for the concurrency check;
''' Initialize resets them to new, distinct objects.
''' </summary>
Dim m__ConfigurationValueOriginal As Object
Dim m__ConfigurationPCOriginal As Object

Dim m_WhereString As String
Dim sWhereSep As String
Dim m_TopRowCount As Integer

''' <summary>
''' Disposes the per-call DataStore; each public entry point calls it in a Finally block, or just
''' before throwing.
''' </summary>
Protected Sub Cleanup()
     dsDefault.Dispose()
   End Sub
''' <summary>
''' Called only from InitializeMembers, and clears every per-call field so that nothing carries over
''' from an earlier call on the same instance.
''' </summary>
Private Sub Initialize()
	resourceManager = Deklarit.Utils.ResourceManager.Instance 
	resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
	RcdFound3 = 0
	scmdbuf = ""
	recordCount = 0
	_Gxremove = False
	m__ConfigurationValueOriginal = New Object
	m__ConfigurationPCOriginal = New Object
	IsModified = 0
	m_WhereString = ""
	sWhereSep = ""
	m_TopRowCount = 0
	' A transaction set by the caller is kept only while it still has a connection; otherwise the
	' one stored under DeklaritTransaction.TransactionSlotName for this thread is used, which may
	' be Nothing.
	If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
       			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
   		End If
End Sub


#End Region
End Class 
