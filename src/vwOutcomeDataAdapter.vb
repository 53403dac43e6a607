' Reads ptOutcome rows that match an active flag and an optional Filter clause into a
' vwOutcomeDataSet, either all at once or one page at a time. Every Fill and FillPage path ends in
' the overloads that take the flag. Those overloads reset the per-call fields, record the flag,
' rebuild the ORDER BY strings from Order and run executePrivate, which builds the SELECT, copies
' each row into the typed table and accepts it. Paging past the first row asks
' GetInternalRecordCount for the matching total first. The connection comes from the Transaction
' property, or else from the transaction in the thread's named data slot, and otherwise from the
' DataStore. The adapter only reads, and Update throws.
Imports system
Imports Deklarit
Imports Deklarit.Data
Imports System.Resources 
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.text
Imports System.Threading
Public Class vwOutcomeDataAdapter
	Implements IDataAdapter, IvwOutcomeDataAdapter 


	''' <summary>
	''' Target of the current fill, set by the overloads that take the flag and used by
	''' executePrivate and AddRowPtoutcome.
	''' </summary>
	Private vwOutcomeSet As vwOutcomeDataSet
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' filterCondition keeps the text given to Filter, and filterString holds what
	''' QueryHelper.AddFilterString made of it. filterString is spliced straight after WHERE in
	''' every query. While Filter is unset it is Nothing, which VB string concatenation treats as
	''' empty, so only the flag test applies.
	''' </summary>
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	''' <summary>
	''' Built from Order in the ascending and the flipped direction, and refreshed at construction
	''' and at the start of each Fill and FillPage.
	''' </summary>
	Private orderString As String	
	Private reverseOrderString As String
	Private orderArray As ArrayList
	
	''' <summary>
	''' One-element array holding the boolIsActive flag, created lazily by GetFillParameters. The
	''' overloads that take no flag read the value back from it.
	''' </summary>
	Private fillDataParameters() As DbParameter
	
	Private rowptOutcome As vwOutcomeDataSet.ptOutcomeRow

	Private m_RecordCount As Integer
	''' <summary>
	''' Number of rows the requested page can still yield, computed in executePrivate; zero stops
	''' the query.
	''' </summary>
	Private m_TopRowCount As Integer

	'Start Memoryvariables Ptoutcome

	Private m_OutcomeID As Int64
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	Private AV8boolIsA As Boolean	
	''' <summary>
	''' The dsDefault.Db getters set these when the column read is NULL, so the row gets DBNull
	''' instead of the default value.
	''' </summary>
	Private m__OutcomeIDIsNull, m__OutcomeDescriptionIsNull, _
	        m__OutcomeIsActiveIsNull As Boolean
	Private m_OutcomeIsActive As Boolean
	Private m_OutcomeDescription As String
	'End Memoryvariables Ptoutcome
	Private dsDefault As DataStore
	Private resourceManager As ResourceManager
	Private resourceManagerTables As ResourceManager
	
	'start readers ptOutcome
	Private connptOutcomeSelect1 As ReadOnlyConnection
	''' <summary>
	''' Select1 serves the row count and Select2 the row fetch, each with its own connection,
	''' command and reader.
	''' </summary>
	Private cmptOutcomeSelect1 As ReadOnlyCommand
	Private ptOutcomeSelect1 As IDataReader
	Private connptOutcomeSelect2 As ReadOnlyConnection
	Private cmptOutcomeSelect2 As ReadOnlyCommand
	Private ptOutcomeSelect2 As IDataReader
	'end readers ptOutcome

	Public Class OrderAttribute
		''' <summary>
		''' One sort key for Order: the column, its direction, and the SQL column text looked up in
		''' attributeNames by the enum value at construction.
		''' </summary>
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
		
		Public Sub New(ByVal attributeName As Attribute, _
		               ByVal ascending As Boolean)
			OrderAttributeName = attributeName
			OrderAttributeAscending = ascending
	        OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
		
		''' <summary>
		''' The direction defaults to ascending.
		''' </summary>
		Public Sub New(ByVal attributeName As Attribute)
			OrderAttributeName = attributeName
			OrderAttributeAscending = True
	        OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
	End Class

  'start attributes	
  Public Enum Attribute
	OutcomeID = 0
	OutcomeDescription = 1
	OutcomeIsActive = 2
  End enum	
 
  ''' <summary>
  ''' Qualified SQL column names indexed by the Attribute enum values, so the enum order and this
  ''' array must stay aligned.
  ''' </summary>
  Private Shared attributeNames() As String = _
  New String(){"TM1.[OutcomeID]" _
	              ,"TM1.[OutcomeDescription]" _
	              ,"TM1.[OutcomeIsActive]"}
  'end attributes

	Public Sub New()
		' One DataStore per adapter, built from Configuration.ConnectionString. Cleanup disposes
		' it after each fill or count, and later calls use the same instance.
		dsDefault = New  _
		DataStore(New SqlServerHandler(), "System.Data.SqlClient",  _
		Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		' Order starts empty, so the initial strings hold only the OutcomeID ORDER BY.
		Init_order_Ptoutcome()
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
	End Sub
	
	
	#Region "Common Interface"
		Public Property Transaction() As IDbTransaction
			Get
				Return daCurrentTransaction
			End Get
			Set
				daCurrentTransaction = Value
			End Set
		End Property

		''' <summary>
		''' Items must be instances of this class's OrderAttribute. GetOrderString casts each one,
		''' so any other type throws InvalidCastException.
		''' </summary>
		Public Property Order() As ArrayList
			Get
				Return orderArray
			End Get
			Set
				orderArray = value
			End Set
		End Property
		
        ''' <summary>
        ''' Builds the ORDER BY clause and gives " ORDER BY TM1.[OutcomeID]" for an empty list. Passing False flips each
        ''' direction. For OutcomeID ascending and OutcomeDescription descending, True gives " ORDER
        ''' BY  TM1.[OutcomeID],  TM1.[OutcomeDescription] DESC" and False gives " ORDER BY
        ''' TM1.[OutcomeID] DESC,  TM1.[OutcomeDescription]".
        ''' TM1.[OutcomeID] ends the clause when the list lacks it, so no two rows tie.
        ''' </summary>
        Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
            Dim sep As String = ""
            Dim res As String = ""
            If ListOrder.Count > 0 Then
				sep = " ORDER BY "
			End If
            For Each currentOrder As OrderAttribute In ListOrder
                If currentOrder.OrderAttributeAscending = AscendingOrder Then
                    res = res + sep + " " + currentOrder.OrderAttributeString
                Else
                    res = res + sep + " " +  currentOrder.OrderAttributeString + " DESC"
                End If
				sep = ", "
            Next
            ' Contains also matches a caller's OutcomeID DESC entry, so in that case no second
            ' OutcomeID is added.
            If Not res.Contains("TM1.[OutcomeID]") Then res = res & If(res = "", " ORDER BY ", ", ") & "TM1.[OutcomeID]"
            Return res
        End Function
	#End Region
	
	#Region "IDataAdapter"
		Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
			Get
				' Fixed values; the setters ignore what they are given.
				Return System.Data.MissingMappingAction.Passthrough
			End Get
			Set
			End Set
		End Property

		Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
			Get
				Return System.Data.MissingSchemaAction.Ignore
			End Get
			Set
			End Set
		End Property
		
		''' <summary>
		''' Returns the data set's existing tables unchanged and reads no schema from the database;
		''' schemaType is not used.
		''' </summary>
		Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
			Dim dataTables(dataSet.Tables.Count - 1) As DataTable
			dataSet.Tables.CopyTo(dataTables, 0)
			Return dataTables
		End Function
	               

		Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
			Get
				' A new empty collection on each call, so mappings added to it are not kept.
				Return New DataTableMappingCollection
			End Get
		End Property

		Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
			Throw New InvalidOperationException
		End Function

		Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
			' Created on the first call with the boolIsActive name and Boolean type but no value.
			' Fill and FillPage without a flag throw ArgumentException until a value is set here
			' or by SetFillParameters.
			If fillDataParameters Is Nothing Then
	        	Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
				Dim parameter1 As DbParameter = factory.CreateParameter()
				parameter1.ParameterName = "boolIsActive"
	            parameter1.DbType = DbType.Boolean
				fillDataParameters = New DbParameter() {parameter1}
			End If
			Return fillDataParameters
		End Function

		''' <summary>
		''' The parameter array is created on first use, and every call stores the latest flag in
		''' it.
		''' </summary>
		Private Sub SetFillParameters(ByVal boolIsActive As Boolean)
			If fillDataParameters Is Nothing Then
				Me.GetFillParameters()
			End If
			fillDataParameters(0).Value = boolIsActive
		End Sub

		''' <summary>
		''' The query binds AV8boolIsA, not the fill parameter. The order strings are rebuilt here
		''' so that changes to Order after construction take effect. The return value is the
		''' number of rows added.
		''' </summary>
		Public Overridable Function Fill(ByVal dataSet As vwOutcomeDataSet, ByVal boolIsActive As Boolean) As Integer Implements IvwOutcomeDataAdapter.Fill
			' The count is taken before filling, so the result counts only the rows this call
			' adds, even when the table already holds rows.
			Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
			Dim returnValue As Integer
			Initialize()
			vwOutcomeSet = dataSet
			SetFillParameters(boolIsActive)
            AV8boolIsA = boolIsActive 
            orderString = GetOrderString(Order, true)
            reverseOrderString = GetOrderString(Order, false)
			Try
				' A start row of 0 with maxRows -1 reads every matching row.
				executePrivate(0, -1)
			Finally
				' Disposes the DataStore whether or not the query throws.
				Cleanup()
			End Try
			returnValue = dataSet.Tables(0).Rows.Count - rowsBefore
			Return returnValue
		End Function

		''' <summary>
		''' Same steps as Fill, but it passes the paging window on. startRow is the number of
		''' leading rows to skip and maxRows is the page size.
		''' </summary>
		Public Overridable Function FillPage(ByVal dataSet As vwOutcomeDataSet, ByVal boolIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeDataAdapter.FillPage
			Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
			Dim returnValue As Integer
			Initialize()
			vwOutcomeSet = dataSet
			SetFillParameters(boolIsActive)
            AV8boolIsA = boolIsActive 
            orderString = GetOrderString(Order, true)
            reverseOrderString = GetOrderString(Order, false)
			Try
				executePrivate(startRow, maxRows)
			Finally
				Cleanup()
			End Try
			returnValue = dataSet.Tables(0).Rows.Count - rowsBefore
			Return returnValue
		End Function

		''' <summary>
		''' Does not call Initialize, so only an explicitly set Transaction decides the connection.
		''' The count uses the flag it is given rather than AV8boolIsA.
		''' </summary>
		Public Overridable Function GetRecordCount(ByVal boolIsActive As Boolean) As Integer Implements IvwOutcomeDataAdapter.GetRecordCount
			Dim returnValue As Integer
			Try
				SetFillParameters(boolIsActive)
				returnValue = GetInternalRecordCount(boolIsActive)
			Finally 
				Cleanup()
			End Try			
			Return returnValue
		End Function

		''' <summary>
		''' Uses the transaction's connection when one is set, otherwise a read-only connection from
		''' the DataStore, and closes it before returning.
		''' </summary>
		Private Function GetInternalRecordCount(ByVal boolIsActive As Boolean) As Integer
			If Not (daCurrentTransaction Is Nothing) Then
				connptOutcomeSelect1 = dsDefault.GetReadOnlyExternalConnection (daCurrentTransaction.Connection, daCurrentTransaction)
			Else
				connptOutcomeSelect1 = dsDefault.GetReadOnlyConnection()
			End If
			' The count applies the active flag and Filter.
			Dim strWhere As String = " WHERE " + filterString + "  TM1.[OutcomeIsActive] = @boolIsActive"
			scmdbuf = "SELECT COUNT(*) FROM [ptOutcome] TM1" + strWhere + "  "
			
			cmptOutcomeSelect1 = connptOutcomeSelect1.GetCommand(scmdbuf, False)
			' The parameter is added only when the command has none, so it is never added twice.
			If (cmptOutcomeSelect1.IDbCommand.Parameters.Count = 0) Then
				cmptOutcomeSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
			End If
			
			cmptOutcomeSelect1.SetParameter(0, boolIsActive)

			cmptOutcomeSelect1.ErrorMask = cmptOutcomeSelect1.ErrorMask or ErrorMask.ThrowException
				
			ptOutcomeSelect1 = cmptOutcomeSelect1.FetchData()
			' A NULL count yields 0.
			If ptOutcomeSelect1.IsDBNull(0) Then
				m_RecordCount = 0
			Else
				m_RecordCount = ptOutcomeSelect1.GetInt32(0)
			End If
			ptOutcomeSelect1.Close()
			
			dsDefault.CloseConnection(connptOutcomeSelect1)
           	Return m_RecordCount
	     
		End Function
	#End Region

	#Region "Fill"
	    ''' <summary>
	    ''' A typed data set is filled directly. Any other DataSet makes TryCast return Nothing, so
	    ''' a fresh vwOutcomeDataSet is filled with the stored flag and then merged into the
	    ''' caller's data set.
	    ''' </summary>
	    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IvwOutcomeDataAdapter.Fill, System.Data.IDataAdapter.Fill
	    	Dim returnValue As Integer
			vwOutcomeSet = TryCast(dataSet, vwOutcomeDataSet)
	    	If Not (vwOutcomeSet Is Nothing) Then 
	    		returnValue = Fill(vwOutcomeSet)
	    	Else
	    		vwOutcomeSet = New vwOutcomeDataSet()
				returnValue = Fill(vwOutcomeSet)
	    		dataSet.Merge(vwOutcomeSet)
	    	End If
	    	return returnValue
	    End Function


	    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeDataAdapter.FillPage
	    	Dim returnValue As Integer
			vwOutcomeSet = TryCast(dataSet, vwOutcomeDataSet)
	    	If Not (vwOutcomeSet Is Nothing) Then 
	    		returnValue = FillPage(vwOutcomeSet, startRow, maxRows)
	    	Else
	    		vwOutcomeSet = New vwOutcomeDataSet()
				returnValue = FillPage(vwOutcomeSet, startRow, maxRows)
	    		dataSet.Merge(vwOutcomeSet)
	    	End If
	    	return returnValue
	    End Function


		Public Overridable Function Fill(ByVal dataSet As vwOutcomeDataSet) As Integer Implements IvwOutcomeDataAdapter.Fill
	    	Dim returnValue As Integer
	        ' The stored value is turned into text and parsed, so only text that Boolean.Parse
	        ' accepts, True or False in any case, works; other text throws FormatException.
	        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
				returnValue = Fill(dataSet, Boolean.Parse(fillDataParameters(0).Value.ToString()))
			Else 
				Throw New ArgumentException()
			End If
	    	return returnValue
	    End Function

		Public Overridable Function FillPage(ByVal dataSet As vwOutcomeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwOutcomeDataAdapter.FillPage
	    	Dim returnValue As Integer
	        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
				returnValue = FillPage(dataSet, Boolean.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)
			Else 
				Throw New ArgumentException()
			End If
	    	return returnValue
	    End Function

		''' <summary>
		''' Builds one of three SELECTs from the current flag, Filter and order strings, then copies
		''' each returned row into vwOutcomeSet.ptOutcome.
		''' </summary>
		Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

			Dim recordCount As Integer 
			
			If Not (daCurrentTransaction Is Nothing) Then
				connptOutcomeSelect2 = dsDefault.GetReadOnlyExternalConnection (daCurrentTransaction.Connection, daCurrentTransaction)
			Else
				connptOutcomeSelect2 = dsDefault.GetReadOnlyConnection()
		    End If
			' The active-flag test always ends the WHERE clause, so every query is filtered by
			' @boolIsActive.
			m_WhereString = " WHERE " + filterString + "  TM1.[OutcomeIsActive] = @boolIsActive" 

	    	' A negative maxRows means no limit, and zero or more selects a page.
	    	If maxRows >= 0 Then
		        If startRow = 0 Then
			       ' The first page needs no skipping, so it takes TOP maxRows of the ordered,
			       ' filtered rows.
			       scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" +  m_WhereString + "" + orderString + ""
		        Else
		        	' The separator joins the NOT IN test to the WHERE clause already present.
		        	If m_WhereString.TrimEnd( New Char(){" "C} ) = "".TrimEnd( New Char(){" "C} ) Then
		        		sWhereSep = " WHERE "
		        	Else
		        		sWhereSep =" AND "
		       		End If 
		       	 	' Counts with AV8boolIsA and Filter on its own connection, which it opens and
		       	 	' closes apart from connptOutcomeSelect2.
		       	 	recordCount = GetInternalRecordCount(Me.AV8boolIsA)
		          	' For example, with 25 matching rows, startRow 20 and maxRows 10 give 5, and
		          	' startRow 30 gives 0. The SQL still uses TOP maxRows. This count only decides
		          	' whether to query at all, and it applies Filter.
		          	m_TopRowCount = IIf(recordCount >= (startRow + maxRows), maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
		         	If m_TopRowCount = 0 Then
		        	    Exit Sub
		         	End If
		        	' For later pages, the innermost query takes the first startRow IDs in sort
		        	' order. The middle query takes the next maxRows IDs not among them, and the
		        	' outer query fetches those rows, sorted again. For startRow 20 and maxRows 10
		        	' that gives rows 21 to 30. The OutcomeID tie-break in orderString keeps both
		        	' TOP selections in the same order.
		        	scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" + _
								  " WHERE TM1.[OutcomeID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[OutcomeID] " + _
								  " FROM [ptOutcome] TM1" + m_WhereString + ""  + sWhereSep +  "TM1.[OutcomeID]" +  " NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[OutcomeID] " + _
								  " FROM [ptOutcome] TM1" + m_WhereString + ""  + orderString +  ")" + orderString + ")" + orderString + ""
		     	End If
			Else
				' With a negative maxRows the query returns the whole filtered, ordered result.
				scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" +  m_WhereString + "" + orderString + " "
			End If
			
			cmptOutcomeSelect2 = connptOutcomeSelect2.GetCommand(scmdbuf, False)
			If (cmptOutcomeSelect2.IDbCommand.Parameters.Count = 0) Then
				cmptOutcomeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
			End If
			
			' Binds the flag by position; the command holds exactly this one parameter.
			cmptOutcomeSelect2.SetParameter(0, Me.AV8boolIsA)

			cmptOutcomeSelect2.ErrorMask = cmptOutcomeSelect2.ErrorMask or ErrorMask.ThrowException
				
			ptOutcomeSelect2 = cmptOutcomeSelect2.FetchData()
			Dim i As Integer =0
			' i counts the rows copied. With maxRows -1, i never equals it, so every returned row
			' is read; otherwise the loop stops after maxRows rows.
			While ( cmptOutcomeSelect2.HasMoreRows And i <> maxRows)
	         m_OutcomeID = dsDefault.Db.GetInt64(ptOutcomeSelect2, 0, m__OutcomeIDIsNull)
	         m_OutcomeDescription = dsDefault.Db.GetString(ptOutcomeSelect2, 1, m__OutcomeDescriptionIsNull)
	         m_OutcomeIsActive = dsDefault.Db.GetBoolean(ptOutcomeSelect2, 2, m__OutcomeIsActiveIsNull)
			 ' A NULL column becomes DBNull in the row; otherwise the value read is stored.
			 rowptOutcome = vwOutcomeSet.ptOutcome.NewptOutcomeRow()
	         rowptOutcome("OutcomeID") = IIf (m__OutcomeIDIsNull, System.Convert.DBNull, m_OutcomeID)
			 rowptOutcome("OutcomeDescription") = IIf (m__OutcomeDescriptionIsNull, System.Convert.DBNull, m_OutcomeDescription)
			 rowptOutcome("OutcomeIsActive") = IIf (m__OutcomeIsActiveIsNull, System.Convert.DBNull, m_OutcomeIsActive)
	         AddRowPtoutcome()
	         i =i+1
	         cmptOutcomeSelect2.HasMoreRows = ptOutcomeSelect2.Read()
			End While 
			ptOutcomeSelect2.Close()
			
			dsDefault.CloseConnection(connptOutcomeSelect2)
			
			Cleanup()			

		End Sub
			
		Protected Sub Cleanup()
			dsDefault.Dispose()
		End Sub
	#End Region

	''' <summary>
	''' AcceptChanges marks the new row Unchanged, so the filled table shows no pending inserts.
	''' </summary>
	Private Sub AddRowPtoutcome()
		vwOutcomeSet.ptOutcome.AddptOutcomeRow(rowptOutcome)
		rowptOutcome.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting Filter recomputes filterString at once, and it applies to the next fill or count.
    ''' </summary>
    Public Property  Filter() as String Implements IvwOutcomeDataAdapter.Filter
    	Get
    	    Return filterCondition
    	End Get
    	Set
        	filterCondition = Value 	
        	filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

   	
  	Private Sub Init_order_Ptoutcome() 
		Order = New ArrayList()	
  	End Sub

	''' <summary>
	''' Returns the SQL column text for an Attribute value; for example, OutcomeDescription gives
	''' TM1.[OutcomeDescription].
	''' </summary>
	Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
		Return attributeNames(attributeValue)
	End Function

	''' <summary>
	''' Clears the per-query and column fields before each fill, so nothing from an earlier call
	''' carries into this one.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Utils.ResourceManager.Instance
		resourceManagerTables = new Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
		
		AV8boolIsA = false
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
        m_OutcomeIsActive = false
	
		' When no usable transaction is set, the one stored in the thread's named data slot is
		' taken. That slot may hold Nothing, which leaves the adapter on its own connection.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
		End If
	End Sub

End Class
