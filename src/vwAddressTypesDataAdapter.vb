' Loads rows of the xAddressTypes table into the typed vwAddressTypesDataSet, filtered by a
' partial match on AddressTypeName and an exact match on AddressTypeShow, and can count the
' matching rows, all through a Deklarit DataStore over SQL Server. The Fill and FillPage overloads
' that take criteria reset state with Initialize and store the criteria both in the fill-parameter
' array and in AV8strAddr and AV9blnIsAc. They then rebuild the ORDER BY text from Order and hand
' off to executePrivate, which builds the SQL, adds each row read to the table and accepts it. The
' overloads without criteria replay the values that SetFillParameters stored last, and other
' DataSet types are filled through a fresh typed set that is then merged in. Filter and
' Transaction, once set, apply to every later query.
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwAddressTypesDataAdapter
	Implements IDataAdapter, IvwAddressTypesDataAdapter

	''' <summary>
	''' Target of the current fill; each Fill or FillPage sets it before executePrivate adds rows to
	''' its xAddressTypes table.
	''' </summary>
	Private vwAddressTypesSet As vwAddressTypesDataSet
	''' <summary>
	''' Transaction whose connection the queries use; when it is unset or has no connection,
	''' Initialize takes the one held in the thread's named data slot.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	''' <summary>
	''' The Filter text as returned by QueryHelper.AddFilterString, spliced between WHERE and the
	''' name and show conditions in every query; it stays Nothing until Filter is set.
	''' </summary>
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList
	''' <summary>
	''' Cached parameter pair, index 0 for the name text and index 1 for the show flag; their Value
	''' fields carry the last criteria to the overloads that take none.
	''' </summary>
	Private fillDataParameters() As System.Data.Common.DbParameter
	Private rowxAddressTypes As vwAddressTypesDataSet.xAddressTypesRow

	''' <summary>
	''' Each value is used as an index into attributeNames, so this enum and that array must list
	''' the columns in the same order.
	''' </summary>
	Public Enum Attribute As Integer
		AddressTypeID
		AddressTypeName
		AddressTypeShow
	End Enum


	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	''' <summary>
	''' One ORDER BY item; the column text is looked up when it is constructed, so
	''' OrderAttributeString keeps that column even if OrderAttributeName is changed afterwards.
	''' </summary>
	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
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

	''' <summary>
	''' Changes to this list take effect on the next Fill or FillPage, which rebuild the order
	''' strings from it.
	''' </summary>
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property


	''' <summary>
	''' Items whose ascending flag equals AscendingOrder get no suffix and the others get DESC,
	''' so passing False reverses every direction. For the default order, True gives " ORDER BY
	''' TM1.[AddressTypeName]" and False gives the same with " DESC". An empty list gives " ORDER BY TM1.[AddressTypeID]", and Nothing throws.
	''' TM1.[AddressTypeID] ends the clause when the list lacks it, so no two rows tie.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim item As Object
		Dim result As String = ""
		Dim strSep As String = ""
		Dim aux() As String

		If ListOrder.Count > 0 Then
			strSep = " ORDER BY "
		End If

		' Each item must be an OrderAttribute of this class; CType throws on any other object.
		For Each item In ListOrder
			If CType(item, OrderAttribute).OrderAttributeAscending = AscendingOrder Then
				result = result & strSep & " " & CType(item, OrderAttribute).OrderAttributeString
			Else
				aux = New String(4) {}
				aux(0) = result
				aux(1) = strSep
				aux(2) = " "
				aux(3) = CType(item, OrderAttribute).OrderAttributeString
				aux(4) = " " & "DESC"
				result = String.Concat(aux)
			End If

			strSep = ", "
		Next

		' The test is a plain substring search over the text built so far, so an AddressTypeID
		' item in either direction counts as present.
		If Not result.Contains("TM1.[AddressTypeID]") Then result = result & If(result = "", " ORDER BY ", ", ") & "TM1.[AddressTypeID]"
		Return result
	End Function


	''' <summary>
	''' The setter discards its value, so the getter always reports Passthrough.
	''' </summary>
	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As System.Data.MissingMappingAction)

		End Set
	End Property

	''' <summary>
	''' The setter discards its value, so the getter always reports Ignore.
	''' </summary>
	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As System.Data.MissingSchemaAction)

		End Set
	End Property

	''' <summary>
	''' A new, empty collection is built on every read, so mappings added to it are not kept.
	''' </summary>
	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Dim tableMapping As New System.Data.Common.DataTableMappingCollection()

			Return tableMapping
		End Get
	End Property


	''' <summary>
	''' schemaType is not used and no schema is added; the set's current tables are returned as an
	''' array, which is empty when the set has no tables.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
		Dim dataTables(dataSet.Tables.Count - 1) As System.Data.DataTable
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

	''' <summary>
	''' Rows are loaded and accepted as read-only data, so saving through this adapter always
	''' throws.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
		Throw New System.InvalidOperationException
	End Function


	''' <summary>
	''' The parameters are created once from the SqlClient factory, and the same array is returned
	''' on every later call. A Value set on it is what the Fill and FillPage overloads without
	''' criteria will use, and Boolean.Parse then needs the second value's text to read as True or
	''' False.
	''' </summary>
	Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters

		If fillDataParameters Is Nothing Then
			Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim strAddressTypeParam As System.Data.Common.DbParameter
			strAddressTypeParam = factory.CreateParameter
			strAddressTypeParam.ParameterName = "strAddressType"
			strAddressTypeParam.DbType = System.Data.DbType.AnsiString
			Dim blnIsActiveParam As System.Data.Common.DbParameter
			blnIsActiveParam = factory.CreateParameter
			blnIsActiveParam.ParameterName = "blnIsActive"
			blnIsActiveParam.DbType = System.Data.DbType.Boolean
			fillDataParameters = New System.Data.Common.DbParameter() {strAddressTypeParam, blnIsActiveParam}
		End If

		Return fillDataParameters
	End Function

	''' <summary>
	''' The array is created here on first use, and every call stores its arguments.
	''' Fill(dataSet) and FillPage(dataSet, ...)
	''' read these stored values.
	''' </summary>
	Private Sub SetFillParameters(ByVal strAddressType As String, ByVal blnIsActive As Boolean)
		If fillDataParameters Is Nothing Then
			GetFillParameters()
		End If
		fillDataParameters(0).Value = strAddressType
		fillDataParameters(1).Value = blnIsActive
	End Sub

	''' <summary>
	''' Returns the number of rows loaded. Initialize clears the query fields, so
	''' the criteria are set after it. The order strings are rebuilt because Order may have been
	''' replaced since construction.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As vwAddressTypesDataSet, ByVal strAddressType As String, ByVal blnIsActive As Boolean) As Integer Implements IvwAddressTypesDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		Initialize()
		vwAddressTypesSet = dataSet
		SetFillParameters(strAddressType, blnIsActive)

		' executePrivate reads the criteria from these fields, not from the method's parameters.
		AV8strAddr = strAddressType
		AV9blnIsAc = blnIsActive

		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		Try

			' startRow 0 with maxRows -1 selects every matching row, with no TOP limit.
			executePrivate(0, -1)

		Finally

			' Runs even when the query throws, so the data store is still disposed.
			Cleanup()

		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function

	''' <summary>
	''' Same steps as the Fill that takes criteria, but passes startRow and maxRows on, so at most
	''' maxRows rows are added after skipping startRow rows in the current order.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As vwAddressTypesDataSet, ByVal strAddressType As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressTypesDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

		Initialize()
		vwAddressTypesSet = dataSet
		SetFillParameters(strAddressType, blnIsActive)

		AV8strAddr = strAddressType
		AV9blnIsAc = blnIsActive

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
	''' Initialize is not called here, so the count uses whatever Transaction and Filter are
	''' currently set; it also stores the criteria for later fills that take none.
	''' </summary>
	Public Overridable Function GetRecordCount(ByVal strAddressType As String, ByVal blnIsActive As Boolean) As Integer Implements IvwAddressTypesDataAdapter.GetRecordCount
		Dim n As Integer
		Try

			SetFillParameters(strAddressType, blnIsActive)
			n = GetInternalRecordCount(strAddressType, blnIsActive)

		Finally

			Cleanup()

		End Try
		Return n
	End Function

	''' <summary>
	''' The count applies the name and active conditions and the Filter property, as the data
	''' query does.
	''' </summary>
	Private Function GetInternalRecordCount(ByVal strAddressType As String, ByVal blnIsActive As Boolean) As Integer

		' Inside a transaction the count runs on that transaction's connection, so it belongs to
		' the caller's transaction.
		If Not daCurrentTransaction Is Nothing Then
			connxAddressTypesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxAddressTypesSelect1 = dsDefault.GetReadOnlyConnection()
		
		End If

		Dim wc As String = " WHERE " & filterString & "  (TM1.[AddressTypeName] like '%' + @strAddressType + '%') AND (TM1.[AddressTypeShow] = @blnIsActive)"


		scmdbuf = "SELECT COUNT(*)" & _
		 " FROM [xAddressTypes] TM1" & _
		 wc & "  "


		cmxAddressTypesSelect1 = connxAddressTypesSelect1.GetCommand(scmdbuf, False)
		If cmxAddressTypesSelect1.IDbCommand.Parameters.Count = 0 Then
			cmxAddressTypesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strAddressType", System.Data.DbType.AnsiString, 50))
			cmxAddressTypesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", System.Data.DbType.Boolean))
		End If
		' The name is right-trimmed and then padded with '%' up to the parameter size of 50. For
		' example, "Home " becomes "Home" followed by 46 '%' signs, and with the query's own
		' leading and trailing '%' this still matches any name that contains Home.
		lV8strAddr = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strAddressType), 50, "%")


		cmxAddressTypesSelect1.SetParameter(0, lV8strAddr)

		cmxAddressTypesSelect1.SetParameter(1, blnIsActive)

		cmxAddressTypesSelect1.ErrorMask = cmxAddressTypesSelect1.ErrorMask Or ErrorMask.IgnoreError_TooManyRows
		xAddressTypesSelect1 = cmxAddressTypesSelect1.FetchData()

		' COUNT(*) yields a single value; a DBNull there is treated as zero.
		If xAddressTypesSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = xAddressTypesSelect1.GetInt32(0)
		End If

		' Only the reader and the connection are closed here; the data store is disposed by the
		' caller's Cleanup.
		xAddressTypesSelect1.Close()
		dsDefault.CloseConnection(connxAddressTypesSelect1)
		Return m_RecordCount
	End Function

	''' <summary>
	''' A DataSet of any other type is filled through a new typed set that is merged into it.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwAddressTypesDataAdapter.Fill
		vwAddressTypesSet = TryCast(dataSet, vwAddressTypesDataSet)
		If Not (vwAddressTypesSet Is Nothing) Then
			Return Fill(vwAddressTypesSet)
		Else
			vwAddressTypesSet = New vwAddressTypesDataSet()
			Fill(vwAddressTypesSet)
			dataSet.Merge(vwAddressTypesSet)
			' The fresh set started empty, so its row count is the number of rows this call
			' loaded.
			Return vwAddressTypesSet.Tables(0).Rows.Count
		End If
	End Function

	''' <summary>
	''' Other DataSet types are paged through a fresh typed set and merged in, as in Fill(DataSet).
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressTypesDataAdapter.FillPage
		vwAddressTypesSet = TryCast(dataSet, vwAddressTypesDataSet)
		If Not (vwAddressTypesSet Is Nothing) Then
			Return FillPage(vwAddressTypesSet, startRow, maxRows)
		Else
			vwAddressTypesSet = New vwAddressTypesDataSet()
			FillPage(vwAddressTypesSet, startRow, maxRows)
			dataSet.Merge(vwAddressTypesSet)
			Return vwAddressTypesSet.Tables(0).Rows.Count

		End If
	End Function


	Public Overridable Function Fill(ByVal dataSet As vwAddressTypesDataSet) As Integer Implements IvwAddressTypesDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' The criteria must have been stored earlier, by a Fill, FillPage or GetRecordCount that
		' takes criteria, or through a Value set on the GetFillParameters array; otherwise
		' ArgumentException is thrown.
		If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
			Fill(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()))
		Else
			Throw New System.ArgumentException()
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function

	Public Overridable Function FillPage(ByVal dataSet As vwAddressTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressTypesDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
			FillPage(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)

		Else
			Throw New System.ArgumentException()

		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore

	End Function


	'---- Regular Procedure ------

	Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)


		' A negative maxRows returns all matching rows. Otherwise, startRow 0 uses TOP maxRows,
		' and a later page takes the first maxRows IDs among those not in the first startRow, both
		' in orderString order.
		Dim STR_SUMMARIZATION_COUNT_ As Integer

		If Not daCurrentTransaction Is Nothing Then
			connxAddressTypesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
			connxAddressTypesSelect2 = dsDefault.GetReadOnlyConnection()

		End If


		' m_WhereString always begins with WHERE, so it is never empty.
		m_WhereString = " WHERE " & filterString & "  (TM1.[AddressTypeName] like '%' + @strAddressType + '%') AND (TM1.[AddressTypeShow] = @blnIsActive)"


		If maxRows >= 0 Then

			If startRow = 0 Then

				scmdbuf = "SELECT TOP " _
				 & maxRows.ToString() & "  TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] FROM [xAddressTypes] TM1" & m_WhereString & "" & orderString & ""

			Else

				Dim wc As String = m_WhereString
				' Because m_WhereString is never empty, this comparison never matches and
				' sWhereSep is always AND.
				If String.Compare(wc.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If

				'---------------------
				' body summarization
				'---------------------

				STR_SUMMARIZATION_COUNT_ = GetInternalRecordCount(AV8strAddr, AV9blnIsAc)
				' Counts the rows left for this page. With 25 matches, startRow 20 and maxRows 10,
				' 25 is below 30 but at least 20, which gives 5; with startRow 30 it gives 0.
				m_TopRowCount = CInt(IIf(STR_SUMMARIZATION_COUNT_ >= startRow + maxRows, _
				maxRows, IIf(STR_SUMMARIZATION_COUNT_ >= startRow, STR_SUMMARIZATION_COUNT_ - startRow, 0)))

				' Returning here skips this method's own Cleanup, but Fill and FillPage still run
				' Cleanup in their Finally blocks.
				If m_TopRowCount = 0 Then
					Return
				End If

				' The innermost subquery takes the first startRow IDs, the middle one takes the
				' next maxRows IDs not among them, and the outer select returns those rows sorted.
				' orderString always ends with AddressTypeID, so every level sorts the same way
				' with no ties.
				scmdbuf = "SELECT TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] FROM [xAddressTypes] TM1" & _
				 " WHERE TM1.[AddressTypeID] IN ( SELECT TOP " _
				 & maxRows.ToString() & " TM1.[AddressTypeID] " _
				 & " FROM [xAddressTypes] TM1" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressTypeID] NOT IN ( SELECT TOP " _
				 & startRow.ToString() & " TM1.[AddressTypeID] " _
				 & " FROM [xAddressTypes] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""

			End If

		Else

			scmdbuf = "SELECT TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] FROM [xAddressTypes] TM1" & m_WhereString & "" & orderString & " "

		End If


		cmxAddressTypesSelect2 = connxAddressTypesSelect2.GetCommand(scmdbuf, False)
		If cmxAddressTypesSelect2.IDbCommand.Parameters.Count = 0 Then
			cmxAddressTypesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strAddressType", System.Data.DbType.AnsiString, 50))
			cmxAddressTypesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", System.Data.DbType.Boolean))
		End If
		' Same '%' padding as in GetInternalRecordCount, applied to the stored criteria.
		lV8strAddr = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(AV8strAddr), 50, "%")


		cmxAddressTypesSelect2.SetParameter(0, lV8strAddr)

		cmxAddressTypesSelect2.SetParameter(1, AV9blnIsAc)

		cmxAddressTypesSelect2.ErrorMask = cmxAddressTypesSelect2.ErrorMask Or ErrorMask.IgnoreError_TooManyRows
		xAddressTypesSelect2 = cmxAddressTypesSelect2.FetchData()


		Dim n As Integer = 0 ' Count

		' With maxRows -1 the counter never equals maxRows, so all rows are read; otherwise at
		' most maxRows rows are added. Each pass copies the reader's current row and then calls
		' Read, storing its result in HasMoreRows.
		While (cmxAddressTypesSelect2.HasMoreRows AndAlso (n <> maxRows))

			' Each Get sets its matching IsNull flag, which decides below whether the column
			' receives DBNull.
			m_AddressTypeID = dsDefault.Db.GetInt64(xAddressTypesSelect2, 0, m__AddressTypeIDIsNull)
			m_AddressTypeName = dsDefault.Db.GetString(xAddressTypesSelect2, 1, m__AddressTypeNameIsNull)
			m_AddressTypeShow = dsDefault.Db.GetBoolean(xAddressTypesSelect2, 2, m__AddressTypeShowIsNull)

			rowxAddressTypes = vwAddressTypesSet.xAddressTypes.NewxAddressTypesRow()

			rowxAddressTypes.Item("AddressTypeID") = IIf(m__AddressTypeIDIsNull, Convert.DBNull, CType(m_AddressTypeID, Object))

			rowxAddressTypes.Item("AddressTypeName") = IIf(m__AddressTypeNameIsNull, Convert.DBNull, CType(m_AddressTypeName, Object))

			rowxAddressTypes.Item("AddressTypeShow") = IIf(m__AddressTypeShowIsNull, Convert.DBNull, CType(m_AddressTypeShow, Object))

			AddRowXaddresstypes()
			n = n + 1


			cmxAddressTypesSelect2.HasMoreRows = xAddressTypesSelect2.Read()
		End While

		xAddressTypesSelect2.Close()
		dsDefault.CloseConnection(connxAddressTypesSelect2)

		Cleanup()

	End Sub

	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	Private Sub AddRowXaddresstypes()
		vwAddressTypesSet.xAddressTypes.AddxAddressTypesRow(rowxAddressTypes)
		' AcceptChanges marks the added row unchanged, so the table shows no pending inserts after
		' a fill.
		rowxAddressTypes.AcceptChanges()
	End Sub

	Public Property Filter() As String Implements IvwAddressTypesDataAdapter.Filter
		Get
			Return filterCondition
		End Get
		Set(ByVal strFilter As String)
			' The new filter is only stored; it applies from the next count or fill.
			filterCondition = strFilter
			filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property

	''' <summary>
	''' The default order is AddressTypeName ascending, to which GetOrderString appends
	''' AddressTypeID.
	''' </summary>
	Private Sub Init_order_Xaddresstypes()
		Order = New ArrayList()
		Order.Add(New OrderAttribute(Attribute.AddressTypeName, True))
	End Sub

	Private Shared attributeNames() As String = { _
		"TM1.[AddressTypeID]", _
		"TM1.[AddressTypeName]", _
		"TM1.[AddressTypeShow]"}

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		' This is an array index, so a value outside the enum's range throws.
		Return attributeNames(attribute)
	End Function


	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager

	Private connxAddressTypesSelect1 As ReadOnlyConnection
	Private cmxAddressTypesSelect1 As ReadOnlyCommand
	Private xAddressTypesSelect1 As IDataReader

	Private connxAddressTypesSelect2 As ReadOnlyConnection
	Private cmxAddressTypesSelect2 As ReadOnlyCommand
	Private xAddressTypesSelect2 As IDataReader

	''' <summary>
	''' Criteria used by executePrivate; Initialize clears them, and the Fill and FillPage overloads
	''' that take criteria then set them.
	''' </summary>
	Private AV8strAddr As String

	Private AV9blnIsAc As Boolean

	''' <summary>
	''' Created only in the constructor and used for every connection; Cleanup disposes it after
	''' each fill and count.
	''' </summary>
	Private dsDefault As Deklarit.Data.DataStore

	Private scmdbuf As String
	Private m_WhereString As String
	Private lV8strAddr As String
	Private m_RecordCount As Integer
	Private sWhereSep As String
	Private m_TopRowCount As Integer

	Private m__AddressTypeIDIsNull As Boolean
	Private m_AddressTypeID As Long
	Private m__AddressTypeNameIsNull As Boolean
	Private m_AddressTypeName As String
	Private m__AddressTypeShowIsNull As Boolean
	Private m_AddressTypeShow As Boolean


	Private Sub Initialize()

		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

		AV8strAddr = ""
		AV9blnIsAc = False

		scmdbuf = ""
		m_WhereString = ""
		lV8strAddr = ""
		m_RecordCount = 0

		sWhereSep = ""
		m_TopRowCount = 0

		m__AddressTypeIDIsNull = False
		m_AddressTypeID = 0
		m__AddressTypeNameIsNull = False
		m_AddressTypeName = ""
		m__AddressTypeShowIsNull = False
		m_AddressTypeShow = False


		' The transaction is replaced only when none is set or its connection is gone, so an
		' explicitly assigned Transaction is kept across fills.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

	'---- Constructors ----
	Public Sub New()

		MyBase.New()

		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		Init_order_Xaddresstypes()

		' Initial order strings; Fill and FillPage rebuild them before every query anyway.
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

	End Sub

End Class
