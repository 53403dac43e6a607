' Opens a forward-only reader over the xLicenses table for rows whose LicenseKey and LicenseValue
' contain the given substrings, optionally narrowed by Filter and sorted by Order. Open rebuilds
' the data store through init_reader, takes the thread's transaction when none is set, builds the
' SELECT with its LIKE conditions and hands the open reader to the caller. The caller must call
' Close or Dispose, which closes the reader, then the connection, then disposes the store. Because
' init_reader clears the disposed flag, each Open can be released once.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Microsoft.Practices.EnterpriseLibrary
Imports Deklarit.Security
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

Public Class vwLicensesDataReader
	Implements IDisposable

	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String

	' command arguments
	Private orderArray As ArrayList

	' buffer for data access command
	' reader variables
	Private scmdbuf, m_WhereString As String
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private lV8strKey, lV9strValu As String

	' Handle, connections and commands for the xLicenses Table
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmxLicensesSelect3 As ReadWriteCommand
	Private xLicensesSelect3 As IDataReader

	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String

		Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
			Me.OrderAttributeName = orderAttributeName
			Me.OrderAttributeAscending = orderAttributeAscending
			OrderAttributeString = vwLicensesDataReader.attributeNames(CInt(OrderAttributeName))
		End Sub

		Sub New(ByVal orderAttributeName As Attribute)
			Me.OrderAttributeName = orderAttributeName
			OrderAttributeAscending = True
			OrderAttributeString = vwLicensesDataReader.attributeNames(CInt(OrderAttributeName))
		End Sub
	End Class

	''' <summary>
	''' Indexed by the Attribute enum's integer value, so the enum members and this array must stay
	''' in the same order.
	''' </summary>
	Private Shared attributeNames As String() = {"TM1.[LicenseKey]", "TM1.[LicenseValue]"}

	Public Sub New()
		MyBase.New()

		Init_order_Xlicenses()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

	End Sub


	' Initialize components for reader access

	Private Sub init_reader()
		' Releases the previous Open's reader, connection and store before new ones are built; on
		' first use dsDefault is still Nothing, so this is skipped.
		If Not dsDefault Is Nothing Then Dispose()
		Initialize()

		' Order is read again here, so changes made to it after construction reach the next query.
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)

		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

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


	'
	' Creates a IDataReader for the xLicenses table based on the given param 
	' the rows returned by the reader matching the conditions passed as parameters. 
	' The user is responsible to call Close() when this method returns the data reader.
	'


	Public Function Open(ByVal strKey As String, ByVal strValue As String) As IDataReader
		init_reader()

		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		' filterString comes from the Filter setter and goes in front of the LIKE conditions; if
		' Filter was never set, it is Nothing and adds nothing to the string.
		m_WhereString = " WHERE " & filterString & "  (TM1.[LicenseKey] like '%' + @strKey + '%') AND (TM1.[LicenseValue] like '%' + @strValue + '%')"

		'---------------------------
		' Build Command String
		'---------------------------
		scmdbuf = "SELECT TM1.[LicenseKey], TM1.[LicenseValue]" & " FROM [xLicenses] TM1" & m_WhereString & " " & orderString & "  "

		'---------------------------
		'Forward cursor (fast, non-scrollable, forward only, read-only)
		'---------------------------
		cmxLicensesSelect3 = connDefault.GetCommand(scmdbuf, False)

		' The guard keeps the two parameters from being added a second time when the returned
		' command already holds them.
		If cmxLicensesSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxLicensesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
			cmxLicensesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
		End If

		'---------------------------
		'Using parameters
		'---------------------------
		lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")
		lV9strValu = StringUtil.PadRight(StringUtil.RTrim(strValue), 50, "%")
		cmxLicensesSelect3.SetParameter(0, lV8strKey)
		cmxLicensesSelect3.SetParameter(1, lV9strValu)

		cmxLicensesSelect3.ErrorMask = cmxLicensesSelect3.ErrorMask Or ErrorMask.Lock

		' With no transaction the configured reader behavior is used; inside a transaction
		' CommandBehavior.Default is used instead.
		xLicensesSelect3 = cmxLicensesSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.[Default]), CommandBehavior))
		Return xLicensesSelect3
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		If Not (m_Disposed) Then
			m_Disposed = True
			' close buffers
			' Close reader, connection and cleanup
			Try
				' The nested Try/Finally blocks make the connection close and Cleanup still run
				' when closing the reader throws, and Cleanup still run when closing the
				' connection throws.
				If Not xLicensesSelect3 Is Nothing Then xLicensesSelect3.Close()
			Finally
				Try
					If Not connDefault Is Nothing Then connDefault.Close()
				Finally
					Cleanup()
				End Try
			End Try

		End If
	End Sub


	' Closes the xLicenses table and cleanup all variables.

	Public Sub Close()
		'---------------------------
		'*** It calls Dispose method ***
		'---------------------------
		Dispose()
	End Sub


	' dynamic order 

	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal Value As ArrayList)
			orderArray = Value
		End Set
	End Property

	''' <summary>
	''' An empty list gives "", so Open then sends no ORDER BY. Entries whose direction differs from
	''' AscendingOrder get DESC; for example [LicenseKey descending] with True gives " ORDER BY
	''' TM1.[LicenseKey] DESC".
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) _
		As String
		Dim buf As String = ""
		Dim sep As String = ""

		If ListOrder.Count > 0 Then
			sep = " ORDER BY "
		End If

		For Each o As OrderAttribute In ListOrder
			If o.OrderAttributeAscending = AscendingOrder Then
				buf &= sep & " " & o.OrderAttributeString
			Else
				buf &= sep & " " & o.OrderAttributeString & " DESC"
			End If
			sep = ", "
		Next

		Return buf
	End Function

	Public Property Filter() As String
		Get
			Return filterCondition
		End Get
		Set(ByVal Value As String)
			filterCondition = Value
			' Recomputed on every set; Open reads only filterString, so a new filter takes effect
			' at the next Open.
			filterString = QueryHelper.AddFilterString(filterCondition)
		End Set
	End Property

	' Order various functions

	Private Sub Init_order_Xlicenses()
		Order = New ArrayList()
	End Sub

	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		Return attributeNames(CInt(attribute))
	End Function

	' dispose database objects

	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
		lV8strKey = ""
		lV9strValu = ""

		' The transaction in the thread's named slot is used only when none is set or the current
		' one has no connection; once taken, it stays for later Opens.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	Public Enum Attribute
		LicenseKey
		LicenseValue
	End Enum

End Class
