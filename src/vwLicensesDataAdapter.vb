Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Microsoft.Practices.EnterpriseLibrary
Imports Deklarit.Security
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

''' <summary>
''' Read-only adapter that fills vwLicensesDataSet from xLicenses, matching rows whose LicenseKey
''' and LicenseValue contain the given strings. It fills everything or one page at a time.
''' </summary>
Public Class vwLicensesDataAdapter
	Implements IDataAdapter, IvwLicensesDataAdapter

	Private vwLicensesSet As vwLicensesDataSet
	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String

	' command arguments
	Private orderArray As ArrayList
	Private fillDataParameters() As DbParameter

	' buffer for data access command
	Private rowxLicenses As vwLicensesDataSet.xLicensesRow

	' internal
	Private m_RecordCount, m_TopRowCount As Integer
	Private scmdbuf, m_WhereString, sWhereSep As String
	Private m__LicenseKeyIsNull As Boolean
	Private m__LicenseValueIsNull As Boolean
	Private AV8strKey, AV9strValu, lV8strKey, lV9strValu, m_LicenseKey, m_LicenseValue As String


	' Handle, connections and commands for the xLicenses Table
	Private dsDefault As DataStore
	Private resourceManager As Resources.ResourceManager
	Private resourceManagerTables As Resources.ResourceManager

	Private connxLicensesSelect1 As ReadOnlyConnection
	Private cmxLicensesSelect1 As ReadOnlyCommand
	Private xLicensesSelect1 As IDataReader

	Private connxLicensesSelect2 As ReadOnlyConnection
	Private cmxLicensesSelect2 As ReadOnlyCommand
	Private xLicensesSelect2 As IDataReader

	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			OrderAttributeString = vwLicensesDataAdapter.attributeNames(CInt(OrderAttributeName))
		End Sub

		Sub New(ByVal orderAttributeName As Attribute)
			Me.OrderAttributeName = orderAttributeName
			OrderAttributeAscending = True
			OrderAttributeString = vwLicensesDataAdapter.attributeNames(CInt(OrderAttributeName))
		End Sub
	End Class

	''' <summary>
	''' Indexed by CInt(Attribute), so the entries must stay in the same order as the Attribute
	''' enum.
	''' </summary>
	Private Shared attributeNames As String() = {"TM1.[LicenseKey]", "TM1.[LicenseValue]"}

	Public Sub New()
		MyBase.New()

		' Order is still empty here, so both order strings start as "".
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		Init_order_Xlicenses()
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
	''' An empty list gives " ORDER BY TM1.[LicenseKey]". With AscendingOrder False every direction is inverted. For example,
	''' [LicenseKey asc, LicenseValue desc] gives " ORDER BY  TM1.[LicenseKey],  TM1.[LicenseValue]
	''' DESC" when True and " ORDER BY  TM1.[LicenseKey] DESC,  TM1.[LicenseValue]" when False.
	''' TM1.[LicenseKey] ends the clause when the list lacks it, so no two rows tie.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim buf As String = ""
		Dim sep As String = ""

		If ListOrder.Count > 0 Then
			sep = " ORDER BY "
		End If

		' Every item must be this class's OrderAttribute, or the For Each cast throws
		' InvalidCastException.
		For Each o As OrderAttribute In ListOrder
			If o.OrderAttributeAscending = AscendingOrder Then
				buf &= sep & " " & o.OrderAttributeString
			Else
				buf &= sep & " " & o.OrderAttributeString & " DESC"
			End If
			sep = ", "
		Next

		If Not buf.Contains("TM1.[LicenseKey]") Then buf = buf & If(buf = "", " ORDER BY ", ", ") & "TM1.[LicenseKey]"
		Return buf
	End Function

	' Methods implementing IDataAdapter 
	' ASP.NET compliant DataSource
	' Methods to be implemented are: Fill(), FillSchema() and Update().
	'	Property : MissingMappingAction
	' 	Property : MissingSchemaAction

	' IDataAdapter compilance methods

	Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			' Fixed value; the setter discards whatever is assigned.
			Return MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property

	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			' A new empty collection is returned on each call, so mappings added to it are not
			' kept.
			Dim mappings As New DataTableMappingCollection()
			Return mappings
		End Get
	End Property


	' Fills the schema for a single result set table. 
	' To be overloaded if you want to support FillSchema() on a standard DataAdapter.

	Public Overridable Overloads Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) _
		As DataTable() Implements System.Data.IDataAdapter.FillSchema

		Dim t(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(t, 0)
		Return t
	End Function


	' Does not make sense for DataTables.

	Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update

		' Rows are only read, never written back, so Update always throws.
		Throw New InvalidOperationException()
	End Function


	' parameters for the Fill operation

	Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		' The parameter array is built once and cached for the adapter's lifetime.
		If fillDataParameters Is Nothing Then
			Dim dbProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

			Dim strKeyParam As DbParameter = dbProviderFactory.CreateParameter()
			strKeyParam.ParameterName = "strKey"
			strKeyParam.DbType = DbType.AnsiString

			Dim strValueParam As DbParameter = dbProviderFactory.CreateParameter()
			strValueParam.ParameterName = "strValue"
			strValueParam.DbType = DbType.AnsiString

			fillDataParameters = New DbParameter() {strKeyParam, strValueParam}
		End If

		Return fillDataParameters
	End Function

	''' <summary>
	''' The array is created on first use, and every call stores its values; the parameterless
	''' Fill and FillPage reuse the latest ones.
	''' </summary>
	Private Sub SetFillParameters(ByVal strKey As String, ByVal strValue As String)
		If fillDataParameters Is Nothing Then
			' initialize array of parameters 
			Me.GetFillParameters()
		End If
		' assign passed parameters
		fillDataParameters(0).Value = strKey
		fillDataParameters(1).Value = strValue
	End Sub


	' fills the dataset passed as parameter with records from the xLicenses table
	' based on the conditions passed as parameters. 


	Public Overridable Overloads Function Fill(ByVal dataSet As vwLicensesDataSet, ByVal strKey As String, ByVal strValue As String) As Integer Implements IvwLicensesDataAdapter.Fill
		' Resets the working members and may pick up the thread's ambient transaction.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		vwLicensesSet = dataSet

		SetFillParameters(strKey, strValue)

		'---------------------------
		' Copy parameters in member variables
		'---------------------------
		AV8strKey = strKey
		AV9strValu = strValue

		'---------------------------
		' Using a cursor to get the rows
		'---------------------------
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			' maxRows -1 means no TOP clause and no row limit in the read loop.
			executePrivate(0, -1)
		Finally
			' Runs even when the query throws.
			Cleanup()
		End Try

		' The number of rows loaded.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwLicensesDataSet, ByVal strKey As String, ByVal strValue As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwLicensesDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		vwLicensesSet = dataSet

		SetFillParameters(strKey, strValue)

		'---------------------------
		'Copy parameters in member variables
		'---------------------------
		AV8strKey = strKey
		AV9strValu = strValue

		'---------------------------
		' Using a forward cursor to get the rows
		'---------------------------
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	'
	' Get the total number of records based on the condition 
	' passed as parameter.
	'


	Public Overridable Function GetRecordCount(ByVal strKey As String, ByVal strValue As String) As Integer Implements IvwLicensesDataAdapter.GetRecordCount
		' Initialize is not called here, so the values stored by an earlier Fill stay as they are.
		Try
			'---------------------------
			' Copy parameters in member variables
			'---------------------------
			SetFillParameters(strKey, strValue)

			'---------------------------
			'Using a forward cursor to get the rows
			'---------------------------
			Return GetInternalRecordCount(strKey, strValue)
		Finally
			Cleanup()
		End Try
	End Function

	Private Function GetInternalRecordCount(ByVal strKey As String, ByVal strValue As String) As Integer
		' Always opens its own read-only connection and ignores Transaction.
		If daCurrentTransaction Is Nothing Then
			connxLicensesSelect1 = dsDefault.GetReadOnlyConnection()
		Else
			connxLicensesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		End If

		' Filter and the two LIKE conditions are applied to the count, as to the data query.
		Dim whereConditions As String = " WHERE " & filterString & "  (TM1.[LicenseKey] like '%' + @strKey + '%') AND (TM1.[LicenseValue] like '%' + @strValue + '%')"

		'---------------------------
		' Build Command String
		'---------------------------
		scmdbuf = "SELECT COUNT(*) FROM [xLicenses] TM1" & whereConditions & "  "

		'---------------------------
		'Forward cursor (fast, non-scrollable, forward only, read-only)
		'---------------------------
		cmxLicensesSelect1 = connxLicensesSelect1.GetCommand(scmdbuf, False)

		If cmxLicensesSelect1.IDbCommand.Parameters.Count = 0 Then
			cmxLicensesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
			cmxLicensesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
		End If

		'---------------------------
		'Using parameters
		'---------------------------
		lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")
		lV9strValu = StringUtil.PadRight(StringUtil.RTrim(strValue), 50, "%")
		cmxLicensesSelect1.SetParameter(0, lV8strKey)
		cmxLicensesSelect1.SetParameter(1, lV9strValu)

		cmxLicensesSelect1.ErrorMask = cmxLicensesSelect1.ErrorMask Or ErrorMask.Lock

		xLicensesSelect1 = cmxLicensesSelect1.FetchData()

		'---------------------------
		'check null
		'---------------------------
		If (xLicensesSelect1.IsDBNull(0)) Then
			m_RecordCount = 0
		Else
			m_RecordCount = xLicensesSelect1.GetInt32(0)
		End If
		xLicensesSelect1.Close()
		dsDefault.CloseConnection(connxLicensesSelect1)

		Return m_RecordCount
	End Function


	' Fills the dataset passed as parameter with records from the xLicenses table.


	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill,
				IvwLicensesDataAdapter.Fill
		' A DataSet of another type is filled through a typed copy that is merged into it.
		vwLicensesSet = TryCast(dataSet, vwLicensesDataSet)
		If (Not vwLicensesSet Is Nothing) Then
			Return Me.Fill(vwLicensesSet)
		Else
			vwLicensesSet = New vwLicensesDataSet()
			Me.Fill(vwLicensesSet)
			dataSet.Merge(vwLicensesSet)
			Return vwLicensesSet.Tables(0).Rows.Count
		End If
	End Function


	' Overloaded function to fill a vwLicensesDataSet. Type is checked and passed to
	' the procedure defined with vwLicensesDataSet.

	Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwLicensesDataAdapter.FillPage
		vwLicensesSet = TryCast(dataSet, vwLicensesDataSet)
		If (Not vwLicensesSet Is Nothing) Then
			Return Me.FillPage(vwLicensesSet, startRow, maxRows)
		Else
			vwLicensesSet = New vwLicensesDataSet()
			Me.FillPage(vwLicensesSet, startRow, maxRows)
			dataSet.Merge(vwLicensesSet)
			Return vwLicensesSet.Tables(0).Rows.Count
		End If
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As vwLicensesDataSet) As Integer Implements IvwLicensesDataAdapter.Fill
		' Needs a prior call that created the parameters; otherwise this throws ArgumentException.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Me.Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString())
		Else
			Throw New ArgumentException()
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwLicensesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwLicensesDataAdapter.FillPage
		' Same requirement as the parameterless Fill: the parameters must already exist.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Me.FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), startRow, maxRows)
		Else
			Throw New ArgumentException()
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	'
	' Main code to fill the dataset passed as parameter. It was generated 
	' based on the command definition from the application model. This procedure is
	' shared (Fill and FillPage).
	'

	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		' With a transaction, the query runs on that transaction's connection, so it sees rows the
		' transaction has not yet committed.
		If daCurrentTransaction Is Nothing Then
			'---------------------------
			' Open ReadOnlyConnection
			'---------------------------
			connxLicensesSelect2 = dsDefault.GetReadOnlyConnection()
		Else
			connxLicensesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		End If

		' filterString is Nothing until Filter is set, and VB concatenates Nothing as "". When
		' set, it is placed in front of the LIKE conditions, so it must join with them.
		m_WhereString = " WHERE " & filterString & "  (TM1.[LicenseKey] like '%' + @strKey + '%') AND (TM1.[LicenseValue] like '%' + @strValue + '%')"

		'---------------------------
		' Build Command String
		'---------------------------
		If (maxRows >= 0) Then
			' The first page needs only TOP maxRows. maxRows 0 gives TOP 0.
			If (startRow = 0) Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[LicenseKey], TM1.[LicenseValue]" & " FROM [xLicenses] TM1" & m_WhereString & "" & orderString & ""
			Else
				' m_WhereString always starts with " WHERE ", so sWhereSep is always " AND ".
				If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				'---------------------------
				'Get number of matching rows
				'---------------------------
				Dim rowsMatching As Integer = GetInternalRecordCount(AV8strKey, AV9strValu)
				' Clamps the page to the rows that exist. With 25 matches, startRow 20 and maxRows
				' 10, the result is 5. With startRow 30 it is 0, and no query is run.
				m_TopRowCount = CInt(IIf(rowsMatching >= (startRow + maxRows), maxRows, IIf(rowsMatching >= startRow, rowsMatching - startRow, 0)))
				If m_TopRowCount = 0 Then
					Exit Sub
				End If

				' Skips the first startRow keys in order, takes the next maxRows keys, then
				' reloads those rows in order. This assumes LicenseKey identifies one row. Without
				' Order, TOP has no defined order, so page boundaries are not stable.
				scmdbuf = "SELECT TM1.[LicenseKey], TM1.[LicenseValue]" & " FROM [xLicenses] TM1" & " WHERE TM1.[LicenseKey] IN" & " ( SELECT TOP " & maxRows.ToString() & " TM1.[LicenseKey] " & " FROM [xLicenses] TM1" & m_WhereString & "" & sWhereSep & "TM1.[LicenseKey] NOT IN " & "( SELECT TOP " & startRow.ToString() & " TM1.[LicenseKey] " & " FROM [xLicenses] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
				End If
		Else
			' A negative maxRows returns every matching row.
			scmdbuf = "SELECT TM1.[LicenseKey], TM1.[LicenseValue]" & " FROM [xLicenses] TM1" & m_WhereString & "" & orderString & " "
		End If

		'---------------------------
		'Forward cursor (fast, non-scrollable, forward only, read-only)
		'---------------------------
		cmxLicensesSelect2 = connxLicensesSelect2.GetCommand(scmdbuf, False)

		If cmxLicensesSelect2.IDbCommand.Parameters.Count = 0 Then
			cmxLicensesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
			cmxLicensesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
		End If

		'---------------------------
		'Using parameters
		'---------------------------
		lV8strKey = StringUtil.PadRight(StringUtil.RTrim(AV8strKey), 50, "%")
		lV9strValu = StringUtil.PadRight(StringUtil.RTrim(AV9strValu), 50, "%")
		cmxLicensesSelect2.SetParameter(0, lV8strKey)
		cmxLicensesSelect2.SetParameter(1, lV9strValu)

		cmxLicensesSelect2.ErrorMask = cmxLicensesSelect2.ErrorMask Or ErrorMask.Lock

		xLicensesSelect2 = cmxLicensesSelect2.FetchData()

		'---------------------------
		'Handle page
		'---------------------------
		Dim rowCounter As Integer = 0
		' With maxRows -1, rowCounter never equals it, so only HasMoreRows ends the loop.
		Do While cmxLicensesSelect2.HasMoreRows AndAlso (rowCounter <> maxRows)

			'---------------------------
			'Buffer variables for output data access command
			'---------------------------
			m_LicenseKey = dsDefault.Db.GetString(xLicensesSelect2, 0, m__LicenseKeyIsNull)
			m_LicenseValue = dsDefault.Db.GetString(xLicensesSelect2, 1, m__LicenseValueIsNull)

			'---------------------------
			' Copy columns to row
			'---------------------------
			rowxLicenses = vwLicensesSet.xLicenses.NewxLicensesRow()
			' A NULL column is stored as DBNull, not as the buffered string.
			rowxLicenses("LicenseKey") = IIf(m__LicenseKeyIsNull, DBNull.Value, m_LicenseKey)
			rowxLicenses("LicenseValue") = IIf(m__LicenseValueIsNull, DBNull.Value, m_LicenseValue)

			'---------------------------
			' Add row and accept changes
			'---------------------------
			AddRowXlicenses()

			rowCounter = rowCounter + 1

			cmxLicensesSelect2.HasMoreRows = xLicensesSelect2.Read()
		Loop
		xLicensesSelect2.Close()
		dsDefault.CloseConnection(connxLicensesSelect2)

		Cleanup()

	End Sub


	' Dispose database objects

	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	Private Sub AddRowXlicenses()
		' AcceptChanges leaves the row Unchanged, so the dataset holds no pending inserts.
		vwLicensesSet.xLicenses.AddxLicensesRow(rowxLicenses)
		rowxLicenses.AcceptChanges()
	End Sub

	Public Property Filter() As String Implements IvwLicensesDataAdapter.Filter
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			filterCondition = Value
			' The filter string is built when Filter is assigned and used on the next fill.
			filterString = QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property

	Private Sub Init_order_Xlicenses()
		Order = New ArrayList()
	End Sub

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(CInt(attribute))
	End Function

	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

		AV8strKey = ""
		AV9strValu = ""
		scmdbuf = ""
		m_WhereString = ""
		lV8strKey = ""
		lV9strValu = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0
		m__LicenseKeyIsNull = False
		m_LicenseKey = ""
		m__LicenseValueIsNull = False
		m_LicenseValue = ""

		' Uses the transaction in the thread's named slot only when none is set. Once picked up,
		' it stays for later calls until it completes.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	''' <summary>
	''' Values index attributeNames.
	''' </summary>
	Public Enum Attribute
		LicenseKey
		LicenseValue
	End Enum

End Class
