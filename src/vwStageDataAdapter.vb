' Loads rows of the ptStage table into a typed vwStageDataSet. A row is kept when its description
' contains a given text and its active flag equals a given value, and it can be narrowed further
' by the Filter text and sorted by the Order list. Each Fill or FillPage call resets state in
' Initialize, stores the two arguments, rebuilds the order clauses and hands off to
' executePrivate, which builds the SQL, reads the rows and adds them as unchanged rows. Paging
' past the first page first runs GetInternalRecordCount with the same conditions to see whether
' the page holds any rows. Both queries use the current transaction's connection when one is set,
' and otherwise a read-only connection from the data store.
Imports System.Configuration
Imports System.Security.Principal
Imports System.Data
Imports System.Data.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Threading
Imports System.Resources
Imports System.Reflection

Public Class vwStageDataAdapter
  Implements IDataAdapter, IvwStageDataAdapter

	''' <summary>
	''' Typed data set being filled. Each Fill and FillPage overload sets it, and executePrivate
	''' adds its rows here.
	''' </summary>
	Private   vwStageSet As vwStageDataSet

  Private   daCurrentTransaction As IDbTransaction

	''' <summary>
	''' Raw text given to Filter. filterString holds what QueryHelper.AddFilterString made of it,
	''' and that text is placed right after WHERE in both the count query and the row query.
	''' </summary>
	Private   filterCondition As String
	Private   filterString As String
	Private   filterStringCond As String

  Private orderString As String
  Private reverseOrderString As String
  Private orderArray As ArrayList
	
 	Private   fillDataParameters() As DbParameter

	''' <summary>
	''' Row under construction in executePrivate, handed to AddRowPtstage through this field.
	''' </summary>
	Private   rowptStage As vwStageDataSet.ptStageRow

  Private   m_RecordCount As system.Int32
 Private   m_TopRowCount As system.Int32
  Private   m_StageID As system.Int64
  Private   scmdbuf As String
  Private   m_WhereString As String
  Private   sWhereSep As String
  Private   AV9boolIsA As Boolean
  ''' <summary>
  ''' Null flags set by the dsDefault.Db getters for the current column, so the row can receive
  ''' DBNull instead of the default value left in the matching field.
  ''' </summary>
  Private   m__StageIDIsNull As Boolean
  Private   m__StageDescriptionIsNull As Boolean
  Private   m__StageIsActiveIsNull As Boolean
  Private   m_StageIsActive As system.Boolean
  ''' <summary>
  ''' AV8strStag and AV9boolIsA keep the search arguments of the current fill, so that
  ''' executePrivate and the record count it may run use the same values. lV8strStag holds the
  ''' description after padding.
  ''' </summary>
  Private   AV8strStag As String
  Private   lV8strStag As String
  Private   m_StageDescription As system.String
	''' <summary>
	''' Created once in the constructor with the SQL Server handler, the configured connection
	''' string and the transaction slot name, and disposed by Cleanup.
	''' </summary>
	Private   dsDefault As DataStore

	Private   resourceManager As System.Resources.ResourceManager
	Private   resourceManagerTables As System.Resources.ResourceManager
   ''' <summary>
   ''' The Select1 connection, command and reader serve the record count, and the Select2 set serves
   ''' the row query.
   ''' </summary>
   Private connptStageSelect1 As  ReadOnlyConnection
 Private cmptStageSelect1 As  ReadOnlyCommand
 Private ptStageSelect1 As  IDataReader
 Private connptStageSelect2 As  ReadOnlyConnection
 Private cmptStageSelect2 As  ReadOnlyCommand
 Private ptStageSelect2 As  IDataReader

	' Declarations for table and column names
	Private Shared attributeNames As String() = New String() { _
      "TM1.[StageID]", _
      "TM1.[StageDescription]", _
      "TM1.[StageIsActive]"}

    Public Sub New()
		MyBase.New()
		' Initialize data store
		dsDefault = New DataStore(New SqlServerHandler(), _
			  "System.Data.SqlClient", _
			  Configuration.ConnectionString, _
			  DeklaritTransaction.TransactionSlotName)

		' The Order list starts empty, so both order strings below start as " ORDER BY
		' TM1.[StageID]".
		Init_order_Ptstage()

		' Initialise order clause strings
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' When a transaction is set, queries reuse its connection. When it is Nothing at fill time,
    ''' Initialize takes one from the thread's named data slot, and that value then stays for later
    ''' calls.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
      Get
        Return daCurrentTransaction
      End Get
      Set
        daCurrentTransaction = Value 
      End Set
    End Property 

	Public Property Order() As ArrayList 
		Get
			Return orderArray
		End Get
		Set(ByVal listOrder As ArrayList)
			orderArray = listOrder
		End Set
	End Property

	''' <summary>
	''' Builds an ORDER BY clause from the list; an empty list gives " ORDER BY TM1.[StageID]". An attribute whose
	''' direction equals AscendingOrder is written plain, otherwise with DESC, so passing False
	''' flips every column. Example: StageDescription ascending then StageID descending, with True,
	''' gives " ORDER BY  TM1.[StageDescription],  TM1.[StageID] DESC".
	''' TM1.[StageID] ends the clause when the list lacks it, so no two rows tie.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim OrderAtt As OrderAttribute
		Dim OrderString As String = ""
		Dim SEP As String = ""

		If ListOrder.Count > 0 Then SEP = " ORDER BY "

		For Each OrderAtt In ListOrder
			If OrderAtt.OrderAttributeAscending = AscendingOrder Then
				OrderString = OrderString + SEP + " " + OrderAtt.OrderAttributeString
			Else
				OrderString = OrderString + SEP + " " + OrderAtt.OrderAttributeString + " DESC"
			End If
			SEP = ", "
		Next

		If Not OrderString.Contains("TM1.[StageID]") Then OrderString = OrderString & If(OrderString = "", " ORDER BY ", ", ") & "TM1.[StageID]"
		Return OrderString
	End Function

#Region "non supported data adapter methods"
	''' <summary>
	''' Always reports Passthrough, and assigned values are dropped; MissingSchemaAction below
	''' behaves the same way with Ignore.
	''' </summary>
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
			'ignore
		End Set
	End Property

	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As MissingSchemaAction)
			'ignore
		End Set
	End Property

	''' <summary>
	''' A new, empty collection is returned on each read, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			Return New DataTableMappingCollection()
		End Get
	End Property

	''' <summary>
	''' Changes no schema and ignores schemaType; it returns the tables the data set already has.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim table(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(table, 0)
		Return table
	End Function

	''' <summary>
	''' Always throws InvalidOperationException, so this adapter cannot write rows back.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
		Throw New InvalidOperationException()
	End Function

	''' <summary>
	''' Both parameters are created once through the SqlClient provider factory and then kept. Index
	''' 0 is the description and index 1 the active flag, the order that SetFillParameters and the
	''' one-argument Fill overloads rely on. Their values stay unset until SetFillParameters runs.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
			Dim factory As DbProviderFactory = dbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim param0 As DbParameter = factory.CreateParameter()
      param0.ParameterName = "strStageDescription"
      param0.DbType = DbType.AnsiString
			Dim param1 As DbParameter = factory.CreateParameter()
      param1.ParameterName = "boolIsActive"
      param1.DbType = DbType.Boolean
			fillDataParameters = new DbParameter() {param0, param1}
		End If
		Return fillDataParameters
	End Function

	''' <summary>
	''' The parameter array is created when it does not exist yet, and the values are stored on
	''' every call.
	''' </summary>
	Private Sub SetFillParameters(ByVal strStageDescription as String, ByVal boolIsActive as Boolean)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
      fillDataParameters(0).Value = strStageDescription
      fillDataParameters(1).Value = boolIsActive
	End Sub

#End Region

	''' <summary>
	''' Order strings are rebuilt on every call, so changes to Order after construction take effect
	''' here. The return value is the number of rows added.
	''' </summary>
	Public Overloads Overridable Function Fill(ByVal dataSet As vwStageDataSet, ByVal strStageDescription as String, ByVal boolIsActive as Boolean) As Integer  Implements IvwStageDataAdapter.Fill
		' Counted before filling because the table may already hold rows. Example: 4 rows before
		' and 7 after returns 3.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		vwStageSet = dataSet
		' The arguments are stored as fill parameters so that the one-argument Fill and FillPage
		' can repeat this search, and also in AV8strStag and AV9boolIsA, which executePrivate
		' reads.
		SetFillParameters(strStageDescription, boolIsActive)
		AV8strStag = strStageDescription
		AV9boolIsA = boolIsActive

		'prepare order strings
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			' startRow 0 with maxRows -1 selects every matching row, with no TOP and no paging.
			executePrivate(0, -1)
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Same steps as Fill, but startRow is the number of matching rows to skip and maxRows the most
	''' rows to add.
	''' </summary>
	Public Overloads Overridable Function FillPage(ByVal dataSet As vwStageDataSet, ByVal strStageDescription as String, ByVal boolIsActive as Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStageDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()
		vwStageSet = dataSet
		SetFillParameters(strStageDescription, boolIsActive)
		AV8strStag = strStageDescription
		AV9boolIsA = boolIsActive

		'prepare order strings
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

    ''' <summary>
    ''' The arguments are also stored as fill parameters, so a later one-argument Fill reuses them.
    ''' The count itself uses the arguments directly.
    ''' </summary>
    Public Overridable Function GetRecordCount (ByVal strStageDescription as String, ByVal boolIsActive as Boolean) As Integer Implements IvwStageDataAdapter.GetRecordCount
        Try
            SetFillParameters(strStageDescription, boolIsActive)
            GetRecordCount = GetInternalRecordCount(strStageDescription, boolIsActive)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function   GetInternalRecordCount (ByVal strStageDescription as String, ByVal boolIsActive as Boolean) As Integer
        ' When a transaction is set, its own connection and transaction are used, so the count
        ' sees the transaction's uncommitted rows.
        If Not (daCurrentTransaction Is Nothing) Then
        connptStageSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
        connptStageSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        ' This count applies the description and active conditions and the Filter text, inside the
        ' current transaction when there is one.
        Dim sFilter As String = " WHERE " + filterString + "  (TM1.[StageDescription] like '%' + @strStageDescription + '%') AND (TM1.[StageIsActive] = @boolIsActive)"

        scmdbuf = "SELECT COUNT(*) FROM " & "[ptStage] TM1" & sFilter & "  "

        cmptStageSelect1 = connptStageSelect1.GetCommand(scmdbuf, False)

        ' Parameters are added only while the command has none and are then set by position, so
        ' the order added here must match the SetParameter indices 0 and 1.
        If (cmptStageSelect1.IDbCommand.Parameters.Count = 0) then
            cmptStageSelect1.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
            cmptStageSelect1.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
        End If

        ' RTrim drops trailing spaces and PadRight fills up to 50 characters with %. For "abc" the
        ' value becomes abc followed by 47 % signs, and inside like '%' + @p + '%' the extra %
        ' signs match any text, so the test still means "contains abc". An empty description gives
        ' 50 % signs, which matches any non-null description.
        lV8strStag = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strStageDescription), 50, "%")
        cmptStageSelect1.SetParameter(0, lV8strStag)

        cmptStageSelect1.SetParameter(1, boolIsActive)
        cmptStageSelect1.ErrorMask = cmptStageSelect1.ErrorMask Or ErrorMask.NotFoundWarning
        ptStageSelect1 = cmptStageSelect1.FetchData()
        ' A DBNull count is read as 0.
        If ptStageSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptStageSelect1.GetInt32(0)
        End If
        ptStageSelect1.Close()
        dsDefault.CloseConnection(connptStageSelect1)
        Return m_RecordCount

    End Function

	' Original DataAdapter interface methods
	Public Overloads Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwStageDataAdapter.Fill
		' A typed set is filled directly. Any other data set gets a new typed set that is filled
		' and then merged in, and the result is then that new set's row count rather than the
		' change in the caller's set. Both paths reuse the search values stored by an earlier
		' call.
		vwStageSet = TryCast(dataSet, vwStageDataSet)

		If Not (vwStageSet Is Nothing) Then
			Return Fill(vwStageSet)
		Else
			vwStageSet = New vwStageDataSet()
			Fill(vwStageSet)
			dataSet.Merge(vwStageSet)
			Return vwStageSet.Tables(0).Rows.Count
		End If
	End Function

	Public Overloads Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStageDataAdapter.FillPage
		vwStageSet = TryCast(dataSet, vwStageDataSet)

		If Not (vwStageSet Is Nothing) Then
			Return FillPage(vwStageSet, startRow, maxRows)
		Else
			vwStageSet = New vwStageDataSet()
			FillPage(vwStageSet, startRow, maxRows)
			dataSet.Merge(vwStageSet)
			Return vwStageSet.Tables(0).Rows.Count
		End If
	End Function

	''' <summary>
	''' Repeats the last search using the stored fill parameters. It throws ArgumentException when
	''' there is no stored description, for example before any Fill with arguments or any
	''' GetRecordCount. The active flag is read back by parsing its text with Boolean.Parse.
	''' </summary>
	Public Overloads Overridable Function Fill(ByVal dataSet as vwStageDataSet) As Integer Implements IvwStageDataAdapter.Fill
	  Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
	  If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
         Fill(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()))
   	  else
        Throw New ArgumentException()
	  End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Same stored-parameter rule as the one-argument Fill: it throws ArgumentException when no
	''' description has been stored.
	''' </summary>
	Public Overloads Overridable Function FillPage(ByVal dataSet As vwStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStageDataAdapter.FillPage
  	  Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
  	  If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
         FillPage(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)
   	  else
        Throw New ArgumentException()
	  End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Builds one of three queries. A negative maxRows selects all rows, startRow 0 selects TOP
	''' maxRows, and any other startRow uses a nested query that takes the first maxRows rows not
	''' among the first startRow rows. Each query uses the same conditions and order.
	''' </summary>
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim TopRowCount As Integer

        If Not (daCurrentTransaction Is Nothing) Then
        connptStageSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
        connptStageSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' The same condition text as the count query, so the count and the rows agree on which
        ' records match.
        m_WhereString = " WHERE " + filterString + "  (TM1.[StageDescription] like '%' + @strStageDescription + '%') AND (TM1.[StageIsActive] = @boolIsActive)"
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] FROM [ptStage] TM1" + m_WhereString + "" + orderString + ""
            Else
                ' m_WhereString always begins with WHERE here, so this picks AND, which joins the
                ' NOT IN condition to the existing conditions.
                If m_WhereString.TrimEnd(" ") = "".TrimEnd(" ") Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Example with startRow 20 and maxRows 10: 25 matching rows is below 30 but not
                ' below 20, so m_TopRowCount is 5 and the query runs. With 15 matching rows it is
                ' 0 and the method returns before the row query, adding nothing. The query itself
                ' still uses TOP maxRows.
                TopRowCount = GetInternalRecordCount(AV8strStag, AV9boolIsA)
                m_TopRowCount = IIF(TopRowCount >= startRow + maxRows, maxRows, IIF(TopRowCount >= startRow, TopRowCount - startRow, 0))
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The inner TOP startRow picks the rows to skip, the middle TOP maxRows picks the
                ' page from the rest, and the outer select fetches those rows. orderString is
                ' repeated at each level so all three use one ordering, and its StageID tie-break
                ' makes the split between skipped rows and page deterministic.
                scmdbuf = "SELECT TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] FROM [ptStage] TM1 " & _
                            "WHERE TM1.[StageID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[StageID]  FROM [ptStage] TM1" + m_WhereString + "" + sWhereSep + "TM1.[StageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[StageID]  FROM [ptStage] TM1" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""
            End If
        Else
            scmdbuf = "SELECT TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] FROM [ptStage] TM1" + m_WhereString + "" + orderString + " "
        End If


        cmptStageSelect2 = connptStageSelect2.GetCommand(scmdbuf, False)

        If (cmptStageSelect2.IDbCommand.Parameters.Count = 0) then
            cmptStageSelect2.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
            cmptStageSelect2.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
        End If

        ' Padded from the stored AV8strStag in the same way as in the count query.
        lV8strStag = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(AV8strStag), 50, "%")
        cmptStageSelect2.SetParameter(0, lV8strStag)

        cmptStageSelect2.SetParameter(1, AV9boolIsA)
        cmptStageSelect2.ErrorMask = cmptStageSelect2.ErrorMask Or ErrorMask.NotFoundWarning
        ptStageSelect2 = cmptStageSelect2.FetchData()
        Dim count As Integer = 0

        ' With maxRows -1 the count never equals it, so the loop reads until no rows remain;
        ' otherwise it stops after maxRows rows. HasMoreRows is refreshed from Read after each
        ' row.
        While cmptStageSelect2.HasMoreRows AndAlso Not count = maxRows
            m_StageID = dsDefault.Db.GetInt64(ptStageSelect2, 0, m__StageIDIsNull)
            m_StageDescription = dsDefault.Db.GetString(ptStageSelect2, 1, m__StageDescriptionIsNull)
            m_StageIsActive = dsDefault.Db.GetBoolean(ptStageSelect2, 2, m__StageIsActiveIsNull)
            rowptStage = vwStageSet.ptStage.NewptStageRow()
            ' The getters above set the null flags, and each IIF stores DBNull for a null column
            ' rather than the default value left in the field.
            rowptStage("StageID") =  IIF(m__StageIDIsNull, System.Convert.DBNull, CType(m_StageID, system.Int64))
            rowptStage("StageDescription") =  IIF(m__StageDescriptionIsNull, System.Convert.DBNull, CType(m_StageDescription, system.String))
            rowptStage("StageIsActive") =  IIF(m__StageIsActiveIsNull, System.Convert.DBNull, CType(m_StageIsActive, system.Boolean))
            AddRowPtstage()
            count = count + 1
            cmptStageSelect2.HasMoreRows = ptStageSelect2.Read()
        End While
        'closes the reader
        ptStageSelect2.Close()
        dsDefault.CloseConnection(connptStageSelect2)
        Cleanup()
	End Sub

	Protected Sub Cleanup()
		dsDefault.Dispose()
    End Sub


   ''' <summary>
   ''' AcceptChanges leaves each loaded row Unchanged, so the data set does not hold fetched rows as
   ''' pending inserts.
   ''' </summary>
   Private Sub   AddRowPtstage ()
     vwStageSet.ptStage.AddptStageRow(rowptStage)
     rowptStage.AcceptChanges()
  End Sub
  ''' <summary>
  ''' Setting Filter also recomputes filterString, and the next query picks up the new value.
  ''' </summary>
  Public Property Filter() As String Implements IvwStageDataAdapter.Filter
    Get
      return filterCondition
    End Get
    Set 
        filterCondition = value
        filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
    End Set
   End Property 

  Private Sub   Init_order_Ptstage ()
     order = new ArrayList()
  End Sub

  ''' <summary>
  ''' Pairs an Attribute with a direction and caches its column text, looked up in attributeNames by
  ''' the enum's numeric value. The one-argument constructor defaults to ascending.
  ''' </summary>
  Public Class OrderAttribute
     Public OrderAttributeName As Attribute
     Public OrderAttributeAscending As Boolean
     Public OrderAttributeString As String
     Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = orderAttributeAscending
         OrderAttributeString = attributeNames(Me.OrderAttributeName)
     End Sub

	' Default attribute order (ascending)
	Public Sub New(Byval orderAttributeName As Attribute)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = True
		Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
	End Sub

  End Class

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(attribute)
    End Function

  ''' <summary>
  ''' Resets the per-fill fields. When no Transaction is set, it reads one from the thread's data
  ''' slot named by DeklaritTransaction.TransactionSlotName, which can also be Nothing.
  ''' </summary>
  Private Sub Initialize()
      resourceManager = Deklarit.Utils.ResourceManager.Instance
      resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
      AV8strStag = ""
      AV9boolIsA = false
      scmdbuf = ""
      m_WhereString = ""
      lV8strStag = ""
      m_RecordCount = 0
      sWhereSep = ""
      m_TopRowCount = 0
      m__StageIDIsNull = false
      m_StageID = 0
      m__StageDescriptionIsNull = false
      m_StageDescription = ""
      m__StageIsActiveIsNull = false
      m_StageIsActive = false
      If(Transaction is Nothing) Then
      Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
  End Sub

  ''' <summary>
  ''' The values 0, 1 and 2 index attributeNames, so the member order must match that array.
  ''' </summary>
  Public Enum Attribute
    StageID
    StageDescription
    StageIsActive
  End Enum

End Class
