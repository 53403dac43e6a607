Imports System.Data.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports DeklaritLibrary
Imports Configuration = Deklarit.Configuration

Public Class vwUsersDataAdapter
	Implements System.Data.IDataAdapter
	Implements IvwUsersDataAdapter

	Dim vwUsersSet As vwUsersDataSet

	' Track the Current Transaction to which this adapter belongs
	Dim daCurrentTransaction As IDbTransaction

	' Store the Filter condition
	Private filterCondition As String

	' Holds the real Filter string
	Private filterString As String
	Private filterStringCond As String

	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList

	Private fillDataParameters() As DbParameter
	Private rowxUsers As vwUsersDataSet.xUsersRow
	Private m_RecordCount As Integer
	Private m_TopRowCount As Integer


	' Dichiarazione delle variabili del sommario
	Private m_UserID As Int64
	Private m_PrivilegeID As Int64

	Private scmdbuf As String ' Buffer comandi SQL
	Private m_WhereString As String ' Where string
	Private sWhereSep As String
	Private AV10blnIsA As Boolean
	Private m__UserIDIsNull As Boolean
	Private m__UserNameIsNull As Boolean
	Private m__UserPasswordIsNull As Boolean
	Private m__PrivilegeDescriptionIsNull As Boolean
	Private m__PrivilegeIDIsNull As Boolean
	Private m__UserIsActiveIsNull As Boolean
	Private m_UserIsActive As Boolean
	Private AV8strName As String
	Private AV9strDesc As String
	Private lV8strName As String
	Private lV9strDesc As String
	Private m_UserName As String
	Private m_UserPassword As String
	Private m_PrivilegeDescription As String

	''' <summary>
	''' Indexed by the Attribute enum, so the entries must stay in the same order as its
	''' members. The TM1/T2 aliases must match those in the fill statements.
	''' </summary>
	Private Shared attributeNames() As String = New String() {"TM1.[UserID]", "TM1.[UserName]", "TM1.[UserPassword]", "T2.[PrivilegeDescription]", "TM1.[PrivilegeID]", "TM1.[UserIsActive]"}

	#Region " Properties "

	' -------------------------
	' Manage the associations
	' --------------------------
	' Get/Set the Transaction to which this Component belongs
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property
	' Get/set the Order
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	#End Region

	' --------------------------
	' Various implementations
	' --------------------------
	Public Sub New()
		' Initialize the DataStore
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		' Initialize the orderString
		Init_order_Xusers()

		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

	End Sub

	' Questo metodo restituisce la stringa di ordinamento
	' TM1.[UserID] ends the clause when the list lacks it, so no two rows tie.
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim orderString As String
		Dim tempOrderString As String
		Dim orderAttr As OrderAttribute

		orderString = ""
		tempOrderString = ""

		' An empty list returns "", so the statements get no ORDER BY.
		If ListOrder.Count > 0 Then
			tempOrderString = " ORDER BY "
		End If

		For Each orderAttr In ListOrder
			' Attributes whose direction matches AscendingOrder are emitted plain, and the
			' others get DESC. For example, [UserName asc, UserID desc] with True gives "
			' ORDER BY  TM1.[UserName],  TM1.[UserID] DESC". Passing False flips both
			' directions.
			If (orderAttr.OrderAttributeAscending = AscendingOrder) Then
				orderString = orderString & tempOrderString & " " & orderAttr.OrderAttributeString
			Else
				orderString = orderString & tempOrderString & " " & orderAttr.OrderAttributeString & " DESC"
			End If
			tempOrderString = ", "
		Next

		If Not orderString.Contains("TM1.[UserID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[UserID]"
		Return orderString
	End Function

	''' <summary>
	''' The setter ignores its value; the getter always reports Passthrough.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)
			' Nothing ..
		End Set
	End Property

	''' <summary>
	''' The setter ignores its value; the getter always reports Ignore.
	''' </summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)
			' Nothing ..
		End Set
	End Property

	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			' A new empty collection is returned on each call, so mappings added to it are not
			' kept.
			Return New DataTableMappingCollection
		End Get
	End Property

	''' <summary>
	''' Returns the tables already in the set and creates no schema.
	''' </summary>
	Public Overridable Overloads Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
		' Returns an array with the datatables created inside the dataset
		Dim tables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(tables, 0)
		Return tables
	End Function

	Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update
		' This adapter is read-only; saving changes through it is not supported.
		Throw New InvalidOperationException
	End Function

	
	#Region " Fill Methods "

	' Fill methods allow you to use a service object of DataReader type to return contents of the table to the Data Layer.


	' ----------------------------------
	' GetFillParameters Method
	' ----------------------------------
	Public Overridable Overloads Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		' If not set, create a FillDataParameters array with one parameter
		If (Me.fillDataParameters Is Nothing) Then
			Dim providerFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim strName As DbParameter = providerFactory.CreateParameter
			strName.ParameterName = "strName"
			strName.DbType = DbType.AnsiString

			Dim strDescription As DbParameter = providerFactory.CreateParameter
			strDescription.ParameterName = "strDescription"
			strDescription.DbType = DbType.AnsiString

			Dim blnIsActive As DbParameter = providerFactory.CreateParameter
			blnIsActive.ParameterName = "blnIsActive"
			blnIsActive.DbType = DbType.Boolean

			' Copy the fill parameters for use in method parameters
			Me.fillDataParameters = New DbParameter() {strName, strDescription, blnIsActive}
		End If

		Return Me.fillDataParameters
	End Function


	' ----------------------------------
	' SetFillParameters Method
	' ----------------------------------
	Private Sub SetFillParameters(ByVal strName As String, ByVal strDescription As String, ByVal blnIsActive As Boolean)
		' Se i parameters non sono settati li setta sulla base di quelli passati al metodo
		If (Me.fillDataParameters Is Nothing) Then
			' Get the array of parameters
			Me.GetFillParameters()
		End If

		' Every call stores its values, so the parameterless Fill and FillPage overloads replay
		' the latest criteria. The query itself uses the AV8/AV9/AV10 fields.
		Me.fillDataParameters(0).Value = CObj(strName)
		Me.fillDataParameters(1).Value = CObj(strDescription)
		Me.fillDataParameters(2).Value = CObj(blnIsActive)
	End Sub

	' ------------------
	' Fill the DataSet
	' ------------------
	Public Overridable Overloads Function Fill(ByVal dataSet As vwUsersDataSet, ByVal strName As String, ByVal strDescription As String, ByVal blnIsActive As Boolean) As Integer Implements IvwUsersDataAdapter.Fill
		' Resets all per-fill state and picks up the thread's transaction before any query is
		' built.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		Initialize()

		' Set the passed Dataset as "current dataset"
		Me.vwUsersSet = dataSet

		' Set the fill parameters to their appropriate values
		SetFillParameters(strName, strDescription, blnIsActive)

		AV8strName = strName
		AV9strDesc = strDescription
		AV10blnIsA = blnIsActive

		' The order is rebuilt on every fill, so changes to Order made after construction take
		' effect.
		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try
			' Execute the command
			executePrivate(0, -1)

		Finally
			' Cleanup runs even when the fetch throws.
			Cleanup()
		End Try

		' Returns the number of rows loaded. GetRecordCount gives the count of all matches.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwUsersDataSet, ByVal strName As String, ByVal strDescription As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUsersDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		Initialize()

		' Set the passed Dataset as "current dataset"
		Me.vwUsersSet = dataSet

		' Set the fill parameters to their appropriate values
		SetFillParameters(strName, strDescription, blnIsActive)

		AV8strName = strName
		AV9strDesc = strDescription
		AV10blnIsA = blnIsActive

		orderString = GetOrderString(Me.Order, True)
		reverseOrderString = GetOrderString(Me.Order, False)

		Try

			executePrivate(startRow, maxRows)

		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Function GetRecordCount(ByVal strName As String, ByVal strDescription As String, ByVal blnIsActive As Boolean) As Integer Implements IvwUsersDataAdapter.GetRecordCount

		Try
			' Set the fill parameters to their appropriate values
			SetFillParameters(strName, strDescription, blnIsActive)
			Return GetInternalRecordCount(strName, strDescription, blnIsActive)
		Finally
			Cleanup()
		End Try

	End Function

	Private Function GetInternalRecordCount(ByVal strName As String, ByVal strDescription As String, ByVal blnIsActive As Boolean) As Integer

		' Initialize the connection
		If Not daCurrentTransaction Is Nothing Then ' Il DataAdapter è associato a una transazione
			connxUsersSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else ' Il DataAdapter non è associato a nessuna transazione
			connxUsersSelect1 = dsDefault.GetReadOnlyConnection()
		End If

		' Reset the WhereString because we use it to build the filter
		Dim sWhereString As String
		sWhereString = " WHERE " + filterString + "  (TM1.[UserName] like '%' + @strName + '%') AND (T2.[PrivilegeDescription] like '%' + @strDescription + '%') AND (TM1.[UserIsActive] = @blnIsActive)"

		' Command
		scmdbuf = "SELECT COUNT(*) FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" + sWhereString + "  "

		' Get the command
		cmxUsersSelect1 = connxUsersSelect1.GetCommand(scmdbuf, False)


		' Se i parameters non sono settati..
		If (cmxUsersSelect1.IDbCommand.Parameters.Count = 0) Then
			' ..setta i parametri
			cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
			cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
			cmxUsersSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
		End If

		' Set the Command Parameters Values
		lV8strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
		lV9strDesc = StringUtil.PadRight(StringUtil.RTrim(strDescription), 50, "%")

		cmxUsersSelect1.SetParameter(0, CObj(lV8strName))
		cmxUsersSelect1.SetParameter(1, CObj(lV9strDesc))
		cmxUsersSelect1.SetParameter(2, CObj(blnIsActive))

		cmxUsersSelect1.ErrorMask = cmxUsersSelect1.ErrorMask Or ErrorMask.RecordNotFound

		' Execute the fetch
		xUsersSelect1 = cmxUsersSelect1.FetchData

		' Treats a DBNull count as zero rows.
		If xUsersSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = xUsersSelect1.GetInt32(0)
		End If

		' Close the cursor
		xUsersSelect1.Close()

		dsDefault.CloseConnection(connxUsersSelect1)

		Return m_RecordCount
	End Function

	' ------------------
	' Fill the DataSet
	' ------------------
	Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IvwUsersDataAdapter.Fill, System.Data.IDataAdapter.Fill
		vwUsersSet = TryCast(dataSet, vwUsersDataSet)

		If vwUsersSet IsNot Nothing Then
			' vwUsersSet is typed as vwUsersDataSet, so this resolves to the typed overload
			' rather than calling itself.
			Return Fill(vwUsersSet)
		Else
			' An untyped set is filled through a temporary typed set and merged in. This
			' branch returns the rows of the temporary set.
			vwUsersSet = New vwUsersDataSet()
			Fill(vwUsersSet)
			dataSet.Merge(vwUsersSet)
			Return vwUsersSet.Tables(0).Rows.Count
		End If
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUsersDataAdapter.FillPage
		vwUsersSet = TryCast(dataSet, vwUsersDataSet)

		If vwUsersSet IsNot Nothing Then
			Return FillPage(vwUsersSet, startRow, maxRows)
		Else
			vwUsersSet = New vwUsersDataSet()
			FillPage(vwUsersSet, startRow, maxRows)
			dataSet.Merge(vwUsersSet)
			Return vwUsersSet.Tables(0).Rows.Count
		End If
	End Function

	Public Overridable Overloads Function Fill(ByVal dataSet As vwUsersDataSet) As Integer Implements IvwUsersDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If (Me.fillDataParameters IsNot Nothing AndAlso Me.fillDataParameters(0).Value IsNot Nothing) Then
			' The stored value is a Boolean, so ToString yields "True" or "False", which
			' Boolean.Parse accepts.
			Fill(dataSet, Me.fillDataParameters(0).Value.ToString(), Me.fillDataParameters(1).Value.ToString(), Boolean.Parse(Me.fillDataParameters(2).Value.ToString()))
		Else
			' The parameterless overloads need criteria from an earlier Fill or FillPage call
			' with arguments.
			Throw New ArgumentException
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	Public Overridable Overloads Function FillPage(ByVal dataSet As vwUsersDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwUsersDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If (Me.fillDataParameters IsNot Nothing AndAlso Me.fillDataParameters(0).Value IsNot Nothing) Then
			FillPage(dataSet, Me.fillDataParameters(0).Value.ToString(), Me.fillDataParameters(1).Value.ToString(), Boolean.Parse(Me.fillDataParameters(2).Value.ToString()), startRow, maxRows)
		Else
			Throw New ArgumentException
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	#End Region ' "Fill" methods 

	#Region " Code Private "

	' ----------------------------------
	' ExecuteCommand Private Method
	' ----------------------------------
	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

		Dim iNumOfRowToBeRead As Integer
		Dim m_RecordCount As Integer

		' With a transaction, the fetch runs on that transaction's connection, so rows it has
		' written but not committed are visible.
		If Not daCurrentTransaction Is Nothing Then ' Il DataAdapter è associato a una transazione
			' Inizializza la connection come parte della transazione corrente
			connxUsersSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else ' Il DataAdapter non è associato a nessuna transazione
			' Inizializza la connection
			connxUsersSelect2 = dsDefault.GetReadOnlyConnection()
		End If

		' Reset the WhereString because we use it to build the filter
		m_WhereString = " WHERE " + filterString + "  (TM1.[UserName] like '%' + @strName + '%') AND (T2.[PrivilegeDescription] like '%' + @strDescription + '%') AND (TM1.[UserIsActive] = @blnIsActive)"

		' Without a specified MaxRows (-1 as paging is not used) use the Reader Command
		If maxRows >= 0 Then ' Use paging

			' Use TOP if possible (SQL SERVER)
			' Use topRowCount , syntax working for Sybase, SQL SERVER
			'       Use TOP n (Only Secondary Indexed Retrieval or OmniSQL Access Module in Sybase)
			If (startRow = 0) Then ' Prima pagina (Con TOP N)

				' The first page needs no offset, so a plain TOP maxRows is enough.
				scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[UserID], TM1.[UserName], TM1.[UserPassword], T2.[PrivilegeDescription], TM1.[PrivilegeID], TM1.[UserIsActive] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" + m_WhereString + "" + orderString + ""
			Else ' Pagine seguenti (Senza TOP N)

				' m_WhereString is always set above to a non-empty " WHERE ..." clause, so
				' sWhereSep always ends up as " AND ".
				If (m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				' Il numero e' calcolato come la differenza tra startRow e l'ultimo elemento
				' letto o maxrows a seconda di quale sia piu' piccolo di 'quanto restava
				' dalla determinazione del recordcount
				iNumOfRowToBeRead = GetInternalRecordCount(AV8strName, AV9strDesc, AV10blnIsA)
				' Rows left for this page, capped at maxRows. For example, with 25 matching
				' rows, startRow 20 and maxRows 10, this gives 5 (25 is below 30 but at least
				' 20). When startRow is past the count it gives 0 and no query runs. The
				' statement below still uses maxRows for its TOP, so this value only decides
				' the early exit.
				m_TopRowCount = IIf(iNumOfRowToBeRead >= (startRow + maxRows), maxRows, IIf(iNumOfRowToBeRead >= startRow, iNumOfRowToBeRead - startRow, 0))
				If m_TopRowCount = 0 Then
					Exit Sub
				End If
				' Later pages are built from nested TOP queries. The inner query takes the
				' first startRow UserIDs, the middle one takes the next maxRows UserIDs not
				' among them, and the outer one returns those rows sorted. All three use the
				' same orderString, which GetOrderString ends with UserID, so page boundaries
				' stay consistent.
				scmdbuf = "SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], T2.[PrivilegeDescription], TM1.[PrivilegeID], TM1.[UserIsActive] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID]) WHERE TM1.[UserID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[UserID]  FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" + m_WhereString + "" + sWhereSep + "TM1.[UserID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[UserID]  FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""
			End If
		Else

			' ...next statement is used to improve SQL performances
			scmdbuf = "SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], T2.[PrivilegeDescription], TM1.[PrivilegeID], TM1.[UserIsActive] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" + m_WhereString + "" + orderString + " "
		End If

		' Get the command
		cmxUsersSelect2 = connxUsersSelect2.GetCommand(scmdbuf, False)

		' Se i Parameters non sono settati
		If (cmxUsersSelect2.IDbCommand.Parameters.Count = 0) Then
			' ..setta i parametri 
			cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
			cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
			cmxUsersSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
		End If

		' Set the Command Parameters Values
		lV8strName = StringUtil.PadRight(StringUtil.RTrim(AV8strName), 50, "%")
		lV9strDesc = StringUtil.PadRight(StringUtil.RTrim(AV9strDesc), 50, "%")

		cmxUsersSelect2.SetParameter(0, CObj(lV8strName))
		cmxUsersSelect2.SetParameter(1, CObj(lV9strDesc))
		cmxUsersSelect2.SetParameter(2, CObj(AV10blnIsA))

		cmxUsersSelect2.ErrorMask = cmxUsersSelect2.ErrorMask Or ErrorMask.RecordNotFound

		' Execute the fetch
		xUsersSelect2 = cmxUsersSelect2.FetchData

		' Scan the rows
		m_RecordCount = 0

		' maxRows of -1 never equals the counter, so every row is read. maxRows of 0 reads
		' none.
		While cmxUsersSelect2.HasMoreRows AndAlso Not m_RecordCount = maxRows

			m_UserID = dsDefault.Db.GetInt64(xUsersSelect2, 0, m__UserIDIsNull)
			m_UserName = dsDefault.Db.GetString(xUsersSelect2, 1, m__UserNameIsNull)
			m_UserPassword = dsDefault.Db.GetString(xUsersSelect2, 2, m__UserPasswordIsNull)
			m_PrivilegeDescription = dsDefault.Db.GetString(xUsersSelect2, 3, m__PrivilegeDescriptionIsNull)
			m_PrivilegeID = dsDefault.Db.GetInt64(xUsersSelect2, 4, m__PrivilegeIDIsNull)
			m_UserIsActive = dsDefault.Db.GetBoolean(xUsersSelect2, 5, m__UserIsActiveIsNull)
			m_PrivilegeDescription = dsDefault.Db.GetString(xUsersSelect2, 3, m__PrivilegeDescriptionIsNull)

			'Create the row
			rowxUsers = vwUsersSet.xUsers.NewxUsersRow

			' Set the calculated and renamed columns
			' UserID
			rowxUsers.Item("UserID") = IIf(Me.m__UserIDIsNull, DBNull.Value, CObj(Me.m_UserID))
			' UserName
			rowxUsers.Item("UserName") = IIf(Me.m__UserNameIsNull, DBNull.Value, CObj(Me.m_UserName))
			' UserPassword
			rowxUsers.Item("UserPassword") = IIf(Me.m__UserPasswordIsNull, DBNull.Value, CObj(Me.m_UserPassword))
			' PrivilegeDescription
			rowxUsers.Item("PrivilegeDescription") = IIf(Me.m__PrivilegeDescriptionIsNull, DBNull.Value, CObj(Me.m_PrivilegeDescription))
			' PrivilegeID
			rowxUsers.Item("PrivilegeID") = IIf(Me.m__PrivilegeIDIsNull, DBNull.Value, CObj(Me.m_PrivilegeID))
			' UserIsActive
			rowxUsers.Item("UserIsActive") = IIf(Me.m__UserIsActiveIsNull, DBNull.Value, CObj(Me.m_UserIsActive))

			'Add the row
			AddRowXusers()
			m_RecordCount += 1

			cmxUsersSelect2.HasMoreRows = xUsersSelect2.Read()
		End While

		' Close the cursor
		xUsersSelect2.Close()

		dsDefault.CloseConnection(connxUsersSelect2)

		' Clean up the resources
		Cleanup()

	End Sub

	#End Region ' Code private 

	#Region " Code Common "

	' ----------------------------------
	' Cleanup Method (Common)
	' ----------------------------------
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub


	#End Region ' Code Common


	#Region " addRow methods "

	' -----------------------------------------------
	' AddRowXUsers Method
	' -----------------------------------------------
	Private Sub AddRowXusers()
		vwUsersSet.xUsers.AddxUsersRow(rowxUsers)
		' Rows are added as Unchanged, so the set reports no pending inserts.
		rowxUsers.AcceptChanges()
	End Sub

	#End Region ' addRow Methods

	#Region " Filter Management "


	' ----------------------------------
	' Filter Property
	' ----------------------------------
	Public Property [Filter]() As String Implements IvwUsersDataAdapter.Filter
		Get
			Return Me.filterCondition
		End Get
		Set(ByVal Value As String)

			' The raw condition is kept for the getter, and the converted text is used in the
			' fill statements.
			Me.filterCondition = Value
			Me.filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)

		End Set
	End Property

	#End Region


	' Order Management Methods
	#Region " Order Management Methods "

	' Metodo che inizializza l'ordinamento
	' VISIBILITA' Metodo privato
	Private Sub Init_order_Xusers()
		' The default sort is UserName ascending. Fill rebuilds the order string from this
		' list.
		Order = New ArrayList
		Order.Add(New OrderAttribute(Attribute.UserName, True))

	End Sub

	' Metodo che restituisce la stringa dell'attributo
	' VISIBILITA' Metodo Pubblico
	Public Shared Function GetAttributeName(ByVal attr As Attribute) As String
		Return attributeNames(attr)
	End Function

	''' <summary>
	''' The member order is the index into attributeNames. Inserting or reordering members
	''' changes which column GetAttributeName and OrderAttribute resolve to.
	''' </summary>
	Public Enum Attribute
		UserID
		UserName
		UserPassword
		PrivilegeDescription
		PrivilegeID
		UserIsActive

	End Enum

	Public Class OrderAttribute

		' Variabili dichiarate per OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Public Sub New(ByVal orderAttrName As Attribute, ByVal orderAttrAscending As Boolean)

			Me.OrderAttributeName = orderAttrName
			Me.OrderAttributeAscending = orderAttrAscending
			' The column text is fixed when the object is built. Changing OrderAttributeName
			' afterwards does not update it.
			Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)

		End Sub

		Public Sub New(ByVal orderAttrName As Attribute)

			'Default ascending '
			Me.New(orderAttrName, True)

		End Sub

	End Class

	#End Region

	Private Sub Initialize()
		Me.resManager = Deklarit.Utils.ResourceManager.Instance
		Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

		AV8strName = ""
		AV9strDesc = ""
		AV10blnIsA = False
		scmdbuf = "" ' Buffer comandi SQL
		m_WhereString = "" ' Where string
		lV8strName = ""
		lV9strDesc = ""
		m_RecordCount = 0
		sWhereSep = ""
		m_TopRowCount = 0 ' Numero di record massimo da visualizzare
		m__UserIDIsNull = False
		m_UserID = 0 ' Appoggio UserID
		m__UserNameIsNull = False
		m_UserName = "" ' Appoggio UserName
		m__UserPasswordIsNull = False
		m_UserPassword = "" ' Appoggio UserPassword
		m__PrivilegeDescriptionIsNull = False
		m_PrivilegeDescription = "" ' Appoggio PrivilegeDescription
		m__PrivilegeIDIsNull = False
		m_PrivilegeID = 0 ' Appoggio PrivilegeID
		m__UserIsActiveIsNull = False
		m_UserIsActive = False ' Appoggio UserIsActive
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			' The transaction is taken from the thread's named data slot only when none was
			' assigned through the Transaction property.
			Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	Private dsDefault As DataStore
	Private resManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager

	#Region " Command/Connection/DataReader "

	Private connxUsersSelect1 As ReadOnlyConnection
	Private cmxUsersSelect1 As ReadOnlyCommand
	Private xUsersSelect1 As IDataReader

	Private connxUsersSelect2 As ReadOnlyConnection
	Private cmxUsersSelect2 As ReadOnlyCommand
	Private xUsersSelect2 As IDataReader

	#End Region ' Command/Connection/DataReader 
End Class
