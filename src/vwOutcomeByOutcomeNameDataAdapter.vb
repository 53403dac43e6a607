' Fills a typed data set with the active ptOutcome rows whose OutcomeDescription equals a given
' name, either all at once or one page at a time. Each typed fill path resets per-call fields in
' Initialize, stores the name in the shared fill parameter and in AV8strOutc, and rebuilds the
' ORDER BY text from Order. It then runs executePrivate, which builds the SQL, reads the rows and
' adds them. The Filter text and the Transaction are kept across calls and shape every query,
' including the COUNT(*) query that paging and GetRecordCount share. The IDataAdapter members
' return fixed values, and Update throws, so this adapter only reads.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Resources
Imports System.Data.Common
Imports System.Threading

Imports Deklarit.Data

Public Class vwOutcomeByOutcomeNameDataAdapter
Implements IDataAdapter
Implements IvwOutcomeByOutcomeNameDataAdapter


''' <summary>
''' The set that rows are added to; each Fill and FillPage points it at the caller's set before
''' executePrivate runs.
''' </summary>
Private vwOutcomeByOutcomeNameSet as vwOutcomeByOutcomeNameDataSet

''' <summary>
''' Explicit transaction; when it is Nothing or has no connection, Initialize replaces it with the
''' one in the thread's named data slot.
''' </summary>
Private daCurrentTransaction As IDbTransaction

''' <summary>
''' Filter keeps the raw text here and its QueryHelper form in filterString, which is placed right
''' after WHERE in every query.
''' </summary>
Private filterCondition As String
Private filterString As String
Private filterStringCond As String
Private orderString As String
Private reverseOrderString As String
''' <summary>
''' List of OrderAttribute items; GetOrderString reads it on each fill, so changes made between
''' calls take effect on the next fill.
''' </summary>
Private orderArray As ArrayList

''' <summary>
''' Created on first use by GetFillParameters and then kept, so its single value survives between
''' calls and the overloads without a name can reuse it.
''' </summary>
Private fillDataParameters() As DbParameter

Private rowptOutcome As vwOutcomeByOutcomeNameDataSet.ptOutcomeRow


''' <summary>
''' Order starts empty, so both order strings begin as " ORDER BY TM1.[OutcomeID]" whichever
''' direction is asked for.
''' </summary>
Public Sub New()
	MyBase.New()
	Init_order_Ptoutcome()
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)
End Sub

Public Property Transaction() As IDbTransaction
	Get
		Return daCurrentTransaction
	End Get

	Set(ByVal Value As IDbTransaction)
		daCurrentTransaction = Value
	End Set
End Property

Public Property Order() As ArrayList
	Get
		Return orderArray
	End Get

	Set(ByVal Value As ArrayList)
		orderArray = Value
	End Set
End Property

''' <summary>
''' Builds an ORDER BY clause, or " ORDER BY TM1.[OutcomeID]" when ListOrder is empty. An attribute whose
''' flag matches AscendingOrder is written plain, otherwise with DESC, so False reverses every
''' direction. One ascending OutcomeID gives " ORDER BY  TM1.[OutcomeID]" for True and the same
''' with " DESC" for False.
''' TM1.[OutcomeID] ends the clause when the list lacks it, so no two rows tie.
''' </summary>
Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
	Dim rc As String = ""
	Dim sSep As String = ""
	If ListOrder.Count > 0 Then
		sSep = " ORDER BY "
	End If
	For Each orderAttribute2 As OrderAttribute In ListOrder
		If orderAttribute2.OrderAttributeAscending = AscendingOrder Then
			rc = rc & sSep & " " & orderAttribute2.OrderAttributeString
		Else
			rc = rc & sSep & " " & orderAttribute2.OrderAttributeString & " DESC"
		End If
		sSep = ", "
	Next
	If Not rc.Contains("TM1.[OutcomeID]") Then rc = rc & If(rc = "", " ORDER BY ", ", ") & "TM1.[OutcomeID]"
	Return rc
End Function

''' <summary>
''' The getter always reports Passthrough and the setter discards what it is given.
''' </summary>
Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
	Get
		Return System.Data.MissingMappingAction.Passthrough
	End Get

	Set(ByVal Value As System.Data.MissingMappingAction)

	End Set
End Property

''' <summary>
''' The getter always reports Ignore and the setter discards what it is given.
''' </summary>
Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
	Get
		Return System.Data.MissingSchemaAction.Ignore
	End Get

	Set(ByVal Value As System.Data.MissingSchemaAction)

	End Set
End Property

''' <summary>
''' Returns a new empty collection on each call, so mappings added to it are not kept.
''' </summary>
Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
	Get
		Dim retValue as DataTableMappingCollection = New DataTableMappingCollection()
		Return retValue
	End Get
End Property

''' <summary>
''' Runs no query; it only copies the tables the set already has into an array, so a set with no
''' tables gives an empty array.
''' </summary>
Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
	Dim retvalue(dataSet.Tables.Count() - 1) As DataTable
	dataSet.Tables.CopyTo(retvalue, 0)
	return retvalue
End Function

''' <summary>
''' Always throws, because this adapter never writes rows back.
''' </summary>
Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
	Throw (New InvalidOperationException())
End Function

''' <summary>
''' Builds one AnsiString parameter named strOutcomeName through the SqlClient provider factory on
''' first use, and returns the same array on every later call.
''' </summary>
Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
	If fillDataParameters  Is Nothing Then
		Dim factory as DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
		' You also can use DbProviderFactories.GetFactory("System.Data.OracleClient") GetFactory("System.Data.OleDb") 
		Dim parm As DbParameter
		parm=factory.CreateParameter()
		parm.ParameterName = "strOutcomeName"
		parm.DbType = DbType.AnsiString
		fillDataParameters = New DbParameter() {parm}
	End If
	Return fillDataParameters
End Function


''' <summary>
''' Makes sure the cached array exists, then stores the name in its only slot, where the overloads
''' without a name read it back.
''' </summary>
Private Sub SetFillParameters(ByVal strOutcomeName as String)
	If fillDataParameters Is Nothing Then
		GetFillParameters()
	End If
	fillDataParameters(0).Value = strOutcomeName
End Sub

''' <summary>
''' Returns the number of rows filled. startRow 0 with maxRows -1 means no paging.
''' </summary>
Public Overridable Function Fill(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal strOutcomeName as String) As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.Fill
	' Rows already in the table are counted first, so the result is only what this call adds.
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	' Initialize must run before the name is stored, because it clears AV8strOutc and chooses the
	' transaction.
	Initialize()
	vwOutcomeByOutcomeNameSet = dataSet

	SetFillParameters(strOutcomeName)
	' executePrivate binds AV8strOutc rather than the fill parameter, so both have to be set.
	AV8strOutc = strOutcomeName
	' Recomputed here, so Order changes made after construction are used.
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)

	Try
		' startRow 0 with maxRows -1 selects the unpaged query, and the read loop never counts to
		' -1, so it runs until the reader ends.
		executePrivate(0,-1)
	Finally
		' Disposes the data store even when the query throws.
		Cleanup()
	End Try

	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

Public Overloads Overridable Function FillPage(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal strOutcomeName as String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.FillPage
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	Initialize()
	vwOutcomeByOutcomeNameSet = dataSet

	SetFillParameters(strOutcomeName)
	AV8strOutc = strOutcomeName
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)

	Try
		' A negative maxRows behaves like Fill; startRow 0 uses a plain TOP, and a larger startRow
		' uses the nested NOT IN query.
		executePrivate(startRow,maxRows)
	Finally
		Cleanup()
	End Try

	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

''' <summary>
''' Counts by name and Filter, the rows Fill returns.
''' </summary>
Public Overridable Function  GetRecordCount(ByVal strOutcomeName As String)  As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.GetRecordCount
	' Initialize is not run here, so the Transaction and Filter are used as they currently stand.
	Try
		SetFillParameters(strOutcomeName)
		GetRecordCount = GetInternalRecordCount(strOutcomeName)
	Finally
		Cleanup()
	End Try

End Function


Private Function  GetInternalRecordCount(ByVal strOutcomeName As String)  As Integer


	' Reuses the transaction's connection when one is set, so the count runs inside that
	' transaction; otherwise a read-only connection is taken.
	If Not (daCurrentTransaction Is Nothing) Then
		connptOutcomeSelect1 = _
			dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection(), daCurrentTransaction)
	Else
		connptOutcomeSelect1 = dsDefault.GetReadOnlyConnection()
	End if

	' Same predicate as executePrivate, so the count matches the rows a fill would return.
	Dim sWhere as String = " WHERE " + filterString + "  (TM1.[OutcomeIsActive] = 1) AND (TM1.[OutcomeDescription] = @strOutcomeName)"



	scmdbuf = "SELECT COUNT(*) FROM [ptOutcome] TM1" + sWhere + "  "
	cmptOutcomeSelect1 = connptOutcomeSelect1.GetCommand(scmdbuf, False)
	' The parameter is added only when the command has none yet, and its value is then set by
	' position 0.
	If cmptOutcomeSelect1.IDbCommand.Parameters.Count = 0 Then
		cmptOutcomeSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcomeName", DbType.AnsiString, 50))
	End If
	cmptOutcomeSelect1.SetParameter(0 , strOutcomeName)
	cmptOutcomeSelect1.ErrorMask = cmptOutcomeSelect1.ErrorMask Or ErrorMask.NO_DATA_FOUND_ON_FETCH
	ptOutcomeSelect1 = cmptOutcomeSelect1.FetchData()

	' A NULL count is treated as 0.
	If ptOutcomeSelect1.IsDBNull(0) Then
		m_RecordCount = 0
	Else
		m_RecordCount = ptOutcomeSelect1.GetInt32(0)
	End If
	' The reader and connection are closed before returning, so executePrivate can go on with its
	' own command.
	ptOutcomeSelect1.Close()

	dsDefault.CloseConnection(connptOutcomeSelect1)

	GetInternalRecordCount = m_RecordCount 

End Function
' IDataAdapter interface. Call the typed version of Fill.
Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwOutcomeByOutcomeNameDataAdapter.Fill
	' A typed set is filled in place. Any other DataSet gets a temporary typed set that is
	' then merged into it. Both paths return the rows added.
	vwOutcomeByOutcomeNameSet = TryCast(dataSet, vwOutcomeByOutcomeNameDataSet)

	If vwOutcomeByOutcomeNameSet IsNot Nothing Then
		Return Fill(vwOutcomeByOutcomeNameSet)
	Else
			vwOutcomeByOutcomeNameSet = New vwOutcomeByOutcomeNameDataSet()
			Fill(vwOutcomeByOutcomeNameSet)
			dataSet.Merge(vwOutcomeByOutcomeNameSet)
			' The temporary set started empty, so its row count equals the rows this call fetched.
			Return vwOutcomeByOutcomeNameSet.Tables(0).Rows.Count

	End If
End Function

''' <summary>
''' Same pattern as Fill(DataSet): a typed set is paged in place; any other set gets a temporary
''' typed set that is paged, merged in, and whose row count is returned.
''' </summary>
Public Overloads Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.FillPage
	vwOutcomeByOutcomeNameSet = TryCast(dataSet, vwOutcomeByOutcomeNameDataSet)

	If vwOutcomeByOutcomeNameSet IsNot Nothing Then
		Return FillPage(vwOutcomeByOutcomeNameSet, startRow, maxRows)
	Else
			vwOutcomeByOutcomeNameSet = New vwOutcomeByOutcomeNameDataSet()
			FillPage(vwOutcomeByOutcomeNameSet, startRow, maxRows)
			dataSet.Merge(vwOutcomeByOutcomeNameSet)
			Return vwOutcomeByOutcomeNameSet.Tables(0).Rows.Count

	End If
End Function

''' <summary>
''' Reuses the value already placed in the fill parameter. This throws ArgumentException when no
''' parameter array or no value exists yet.
''' </summary>
Public Overridable Function Fill(ByVal dataSet As vwOutcomeByOutcomeNameDataSet) As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.Fill
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
		Fill(dataSet, fillDataParameters(0).Value.ToString())
	Else
		Throw (New ArgumentException())
	End If
	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

''' <summary>
''' Paged form of the Fill overload without a name: it reuses the stored name and throws
''' ArgumentException when none was set.
''' </summary>
Public Overloads Overridable Function FillPage(ByVal dataSet As vwOutcomeByOutcomeNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeByOutcomeNameDataAdapter.FillPage
	Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
		FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
	Else
		Throw (New ArgumentException())
	End If
	Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

''' <summary>
''' Chooses one of three SELECTs, binds the name, and copies rows into vwOutcomeByOutcomeNameSet
''' until the reader ends or maxRows rows were added.
''' </summary>
Public Sub executePrivate(ByVal startRow As Integer,ByVal maxRows As integer)
	If Not (daCurrentTransaction Is Nothing) Then
		connptOutcomeSelect2 = _
			dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection(), daCurrentTransaction)
	Else
		connptOutcomeSelect2 = dsDefault.GetReadOnlyConnection()
	End if


	m_WhereString = " WHERE " + filterString + "  (TM1.[OutcomeIsActive] = 1) AND (TM1.[OutcomeDescription] = @strOutcomeName)"

	' A maxRows of 0 or more means paging; a negative value means all rows.
	If maxRows >= 0 Then
		If startRow = 0 Then
			scmdbuf = "SELECT TOP " & maxRows.ToString() &"  TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" + m_WhereString + "" & orderString & _
			""
		Else
			' m_WhereString was just set to text that begins with WHERE, so this takes the AND
			' branch.
			If rtrim(m_WhereString) = "" Then
				sWhereSep = " WHERE "
			Else
				sWhereSep = " AND "
			End If
			' Counts first so that a page past the end is skipped. Example: 25 matching rows,
			' startRow 20, maxRows 10; 25 is below 30 but at least 20, so m_TopRowCount is 5. With
			' 15 rows it is 0, and the method returns without fetching.
			Dim recordCount As Integer = GetInternalRecordCount(AV8strOutc)
			m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)),Integer)
			If m_TopRowCount = 0 Then
				Return
			End If
			' Skips the first startRow ids in order with NOT IN, takes the next maxRows of the
			' remaining ids, then reads those rows ordered again. The OutcomeID in orderString
			' makes both TOP selections deterministic.
			scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1 WHERE TM1.[OutcomeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[OutcomeID]  FROM [ptOutcome] TM1" + m_WhereString + "" & sWhereSep & "TM1.[OutcomeID] NOT IN ( SELECT TOP " & startRow.ToString() & _
			" TM1.[OutcomeID]  FROM [ptOutcome] TM1" + m_WhereString + "" & orderString & "" & _
			")" & orderString & _
			")" & orderString & _
			""

		End If
	Else
		' No paging: every matching row, in order.
		scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" + m_WhereString + "" & orderString & _
		" "
	End If
	cmptOutcomeSelect2 = connptOutcomeSelect2.GetCommand(scmdbuf, False)
	If cmptOutcomeSelect2.IDbCommand.Parameters.Count = 0 Then
		cmptOutcomeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcomeName", DbType.AnsiString, 50))
	End If
	cmptOutcomeSelect2.SetParameter(0 , AV8strOutc)
	cmptOutcomeSelect2.ErrorMask = cmptOutcomeSelect2.ErrorMask Or ErrorMask.NO_DATA_FOUND_ON_FETCH
	ptOutcomeSelect2 = cmptOutcomeSelect2.FetchData()

	Dim Isuccess As Integer = 0
	' Isuccess never equals a negative maxRows, so the unpaged case reads to the end.
	While cmptOutcomeSelect2.HasMoreRows AndAlso Isuccess <> maxRows 
		m_OutcomeID = dsDefault.Db.GetInt64(ptOutcomeSelect2,0,m__OutcomeIDIsNull)
		m_OutcomeDescription = dsDefault.Db.GetString(ptOutcomeSelect2,1,m__OutcomeDescriptionIsNull)
		m_OutcomeIsActive = dsDefault.Db.GetBoolean(ptOutcomeSelect2,2,m__OutcomeIsActiveIsNull)
		rowptOutcome = vwOutcomeByOutcomeNameSet.ptOutcome.NewptOutcomeRow()
		' Only OutcomeID is written into the new row, and its null flag from the read above
		' selects DBNull.
		rowptOutcome("OutcomeID") = IIf(m__OutcomeIDIsNull,Convert.DBNull,m_OutcomeID)
		AddRowPtoutcome()
		Isuccess = Isuccess + 1
		cmptOutcomeSelect2.HasMoreRows = ptOutcomeSelect2.Read()
	End While

	ptOutcomeSelect2.Close()

	dsDefault.CloseConnection(connptOutcomeSelect2)

	' Disposes the data store here too; the calling Fill or FillPage disposes it again in its
	' Finally.
	Cleanup()

End Sub

Protected Sub Cleanup()
	dsDefault.Dispose()
End Sub


''' <summary>
''' AcceptChanges marks the added row Unchanged, so the set holds it as loaded data rather than as a
''' pending insert.
''' </summary>
Private Sub AddRowPtoutcome()
	vwOutcomeByOutcomeNameSet.ptOutcome.AddptOutcomeRow(rowptOutcome)
	rowptOutcome.AcceptChanges()
End Sub

''' <summary>
''' The translated text goes into the WHERE of every later fill or count, directly before the fixed
''' conditions.
''' </summary>
Public Property Filter() As String Implements IvwOutcomeByOutcomeNameDataAdapter.Filter
	Get
		Return filterCondition
	End Get

	Set(ByVal Value As String)
		filterCondition = Value
		filterString = QueryHelper.AddFilterString(filterCondition)
	End Set
End Property

Private Sub Init_order_Ptoutcome()
	Order = New ArrayList()
End Sub

''' <summary>
''' One ORDER BY entry; its column text is looked up once from attributeNames by the enum value.
''' </summary>
Public Class OrderAttribute

	Public OrderAttributeName As Attribute
	Public OrderAttributeAscending As Boolean
	Public OrderAttributeString As String

	Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = orderAttributeAscending
		Me.OrderAttributeString = attributeNames(CType(Me.OrderAttributeName,Integer))
	End Sub

	Public Sub New(ByVal orderAttributeName As Attribute)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = True
		Me.OrderAttributeString = attributeNames(CType(Me.OrderAttributeName,Integer))
	End Sub

End Class

''' <summary>
''' Values index attributeNames, so each member must match a position in that array.
''' </summary>
Public Enum Attribute
	OutcomeID = 0
End Enum

Private Shared attributeNames() As String = {"TM1.[OutcomeID]"}

Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
	Return attributeNames(CType(attribute,Integer))
End Function

''' <summary>
''' Resets every per-call field, so nothing from an earlier fill carries into this one.
''' </summary>
Private Sub Initialize()
	resourceManager = Deklarit.Utils.ResourceManager.Instance
	resourceManagerTables = New System.Resources.ResourceManager("Tables", [Assembly].GetExecutingAssembly())

	AV8strOutc = ""
	scmdbuf = ""
	m_WhereString = ""
	m_RecordCount = 0
	sWhereSep = ""
	m_TopRowCount = 0
	m__OutcomeIDIsNull = false
	m_OutcomeID = 0
	m__OutcomeDescriptionIsNull = false
	m_OutcomeDescription = ""
	m__OutcomeIsActiveIsNull = false
	m_OutcomeIsActive = False

	' An explicitly set Transaction wins. Otherwise the one stored in the thread's named data
	' slot is used, and it then stays set for later calls until it completes.
	If Transaction is Nothing OrElse Transaction.Connection is Nothing Then
		Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
	End If
End Sub

''' <summary>
''' Created once per adapter; Cleanup disposes it after each fill and count, and later calls go on
''' using this same instance.
''' </summary>
Private dsDefault As DataStore = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
Private resourceManager As System.Resources.ResourceManager
Private resourceManagerTables As System.Resources.ResourceManager

Private scmdbuf As String
Private m_WhereString As String


Private connptOutcomeSelect1 As ReadOnlyConnection
Private cmptOutcomeSelect1 As ReadOnlyCommand
Private ptOutcomeSelect1 As IDataReader

Private m_RecordCount As Integer

Private sWhereSep As String
Private m_TopRowCount As Integer

Private connptOutcomeSelect2 As ReadOnlyConnection
Private cmptOutcomeSelect2 As ReadOnlyCommand
Private ptOutcomeSelect2 As IDataReader
Private m__OutcomeIDIsNull As Boolean
	Private m_OutcomeID As Long

Private m__OutcomeDescriptionIsNull As Boolean
	Private m_OutcomeDescription As String

Private m__OutcomeIsActiveIsNull As Boolean
	Private m_OutcomeIsActive As Boolean

''' <summary>
''' Name bound by the paging count and the fill query; Initialize clears it, so each fill sets it
''' only after Initialize.
''' </summary>
Private AV8strOutc As String


End Class
