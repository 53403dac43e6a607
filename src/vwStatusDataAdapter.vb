' Loads rows of the xStatus table whose StatusName contains a search string into the xStatus table
' of a vwStatusDataSet, either all matching rows or one page of them, and can count the matches.
' Every fill first resets the working fields in Initialize. It then stores the search text both in
' the cached fill parameter and in AV8strStat, rebuilds the ORDER BY strings from Order, runs
' executePrivate and disposes the data store in Cleanup. The DataSet-only overloads reuse the
' value already held by the fill parameter. So a fill or count with an explicit strStatus, or a
' value set through GetFillParameters, must come before them. The adapter only reads: Update
' always throws.
#If Config <> "Without_Condition" Then
Imports Deklarit.Data
Imports System.Resources
Imports System.Threading
Imports Deklarit.Utils


#If False Then ' IvwStatusDataAdapter.vb holds the interface that the adapter implements
#If Config <> "Without_Condition" Then
''' <summary>
''' #If False keeps this declaration out of compilation, so editing it here has no effect on the
''' class.
''' </summary>
Public Interface IvwStatusDataAdapter
#End If
	Inherits IDataAdapter
#If Config <> "Without_Condition" Then
	' Read methods...
	Overloads Function Fill(ByVal dataSet As DataSet) As Integer
#End If
#If Config <> "Without_Condition" Then
End Interface
#End If
#End If


''' <summary>
''' Each fill keeps its working state in instance fields (target set, search text, connections,
''' commands, readers), so concurrent calls on one instance overwrite each other's state.
''' </summary>
Public Class vwStatusDataAdapter
	Implements IDataAdapter, IvwStatusDataAdapter
''' <summary>
''' Target set of the current fill; executePrivate and AddRowXstatus write rows into its xStatus
''' table.
''' </summary>
Private vwStatusSet As vwStatusDataSet

''' <summary>
''' When set, both the count and row queries run on this transaction's connection; otherwise
''' Initialize may take one from the thread's named data slot.
''' </summary>
Private daCurrentTransaction As IDbTransaction


#Region "Constructors and Finalizers"
	''' <summary>
	''' The default order (StatusName ascending) must exist before GetOrderString runs, because it
	''' reads Order.
	''' </summary>
	Public Sub New()
	Init_order_Xstatus()
	orderString = GetOrderString(Order, True)
     reverseOrderString = GetOrderString(Order, False)

	End Sub ' New
#End Region ' Constructors and Finalizers

'/-------------------------------------------------------------------/ 
	#Region "Command level methods"
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get

		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set

	End Property

	''' <summary>
	''' The getter always returns Passthrough and the setter discards its value, so mapping
	''' behaviour cannot be changed.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get

		Set(ByVal Value As System.Data.MissingMappingAction)
		End Set
	End Property

	''' <summary>
	''' The getter always returns Ignore and the setter discards its value.
	''' </summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get

		Set(ByVal Value As System.Data.MissingSchemaAction)
		End Set
	End Property

	''' <summary>
	''' A new empty collection is built on every read, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			Dim mappings As New System.Data.Common.DataTableMappingCollection()
			Return mappings
		End Get
	End Property

	''' <summary>
	''' Returns the tables already in dataSet without adding or changing any schema; schemaType is
	''' not consulted.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
           Dim tableArray(dataSet.Tables.Count - 1) As DataTable
           dataSet.Tables.CopyTo(tableArray, 0)
           Return tableArray
       End Function

       ''' <summary>
       ''' The adapter has no write path, so every call throws InvalidOperationException.
       ''' </summary>
       Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
		Throw New InvalidOperationException()
	End Function

       ''' <summary>
       ''' Builds the single strStatus parameter on the first call and returns the same array
       ''' afterwards, so a caller can set its Value and later call Fill(DataSet) without a search
       ''' string.
       ''' </summary>
       Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
           If (fillDataParameters Is Nothing) Then
               Dim dbPFactory As System.Data.Common.DbProviderFactory
               dbPFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
               Dim parameter As System.Data.Common.DbParameter = dbPFactory.CreateParameter()
               parameter.ParameterName = "strStatus"
               parameter.DbType = DbType.AnsiString
               fillDataParameters = New System.Data.Common.DbParameter() {parameter}
           End If
           Return fillDataParameters
       End Function
       ''' <summary>
       ''' The parameterless Fill and FillPage overloads read the search text back from this cached
       ''' parameter.
       ''' </summary>
       Private Sub SetFillParameters(ByVal strStatus As String)
           If (fillDataParameters Is Nothing) Then
               GetFillParameters()
           End If
           fillDataParameters(0).Value = strStatus
       End Sub


       #End Region ' Command level methods

       #Region "Manipulation methods"
  '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function Fill(ByVal dataSet As vwStatusDataSet, ByVal strStatus As String) As Integer Implements IvwStatusDataAdapter.Fill
		' Counting first lets the method return only the rows this call added, not rows the set
		' already held.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		' Initialize clears AV8strStat among other fields, so it must run before the search text
		' is assigned below.
		Initialize()

		vwStatusSet = dataSet
		

		Me.SetFillParameters(strStatus )

		Me.AV8strStat  = strStatus

		' Rebuilt on every fill so that a change to Order since construction takes effect.
		orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

		Try
			' startRow 0 with maxRows -1 selects the unpaged query; the read loop's iCount never
			' equals -1, so every matching row is loaded.
			executePrivate(0, -1)
		Finally
			Cleanup()

		End Try
		' Returns the number of rows loaded.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


  '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function FillPage(ByVal dataSet As vwStatusDataSet, ByVal strStatus As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStatusDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		Initialize()

		vwStatusSet = dataSet
		

		Me.SetFillParameters(strStatus )

		Me.AV8strStat  = strStatus

		orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

		Try
			' Paging is done in executePrivate: startRow 20 and maxRows 10 ask for the 21st
			' through 30th matching rows in orderString order.
			executePrivate(startRow, maxRows)
		Finally
			Cleanup()

		End Try
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function 'Fill with startRow and maxRows

	''' <summary>
	''' Also stores strStatus in the fill parameter, so a later parameterless Fill reuses it; unlike
	''' Fill, this path does not call Initialize.
	''' </summary>
	Public Overridable Function GetRecordCount(ByVal strStatus As String) As Integer Implements IvwStatusDataAdapter.GetRecordCount

		Try
			SetFillParameters(strStatus)

			Return GetInternalRecordCount(strStatus)

		Finally
			Cleanup()

		End Try 

	End Function


	''' <summary>
	''' Working fields shared by executePrivate and GetInternalRecordCount; Initialize resets them
	''' before each fill.
	''' </summary>
	Dim m_RecordCount As Integer
	Dim m_TopRowCount As Integer
	Dim m_StatusID As Int64
	Dim scmdbuf As String
	Dim m_WhereString As String
	Dim sWhereSep As String
	Dim m__StatusIDIsNull As Boolean
	Dim m__StatusNameIsNull As Boolean


		''' <summary>
		''' Runs SELECT COUNT(*) with the same filter and StatusName condition as the row query, on
		''' its own connection, and closes the reader and connection before returning.
		''' </summary>
		Private Function GetInternalRecordCount(ByVal strStatus As String) As Integer

		If Not daCurrentTransaction Is Nothing Then
			connxStatusSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxStatusSelect1 = dsDefault.GetReadOnlyConnection()
		End If

			' This local hides the field of the same name, so the count query leaves the clause
			' built by executePrivate untouched.
			Dim m_WhereString As String 
			' filterString is placed straight after WHERE; when Filter was never set it is
			' Nothing, which VB string concatenation treats as empty.
			m_WhereString = " WHERE " & filterString & "  TM1.[StatusName] like '%' + @strStatus + '%'"
			scmdbuf = "SELECT COUNT(*) FROM [xStatus] TM1" & m_WhereString & "  "
			cmxStatusSelect1 = connxStatusSelect1.GetCommand(scmdbuf, False)
			' The parameter is added only when the command has none, so a command that already
			' carries it does not get a second one.
			If cmxStatusSelect1.IDbCommand.Parameters.Count = 0 Then
				cmxStatusSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStatus", DbType.AnsiString, 50))
			End If
			' Trailing blanks are trimmed and the text is padded to 50 characters with %, which
			' LIKE treats as a wildcard: "Act" becomes Act followed by 47 % signs, so the
			' condition still means "contains Act".
			lV8strStat = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strStatus) , 50 , "%")
				cmxStatusSelect1.SetParameter(0, lV8strStat)
		cmxStatusSelect1.ErrorMask = cmxStatusSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NotFound
			xStatusSelect1    = cmxStatusSelect1.FetchData()


			' A NULL count is read as 0.
			If xStatusSelect1.IsDBNull(0) Then
				m_RecordCount = 0
			Else
				m_RecordCount = xStatusSelect1.GetInt32(0)
			End If

			xStatusSelect1.Close()

			dsDefault.CloseConnection(connxStatusSelect1)

		Return m_RecordCount
	End Function

  '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwStatusDataAdapter.Fill

		' A typed vwStatusDataSet is passed on to the typed overload. Any other DataSet is
		' filled through a new vwStatusDataSet and merged.
		vwStatusSet = TryCast(dataSet, vwStatusDataSet)

		If Not vwStatusSet Is Nothing Then

		Return Me.Fill(vwStatusSet)
		Else
		vwStatusSet = new vwStatusDataSet()
		Me.Fill(vwStatusSet)
		dataSet.Merge(vwStatusSet)

		End If
		' In the merge branch this is the number of rows read into the temporary set, not the
		' change in dataSet.
		Return vwStatusSet.Tables(0).Rows.Count

	End Function

  '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStatusDataAdapter.FillPage
		' Execute the fill command using the current value of the variables
		vwStatusSet = TryCast(dataSet, vwStatusDataSet)

		If Not vwStatusSet Is Nothing Then

		Return FillPage(vwStatusSet, startRow, maxRows)
		Else
		vwStatusSet = new vwStatusDataSet()
		FillPage(vwStatusSet, startRow, maxRows)
		dataSet.Merge(vwStatusSet)

		End If
		' In the merge branch this counts the temporary set's rows, not the change in dataSet.
		Return vwStatusSet.Tables(0).Rows.Count

	End Function 'Fill with startRow and maxRows

     '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function Fill(ByVal dataSet As vwStatusDataSet) As Integer Implements IvwStatusDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		' Without a value stored earlier by a Fill with strStatus, GetRecordCount or
		' GetFillParameters, there is no search text and ArgumentException is thrown.
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Me.Fill(dataSet, fillDataParameters(0).Value.ToString())
		Else
			Throw New ArgumentException()

		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

  '/-------------------------------------------------------------------/ 
	Public Overridable Overloads Function FillPage(ByVal dataSet As vwStatusDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStatusDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		' Same rule as Fill: the search text must already be in the cached fill parameter.
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			Me.FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
		Else
			Throw New ArgumentException()

		End If
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function 'Fill with startRow and maxRows

     '/-------------------------------------------------------------------/ 
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim iCount As Integer
        Dim GetRecordCountFlag as Integer


		If Not daCurrentTransaction Is Nothing Then
			connxStatusSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxStatusSelect2 = dsDefault.GetReadOnlyConnection()
		End If
		m_WhereString = " WHERE " & filterString & "  TM1.[StatusName] like '%' + @strStatus + '%'"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[StatusID], TM1.[StatusName] FROM [xStatus] TM1" & m_WhereString & "" & orderString & ""
			Else
				' m_WhereString was just set to a non-empty WHERE clause, so this always picks "
				' AND ".
				If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

		' Uses AV8strStat, which the calling fill set, and opens a separate connection for the
		' count.
		GetRecordCountFlag = GetInternalRecordCount(AV8strStat)
           ' Rows actually on the page: with 25 matches, startRow 20 and maxRows 10, 25 is below
           ' 30 but at least 20, giving 5; with 15 matches it gives 0 and the method returns here.
           m_TopRowCount = IIf(GetRecordCountFlag >= startRow + maxRows, _
							maxRows, _
						IIf(GetRecordCountFlag >= startRow, GetRecordCountFlag - startRow, 0))
			If m_TopRowCount = 0 Then
				Exit Sub
			End If
		' The innermost subquery takes the first startRow StatusIDs in orderString order. The
		' middle one takes the next maxRows StatusIDs outside them, and the outer query returns
		' those rows in the same order. Ending orderString with StatusID gives both subqueries the
		' same ordering among equal StatusName values.
		scmdbuf = "SELECT TM1.[StatusID], TM1.[StatusName] FROM [xStatus] TM1 WHERE TM1.[StatusID] IN ( SELECT TOP " & _
              maxRows.ToString() & " TM1.[StatusID]  FROM [xStatus] TM1" & _
              m_WhereString & "" & sWhereSep & "TM1.[StatusID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[StatusID]  FROM [xStatus] TM1" & _
              m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
			End If
		Else
			scmdbuf = "SELECT TM1.[StatusID], TM1.[StatusName] FROM [xStatus] TM1" & m_WhereString & "" & orderString & " "
			End If
			cmxStatusSelect2 = connxStatusSelect2.GetCommand(scmdbuf, False)
			If cmxStatusSelect2.IDbCommand.Parameters.Count = 0 Then
				cmxStatusSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStatus", DbType.AnsiString, 50))
			End If
			lV8strStat = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(AV8strStat) , 50 , "%")
				cmxStatusSelect2.SetParameter(0, lV8strStat)
		cmxStatusSelect2.ErrorMask = cmxStatusSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NotFound
			xStatusSelect2    = cmxStatusSelect2.FetchData()

			iCount = 0
			' Stops after maxRows rows or when no rows remain; each pass copies the current row,
			' then advances with Read, whose result decides the next pass.
			Do While (cmxStatusSelect2.HasMoreRows) AndAlso (iCount <> maxRows)
				m_StatusID   = dsDefault.Db.GetInt64(xStatusSelect2, 0, m__StatusIDIsNull)
			m_StatusName   = dsDefault.Db.GetString(xStatusSelect2, 1, m__StatusNameIsNull)
			rowxStatus = vwStatusSet.xStatus.NewxStatusRow()
				' The null flags filled by the Db getters turn database NULLs into DBNull in the
				' row.
				rowxStatus("StatusID") = IIf(m__StatusIDIsNull, Convert.DBNull, m_StatusID)
				rowxStatus("StatusName") = IIf(m__StatusNameIsNull, Convert.DBNull, m_StatusName)
				AddRowXstatus()

				iCount += 1
			cmxStatusSelect2.HasMoreRows = xStatusSelect2.Read()
		Loop


		xStatusSelect2.Close()

		dsDefault.CloseConnection(connxStatusSelect2)

		Cleanup()

		End Sub

	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub


	Private rowxStatus As vwStatusDataSet.xStatusRow
	''' <summary>
	''' AcceptChanges leaves each loaded row Unchanged, so the set does not report it as a pending
	''' insert.
	''' </summary>
	Private Sub AddRowXstatus()
			       vwStatusSet.xStatus.AddxStatusRow(rowxStatus)
				   rowxStatus.AcceptChanges()

	End Sub


     #End Region ' Manipulation methods

'/-------------------------------------------------------------------/ 
	#Region "Order management methods"

	''' <summary>
	''' Pairs an Attribute with a sort direction and caches its column text from attributeNames.
	''' </summary>
	Public Class OrderAttribute
		Public OrderAttributeName  As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString  As String

		Public Sub New( orderAttributeName As Attribute, orderAttributeAscending As Boolean )
			Me.OrderAttributeName  = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			Me.OrderAttributeString  = vwStatusDataAdapter.attributeNames(Me.OrderAttributeName )

		End Sub

		Public Sub New( orderAttributeName As Attribute )
			Me.OrderAttributeName  = orderAttributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString  = vwStatusDataAdapter.attributeNames(Me.OrderAttributeName )

		End Sub
	End Class

	Private orderArray As ArrayList


	Private Sub Init_order_Xstatus()
		Order = New ArrayList()
		Order.Add(New OrderAttribute(Attribute.StatusName, True))
	End Sub


	''' <summary>
	''' Example: one ascending StatusName entry gives " ORDER BY  TM1.[StatusName]" for True and
	''' the same with " DESC" for False. An empty list gives " ORDER BY TM1.[StatusID]".
	''' TM1.[StatusID] ends the clause when the list lacks it, so no two rows tie.
	''' </summary>
	Public Shared Function GetOrderString(ListOrder As ArrayList, AscendingOrder As Boolean) As String
		Dim ReturnString = ""
		Dim Separator = ""
		If ListOrder.Count > 0 Then
			Separator = " ORDER BY "
		End If
		For Each Elem As OrderAttribute In ListOrder
			If Elem.OrderAttributeAscending = AscendingOrder Then
				ReturnString = ReturnString + Separator + " " + Elem.OrderAttributeString
			Else
				ReturnString = ReturnString + Separator + " " + Elem.OrderAttributeString + " DESC"
			End If
			Separator = ", "
		Next

		If Not ReturnString.Contains("TM1.[StatusID]") Then ReturnString = ReturnString & If(ReturnString = "", " ORDER BY ", ", ") & "TM1.[StatusID]"
		Return ReturnString
	End Function

	''' <summary>
	''' Read by GetOrderString at construction and again at each fill, so a replaced or edited list
	''' applies from the next fill.
	''' </summary>
	Public Overloads Property Order() As ArrayList
		Get
			Return orderArray
		End Get

		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	Dim orderString As String
	Dim reverseOrderString As String


	Public Enum Attribute
		StatusID
		StatusName
	End Enum


	''' <summary>
	''' Indexed by Attribute values, so entries must stay in the enum's order.
	''' </summary>
	Private Shared attributeNames As String() = _
		{ _
			"TM1.[StatusID]", _
			"TM1.[StatusName]" _
		}


	Public Shared Function GetAttributeName(attribute As Attribute) As String
		Return attributeNames(attribute)
	End Function 

	#End Region ' Order management methods


		#Region "Customization Part"
		#End Region ' Customization Part


'/-------------------------------------------------------------------/ 
	#Region "Initialize and Cleanup methods"
	''' <summary>
	''' Resets every working field, then takes the transaction from the thread's named data slot
	''' when none with a connection was set.
	''' </summary>
	Private Sub Initialize()

        resourceManager = DeKlarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())


		AV8strStat = ""
		scmdbuf = ""
		m_WhereString = ""
		lV8strStat = ""

		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0

		m__StatusIDIsNull   = False
		m_StatusID   = 0

		m__StatusNameIsNull   = False
		m_StatusName = ""

		if Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing then
			Me.Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeKlaritTransaction.TransactionSlotName))
		End If


	End Sub
	#End Region ' Initialize and Cleanup methods


'/-------------------------------------------------------------------/ 
	#Region "Fill parameter variables"
  Private AV8strStat  as string 
  Private lV8strStat as string 
  Private m_StatusName  as string 

	#End Region ' fill parameter variables



	#Region "Default data store"
	''' <summary>
	''' One DataStore per adapter, created with the instance and disposed by Cleanup after each fill
	''' and count.
	''' </summary>
	Private dsDefault As New DataStore(New SqlServerHandler(), _
					"System.Data.SqlClient", Configuration.ConnectionString, DeKlaritTransaction.TransactionSlotName)

	Private resourceManager As System.Resources.ResourceManager
		Private resourceManagerTables As System.Resources.ResourceManager

	#End Region ' Default data store


'/-------------------------------------------------------------------/ 
	Private filterCondition As String
	''' <summary>
	''' Setting it rebuilds filterString, which every query places right after WHERE and before the
	''' StatusName condition.
	''' </summary>
	Public Property Filter() As String Implements IvwStatusDataAdapter.Filter
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			filterCondition = Value
			filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property
	Private filterString As String
	Private filterStringCond As String


''' <summary>
''' Created lazily by GetFillParameters; element 0 holds the search text used by the parameterless
''' fills.
''' </summary>
Private fillDataParameters() As System.Data.Common.DbParameter
	''' <summary>
	''' Connection, command and reader for the count query; the next group serves the row query in
	''' executePrivate.
	''' </summary>
	Private connxStatusSelect1 As Deklarit.Data.ReadOnlyConnection
		Private cmxStatusSelect1 As Deklarit.Data.ReadOnlyCommand
		Private xStatusSelect1 As IDataReader

	Private connxStatusSelect2 As Deklarit.Data.ReadOnlyConnection
		Private cmxStatusSelect2 As Deklarit.Data.ReadOnlyCommand
		Private xStatusSelect2 As IDataReader

End Class ' vwStatusDataAdapter
#If Config <> "Without_Condition" Then
#End If
#End If
