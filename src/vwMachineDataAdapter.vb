Option Strict On
Option Explicit On

Imports System.Data.Common
Imports Deklarit.Data

''' <summary>
''' Fills a DataSet with the contents of query vwMachine
''' </summary>
Public Class vwMachineDataAdapter
	Implements IDataAdapter, IvwMachineDataAdapter

#Region "Connections"
	''' <summary>
	''' The typed DataSet being filled. Each Fill/FillPage overload sets it before executePrivate
	''' runs, and AddRowPtmachine appends rows to its ptMachine table.
	''' </summary>
	Private vwMachineSet As vwMachineDataSet
#End Region

#Region "Database layer variables"
	''' <summary>
	''' When this is set, both queries run on its connection through GetReadOnlyExternalConnection.
	''' Initialize replaces it with the thread's slot transaction when it is Nothing or its
	''' Connection is Nothing.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
#End Region

#Region "Internal variables"
	''' <summary>Filter for the search (AND)</summary>
	Private filterCondition As String
	''' <summary>
	''' Spliced verbatim between " WHERE " and the MachineActive test, so whatever
	''' QueryHelper.AddFilterString returns must join that test as valid SQL. While Filter is unset
	''' it is Nothing, which concatenates as an empty string.
	''' </summary>
	Private filterString As String
	''' <summary>Filter with additional AND</summary>
	Private filterStringCond As String

	''' <summary>
	''' Rebuilt from Order in the constructor and at every Fill/FillPage, so a changed Order takes
	''' effect on the next fill.
	''' </summary>
	Private orderString As String
	Private reverseOrderString As String

	''' <summary>
	''' Holds OrderAttribute items. GetOrderString casts each element to that type, so any other
	''' element type makes it throw.
	''' </summary>
	Private orderArray As ArrayList
#End Region

#Region "Fill Parameters"
	''' <summary>Fill parameters</summary>
	Private fillDataParameters As DbParameter()
#End Region

#Region "Variables"
	''' <summary>
	''' The row being built for the current record of the read loop. It is added to the table before
	''' the next record overwrites it.
	''' </summary>
	Private rowptMachine As vwMachineDataSet.ptMachineRow
	''' <summary>Output variable m_RecordCount</summary>
	Private m_RecordCount As Integer
	''' <summary>Output variable m_TopRowCount</summary>
	Private m_TopRowCount As Integer
	''' <summary>Output variable m_MachineID</summary>
	Private m_MachineID As Long
	''' <summary>Output variable scmdbuf</summary>
	Private scmdbuf As String
	''' <summary>Output variable m_WhereString</summary>
	Private m_WhereString As String
	''' <summary>Variable sWhereSep</summary>
	Private sWhereSep As String
	''' <summary>Parameter AV8Active</summary>
	Private AV8Active As Boolean
	''' <summary>Output variable m__MachineIDIsNull</summary>
	Private m__MachineIDIsNull As Boolean
	''' <summary>Output variable m__MachineNameIsNull</summary>
	Private m__MachineNameIsNull As Boolean
	''' <summary>Output variable m__MachineActiveIsNull</summary>
	Private m__MachineActiveIsNull As Boolean
	''' <summary>Output variable m_MachineActive</summary>
	Private m_MachineActive As Boolean
	''' <summary>Output variable m_MachineName</summary>
	Private m_MachineName As String
#End Region

	''' <summary>Defines a data store with the corresponding provider name.</summary>
	Private dsDefault As DataStore

#Region "Resources"
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager
#End Region

#Region "Commands"
	''' <summary>
	''' The Select1 fields serve the COUNT(*) query in GetInternalRecordCount. The Select2 fields
	''' serve the row query in executePrivate.
	''' </summary>
	Private connptMachineSelect1 As ReadOnlyConnection
	Private cmptMachineSelect1 As ReadOnlyCommand
	Private ptMachineSelect1 As IDataReader
	Private connptMachineSelect2 As ReadOnlyConnection
	Private cmptMachineSelect2 As ReadOnlyCommand
	Private ptMachineSelect2 As IDataReader
#End Region

#Region "Attributes"
	''' <summary>
	''' Returns the real name of the attribute
	''' </summary>
	''' <seealso cref="GetAttributeName"></seealso>
	Private Shared attributeNames As String() = { _
	"TM1.[MachineID]", _
	"TM1.[MachineName]", _
	"TM1.[MachineActive]"}
#End Region

#Region "Constructor"
	''' <summary>
	''' Order starts as an empty list, so orderString begins as " ORDER BY TM1.[MachineID]".
	''' </summary>
	Public Sub New()
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		Init_order_Ptmachine()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
	End Sub
#End Region

#Region "Transaction"
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal value As IDbTransaction)
			daCurrentTransaction = value
		End Set
	End Property
#End Region

#Region "Order Property"
	''' <summary>Determines the order of the data</summary>
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal value As ArrayList)
			orderArray = value
		End Set
	End Property
#End Region

	''' <summary>
	''' Builds the ORDER BY clause from Order. When AscendingOrder is False, each attribute's
	''' direction is flipped. Example: [MachineName ascending] gives " ORDER BY  TM1.[MachineName],
	''' TM1.[MachineID]" for True and " ORDER BY  TM1.[MachineName] DESC, TM1.[MachineID]" for
	''' False. ListOrder must not be Nothing.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

		Dim strOrder As String = ""
		Dim sCS As String = ""

		' The first item is prefixed with " ORDER BY "; later items are prefixed with ", ".
		If ListOrder.Count > 0 Then
			sCS = " ORDER BY "
		End If

		For Each oa As OrderAttribute In ListOrder

			If oa.OrderAttributeAscending = AscendingOrder Then
				strOrder &= sCS & " " & oa.OrderAttributeString
			Else
				strOrder &= sCS & " " & oa.OrderAttributeString & " DESC"
			End If
			sCS = ", "
		Next

		' The key column is always appended ascending unless it is already present in either
		' direction. This makes rows with equal sort values come back in a fixed order, which
		' keeps the TOP and NOT IN windows in executePrivate consistent with each other.
		If Not strOrder.Contains("TM1.[MachineID]") Then strOrder = strOrder & If(strOrder = "", " ORDER BY ", ", ") & "TM1.[MachineID]"
		Return strOrder

	End Function

#Region "MissingMappingAction"

	''' <summary>
	''' Always reports Passthrough; assignments are ignored.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' Always reports Ignore; assignments are ignored.
	''' </summary>
	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' A new empty collection is returned on every call, so mappings added to it are never kept or
	''' applied.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			Dim tableMappingCollection As New DataTableMappingCollection()
			Return tableMappingCollection
		End Get
	End Property

	''' <summary>
	''' Returns the DataSet's existing tables without reading any schema from the database;
	''' schemaType is not used.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim additionalTables As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
		dataSet.Tables.CopyTo(additionalTables, 0)
		Return additionalTables
	End Function

	''' <summary>
	''' The adapter only reads, so Update always throws.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
		Throw New InvalidOperationException()
	End Function

#End Region

#Region "Fill Parameters"
	''' <summary>Get Fill Parameters</summary>
	''' <returns>An array of IDataParameter</returns>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		' Created once and cached, so the Active value stored by SetFillParameters stays available
		' to the Fill and FillPage overloads that take no active argument.
		If fillDataParameters Is Nothing Then
			Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim activeParam As DbParameter = factory.CreateParameter()
			activeParam.ParameterName = "Active"
			activeParam.DbType = DbType.Boolean
			fillDataParameters = New DbParameter() {activeParam}
		End If

		Return fillDataParameters
	End Function

	Private Sub SetFillParameters(ByVal active As Boolean)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
		' Stores the flag so a later Fill(dataSet) or FillPage(dataSet, start, max) can reuse it.
		fillDataParameters(0).Value = active
	End Sub
#End Region

#Region "Fill Method"

	''' <summary>Fills the DataSet</summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As vwMachineDataSet, ByVal active As Boolean) As Integer Implements IvwMachineDataAdapter.Fill
		' The count is taken before filling, so the return value counts only rows added by this
		' call.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Initialize resets AV8Active to False, so it must run before AV8Active is assigned below.
		Initialize()
		Me.vwMachineSet = dataSet
		SetFillParameters(active)

		AV8Active = active
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			' startRow 0 with maxRows -1 takes the unpaged branch of executePrivate, and the read
			' loop never reaches i = -1, so every matching row is loaded.
			executePrivate(0, -1)
		Finally
			' Disposes the data store whether or not the query throws.
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwMachineDataSet, ByVal active As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwMachineDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		Me.vwMachineSet = dataSet
		SetFillParameters(active)

		AV8Active = active
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			' startRow is the number of matching rows to skip and maxRows is the page size.
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	'Function to return number of records found using same sql but doing 
	'a count(*) instead of returning all fields.
	Public Overridable Function GetRecordCount(ByVal active As Boolean) As Integer Implements IvwMachineDataAdapter.GetRecordCount
		Try
			SetFillParameters(active)

			Return GetInternalRecordCount(active)

		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Uses the same WHERE clause as executePrivate, so the count matches the rows an unpaged fill
	''' would load. executePrivate calls it to size later pages.
	''' </summary>
	Private Function GetInternalRecordCount(ByVal active As Boolean) As Integer
		If Not (daCurrentTransaction Is Nothing) Then
			connptMachineSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connptMachineSelect1 = dsDefault.GetReadOnlyConnection()
		End If
		Dim wbuf As String = " WHERE " & filterString & "  TM1.[MachineActive] = @Active"
		scmdbuf = "SELECT COUNT(*) FROM [ptMachine] TM1" & wbuf & "  "
		cmptMachineSelect1 = connptMachineSelect1.GetCommand(scmdbuf, False)

		' The parameter is added only when the command has none, so the command never carries a
		' second @Active.
		If cmptMachineSelect1.IDbCommand.Parameters.Count = 0 Then
			cmptMachineSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@Active", DbType.Boolean))
		End If

		cmptMachineSelect1.SetParameter(0, active)
		cmptMachineSelect1.ErrorMask = cmptMachineSelect1.ErrorMask Or ErrorMask.RecordNotFound
		ptMachineSelect1 = cmptMachineSelect1.FetchData()
		If ptMachineSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = ptMachineSelect1.GetInt32(0)
		End If
		' The reader is closed before its connection is returned to the data store.
		ptMachineSelect1.Close()
		dsDefault.CloseConnection(connptMachineSelect1)
		Return m_RecordCount
	End Function

#Region "IDataAdapter.Fill"

	''' <summary>
	''' A typed set is passed to Fill(vwMachineDataSet), which needs an Active value from an earlier
	''' call. Any other DataSet gets a fresh typed set that is filled and merged in, and the result
	''' is that set's full row count.
	''' </summary>
	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwMachineDataAdapter.Fill
		Me.vwMachineSet = TryCast(dataSet, vwMachineDataSet)
		If Not Me.vwMachineSet Is Nothing Then
			Return Fill(Me.vwMachineSet)
		Else
			Me.vwMachineSet = New vwMachineDataSet()
			Me.Fill(Me.vwMachineSet)
			dataSet.Merge(Me.vwMachineSet)
			Return vwMachineSet.Tables(0).Rows.Count
		End If
	End Function

#End Region

	''' <summary>
	''' Same dispatch as the untyped Fill, but for one page.
	''' </summary>
	Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwMachineDataAdapter.FillPage
		Me.vwMachineSet = TryCast(dataSet, vwMachineDataSet)
		If Not Me.vwMachineSet Is Nothing Then
			Return FillPage(Me.vwMachineSet, startRow, maxRows)
		Else
			Me.vwMachineSet = New vwMachineDataSet()
			Me.FillPage(Me.vwMachineSet, startRow, maxRows)
			dataSet.Merge(Me.vwMachineSet)
			Return vwMachineSet.Tables(0).Rows.Count
		End If
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As vwMachineDataSet) As Integer Implements IvwMachineDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Boolean.Parse reads the stored value through ToString ("True"/"False"). With no stored
		' value, an ArgumentException is thrown.
		If Not (Me.fillDataParameters Is Nothing) AndAlso Not (Me.fillDataParameters(0).Value Is Nothing) Then
			Me.Fill(dataSet, Boolean.Parse(Me.fillDataParameters(0).Value.ToString()))
		Else
			Throw New ArgumentException()
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwMachineDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwMachineDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Like the typed Fill, this needs an Active value stored by an earlier call that took the
		' active argument.
		If Not (Me.fillDataParameters Is Nothing) AndAlso Not (Me.fillDataParameters(0).Value Is Nothing) Then
			Me.FillPage(dataSet, Boolean.Parse(Me.fillDataParameters(0).Value.ToString()), startRow, maxRows)
		Else
			Throw New ArgumentException()
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>Execute method that contains the logic to get one page of data</summary>
	''' <param name="startRow">The starting row of the page</param>
	''' <param name="maxRows">The maximum number of rows to return</param>
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		' Builds one of three SELECTs: all rows when maxRows < 0, TOP maxRows when startRow is 0,
		' or a nested TOP/NOT IN page otherwise. Matching rows are then copied into vwMachineSet.
		If Not (daCurrentTransaction Is Nothing) Then
			connptMachineSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connptMachineSelect2 = dsDefault.GetReadOnlyConnection()
		End If

		m_WhereString = " WHERE " & filterString & "  TM1.[MachineActive] = @Active"

		If maxRows >= 0 Then
			If startRow = 0 Then
				' First page: ordering plus TOP gives the first maxRows matching rows.
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & m_WhereString & "" & orderString & ""
			Else
				' m_WhereString was just set to a non-empty WHERE clause, so this comparison is
				' never equal and sWhereSep becomes " AND ".
				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				' The inner query picks the first startRow keys, the middle query takes the next
				' maxRows keys not among them, and the outer query fetches those rows in order.
				Dim iCount As Integer = GetInternalRecordCount(AV8Active)
				' Example: startRow 20, maxRows 10. A count of 35 gives 10, a count of 25 gives 5,
				' and a count of 15 gives 0. A zero result ends the call before any page query is
				' run.
				m_TopRowCount = CInt(IIf(iCount >= startRow + maxRows, maxRows, IIf(iCount >= startRow, iCount - startRow, 0)))

				If m_TopRowCount = 0 Then ' no rows to show (conditions match with the topmost rows (rows between 1 and startRow))
					Return
				End If

				' The conditions return more rows than startRow
				scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1 WHERE TM1.[MachineID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[MachineID]  FROM [ptMachine] TM1" & m_WhereString & "" & sWhereSep & "TM1.[MachineID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[MachineID]  FROM [ptMachine] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
			End If
		Else
			' Unpaged: every matching row, ordered by orderString.
			scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & m_WhereString & "" & orderString & " "
		End If

		cmptMachineSelect2 = connptMachineSelect2.GetCommand(scmdbuf, False)

		If cmptMachineSelect2.IDbCommand.Parameters.Count = 0 Then
			cmptMachineSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@Active", DbType.Boolean))
		End If

		' Binds the value stored by Fill/FillPage, the same one passed to the count query.
		cmptMachineSelect2.SetParameter(0, AV8Active)
		cmptMachineSelect2.ErrorMask = cmptMachineSelect2.ErrorMask Or ErrorMask.RecordNotFound
		' The loop reads columns before its first Read call, so it expects FetchData to have
		' positioned the reader on the first row and set HasMoreRows.
		ptMachineSelect2 = cmptMachineSelect2.FetchData()
		Dim i As Integer = 0
		' i <> maxRows stops a page after maxRows rows. With maxRows -1 it never stops early, and
		' with 0 no row is read.
		While cmptMachineSelect2.HasMoreRows AndAlso i <> maxRows
			' Each getter reports DBNull through its ByRef flag, and the flag decides below
			' whether the column gets DBNull.
			m_MachineID = dsDefault.Db.GetInt64(ptMachineSelect2, 0, m__MachineIDIsNull)
			m_MachineName = dsDefault.Db.GetString(ptMachineSelect2, 1, m__MachineNameIsNull)
			m_MachineActive = dsDefault.Db.GetBoolean(ptMachineSelect2, 2, m__MachineActiveIsNull)
			rowptMachine = vwMachineSet.ptMachine.NewptMachineRow()

			rowptMachine.Item("MachineID") = IIf(m__MachineIDIsNull, Convert.DBNull, m_MachineID)
			rowptMachine.Item("MachineName") = IIf(m__MachineNameIsNull, Convert.DBNull, m_MachineName)
			rowptMachine.Item("MachineActive") = IIf(m__MachineActiveIsNull, Convert.DBNull, m_MachineActive)
			AddRowPtmachine()
			i = i + 1
			cmptMachineSelect2.HasMoreRows = ptMachineSelect2.Read()
		End While
		ptMachineSelect2.Close()
		dsDefault.CloseConnection(connptMachineSelect2)
		' Disposes the data store after a successful read; the calling Fill/FillPage disposes it
		' again in its Finally.
		Cleanup()
	End Sub

#End Region

#Region "Cleanup"

	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

#End Region

#Region "AddRow"
	''' <summary>Adds data to DataSet</summary>
	Private Sub AddRowPtmachine()
		' AcceptChanges marks each loaded row Unchanged, so filled rows do not show as pending
		' inserts.
		vwMachineSet.ptMachine.AddptMachineRow(rowptMachine)
		rowptMachine.AcceptChanges()
	End Sub
#End Region

#Region "Filter"
	''' <summary>Filter for the search (AND)</summary>
	Public Property Filter() As String Implements IvwMachineDataAdapter.Filter
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			' filterString is recomputed at once, and every later query inserts it into its WHERE
			' clause.
			filterCondition = Value
			filterString = QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property
#End Region

#Region "Order"
	Private Sub Init_order_Ptmachine()
		Order = New ArrayList()
	End Sub
#End Region

	''' <summary>
	''' Returns the real name of the query vwMachine
	''' </summary>
	''' <param name="attributeValue">Column definition of vwMachine</param>
	''' <returns>The real column name</returns>
	Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
		' The enum value is used as the array index, for example MachineID (0) gives
		' "TM1.[MachineID]", so the array order must match Attribute.
		Return attributeNames(attributeValue)
	End Function

#Region "Initialize"
	''' <summary>Initializes the object</summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

		AV8Active = False
		scmdbuf = ""
		m_WhereString = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0

		m__MachineIDIsNull = False
		m_MachineID = 0

		m__MachineNameIsNull = False
		m_MachineName = ""

		m__MachineActiveIsNull = False
		m_MachineActive = False

		' Takes the ambient transaction stored in the thread's named data slot when none is set,
		' or when the current one no longer has a connection (as a SqlTransaction does after
		' commit or rollback).
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub
#End Region

	''' <summary>
	''' Defines an order of the retrieved data
	''' </summary>
	Public Class OrderAttribute

		''' <summary>Name of the attribute</summary>
		Public OrderAttributeName As Attribute
		''' <summary>Flag to indicate if order is ascending or descending</summary>
		Public OrderAttributeAscending As Boolean
		''' <summary>Atribute as string</summary>
		Public OrderAttributeString As String

		''' <summary>Constructor</summary>
		''' <param name="attributeName">Attribute name</param>
		''' <param name="attributeAscending">Ascending or descending</param>
		Public Sub New(ByVal attributeName As Attribute, ByVal attributeAscending As Boolean)
			OrderAttributeName = attributeName
			OrderAttributeAscending = attributeAscending
			' The column text is resolved once, here, from the enum value; GetOrderString uses
			' only this string.
			OrderAttributeString = vwMachineDataAdapter.attributeNames(OrderAttributeName)
		End Sub

		''' <summary>Constructor (Ascending by default)</summary>
		''' <param name="attributeName">Attribute name</param>
		Public Sub New(ByVal attributeName As Attribute)
			OrderAttributeName = attributeName
			OrderAttributeAscending = True
			OrderAttributeString = vwMachineDataAdapter.attributeNames(OrderAttributeName)
		End Sub
	End Class

	''' <summary>Column definition of table vwMachine (Do not use: only used for internal purposes)</summary>
	Public Enum Attribute
		''' <summary>
		''' These values index attributeNames, so the two must keep the same order.
		''' </summary>
		MachineID
		MachineName
		MachineActive
	End Enum

End Class
