' Loads suburb rows from the [xSuburbs] table into the xSuburbs table of a vwcSuburbsDataSet and
' counts the matching rows. A row matches when its SuburbName is LIKE the search text padded with
' %, and rows load either in full or one page at a time. Each Fill or FillPage call resets working
' fields through Initialize, then stores the search text in the parameter array and in AV8strSubu
' and rebuilds the ORDER BY text from Order. It then runs executePrivate, which takes its own
' connection or the current transaction's, builds the SELECT and copies rows in. The adapter only
' reads: Update throws, and loaded rows are accepted, so they carry no pending changes.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Collections
Imports System.Resources
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.Cache
Imports System.Runtime.InteropServices

Public Class vwcSuburbsDataAdapter
	Implements IDataAdapter, IvwcSuburbsDataAdapter
	''' <summary>
	''' Target set of the current fill; the row loop adds its rows to this set's xSuburbs table.
	''' </summary>
	Private vwcSuburbsSet As vwcSuburbsDataSet
	''' <summary>
	''' When set, both the count query and the row query run on this transaction's connection
	''' instead of opening their own.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction		

	Private filterCondition As String
	''' <summary>
	''' SQL form of filterCondition, placed straight after WHERE and ahead of the SuburbName test;
	''' until Filter is set it is Nothing, which concatenates as empty text.
	''' </summary>
	Private filterString As String
	Private filterStringCond As String
	''' <summary>
	''' Ascending and reversed ORDER BY clauses, rebuilt from orderArray on every Fill and FillPage.
	''' </summary>
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList
	''' <summary>
	''' Created on first use, with one element; element 0 holds the last search text given, which
	''' the overloads without a strSuburb argument reuse.
	''' </summary>
	Private fillDataParameters() As DbParameter

		Private rowxSuburbs As vwcSuburbsDataSet.xSuburbsRow
		
	Private m_RecordCount As Integer
Private m_TopRowCount As Integer
''' <summary>
''' Per-row buffers and null flags that the row loop fills from the reader before it builds each
''' DataRow.
''' </summary>
Private m_SuburbID As Long

	Private scmdbuf As String 
Private m_WhereString As String 
	Private sWhereSep As String

	Private m__SuburbIDIsNull As Boolean
Private m__SuburbNameIsNull As Boolean

	''' <summary>
	''' AV8strSubu keeps the caller's search text for executePrivate; lV8strSubu is that text
	''' trimmed and padded with % for the LIKE parameter.
	''' </summary>
	Private AV8strSubu As String 
	Private lV8strSubu As String 
	Private m_SuburbName As String 
''' <summary>
''' One DataStore per adapter instance, created with the instance and disposed by Cleanup after each
''' fill or count.
''' </summary>
Private dsDefault As DataStore = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
Private m_ResourceManager As System.Resources.ResourceManager
Private resourceManagerTables As System.Resources.ResourceManager
					
	'Cursors Datareader
	Private connxSuburbsSelect1 As ReadOnlyConnection
	''' <summary>
	''' The Select1 objects serve the COUNT query and the Select2 objects serve the row query.
	''' </summary>
	Private cmxSuburbsSelect1 As ReadOnlyCommand
	Private xSuburbsSelect1 As IDataReader
	Private connxSuburbsSelect2 As ReadOnlyConnection
	Private cmxSuburbsSelect2 As ReadOnlyCommand
	Private xSuburbsSelect2 As IDataReader
	'End of datareader definitions

	Public Sub New()
		' The order list starts empty, so both strings first hold only " ORDER BY TM1.[SuburbID]".
		Init_order_Xsuburbs()
		orderString = GetOrderString(order, True)
		reverseOrderString = GetOrderString(order, False)
	End Sub

	Public Property Transaction() As IDbTransaction
		Get
			Transaction = daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property
	''' <summary>
	''' Adding OrderAttribute items to this list, or replacing it, takes effect on the next Fill or
	''' FillPage, which rebuild the order strings.
	''' </summary>
	Public Property Order() As ArrayList
		Get
			Order = orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property
	' Check if we have a optional order parameter passed from the Business Process
	' TM1.[SuburbID] ends the clause when the list lacks it, so no two rows tie.
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, _
	         ByVal AscendingOrder As Boolean) As String
		Dim orderAttrName As OrderAttribute
		Dim orderString As String = ""
		Dim separator As String = ""

		If ListOrder.Count > 0 Then
			separator = " ORDER BY "
		End If
		' With one item, SuburbID descending, passing True yields " ORDER BY  TM1.[SuburbID] DESC"
		' and False yields " ORDER BY  TM1.[SuburbID]", so the False string flips each column's
		' direction.
		For Each orderAttrName In ListOrder
			If orderAttrName.OrderAttributeAscending = _
			      AscendingOrder Then
				orderString &= separator &  " " & orderAttrName.OrderAttributeString
			Else
				orderString &= separator & " " & _
				    orderAttrName.OrderAttributeString & " DESC"
			End If
			separator = ", "
		Next orderAttrName
		If Not orderString.Contains("TM1.[SuburbID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[SuburbID]"
		Return orderString
	End Function
	''' <summary>
	''' Fixed value; the setter discards what it is given, and MissingSchemaAction below works the
	''' same way.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return (System.Data.MissingMappingAction.Passthrough)
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property
	Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return (System.Data.MissingSchemaAction.Ignore)
		End Get
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property
	''' <summary>
	''' Returns a new, empty collection on each read, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Dim ormTableMappings As New DataTableMappingCollection
			Return ormTableMappings
		End Get
	End Property
	''' <summary>
	''' Adds no schema whatever schemaType is; it only returns the set's existing tables as an
	''' array.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim dataTables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

	''' <summary>
	''' Rows cannot be saved through this adapter; every call throws.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
		Throw New InvalidOperationException
	End Function

	''' <summary>
	''' Built with the SqlClient factory; its value stays unset until SetFillParameters stores a
	''' search text.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
			Dim dbFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim strSuburbDBParameter1 As DbParameter = dbFactory.CreateParameter
			strSuburbDBParameter1.ParameterName = "strSuburb"
			strSuburbDBParameter1.DbType = DbType.AnsiString
			fillDataParameters = New DbParameter() {strSuburbDBParameter1}

		End If
		Return fillDataParameters
	End Function

	Private Sub SetFillParameters(ByVal strSuburb As String)
		If fillDataParameters Is Nothing Then
			GetFillParameters() ' Create the array!
		End If
		' Stores the search text so that the overloads without strSuburb can repeat the last
		' search.
		fillDataParameters(0).Value = strSuburb
	End Sub

	Public Overridable Function Fill(ByVal dataSet As vwcSuburbsDataSet, ByVal strSuburb As String) As Integer Implements IvwcSuburbsDataAdapter.Fill
		' Counting rows before and after the call makes the return value only the rows this call
		' added, even when the table already held rows.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Initialize clears AV8strSubu, so the search text has to be assigned after it, as it is
		' here.
		Initialize()
		vwcSuburbsSet = dataSet
		SetFillParameters(strSuburb)
		AV8strSubu = strSuburb
		orderString = GetOrderString(order, True)
		reverseOrderString = GetOrderString(order, False)
		Try
			' A maxRows of -1 takes the unpaged query, and the row loop never reaches the limit,
			' so every matching row is loaded. The return value is the number of rows added.
			executePrivate(0, -1)

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	''' <summary>
	''' startRow is the number of matching rows to skip in order, and maxRows is the page size;
	''' executePrivate chooses the query for each case.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As vwcSuburbsDataSet, ByVal strSuburb As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcSuburbsDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		vwcSuburbsSet = dataSet
		SetFillParameters(strSuburb)
		AV8strSubu = strSuburb
		orderString = GetOrderString(order, True)
		reverseOrderString = GetOrderString(order, False)
		Try
			executePrivate(startRow, maxRows)

		Finally
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	Public Overridable Function GetRecordCount(ByVal strSuburb As String) As Integer Implements IvwcSuburbsDataAdapter.GetRecordCount
		Try
			SetFillParameters(strSuburb)
			' Runs without Initialize; a transaction already taken and the current Filter apply to
			' this count.
			Return GetInternalRecordCount(strSuburb)
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Counts with the same WHERE text executePrivate uses, so paging totals agree with the row
	''' query; the connection it takes is closed before it returns.
	''' </summary>
	Private Function GetInternalRecordCount(ByVal strSuburb As String) As Integer

		If Not daCurrentTransaction Is Nothing Then
			connxSuburbsSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxSuburbsSelect1 = dsDefault.GetReadOnlyConnection
		End If
		' Get the WHERE statement
		Dim whereCommand As String = " WHERE " & filterString & "  TM1.[SuburbName] like '' + @strSuburb + ''"

		scmdbuf = "SELECT COUNT(*) FROM [xSuburbs] TM1" & whereCommand & "  "
		cmxSuburbsSelect1 = connxSuburbsSelect1.GetCommand(scmdbuf, False)

		' Index 0 in SetParameter below is this single parameter, 50 characters wide, the same
		' length as the padded pattern.
		If cmxSuburbsSelect1.IDbCommand.Parameters.Count = 0 Then
			cmxSuburbsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSuburb", DbType.AnsiString, 50))
		End If
		' "Ab  " trims to "Ab" and is then padded with 48 "%" signs, so the LIKE test matches any
		' SuburbName that begins with Ab.
		lV8strSubu = StringUtil.PadRight(StringUtil.RTrim(strSuburb), 50, "%")
		cmxSuburbsSelect1.SetParameter(0, lV8strSubu)
		cmxSuburbsSelect1.ErrorMask = cmxSuburbsSelect1.ErrorMask Or ErrorMask.IgnoreNullKey

		xSuburbsSelect1 = cmxSuburbsSelect1.FetchData()

		' A null COUNT result is read as 0.
		If xSuburbsSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = xSuburbsSelect1.GetInt32(0)
		End If

		xSuburbsSelect1.Close()

		dsDefault.CloseConnection(connxSuburbsSelect1)

		Return (m_RecordCount)
	End Function


	''' <summary>
	''' A typed set goes to the overload that repeats the last search text, which throws
	''' ArgumentException if no search text has been given on this instance.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwcSuburbsDataAdapter.Fill
		' A dataSet that is not a vwcSuburbsDataSet is filled through a new vwcSuburbsDataSet
		' and merged.
		vwcSuburbsSet = TryCast(dataSet, vwcSuburbsDataSet)
		If Not vwcSuburbsSet Is Nothing Then
			Return (Fill(vwcSuburbsSet))   ' Fill  Multiple Tables
		End If
		vwcSuburbsSet = New vwcSuburbsDataSet
		Fill(vwcSuburbsSet)
		dataSet.Merge(vwcSuburbsSet)
		' Returns the number of rows loaded into the new set, not the size of dataSet's table
		' after the merge.
		Return vwcSuburbsSet.Tables(0).Rows.Count
	End Function

	Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcSuburbsDataAdapter.FillPage
		vwcSuburbsSet = TryCast(dataSet, vwcSuburbsDataSet)
		If Not vwcSuburbsSet Is Nothing Then
			Return (FillPage(vwcSuburbsSet, startRow, maxRows))   ' Fill Page  Multiple Tables
		End If
		vwcSuburbsSet = New vwcSuburbsDataSet
		FillPage(vwcSuburbsSet, startRow, maxRows)
		dataSet.Merge(vwcSuburbsSet)
		Return vwcSuburbsSet.Tables(0).Rows.Count
	End Function

	''' <summary>
	''' Repeats the last search text kept in the fill parameters; if there is none, the call throws
	''' ArgumentException.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As vwcSuburbsDataSet) As Integer Implements IvwcSuburbsDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Fill(dataSet, fillDataParameters(0).Value.ToString)
		Else
			Throw New ArgumentException
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function FillPage(ByVal dataSet As vwcSuburbsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcSuburbsDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
		Else
			Throw New ArgumentException
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Needs vwcSuburbsSet, AV8strSubu and orderString set beforehand, as Fill and FillPage do. A
	''' negative maxRows loads all matches, startRow 0 uses a plain TOP, and a larger startRow uses
	''' nested TOP and NOT IN subqueries.
	''' </summary>
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim TotalRowsBeforeFetchStart As Integer
		If Not daCurrentTransaction Is Nothing Then
			connxSuburbsSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxSuburbsSelect2 = dsDefault.GetReadOnlyConnection
		End If
		' Get the WHERE statement
		m_WhereString = " WHERE " & filterString & "  TM1.[SuburbName] like '' + @strSuburb + ''"

		' Every branch orders by orderString, which always contains TM1.[SuburbID], so each TOP
		' picks a fixed set of rows.
		If maxRows >= 0 Then
			' Scroll forward.  
			If startRow = 0 Then

				' If startRow is zero, a simpler SELECT TOP statement will do.
				scmdbuf = "SELECT TOP " & maxRows.ToString() & _
							"  TM1.[SuburbID], TM1.[SuburbName] " & _
							"FROM [xSuburbs] TM1" & _
							m_WhereString & _
							"" & _
							orderString & _
							""

			ElseIf m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
				sWhereSep = " WHERE "
				' To page through a larger result set, start by finding the first row that will be excluded. 
				' Then restrict the count of rows based on that.
				TotalRowsBeforeFetchStart = GetInternalRecordCount(AV8strSubu)
				' With 25 matches, startRow 20 and maxRows 10: 25 is less than 30 but at least 20,
				' so 5 rows remain; with 15 matches the result is 0.
				m_TopRowCount = IIf(TotalRowsBeforeFetchStart >= startRow + maxRows, maxRows, IIf(TotalRowsBeforeFetchStart >= startRow, TotalRowsBeforeFetchStart - startRow, 0))
				' No match lies at or past startRow, so the row query is not run.
				If m_TopRowCount = 0 Then Exit Sub
				scmdbuf = "SELECT TM1.[SuburbID], TM1.[SuburbName] " & _
							"FROM [xSuburbs] TM1 " & _
							"WHERE TM1.[SuburbID] IN ( " & _
							"SELECT TOP " & maxRows.ToString() & _
							" TM1.[SuburbID] " & _
							" FROM [xSuburbs] TM1" & _
							m_WhereString & _
							"" & _
							sWhereSep & _
							"TM1.[SuburbID] NOT IN ( " & _
							"SELECT TOP " & startRow.ToString() & _
							" TM1.[SuburbID] " & _
							" FROM [xSuburbs] TM1" & _
							m_WhereString & _
							"" & _
							orderString & _
							")" & _
							orderString & _
							")" & _
							orderString & _
							"" 
			Else
				' m_WhereString already holds a WHERE clause, so the NOT IN test is joined to it
				' with AND.
				sWhereSep = " AND "
				' To page through a larger result set, start by finding the first row that will be excluded. 
				' Then restrict the count of rows based on that.
				TotalRowsBeforeFetchStart = GetInternalRecordCount(AV8strSubu)
				m_TopRowCount = IIf(TotalRowsBeforeFetchStart >= startRow + maxRows, maxRows, IIf(TotalRowsBeforeFetchStart >= startRow, TotalRowsBeforeFetchStart - startRow, 0))
				If m_TopRowCount = 0 Then Exit Sub
				' The innermost query takes the IDs of the first startRow rows in order, the
				' middle query takes the next maxRows IDs not among them, and the outer query
				' fetches those rows in order; startRow 20 with maxRows 10 gives rows 21 to 30.
				scmdbuf = "SELECT TM1.[SuburbID], TM1.[SuburbName] " & _
							"FROM [xSuburbs] TM1 " & _
							"WHERE TM1.[SuburbID] IN ( " & _
							"SELECT TOP " & maxRows.ToString() & _
							" TM1.[SuburbID] " & _
							" FROM [xSuburbs] TM1" & _
							m_WhereString & _
							"" & _
							sWhereSep & _
							"TM1.[SuburbID] NOT IN ( " & _
							"SELECT TOP " & startRow.ToString() & _
							" TM1.[SuburbID] " & _
							" FROM [xSuburbs] TM1" & _
							m_WhereString & _
							"" & _
							orderString & _
							")" & _
							orderString & _
							")" & _
							orderString & _
							"" 
			End If

		Else			' Scroll backward - outdated  set maxrows to 0 or -1
			' Loads every matching row in order, with no TOP limit.
			scmdbuf = "SELECT TM1.[SuburbID], TM1.[SuburbName] " & _
						"FROM [xSuburbs] TM1" & _
						m_WhereString & _
						"" & _
						orderString & _
						" "
		End If

		cmxSuburbsSelect2 = connxSuburbsSelect2.GetCommand(scmdbuf, False)

		If cmxSuburbsSelect2.IDbCommand.Parameters.Count = 0 Then
			cmxSuburbsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSuburb", DbType.AnsiString, 50))
		End If
		lV8strSubu = StringUtil.PadRight(StringUtil.RTrim(AV8strSubu), 50, "%")
		cmxSuburbsSelect2.SetParameter(0, lV8strSubu)
		cmxSuburbsSelect2.ErrorMask = cmxSuburbsSelect2.ErrorMask Or ErrorMask.IgnoreNullKey

		xSuburbsSelect2 = cmxSuburbsSelect2.FetchData()

		Dim currentRecordCount As Integer = 0
		' Each row is consumed before Read advances, so the reader is taken to be on its first row
		' after FetchData; the counter ends a page once it reaches maxRows.
		Do While cmxSuburbsSelect2.HasMoreRows AndAlso currentRecordCount <> maxRows

			m_SuburbID = dsDefault.Db.GetInt64(xSuburbsSelect2, 0, m__SuburbIDIsNull)
			
			m_SuburbName = dsDefault.Db.GetString(xSuburbsSelect2, 1, m__SuburbNameIsNull)
			rowxSuburbs = vwcSuburbsSet.xSuburbs.NewxSuburbsRow

			' A null ID is stored in the row as DBNull.
			rowxSuburbs("SuburbID") = IIf(m__SuburbIDIsNull, Convert.DBNull, m_SuburbID)
			AddRowXsuburbs()
			currentRecordCount += 1
			cmxSuburbsSelect2.HasMoreRows = xSuburbsSelect2.Read()
		Loop
	
		xSuburbsSelect2.Close()
	
		dsDefault.CloseConnection(connxSuburbsSelect2)
	
		' Disposes the DataStore; Fill and FillPage call Cleanup again in their Finally blocks.
		Cleanup()

	End Sub

	Protected Sub Cleanup()

		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Accepting each row right after it is added marks it Unchanged, so the set shows no pending
	''' inserts.
	''' </summary>
	Private Sub AddRowXsuburbs()

		Me.vwcSuburbsSet.xSuburbs.AddxSuburbsRow(rowxSuburbs)
		rowxSuburbs.AcceptChanges()
	End Sub

	''' <summary>
	''' The SQL form of the condition applies to both the count query and the row query.
	''' </summary>
	Public Property Filter() As String Implements IvwcSuburbsDataAdapter.Filter
		Set(ByVal Value As String)
			filterCondition = Value
			filterString = QueryHelper.AddFilterString(filterCondition)
		End Set
		Get
			Return filterCondition
		End Get
	End Property

	' Script to initialize ORDERARRAY
	Private Sub Init_order_Xsuburbs()
		Me.order = New ArrayList()
	End Sub

	''' <summary>
	''' Holds one ORDER BY column and its direction; the SQL name is looked up in attributeNames by
	''' the enum value, so Attribute members and array entries have to stay in the same order.
	''' </summary>
	Public Class OrderAttribute

		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Public Sub New(ByVal orderAttributeName As Attribute, _
				 ByVal orderAttributeAscending As Boolean)

			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)

		End Sub
		Public Sub New(ByVal orderAttributeName As Attribute)

			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)

		End Sub
	End Class


	Enum Attribute
		SuburbID
	End Enum

	''' <summary>
	''' Indexed by Attribute value, so SuburbID is entry 0.
	''' </summary>
	Private Shared attributeNames() As String = New String() {"TM1.[SuburbID]"}

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(attribute)
	End Function

	''' <summary>
	''' Runs before every Fill and FillPage: it loads the resource managers and clears the per-fill
	''' fields.
	''' </summary>
	Private Sub Initialize()

		m_ResourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

		AV8strSubu = ""
		scmdbuf = ""
		m_WhereString = ""
		lV8strSubu = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0
		m__SuburbIDIsNull = False
		m_SuburbID = 0
		m__SuburbNameIsNull = False
		m_SuburbName = ""

		' A transaction in the thread's named slot is adopted only when none is set. Once adopted,
		' it stays on this instance for later calls until it completes.
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			Me.Transaction = System.Threading.Thread.GetData( _
				System.Threading.Thread.GetNamedDataSlot( _
					DeklaritTransaction.TransactionSlotName))
		End If

	End Sub

End Class
