' Loads rows of the xPostcodes table whose PostcodeNumber starts with a given prefix into a typed
' vwPostcodesDataSet, either all of them, one page of them, or just their count. Each fill that
' has a prefix stores it, rebuilds the ORDER BY text from Order, and runs executePrivate.
' executePrivate opens a read-only connection, joined to the current transaction when there is
' one. It then builds the SELECT, copies each row into the set and disposes the data store. The
' prefix is kept in one reusable fill parameter, so the overloads without a prefix depend on an
' earlier call having set it. Nothing is written back: Update throws.
Imports System
Imports System.Data
Imports System.Resources
Imports System.Configuration
Imports System.Reflection
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.Error


''' <summary>
''' The generic IDataAdapter members either hand off to the typed IvwPostcodesDataAdapter overloads
''' or return fixed values.
''' </summary>
Public Class vwPostcodesDataAdapter
	Implements IDataAdapter, IvwPostcodesDataAdapter

	' data structure holding fetched data
	Private vwPostcodesSet As vwPostcodesDataSet

	' transaction executing update command
	Private daCurrentTransaction As System.Data.IDbTransaction

	' optional filter
	Private filterCondition As String
	''' <summary>
	''' Text from QueryHelper.AddFilterString for the current Filter; every query splices it
	''' verbatim between WHERE and the prefix condition.
	''' </summary>
	Private filterString As String

	' optional filter
	Private filterStringCond As String

	' optional order
	Private orderString As String
	''' <summary>
	''' Same columns as orderString with each direction flipped by GetOrderString; the two are
	''' always rebuilt together.
	''' </summary>
	Private reverseOrderString As String
	Private orderArray as ArrayList

	''' <summary>
	''' Single-element array created lazily by GetFillParameters and kept for the adapter's
	''' lifetime, so a prefix stored in it survives between calls and feeds the overloads that take
	''' no prefix.
	''' </summary>
	Private fillDataParameters As System.Data.Common.DbParameter()
	''' <summary>
	''' Row being built in executePrivate and handed to AddRowxPostcodes.
	''' </summary>
	Private rowxPostcodes As DeKlaritPatientTracking.vwPostcodesDataSet.xPostcodesRow
	
	Private m_RecordCount as Integer
	''' <summary>
	''' Rows the requested page can still return, worked out from the record count; zero makes
	''' executePrivate return before the row query.
	''' </summary>
	Private m_TopRowCount as Integer
	Private m_PostcodeID as Int64
	Private scmdbuf as string
	Private m_WhereString as String
	Private sWhereSep as String
	''' <summary>
	''' Set by the Db getters when the column is NULL, so the row receives DBNull instead of the
	''' default value.
	''' </summary>
	Private m__PostcodeIDIsNull As Boolean
	Private m__PostcodeNumberIsNull As Boolean
	''' <summary>
	''' Prefix for the current fill; executePrivate reads it for both the count query and the row
	''' query.
	''' </summary>
	Private AV8strPost As String
	Private lV8strPost As String
	Private m_PostcodeNumber as String
	
	Public Sub New()
		MyBase.New()
		' Each adapter gets its own SQL Server data store on the configured connection string,
		' using the same slot name that Initialize reads the thread's transaction from.
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		Init_order_Xpostcodes()
		' The default order is PostcodeNumber ascending, which GetOrderString turns into " ORDER
		' BY  TM1.[PostcodeNumber], TM1.[PostcodeID]".
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
	End Sub

	Public Property Transaction as System.Data.IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(Value As System.Data.IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	Public Property Order() As ArrayList
		Get	
			Return orderArray
		End Get
		Set
			orderArray = value
		End Set
	End Property

	''' <summary>
	''' An entry keeps its column plain when its ascending flag equals AscendingOrder and gets DESC
	''' otherwise, so passing false flips every entry. ListOrder must not be Nothing.
	''' </summary>
	Public Shared Function GetOrderString(ListOrder as ArrayList, AscendingOrder as Boolean) as String
		Dim s as String = ""
		Dim sTemp as String = ""
		Dim att as vwPostcodesDataAdapter.OrderAttribute
		If ListOrder.Count > 0 Then
			sTemp = " ORDER BY "
		End If
		For Each att In ListOrder
			If att.OrderAttributeAscending = AscendingOrder Then
				s &= sTemp & " " & att.OrderAttributeString
			Else 
				s &= sTemp & " " & att.OrderAttributeString & " DESC"
			End If
			sTemp = ", "
		Next att
		' PostcodeID is appended, always ascending, as a final key so the order is fully
		' determined, which the TOP/NOT IN paging in executePrivate relies on. An empty list gives
		' " ORDER BY TM1.[PostcodeID]". The default list with false gives " ORDER BY
		' TM1.[PostcodeNumber] DESC, TM1.[PostcodeID]".
		If Not s.Contains("TM1.[PostcodeID]") Then s = s & If(s = "", " ORDER BY ", ", ") & "TM1.[PostcodeID]"
		Return s
	End Function
	
	#Region "IDataAdapter Implementation"
	
	''' <summary>
	''' Both actions are fixed; the setters here and below discard their values.
	''' </summary>
	Public Property MissingMappingAction As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set
		End Set
	End Property

	Public Property MissingSchemaAction As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set
		End Set
	End Property

	''' <summary>
	''' A new, empty collection is returned on each call, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Dim tableMaps As New System.Data.Common.DataTableMappingCollection()
			Return tableMaps
		End Get
	End Property

	''' <summary>
	''' Does not query the database; it returns the tables already in dataSet as an array, which is
	''' empty when there are none.
	''' </summary>
	Overridable Public Function FillSchema(dataSet As DataSet, schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
		Dim DataTables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(DataTables, 0)
		Return DataTables
	End Function

	Overridable Public Function Update(dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
		Throw New InvalidOperationException
	End Function

	''' <summary>
	''' The single strPostcodeNumber parameter is created once through the SqlClient provider
	''' factory, and the same array is returned afterwards. A caller can therefore set its Value and
	''' then call a Fill overload without a prefix.
	''' </summary>
	Overridable Public Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
			Dim factory as System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim param0 as System.Data.Common.DbParameter = factory.CreateParameter()
			param0.ParameterName = "strPostcodeNumber"
			param0.DbType = DbType.AnsiString
			fillDataParameters = new System.Data.Common.DbParameter() {param0}
		End If
		Return fillDataParameters
	End Function

	''' <summary>
	''' Stores the prefix in the shared parameter so later prefix-less Fill and FillPage calls reuse
	''' it.
	''' </summary>
	Private Sub SetFillParameters(strPostcodeNumber As String)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
		fillDataParameters(0).Value = strPostcodeNumber
	End Sub

	''' <summary>
	''' Loads every postcode whose number starts with strPostcodeNumber into dataSet. It
	''' returns the number of rows loaded.
	''' </summary>
	Overridable Public Function Fill(dataSet As vwPostcodesDataSet, strPostcodeNumber As String) As Integer Implements IvwPostcodesDataAdapter.Fill
		' Rows already in the table are counted first so the result covers only the rows this call
		' added.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Initialize resets per-call state and, if no transaction with a connection is set, adopts
		' the one stored for the current thread.
		Initialize()
		Me.vwPostcodesSet = dataSet
		SetFillParameters(strPostcodeNumber)
		AV8strPost = strPostcodeNumber
		' Order may have been replaced since construction, so both clauses are rebuilt now.
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
		Try
			' startRow 0 with maxRows -1 selects every matching row, with no TOP and no paging.
			executePrivate(0, -1)
		Finally
			' Disposes the data store even when the query throws.
			Cleanup()
		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	
	''' <summary>
	''' Loads at most maxRows matching rows, skipping the first startRow of them in the current
	''' order.
	''' </summary>
	Overridable Public Function FillPage(dataSet As vwPostcodesDataSet, strPostcodeNumber As String, startRow As Integer, maxRows As Integer) As Integer Implements IvwPostcodesDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		Me.vwPostcodesSet = dataSet
		SetFillParameters(strPostcodeNumber)
		AV8strPost = strPostcodeNumber
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
	    Try
		    executePrivate(startRow, maxRows)
     	Finally
	        Cleanup()
        End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Counts matching rows without loading them. Unlike Fill it does not call Initialize, so it
	''' runs under whatever Transaction already holds.
	''' </summary>
	Overridable Public Function GetRecordCount(strPostcodeNumber As String) As Integer Implements IvwPostcodesDataAdapter.GetRecordCount
    	Dim count As Integer
		Try
	    	SetFillParameters(strPostcodeNumber)
			count = GetInternalRecordCount(strPostcodeNumber)
        Finally
			Cleanup()
		End Try
		Return count
    End Function
    
	Private Function GetInternalRecordCount(strPostcodeNumber As String) as Integer
    	' compute count of all qualifying rows

		If daCurrentTransaction IsNot Nothing Then
			' With a transaction, the count runs on that transaction's own connection; otherwise
			' the store supplies a read-only connection of its own.
			connxPostcodesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxPostcodesSelect1 = dsDefault.GetReadOnlyConnection()
		End If
		' Any filter text comes first, followed by a LIKE of the bound value plus a trailing %.
		Dim m_QueryString as string = " WHERE " & filterString & "  TM1.[PostcodeNumber] like '' + @strPostcodeNumber + '%'"
		scmdbuf = "SELECT COUNT(*) FROM [xPostcodes] TM1" + m_QueryString + "  " 
		cmxPostcodesSelect1 = connxPostcodesSelect1.GetCommand(scmdbuf, false)

		If cmxPostcodesSelect1.IDbCommand.Parameters.Count = 0 Then
			cmxPostcodesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPostcodeNumber", DbType.AnsiString, 50))
		End If
		' For example "30 " is trimmed to "30" and padded to "30" plus 48 '%' signs, which still
		' matches every number starting with 30.
		lV8strPost = StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strPostcodeNumber), 50, "%")
		cmxPostcodesSelect1.SetParameter(0, lV8strPost)
		cmxPostcodesSelect1.ErrorMask = cmxPostcodesSelect1.ErrorMask or Deklarit.Data.ErrorMask.NO_RECORD
		xPostcodesSelect1 = cmxPostcodesSelect1.FetchData()

		' A NULL count is read as 0.
		If xPostcodesSelect1.IsDBNull(0) Then m_RecordCount = 0 Else m_RecordCount = xPostcodesSelect1.GetInt32(0)
		xPostcodesSelect1.Close
		dsDefault.CloseConnection(connxPostcodesSelect1)
		Return m_RecordCount
	End Function

    ''' <summary>
    ''' A typed set goes to Fill(vwPostcodesDataSet), which needs a prefix already stored. Any other
    ''' DataSet is filled through a temporary typed set that is then merged in, and the result is
    ''' that temporary set's row total.
    ''' </summary>
    Overridable Public Function Fill(dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwPostcodesDataAdapter.Fill
    	Me.vwPostcodesSet = TryCast(dataSet, vwPostcodesDataSet)
		If vwPostcodesSet Is Nothing Then
			vwPostcodesSet = new vwPostcodesDataSet()
			Fill(vwPostcodesSet)
			dataSet.Merge(vwPostcodesSet)
			Return vwPostcodesSet.Tables(0).Rows.Count
		else
			Return Fill(vwPostcodesSet)
		End If
    End Function

    ''' <summary>
    ''' Same hand-off as Fill(DataSet), with the page bounds passed through.
    ''' </summary>
    Overridable Public Function FillPage(dataSet As DataSet, startRow As Integer, maxRows As Integer) As Integer Implements IvwPostcodesDataAdapter.FillPage
    	Me.vwPostcodesSet = TryCast(dataSet, vwPostcodesDataSet)
		If Me.vwPostcodesSet Is Nothing Then
			Me.vwPostcodesSet = new vwPostcodesDataSet()
			FillPage(Me.vwPostcodesSet, startRow, maxRows)
			dataSet.Merge(Me.vwPostcodesSet)
			Return vwPostcodesSet.Tables(0).Rows.Count
		else
			Return FillPage(Me.vwPostcodesSet, startRow, maxRows)
		End If
	End Function

	#End Region
	
	''' <summary>
	''' Uses the prefix left in the shared fill parameter by an earlier call or by a caller of
	''' GetFillParameters; when no value is stored it throws ArgumentException.
	''' </summary>
	Overridable Public Function Fill(dataSet As vwPostcodesDataSet) As Integer Implements IvwPostcodesDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Dim strPostcodeNumber As String
		If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
        	strPostcodeNumber = fillDataParameters(0).Value.ToString()
			Fill(dataSet, strPostcodeNumber)
		Else
			Throw New System.ArgumentException
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function
	
    Overridable Public Function FillPage(ByVal dataSet As vwPostcodesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPostcodesDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Dim strPostcodeNumber As String
		If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
        	strPostcodeNumber = fillDataParameters(0).Value.ToString()
			FillPage(dataSet, strPostcodeNumber, startRow, maxRows)
		Else
			Throw New System.ArgumentException
		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	#Region "Internal Data and Methods"
	Private dsDefault As Deklarit.Data.DataStore
	
	Private resourceManager As System.Resources.ResourceManager
	
	Private resourceManagerTables As System.Resources.ResourceManager
	
	''' <summary>
	''' Set 1 serves the COUNT query in GetInternalRecordCount; set 2 serves the row query in
	''' executePrivate.
	''' </summary>
	Private connxPostcodesSelect1 As Deklarit.Data.ReadOnlyConnection
	Private cmxPostcodesSelect1 As Deklarit.Data.ReadOnlyCommand
	Private xPostcodesSelect1 As System.Data.IDataReader
	Private connxPostcodesSelect2 As Deklarit.Data.ReadOnlyConnection
	Private cmxPostcodesSelect2 As Deklarit.Data.ReadOnlyCommand
	Private xPostcodesSelect2 As System.Data.IDataReader
	
	''' <summary>
	''' Reads the prefix from AV8strPost and writes into vwPostcodesSet, so a Fill or FillPage
	''' overload must set both first; a negative maxRows means no limit.
	''' </summary>
	Public Sub executePrivate(startRow as Integer, maxRows as Integer)
		Dim Count as Integer
		If daCurrentTransaction IsNot Nothing Then
			connxPostcodesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxPostcodesSelect2 = dsDefault.GetReadOnlyConnection()
		End If
		m_WhereString = " WHERE " & filterString & "  TM1.[PostcodeNumber] like '' + @strPostcodeNumber + '%'"
		If maxRows >= 0 Then
			if startRow = 0 Then
				' For the first page, a TOP of the ordered rows is enough.
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[PostcodeID], TM1.[PostcodeNumber] FROM [xPostcodes] TM1" & m_WhereString & "" & orderString & ""
			Else
				' m_WhereString always begins with WHERE at this point, so the comparison is never
				' equal and the separator becomes " AND ".
				If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else 
					sWhereSep = " AND "
				End If
				Count = GetInternalRecordCount(AV8strPost)
				' Suppose there are 25 matches, startRow is 20 and maxRows is 10. Since 25 < 30
				' but 25 >= 20, five rows are left; with startRow 30 the result is 0 and the
				' method returns before the row query.
				m_TopRowCount = CInt(IIf((Count >= (startRow + maxRows)), maxRows, IIf((Count >= startRow), (Count-startRow), 0)))
				If m_TopRowCount = 0 Then Exit Sub
				' Takes the IDs among the first maxRows matching rows that are not among the first
				' startRow of them, then selects and re-sorts those rows; every step uses the same
				' order.
				scmdbuf = "SELECT TM1.[PostcodeID], TM1.[PostcodeNumber] FROM [xPostcodes] TM1" & " WHERE TM1.[PostcodeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PostcodeID] " & " FROM [xPostcodes] TM1" & m_WhereString & "" & sWhereSep & "TM1.[PostcodeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PostcodeID] " & " FROM [xPostcodes] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
			End If
		Else
			scmdbuf = "SELECT TM1.[PostcodeID], TM1.[PostcodeNumber] FROM [xPostcodes] TM1" & m_WhereString & "" & orderString & " "
		End If
		
		cmxPostcodesSelect2 = connxPostcodesSelect2.GetCommand(scmdbuf, false)

		If cmxPostcodesSelect2.IDbCommand.Parameters.Count = 0 Then
			cmxPostcodesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPostcodeNumber", DbType.AnsiString, 50))
		End If
		lV8strPost = StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(AV8strPost), 50, "%")
		cmxPostcodesSelect2.SetParameter(0, lV8strPost)
		cmxPostcodesSelect2.ErrorMask = cmxPostcodesSelect2.ErrorMask or Deklarit.Data.ErrorMask.NO_RECORD
		xPostcodesSelect2 = cmxPostcodesSelect2.FetchData()
		Count = 0
		' The loop reads the current row before calling Read, so it relies on FetchData having
		' placed the reader on the first row and set HasMoreRows. Because Count starts at 0,
		' maxRows -1 never stops it early and maxRows 0 stops it at once.
		Do While (cmxPostcodesSelect2.HasMoreRows) AndAlso (Count <> maxRows)
			m_PostcodeID = dsDefault.Db.GetInt64(xPostcodesSelect2, 0, m__PostcodeIDIsNull)
			m_PostcodeNumber = dsDefault.Db.GetString(xPostcodesSelect2, 1, m__PostcodeNumberIsNull)
			rowxPostcodes = vwPostcodesSet.xPostcodes.NewxPostcodesRow
			rowxPostcodes("PostcodeID") = IIf(m__PostcodeIDIsNull, System.Convert.DBNull, ctype(m_PostcodeID, Int64))
			rowxPostcodes("PostcodeNumber") = IIf(m__PostcodeNumberIsNull, System.Convert.DBNull, ctype(m_PostcodeNumber, String))
			AddRowxPostcodes()
			Count = Count+1
			cmxPostcodesSelect2.HasMoreRows = xPostcodesSelect2.Read()
		Loop
		xPostcodesSelect2.Close
		dsDefault.CloseConnection(connxPostcodesSelect2)
		' The data store is disposed here and again in the callers' Finally blocks.
		Cleanup()
	End Sub

	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

    ''' <summary>
    ''' AcceptChanges marks each loaded row as unchanged, so the set does not report the rows as
    ''' pending inserts.
    ''' </summary>
    Private Sub AddRowxPostcodes()
        vwPostcodesSet.xPostcodes.AddxPostcodesRow(rowxPostcodes)
        rowxPostcodes.AcceptChanges
    End Sub

    ''' <summary>
    ''' The value from QueryHelper.AddFilterString is placed between WHERE and the prefix condition,
    ''' so it must read as valid SQL there; it applies from the next fill or count.
    ''' </summary>
    Public Property Filter() as String Implements IvwPostcodesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set
            ' set the filter if defined
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xpostcodes()

     	Order = new ArrayList()
        Order.Add(new vwPostcodesDataAdapter.OrderAttribute(vwPostcodesDataAdapter.Attribute.PostcodeNumber,True))
    End Sub

    ''' <summary>
    ''' Resolves the SQL column text by indexing attributeNames with the enum's value.
    ''' </summary>
    Public Shared Function GetAttributeName(attribute as vwPostcodesDataAdapter.Attribute) As String
        Return attributeNames(attribute)
    End Function


    ''' <summary>
    ''' One ORDER BY entry: the attribute, its direction, and the column text resolved when the
    ''' entry is built.
    ''' </summary>
    Public Class OrderAttribute
        public OrderAttributeName as vwPostcodesDataAdapter.Attribute
        public OrderAttributeAscending as Boolean
        public OrderAttributeString as String

        Public Sub New(orderAttributeName as vwPostcodesDataAdapter.Attribute, orderAttributeAscending as Boolean)
            MyBase.New()
	        Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = vwPostcodesDataAdapter.attributeNames(Me.OrderAttributeName)
        End Sub

        ''' <summary>
        ''' Defaults to ascending.
        ''' </summary>
        Public Sub New(orderAttributeName as vwPostcodesDataAdapter.Attribute)
            MyBase.New()
	        Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = true
            Me.OrderAttributeString = vwPostcodesDataAdapter.attributeNames(Me.OrderAttributeName)
        End Sub
    End Class


    Public Enum Attribute
    	PostcodeID
		PostcodeNumber
    End Enum

    ''' <summary>
    ''' Indexed by Attribute's numeric value, so its order must match the enum: PostcodeID at 0,
    ''' PostcodeNumber at 1.
    ''' </summary>
    Private Shared attributeNames() As String = { _
    	"TM1.[PostcodeID]", _
		"TM1.[PostcodeNumber]" _
	}

	''' <summary>
	''' Clears everything an earlier fill left in the fields and loads the resource managers.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
		AV8strPost = ""
		scmdbuf = ""
		m_WhereString = ""
		lV8strPost = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0
		m__PostcodeIDIsNull = False
		m_PostcodeID = 0
		m__PostcodeNumberIsNull = False
		m_PostcodeNumber = ""

        ' A missing transaction, or one without a connection, is replaced by whatever the thread's
        ' named data slot holds, which may be Nothing.
        If me.Transaction is Nothing OrElse me.Transaction.Connection is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
	End Sub
	
	#End Region
End Class
