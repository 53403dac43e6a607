''' <summary>
''' Opens a forward-only reader over one company's contact rows, joined to their salutation names
''' and filtered by an active flag plus an optional caller filter, sorted by a configurable
''' attribute list. The constructor sets a default sort by company ID, and Order and Filter may be
''' changed before Open, since Open recomputes the sort text through init_reader. Open disposes any
''' earlier store, builds the SELECT text, binds two parameters and executes it on a connection tied
''' to the set or thread-slot transaction. Dispose, also reached through Close, closes the reader,
''' then the connection, then disposes the data store, each step running even if an earlier one
''' throws.
''' </summary>
Public Class vwCompanyInfoContactsDataReader
	Implements IDisposable

#Region "Private Members"
	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	''' <summary>
	''' Holds OrderAttribute objects; GetOrderString reads each element as OrderAttribute, so an
	''' element of another type fails there.
	''' </summary>
	Private orderArray As ArrayList
	Private scmdbuf As String
	Private m_WhereString As String
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
#End Region

#Region "Attribute Structure"
	''' <summary>
	''' Each value is an index into attributeNames, so the two must stay in the same order;
	''' SalutationName = 4 maps to "T2.[SalutationName]" from the joined table.
	''' </summary>
	Public Enum Attribute As Integer
		'tables Attributes
		CompanyID = 0
		ContactID = 1
		ContactCode = 2
		ContactPosition = 3
		SalutationName = 4
		ContactFirstName = 5
		ContactLastName = 6
		ContactPhone1 = 7
		ContactPhone2 = 8
		ContactMobile = 9
		ContactFax = 10
		ContactEmail = 11
		ContactNote = 12
		ContactIsActive = 13
	End Enum
#End Region

#Region "OrderAttribute Class (public)"
	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			' The qualified column text is looked up once here so GetOrderString can concatenate
			' it directly.
			Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
		End Sub

		Public Sub New(ByVal orderAttributeName As Attribute)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
		End Sub
	End Class
#End Region

#Region "Attribute Names Array of strings (Private Shared)"
	' Array of strings containing attributes names in the Data Entity.
	' It is used to build the ORDER BY clause of the SELECT statement.
	Private Shared attributeNames() As String = New String() { _
	"TM1.[CompanyID]", _
	"TM1.[ContactID]", _
	"TM1.[ContactCode]", _
	"TM1.[ContactPosition]", _
	"T2.[SalutationName]", _
	"TM1.[ContactFirstName]", _
	"TM1.[ContactLastName]", _
	"TM1.[ContactPhone1]", _
	"TM1.[ContactPhone2]", _
	"TM1.[ContactMobile]", _
	"TM1.[ContactFax]", _
	"TM1.[ContactEmail]", _
	"TM1.[ContactNote]", _
	"TM1.[ContactIsActive]" _
}
#End Region

#Region "Command and DataReader declarations (Private Members)"
	Private dsDefault As Deklarit.Data.DataStore
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private cmxContactsSelect3 As Deklarit.Data.ReadWriteCommand
	Private xContactsSelect3 As IDataReader
#End Region

	Public Sub New()
		Init_order_Xcontacts()

		' Initialize the order attributes with the reader's order
		orderString = GetOrderString(Order, True)
		' With False, ascending entries get DESC and descending entries get none, giving the whole
		' sort reversed.
		reverseOrderString = GetOrderString(Order, False)
	End Sub

	Private Sub init_reader()
		Initialize()

		' Initialize the order attributes with the reader's order
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		' A new store is built on each Open, and the slot name ties it to the thread's transaction
		' slot also read in Initialize.
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), _
		"System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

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

	Public Function Open(ByVal intCompanyID As Int32, ByVal blnActive As Boolean) As System.Data.IDataReader
		' Reopening first releases the previous reader, connection and store; init_reader then
		' clears m_Disposed so the next Dispose works again.
		If Not dsDefault Is Nothing Then Dispose()
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		' The caller's filter text goes before the fixed conditions; when Filter was never set,
		' filterString is Nothing and concatenates as an empty string.
		m_WhereString = " WHERE " & filterString & "  (TM1.[CompanyID] = @intCompanyID) AND (TM1.[ContactIsActive] = @blnActive)"
		scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], T2.[SalutationName], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID] FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString & " " & orderString & "  "
		cmxContactsSelect3 = connDefault.GetCommand(scmdbuf, False)
		' Parameters are added only when the command has none, so a returned command is not given
		' duplicates; SetParameter indexes 0 and 1 follow this add order.
		If cmxContactsSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
			cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", DbType.Boolean))
		End If
		cmxContactsSelect3.SetParameter(0, intCompanyID)
		cmxContactsSelect3.SetParameter(1, blnActive)
		cmxContactsSelect3.ErrorMask = cmxContactsSelect3.ErrorMask Or CType(1, Deklarit.Data.ErrorMask)
		' Outside a transaction the configured reader behavior is used; inside one,
		' CommandBehavior.Default is used instead.
		xContactsSelect3 = cmxContactsSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return (xContactsSelect3)
	End Function

	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		If Not m_Disposed Then
			' The flag is set before closing anything, so a throw during closing does not cause a
			' later call to repeat the work.
			m_Disposed = True ' don't process again
			Try
				If Not xContactsSelect3 Is Nothing Then xContactsSelect3.Close()
			Finally
				Try
					If Not connDefault Is Nothing Then connDefault.Close()
				Finally
					' The nested Finally blocks ensure the store is disposed even if closing the
					' reader or connection throws.
					Cleanup()
				End Try
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub

#Region "Order property"
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property
#End Region


	''' <summary>
	''' Example: [CompanyID ascending, ContactLastName descending] with True gives " ORDER BY
	''' TM1.[CompanyID],  TM1.[ContactLastName] DESC", and with False gives " ORDER BY
	''' TM1.[CompanyID] DESC,  TM1.[ContactLastName]". An empty list returns "", and a Nothing list
	''' throws at Count.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		' This method returns the array of OrderAttributes (ListOrder) in the form of a string
		Dim orderAttribute As OrderAttribute
		Dim orderString As String = ""
		Dim firstElement As String = ""
		If ListOrder.Count > 0 Then firstElement = " ORDER BY "
		For Each orderAttribute In ListOrder
			If orderAttribute.OrderAttributeAscending = AscendingOrder Then
				orderString = orderString & firstElement & " " & orderAttribute.OrderAttributeString
			Else
				orderString = orderString & firstElement & " " & orderAttribute.OrderAttributeString & " DESC"
			End If
			firstElement = ", "
		Next
		Return orderString
	End Function

#Region "Filter property"
	Public Property Filter() As String
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			filterCondition = Value
			' The raw condition is kept for the getter, while the converted text is what Open
			' places in the WHERE clause.
			filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property
#End Region

	Private Sub Init_order_Xcontacts()
		Order = New ArrayList()
		Order.Add(New OrderAttribute(Attribute.CompanyID, True))
	End Sub

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		' A value outside 0 to 13 throws IndexOutOfRangeException.
		Return attributeNames(attribute)
	End Function

	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
		' When no transaction is set, or the set one has no connection, the transaction stored in
		' the thread's named data slot is used instead.
		If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
			Transaction = Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
		End If
	End Sub

End Class
