' Returns matching xAddressTypes rows as an open IDataReader instead of loading a DataSet, using
' the same partial-name and show-flag criteria. Open starts with init_reader, which disposes
' anything left from an earlier Open, resets fields, recomputes the order text from Order and
' creates a new DataStore. Open then runs the query and returns the live reader. The caller must
' call Close or Dispose when done, which closes the reader, then the connection, then the store.
Imports Deklarit.Data
Imports Deklarit.Utils


Public Class vwAddressTypesDataReader
	Implements IDisposable

	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList


	Public Enum Attribute As Integer
		AddressTypeID
		AddressTypeName
		AddressTypeShow
	End Enum


	'---- Constructors ----
	Public Sub New()

		Init_order_Xaddresstypes()

		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

	End Sub


	' init_reader used by: Open
	Private Sub init_reader()
		' Releases the reader, connection and store from an earlier Open before new ones replace
		' them.
		If Not dsDefault Is Nothing Then Dispose()

		Initialize()

		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		' Clearing m_Disposed lets the next Dispose release the resources that this Open creates.
		m_Disposed = False
		m_Closed = True


	End Sub


	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property


	Public Function Open(ByVal strAddressType As String, ByVal blnIsActive As Boolean) As IDataReader

		init_reader()

		m_Closed = False

		' The read-write connection is requested with the current transaction, which may be
		' Nothing.
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		m_WhereString = " WHERE " & filterString & "  (TM1.[AddressTypeName] like '%' + @strAddressType + '%') AND (TM1.[AddressTypeShow] = @blnIsActive)"


		scmdbuf = "SELECT TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] FROM [xAddressTypes] TM1" & m_WhereString & " " & orderString & "  "


		cmxAddressTypesSelect3 = connDefault.GetCommand(scmdbuf, False)
		If cmxAddressTypesSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxAddressTypesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strAddressType", System.Data.DbType.AnsiString, 50))
			cmxAddressTypesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", System.Data.DbType.Boolean))
		End If
		' Right-trims the name and pads it with '%' to 50 characters, as in the adapter.
		lV8strAddr = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strAddressType), 50, "%")


		cmxAddressTypesSelect3.SetParameter(0, lV8strAddr)

		cmxAddressTypesSelect3.SetParameter(1, blnIsActive)

		cmxAddressTypesSelect3.ErrorMask = cmxAddressTypesSelect3.ErrorMask Or ErrorMask.IgnoreError_TooManyRows
		' Without a transaction the configured reader behaviour is used; inside one,
		' CommandBehavior.Default is used.
		xAddressTypesSelect3 = cmxAddressTypesSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))


		' The reader is left open for the caller, and Close or Dispose must follow to release the
		' connection and the store.
		Return xAddressTypesSelect3

	End Function


	Public Sub Dispose() Implements System.IDisposable.Dispose

		' Later calls return at once, so Close and Dispose can both be called safely.
		If m_Disposed Then
			Return
		End If

		m_Disposed = True

		' The nested Finally blocks make sure the connection is closed and Cleanup runs even if
		' closing the reader throws.
		Try
			If xAddressTypesSelect3 IsNot Nothing Then xAddressTypesSelect3.Close()

		Finally

			Try

				If connDefault IsNot Nothing Then connDefault.Close()

			Finally

				Cleanup()

			End Try

		End Try

	End Sub


	Public Sub Close()

		Dispose()

	End Sub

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

	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property


	''' <summary>
	''' Unlike the adapter's version, no AddressTypeID tie-breaker is appended, and an empty list
	''' gives an empty string, so the query then has no ORDER BY.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim item As Object
		Dim result As String = ""
		Dim strSep As String = ""
		Dim aux() As String

		If ListOrder.Count > 0 Then
			strSep = " ORDER BY "
		End If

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

		Return result
	End Function

	Public Property Filter() As String
		Get
			Return filterCondition
		End Get
		Set(ByVal strFilter As String)
			filterCondition = strFilter
			' Applies from the next Open, which splices filterString in right after WHERE.
			filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property


	Private Sub Init_order_Xaddresstypes()
		Order = New ArrayList()
		Order.Add(New OrderAttribute(Attribute.AddressTypeName, True))
	End Sub

	Private Shared attributeNames() As String = { _
		"TM1.[AddressTypeID]", _
		"TM1.[AddressTypeName]", _
		"TM1.[AddressTypeShow]"}

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(attribute)
	End Function


	Private dsDefault As Deklarit.Data.DataStore

	Private connDefault As ReadWriteConnection
	Private cmxAddressTypesSelect3 As ReadWriteCommand
	Private xAddressTypesSelect3 As IDataReader


	Protected Sub Cleanup()

		If dsDefault IsNot Nothing Then dsDefault.Dispose()
	End Sub

	Private scmdbuf As String
	Private m_WhereString As String
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private lV8strAddr As String

	Private Sub Initialize()

		m_Disposed = False
		m_Closed = False

		scmdbuf = ""
		m_WhereString = ""
		lV8strAddr = ""

		' The transaction is replaced only when none is set or its connection is gone; the
		' replacement comes from the thread's named data slot.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub
End Class
