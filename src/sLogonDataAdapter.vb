Imports Deklarit.Data
Imports System.Data.Common
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' Looks up rows of the xUsers table joined to xPrivileges whose user name, password and active
''' flag equal the given values, and loads UserID, PrivilegeLevel, PrivilegeDescription and
''' UserIsActive into the xUsers table of an sLogonDataSet. Each parameterised Fill or FillPage
''' stores the three values in the shared parameter array and in the AV8/AV9/AV10 fields, rebuilds
''' the ORDER BY text from Order, and then calls executePrivate. executePrivate builds the SELECT
''' text, reads rows through the DataStore and adds each row as unchanged. GetRecordCount runs the
''' matching COUNT(*) query, which executePrivate also uses to size a page. When no transaction is
''' set, one stored in a thread data slot is used.
''' </summary>
Public Class sLogonDataAdapter
Implements System.Data.IDataAdapter, IsLogonDataAdapter


#Region "Class Member Declarations"

 ''' <summary>
 ''' Target dataset for the current fill. AddRowXusers writes into its xUsers table, so it must be
 ''' assigned before executePrivate runs.
 ''' </summary>
 Dim sLogonSet As sLogonDataSet
 ''' <summary>
 ''' When set, both the count query and the row query run on this transaction's connection instead
 ''' of opening a read-only connection.
 ''' </summary>
 Dim daCurrentTransaction As System.Data.IDbTransaction
 ''' <summary>
 ''' Raw Filter text. filterString holds the result of QueryHelper.AddFilterString, which is placed
 ''' directly after " WHERE " in every query.
 ''' </summary>
 Dim filterCondition As String
 Dim filterString As String
 Dim filterStringCond As String
 ''' <summary>
 ''' ORDER BY clause from GetOrderString. It is appended to every row query and to each level of the
 ''' paging subqueries.
 ''' </summary>
 Dim orderString As String
 Dim reverseOrderString As String
 Dim orderArray As ArrayList
 ''' <summary>
 ''' Holds three parameters in a fixed order: name, password, active flag. The parameterless Fill
 ''' and FillPage overloads read their values back by index, so this order must match
 ''' SetFillParameters.
 ''' </summary>
 Dim fillDataParameters As DbParameter()
 Dim rowxUsers As sLogonDataSet.xUsersRow
 ''' <summary>
 ''' Total number of matching rows from the last COUNT(*) query. 0 when the count comes back NULL.
 ''' </summary>
 Dim m_RecordCount As Integer
 ''' <summary>
 ''' Number of rows a page can still yield, computed in executePrivate from the record count,
 ''' startRow and maxRows.
 ''' </summary>
 Dim m_TopRowCount As Integer
 Dim m_PrivilegeLevel As Integer
 Dim m_UserID As Long
 Dim m_PrivilegeID As Long
 Dim scmdbuf As String
 Dim m_WhereString As String
 Dim sWhereSep As String
 ''' <summary>
 ''' Copies of the last Fill/FillPage arguments. executePrivate binds its command from these fields,
 ''' not from fillDataParameters, and also passes them to the paging count.
 ''' </summary>
 Dim AV10blnIsA As Boolean
 ''' <summary>
 ''' NULL flags filled by the Db.Get* readers. When a flag is set, the matching column is stored as
 ''' DBNull.
 ''' </summary>
 Dim m__UserIDIsNull As Boolean
 Dim m__PrivilegeLevelIsNull As Boolean
 Dim m__PrivilegeDescriptionIsNull As Boolean
 Dim m__UserIsActiveIsNull As Boolean
 Dim m_UserIsActive As Boolean
 Dim m__PrivilegeIDIsNull As Boolean
 Dim m__UserPasswordIsNull As Boolean
 Dim m__UserNameIsNull As Boolean
 Dim AV8strName As String
 Dim AV9strPass As String
 Dim m_PrivilegeDescription As String
 Dim m_UserPassword As String
 Dim m_UserName As String

 ''' <summary>
 ''' Created once in the constructor and shared by the count query and the row query.
 ''' </summary>
 Dim dsDefault As DataStore


 'Resource Manager
 Dim resourceManager As System.Resources.ResourceManager
 Dim resourceManagerTables As System.Resources.ResourceManager

 'Connection and Command Declarations
 Dim connxUsersSelect1 As ReadOnlyConnection
 Dim cmxUsersSelect1 As ReadOnlyCommand

 ''' <summary>
 ''' Reader for the single-row COUNT(*) result. It is closed before its connection.
 ''' </summary>
 Dim xUsersSelect1 As IDataReader

 Dim connxUsersSelect2 As ReadOnlyConnection
 Dim cmxUsersSelect2 As ReadOnlyCommand

 ''' <summary>
 ''' Reader over the row query. executePrivate walks it until rows run out or maxRows rows have been
 ''' added.
 ''' </summary>
 Dim xUsersSelect2 As IDataReader

#End Region

#Region "Class Definitions"

''' <summary>
''' Indexed by the Attribute enum, so the entries must stay in the same order as the enum members.
''' GetOrderString also looks for the exact "TM1.[UserID]" text.
''' </summary>
Shared attributeNames As String() = New String() {"TM1.[UserID]",    "T2.[PrivilegeLevel]",    "T2.[PrivilegeDescription]",    "TM1.[UserIsActive]"}


 Public Sub New()
   MyBase.New()
   dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
   Init_order_Xusers()
   ' Order is empty at this point, so orderString becomes " ORDER BY TM1.[UserID]".
   orderString = sLogonDataAdapter.GetOrderString(Order, True)
   reverseOrderString = sLogonDataAdapter.GetOrderString(Order, False)

 End Sub
Public Property Transaction() As System.Data.IDbTransaction
 Get
   Return daCurrentTransaction
 End Get
 Set(ByVal Value As System.Data.IDbTransaction)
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
''' Example: Order holds PrivilegeLevel with ascending False. Called with True, the item gets DESC,
''' giving " ORDER BY  T2.[PrivilegeLevel] DESC, TM1.[UserID]". Called with False, the same item
''' loses DESC, which produces the reversed ordering.
''' </summary>
Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
 Dim strOrderAttributeName As String = ""
 Dim strClause As String = ""
 ' Declare and instantiate a new object of type sLogonDataAdapter.OrderAttribute
 Dim AOrder As OrderAttribute
 If (ListOrder.Count > 0) Then
   ' Only the first item receives the ORDER BY prefix. The loop switches strClause to a comma
   ' after each item.
   strClause = " ORDER BY "
 End If
 ' Loop through ListOrder,
 For Each AOrder In ListOrder
   If (AOrder.OrderAttributeAscending = AscendingOrder) Then
     strOrderAttributeName = String.Concat(strOrderAttributeName, strClause, " ", AOrder.OrderAttributeString)
   Else
     strOrderAttributeName = String.Concat(strOrderAttributeName, strClause, " ", AOrder.OrderAttributeString, " DESC")
   End If
   strClause = ", "
 Next
 ' Appends UserID as a final ascending key so every ordering ends on a unique column, which keeps
 ' the TOP-based paging in executePrivate consistent. This is a substring test: ordering by UserID
 ' in either direction suppresses the extra key.
 If Not strOrderAttributeName.Contains("TM1.[UserID]") Then strOrderAttributeName = strOrderAttributeName & If(strOrderAttributeName = "", " ORDER BY ", ", ") & "TM1.[UserID]"
 Return strOrderAttributeName
End Function

#Region "FillSchema"
 ''' <summary>
 ''' The value is fixed to Passthrough, and the setter discards whatever it is given.
 ''' </summary>
 Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
   Get
     Return System.Data.MissingMappingAction.Passthrough
   End Get

   Set(ByVal Value As System.Data.MissingMappingAction)
   End Set
 End Property

 ''' <summary>
 ''' The value is fixed to Ignore, and the setter discards whatever it is given.
 ''' </summary>
 Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
   Get
     Return System.Data.MissingSchemaAction.Ignore
   End Get

   Set(ByVal Value As System.Data.MissingSchemaAction)
   End Set
 End Property


 Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
   Get
     ' Each read returns a new, empty collection, so mappings added to it are not kept between
     ' reads.
     TableMappings = New DataTableMappingCollection()
   End Get
 End Property

 ''' <summary>
 ''' Runs no query. It returns the dataset's existing tables as an array and ignores schemaType. An
 ''' empty dataset gives a zero-length array, because the upper bound is -1.
 ''' </summary>
 Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
   Dim daDataTable(dataSet.Tables.Count - 1) As DataTable
   dataSet.Tables.CopyTo(daDataTable, 0)
   Return daDataTable
 End Function
#End Region


#Region "Update"
 Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update
   ' The adapter only reads, so every Update call throws.
   Throw New InvalidOperationException()

 End Function
#End Region

#Region "Fill (Base)"


 ''' <summary>
 ''' Creates the three parameters through the SqlClient factory on first use. Later calls return the
 ''' same array, so values set by SetFillParameters persist between fills.
 ''' </summary>
 Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
   If fillDataParameters Is Nothing Then
     Dim dbFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
     Dim _strName As DbParameter = dbFactory.CreateParameter()
     _strName.ParameterName = "strName"
     _strName.DbType = DbType.AnsiString
     Dim _strPassword As DbParameter = dbFactory.CreateParameter()
     _strPassword.ParameterName = "strPassword"
     _strPassword.DbType = DbType.AnsiString
     Dim _blnIsActive As DbParameter = dbFactory.CreateParameter()
     _blnIsActive.ParameterName = "blnIsActive"
     _blnIsActive.DbType = DbType.Boolean
     fillDataParameters = New DbParameter() {_strName, _strPassword, _blnIsActive}
   End If
   Return fillDataParameters
 End Function

 Private Sub SetFillParameters(ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean)
   If fillDataParameters Is Nothing Then
     GetFillParameters()
   End If
	fillDataParameters(0).Value = strName
	fillDataParameters(1).Value = strPassword
	fillDataParameters(2).Value = blnIsActive
 End Sub

 ''' <summary>
 ''' Returns only the rows this call added. Example: 2 rows before and 3 after gives 1. Cleanup runs
 ''' even if the query throws.
 ''' </summary>
 Public Overridable Function Fill(ByVal dataSet As sLogonDataSet, ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean) As Integer Implements IsLogonDataAdapter.Fill
   Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
   ' Initialize clears the AV fields, so it must run before they are assigned below.
   Initialize()
   sLogonSet = dataSet
   SetFillParameters(strName, strPassword, blnIsActive)
AV8strName = strName
AV9strPass = strPassword
AV10blnIsA = blnIsActive
   orderString = sLogonDataAdapter.GetOrderString(Order, True)
   reverseOrderString = sLogonDataAdapter.GetOrderString(Order, False)
   Try
     ' A maxRows of -1 selects the unpaged query. The read loop's counter never equals -1, so
     ' every matching row is read.
     executePrivate(0, -1)
   Finally
     Cleanup()
   End Try
   Return dataSet.Tables(0).Rows.Count - rowsBefore
 End Function


 Public Overridable Function FillPage(ByVal dataSet As sLogonDataSet, ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsLogonDataAdapter.FillPage
   Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
   Initialize()
   sLogonSet = dataSet
   SetFillParameters(strName, strPassword, blnIsActive)
AV8strName = strName
AV9strPass = strPassword
AV10blnIsA = blnIsActive
   orderString = sLogonDataAdapter.GetOrderString(Order, True)
   reverseOrderString = sLogonDataAdapter.GetOrderString(Order, False)
   Try
     ' startRow and maxRows go straight to executePrivate, which chooses between a TOP query and
     ' nested subqueries.
     executePrivate(startRow, maxRows)
   Finally
     Cleanup()
   End Try
   Return dataSet.Tables(0).Rows.Count - rowsBefore
 End Function

 ''' <summary>
 ''' Does not call Initialize, so it uses whatever transaction is already set and does not change
 ''' the AV fields. It also stores the values for the parameterless overloads.
 ''' </summary>
 Public Overridable Function GetRecordCount(ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean) As Integer Implements IsLogonDataAdapter.GetRecordCount
   Try
     SetFillParameters(strName, strPassword, blnIsActive)
     GetRecordCount = GetInternalRecordCount(strName, strPassword, blnIsActive)
   Finally
     Cleanup()

   End Try

 End Function

 '-------------------------------------------------------------------------------------------
 ' Purpose: Returns the number of record matching specified condition
 '          from DBMS server
 ' Params:
 '   @ByVal strName
 '   @ByVal strPassword
 '   @ByVal blnIsActive
 '-------------------------------------------------------------------------------------------
Private Function GetInternalRecordCount(ByVal strName As String, ByVal strPassword As String, ByVal blnIsActive As Boolean) As Integer

' A set transaction reuses its own connection so the count sees that transaction's uncommitted
' rows. Otherwise a read-only connection is opened.
If Not daCurrentTransaction Is Nothing Then
  connxUsersSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
Else
  connxUsersSelect1 = dsDefault.GetReadOnlyConnection()
End If


' The Filter text goes in front of the three fixed comparisons, which stay parameterised.
Dim whereString As String = " WHERE " & filterString & "  (TM1.[UserName] = @strName) AND (TM1.[UserPassword] = @strPassword) AND (TM1.[UserIsActive] = @blnIsActive)"
scmdbuf = "SELECT COUNT(*) FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & whereString & "  "

cmxUsersSelect1 = connxUsersSelect1.GetCommand(scmdbuf, False)

' Parameters are added only when the command has none. A command that already has its three
' parameters keeps them, and only their values change below.
If cmxUsersSelect1.IDbCommand.Parameters.Count = 0 Then
	cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
	cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPassword", DbType.AnsiString, 50))
	cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
End If
' Values are set by position, matching the Add order: name, password, active flag.
cmxUsersSelect1.SetParameter(0, strName)
cmxUsersSelect1.SetParameter(1, strPassword)
cmxUsersSelect1.SetParameter(2, blnIsActive)
cmxUsersSelect1.ErrorMask = cmxUsersSelect1.ErrorMask Or ErrorMask.NoDataFound
xUsersSelect1 = cmxUsersSelect1.FetchData()
' COUNT(*) yields one row. A NULL value is treated as 0 matching rows.
If xUsersSelect1.IsDBNull(0) Then
	m_RecordCount = 0
Else
	m_RecordCount = xUsersSelect1.GetInt32(0)
End If

xUsersSelect1.Close()
dsDefault.CloseConnection(connxUsersSelect1)
Return m_RecordCount

 End Function

 ''' <summary>
 ''' A typed dataset is filled directly. Any other dataset gets a temporary sLogonDataSet merged
 ''' into it, and the return value is then that temporary table's full row count, not a difference.
 ''' </summary>
 Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IsLogonDataAdapter.Fill
   sLogonSet = TryCast(dataSet, sLogonDataSet)
   If Not sLogonSet Is Nothing Then
     Return Fill(sLogonSet)
   End If
   sLogonSet = New sLogonDataSet()
   Fill(sLogonSet)
   dataSet.Merge(sLogonSet)
   Return sLogonSet.Tables(0).Rows.Count
 End Function


 Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsLogonDataAdapter.FillPage
   ' Check to see if we have already called FillPage so we
   ' don't lose state we've already set. Also, clear out
   ' our datasets and hold table because FillPage may be
   ' called more than once.
   sLogonSet = TryCast(dataSet, sLogonDataSet)
   ' A typed dataset goes to the typed overload. Otherwise the page is built in a new
   ' sLogonDataSet and merged into the caller's dataset.
   If Not sLogonSet Is Nothing Then
     Return FillPage(sLogonSet, startRow, maxRows)
   End If
   sLogonSet = New sLogonDataSet()
   FillPage(sLogonSet, startRow, maxRows)
   dataSet.Merge(sLogonSet)
   Return sLogonSet.Tables(0).Rows.Count
 End Function
   'FillPage


 Public Overridable Function Fill(ByVal dataSet As sLogonDataSet) As Integer Implements IsLogonDataAdapter.Fill
   ' Reuses the values left in fillDataParameters by an earlier parameterised call or
   ' SetFillParameters. Without them it throws ArgumentException. The active flag is passed back
   ' through ToString and Boolean.Parse.
   Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
   If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
	Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()))
   Else
     Throw New ArgumentException()
   End If
   Return dataSet.Tables(0).Rows.Count - rowsBefore
 End Function

 Public Overridable Function FillPage(ByVal dataSet As sLogonDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsLogonDataAdapter.FillPage
   Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
   ' Same reuse rule as the parameterless Fill: a stored name value is required, and the page
   ' bounds are passed on unchanged.
   If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
	FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), Boolean.Parse(fillDataParameters(2).Value.ToString()), startRow, maxRows)
   Else
     Throw New ArgumentException()
   End If
   Return dataSet.Tables(0).Rows.Count - rowsBefore

 End Function
   'FillPage


#End Region


#Region "Execute"

 ''' <summary>
 ''' Chooses one of three queries. A negative maxRows gives all matching rows. startRow 0 gives TOP
 ''' maxRows. Any other startRow gives nested subqueries that skip the first startRow UserIDs.
 ''' </summary>
 Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
   Dim recordCount As Integer
   If Not daCurrentTransaction Is Nothing Then
     connxUsersSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
   Else
     connxUsersSelect2 = dsDefault.GetReadOnlyConnection()
   End If
   m_WhereString = " WHERE " & filterString & "  (TM1.[UserName] = @strName) AND (TM1.[UserPassword] = @strPassword) AND (TM1.[UserIsActive] = @blnIsActive)"
   If maxRows >= 0 Then
     If startRow = 0 Then
       scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[UserID], T2.[PrivilegeLevel], T2.[PrivilegeDescription], TM1.[UserIsActive], TM1.[PrivilegeID], TM1.[UserPassword], TM1.[UserName] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & m_WhereString & "" & orderString & ""
     Else
       ' m_WhereString always starts with " WHERE " here, so the separator becomes " AND ".
       If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c)) = 0 Then
         sWhereSep = " WHERE "
       Else
         sWhereSep = " AND "
       End If

       recordCount = GetInternalRecordCount(AV8strName, AV9strPass, AV10blnIsA)
       ' Example: with 25 matching rows, startRow 20 and maxRows 10, 25 is less than 30 and at
       ' least 20, so the page holds 5 rows. With only 15 matching rows the result is 0, and the
       ' method returns without adding rows.
       m_TopRowCount = CType(IIf((recordCount >= (startRow + maxRows)), maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
       If m_TopRowCount = 0 Then
         Exit Sub
       End If

       ' Example: startRow 20 and maxRows 10. The innermost TOP 20 lists the UserIDs to skip, the
       ' middle TOP 10 takes the next UserIDs in the same order, and the outer query re-sorts
       ' those rows. The result is rows 21 to 30.
       scmdbuf = "SELECT TM1.[UserID], T2.[PrivilegeLevel], T2.[PrivilegeDescription], TM1.[UserIsActive], TM1.[PrivilegeID], TM1.[UserPassword], TM1.[UserName] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & _
 " WHERE TM1.[UserID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[UserID] " & _
 " FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & m_WhereString & "" & _
  sWhereSep & "TM1.[UserID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[UserID] " & _
 " FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & m_WhereString & "" & orderString & ")" & _
 orderString & ")" & orderString & ""
     End If
   Else
     scmdbuf = "SELECT TM1.[UserID], T2.[PrivilegeLevel], T2.[PrivilegeDescription], TM1.[UserIsActive], TM1.[PrivilegeID], TM1.[UserPassword], TM1.[UserName] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & m_WhereString & "" & orderString & " "
   End If

   cmxUsersSelect2 = connxUsersSelect2.GetCommand(scmdbuf, False)
   ' Adds the parameters only to a command that has none yet, in the same order as the
   ' SetParameter calls below.
   If cmxUsersSelect2.IDbCommand.Parameters.Count = 0 Then
	cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
	cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPassword", DbType.AnsiString, 50))
	cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
End If
' Binds the values copied from the Fill/FillPage arguments.
cmxUsersSelect2.SetParameter(0, AV8strName)
cmxUsersSelect2.SetParameter(1, AV9strPass)
cmxUsersSelect2.SetParameter(2, AV10blnIsA)
cmxUsersSelect2.ErrorMask = cmxUsersSelect2.ErrorMask Or ErrorMask.NoDataFound
xUsersSelect2 = cmxUsersSelect2.FetchData()

 Dim rowFetchCount As Integer
 rowFetchCount = 0
 ' Stops when the reader runs out or when maxRows rows have been added. For maxRows 0 on the first
 ' page, no row is read.
 Do While cmxUsersSelect2.HasMoreRows AndAlso rowFetchCount <> maxRows

   ' Columns are read by position, matching the SELECT list: 0 UserID, 1 PrivilegeLevel, 2
   ' PrivilegeDescription, 3 UserIsActive, 4 PrivilegeID, 5 UserPassword, 6 UserName.
   m_UserID = dsDefault.Db.GetInt64(xUsersSelect2, 0, m__UserIDIsNull)

		m_PrivilegeLevel = dsDefault.Db.GetInt32(xUsersSelect2, 1, m__PrivilegeLevelIsNull)

		m_PrivilegeDescription = dsDefault.Db.GetString(xUsersSelect2, 2, m__PrivilegeDescriptionIsNull)

		m_UserIsActive = dsDefault.Db.GetBoolean(xUsersSelect2, 3, m__UserIsActiveIsNull)

		m_PrivilegeID = dsDefault.Db.GetInt64(xUsersSelect2, 4, m__PrivilegeIDIsNull)


	m_UserPassword = dsDefault.Db.GetString(xUsersSelect2,5, m__UserPasswordIsNull)



	m_UserName = dsDefault.Db.GetString(xUsersSelect2,6, m__UserNameIsNull)


		m_PrivilegeLevel = dsDefault.Db.GetInt32(xUsersSelect2, 1, m__PrivilegeLevelIsNull)

		m_PrivilegeDescription = dsDefault.Db.GetString(xUsersSelect2, 2, m__PrivilegeDescriptionIsNull)

	' Only the four table columns are copied into the new row. PrivilegeID, UserPassword and
	' UserName are read but not stored.
	rowxUsers = sLogonSet.xUsers.NewxUsersRow()


	' A set NULL flag stores DBNull. Otherwise the value read is boxed into the column.
	rowxUsers.item("UserID") = IIf(m__UserIDIsNull, Convert.DBNull, m_UserID)

	rowxUsers.item("PrivilegeLevel") = IIf(m__PrivilegeLevelIsNull, Convert.DBNull, m_PrivilegeLevel)

	rowxUsers.item("PrivilegeDescription") = IIf(m__PrivilegeDescriptionIsNull, Convert.DBNull, m_PrivilegeDescription)

	rowxUsers.item("UserIsActive") = IIf(m__UserIsActiveIsNull, Convert.DBNull, m_UserIsActive)

	AddRowXusers()

	rowFetchCount = rowFetchCount + 1
	' Advances the reader. The result of Read drives the loop condition through HasMoreRows.
	cmxUsersSelect2.HasMoreRows = xUsersSelect2.Read()
Loop
xUsersSelect2.Close()
dsDefault.CloseConnection(connxUsersSelect2)
Cleanup()
 End Sub
#End Region

#Region "Cleanup"

 ''' <summary>
 ''' Releases the DataStore. It runs at the end of executePrivate and again in the Finally of each
 ''' caller.
 ''' </summary>
 Protected Sub Cleanup()
   dsDefault.Dispose()
 End Sub
#End Region

#Region "AddRow"


 ''' <summary>
 ''' AcceptChanges marks each added row Unchanged, so the dataset reports no pending inserts for
 ''' fetched rows.
 ''' </summary>
 Private Sub AddRowXusers()
sLogonSet.xUsers.AddxUsersRow(rowxUsers)
rowxUsers.AcceptChanges()
 End Sub
#End Region


#Region "AddFilter"
 Public Property Filter() As String Implements IsLogonDataAdapter.Filter
   Get
     Return filterCondition
   End Get

   Set(ByVal Value As String)
     filterCondition = Value
     ' The processed form is what the queries splice in. Setting Filter affects only later fills
     ' and counts.
     filterString = QueryHelper.AddFilterString(filterCondition)
   End Set
 End Property
#End Region

#Region "InitOrderMethod"
 Private Sub Init_order_Xusers()
   Order = New ArrayList()
 End Sub
#End Region

#Region "FilterAndOrderStrings"


 ''' <summary>
 ''' Maps an Attribute value to its column expression by using the enum value as an index into
 ''' attributeNames.
 ''' </summary>
 Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
   Return attributeNames(attribute)
 End Function
#End Region


#Region "Initialize"
 ''' <summary>
 ''' Resets all per-fill state before a fill. The NULL flags and column fields start cleared for
 ''' each run.
 ''' </summary>
 Private Sub Initialize()
   resourceManager = Deklarit.Utils.ResourceManager.Instance
   resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
   AV8strName = ""
   AV9strPass = ""
   AV10blnIsA = False
   scmdbuf = ""
   m_WhereString = ""
   m_RecordCount = 0
   sWhereSep = ""
   m_TopRowCount = 0
   m__UserIDIsNull = False
   m_UserID = 0
   m__PrivilegeLevelIsNull = False
   m_PrivilegeLevel = 0
   m__PrivilegeDescriptionIsNull = False
   m_PrivilegeDescription = ""
   m__UserIsActiveIsNull = False
   m_UserIsActive = False
   m__PrivilegeIDIsNull = False
   m_PrivilegeID = 0
   m__UserPasswordIsNull = False
   m_UserPassword = ""
   m__UserNameIsNull = False
   m_UserName = ""
   ' Uses the transaction stored in the thread's named data slot only when none is set or the
   ' current one has lost its connection.
   If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
     Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
   End If

 End Sub
#End Region


#End Region

#Region "OrderAttributes"
 ''' <summary>
 ''' Each member's value is its index in attributeNames.
 ''' </summary>
 Public Enum Attribute
   UserID
   PrivilegeLevel
   PrivilegeDescription
   UserIsActive
 End Enum

 ''' <summary>
 ''' Describes one ORDER BY entry. The column expression is resolved when the entry is constructed,
 ''' and the one-argument constructor defaults to ascending.
 ''' </summary>
 Public Class OrderAttribute

   Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
     Me.OrderAttributeName = orderAttributeName
     Me.OrderAttributeAscending = orderAttributeAscending
     Me.OrderAttributeString = attributeNames(OrderAttributeName)
   End Sub

   Public Sub New(ByVal orderAttributeName As Attribute)
     Me.OrderAttributeName = orderAttributeName
     Me.OrderAttributeAscending = True
     Me.OrderAttributeString = attributeNames(OrderAttributeName)
   End Sub

   Public OrderAttributeName As Attribute
   Public OrderAttributeAscending As Boolean
   Public OrderAttributeString As String
 End Class
#End Region


End Class
