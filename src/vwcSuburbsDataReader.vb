' Opens a forward-only reader over the [xSuburbs] rows whose SuburbName matches the search text
' padded with %, ordered by the Order list, and returns that reader to the caller. Each Open first
' disposes whatever the previous Open left behind, then resets state, creates a fresh DataStore
' and connection, and runs the query. The reader, the connection and the DataStore stay open until
' Close or Dispose releases them in that order. A transaction set on the instance, or found in the
' thread's named slot, is passed to the connection and changes the command behavior.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Resources
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwcSuburbsDataReader
	Implements IDisposable

	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList

	Private scmdbuf As String 
Private m_WhereString As String 
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private lV8strSubu As String 
	''' <summary>
	''' Created again by every Open and disposed by Cleanup.
	''' </summary>
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection

	Private cmxSuburbsSelect3 As ReadWriteCommand
	Private xSuburbsSelect3 As IDataReader

	Private Shared attributeNames() As String = New String() {"TM1.[SuburbID]"}

	Public Sub New()
		Init_order_Xsuburbs()
		orderString = GetOrderString(order, True)
		reverseOrderString = GetOrderString(order, False)
	End Sub

	Private Sub init_reader()
		Initialize()
		orderString = GetOrderString(order, True)
		reverseOrderString = GetOrderString(order, False)
		' A new DataStore for each Open, because Dispose released the previous one.
		dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		m_Disposed = False
		m_Closed = True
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
	''' Closing only the returned reader leaves the connection and the DataStore open; Dispose on
	''' this object releases all three.
	''' </summary>
	Public Function Open(ByVal strSuburb As String) As IDataReader
		' Releases a reader and connection left from an earlier Open before their fields are
		' replaced; Initialize then clears m_Disposed so that the new ones can be disposed.
		Dispose()
		init_reader()
		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		' Get the WHERE statement
		m_WhereString = " WHERE " & filterString & "  TM1.[SuburbName] like '' + @strSuburb + ''"

		' No SuburbID key is appended to the ORDER BY here, so with an empty Order list the query
		' states no order.
		scmdbuf = "SELECT TM1.[SuburbID], TM1.[SuburbName] " & _
			"FROM [xSuburbs] TM1" & _
			m_WhereString & _
			" " & _
			orderString & _
			"  "

		cmxSuburbsSelect3 = connDefault.GetCommand(scmdbuf, False)

		If cmxSuburbsSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxSuburbsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSuburb", DbType.AnsiString, 50))
		End If
		' Same pattern as the adapter: "Ab" becomes "Ab" followed by 48 "%" signs, which makes a
		' prefix match.
		lV8strSubu = StringUtil.PadRight(StringUtil.RTrim(strSuburb), 50, "%")
		cmxSuburbsSelect3.SetParameter(0, lV8strSubu)
		cmxSuburbsSelect3.ErrorMask = cmxSuburbsSelect3.ErrorMask Or ErrorMask.IgnoreNullKey
		' Without a transaction the configured reader behavior applies; inside one,
		' CommandBehavior.Default is used instead.
		xSuburbsSelect3 = cmxSuburbsSelect3.ExecuteReader( _
		         IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, _
		            CommandBehavior.Default))
		Return xSuburbsSelect3

	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		' m_Disposed makes repeat calls do nothing; the nested Finally blocks close the connection
		' and dispose the DataStore even if closing the reader throws.
		If Not m_Disposed Then
			m_Disposed = True
			Try
				If Not xSuburbsSelect3 Is Nothing Then xSuburbsSelect3.Close()

			Finally
				Try
					If Not connDefault Is Nothing Then connDefault.Close()

				Finally
					Cleanup()

				End Try

			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub

	Public Property Order() As ArrayList
		Get
			Order = orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	' Check if we have a optional order parameter passed from the Business Process
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, _
			 ByVal AscendingOrder As Boolean) As String
		Dim orderAttrName As OrderAttribute
		Dim orderString As String = ""
		Dim separator As String = ""

		If ListOrder.Count > 0 Then
			separator = " ORDER BY "
		End If
		For Each orderAttrName In ListOrder
			If orderAttrName.OrderAttributeAscending = _
				  AscendingOrder Then
				orderString &= separator & " " & orderAttrName.OrderAttributeString
			Else
				orderString &= separator & " " & _
					orderAttrName.OrderAttributeString & " DESC"
			End If
			separator = ", "
		Next orderAttrName
		Return orderString
	End Function

	''' <summary>
	''' Holds one ORDER BY column and its direction; the SQL name is looked up in attributeNames by
	''' the enum value.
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

	Public Property Filter() As String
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
	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(attribute)
	End Function
	Protected Sub Cleanup()

		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Resets the per-query text and flags before each Open.
	''' </summary>
	Private Sub Initialize()

		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
		lV8strSubu = ""
		' Adopts the thread-slot transaction only when none has been assigned, and keeps it for
		' later Open calls until it completes.
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			Me.Transaction = System.Threading.Thread.GetData( _
				System.Threading.Thread.GetNamedDataSlot( _
					DeklaritTransaction.TransactionSlotName))
		End If

	End Sub

End Class
