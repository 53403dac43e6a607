Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Deklarit.Data
Imports Deklarit.Data.Configuration
Imports Deklarit.Utils
Imports System.Threading


Public Class vwUsersDataReader
    Implements IDisposable


    ''' <summary>
    ''' Starts with a single ascending UserName ordering and builds both the ascending and reversed
    ''' ORDER BY texts from it.
    ''' </summary>
    Public Sub New()

    	Init_order_Xusers
        orderString = GetOrderString(Order, true)
        reverseOrderString = GetOrderString(Order, false)
    End Sub


    ''' <summary>
    ''' Runs on every Open, so the order strings are rebuilt from whatever Order holds then, and a
    ''' new DataStore replaces the one disposed by the previous Dispose.
    ''' </summary>
    Private Sub init_reader()
    Initialize
    orderString = GetOrderString(Order, true)
    reverseOrderString = GetOrderString(Order, false)

        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True

    End Sub
    Private daCurrentTransaction As IDbTransaction

    Public Property Transaction() As IDbTransaction 
        Get 
            Return daCurrentTransaction
        End Get
        Set (ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


Private filterCondition As String
Private filterString As String
Private filterStringCond As String

Private orderString, reverseOrderString As String
Private orderArray As ArrayList
Private scmdbuf As String
Private m_WhereString As String
Private m_Disposed As Boolean
Private m_Closed As Boolean
Private lV8strName As String
Private lV9strDesc As String

Private dsDefault As DataStore
Private connDefault As ReadWriteConnection
Private cmxUsersSelect3 As ReadWriteCommand
Private xUsersSelect3 As IDataReader

''' <summary>
''' Any reader left from an earlier call is closed and its DataStore disposed before a new query
''' runs. The returned reader stays owned by this object, so the caller must call Close or Dispose.
''' </summary>
Public Function Open(strName As String , strDescription As String , blnIsActive As Boolean ) As IDataReader
If (dsDefault IsNot Nothing AndAlso Not m_Disposed) Then
Dispose()
End If
init_reader()
m_Closed = False
connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
' filterString is placed before the fixed conditions. If Filter was never set it is Nothing, which
' VB concatenation treats as an empty string.
m_WhereString = " WHERE " & filterString & "  (TM1.[UserName] like '%' + @strName + '%') AND (T2.[PrivilegeDescription] like '%' + @strDescription + '%') AND (TM1.[UserIsActive] = @blnIsActive)"
scmdbuf = "SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], T2.[PrivilegeDescription], TM1.[PrivilegeID], TM1.[UserIsActive]" &
        " FROM ([xUsers] TM1" &
        " INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" &
        m_WhereString & " " & orderString & "  "

cmxUsersSelect3 = connDefault.GetCommand(scmdbuf, False)

' Parameters are added only when the command has none, so a command that already carries them does
' not get duplicates.
If (cmxUsersSelect3.IDbCommand.Parameters.Count() = 0) Then
cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
End If

' Trailing blanks are trimmed and the value is padded with '%' up to the 50-character parameter
' size. For example, "jo  " becomes "jo" followed by 48 '%' characters, and the padding only adds
' wildcards to the LIKE pattern.
lV8strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, CStr("%"))
lV9strDesc = StringUtil.PadRight(StringUtil.RTrim(strDescription), 50, CStr("%"))

cmxUsersSelect3.SetParameter(0, lV8strName)
cmxUsersSelect3.SetParameter(1, lV9strDesc)
cmxUsersSelect3.SetParameter(2, blnIsActive)
' Makes an empty result a normal, empty reader rather than an error.
cmxUsersSelect3.ErrorMask = cmxUsersSelect3.ErrorMask Or ErrorMask.IgnoreNotFound
' Uses the configured reader behavior only when no transaction is active and plain default
' behavior inside a transaction.
xUsersSelect3 = cmxUsersSelect3.ExecuteReader(IIf (daCurrentTransaction  is Nothing, Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default))
Return xUsersSelect3
End Function

Public Sub Dispose() Implements IDisposable.Dispose
' The flag is set first so repeated Dispose or Close calls do nothing. The nested Finally blocks
' still close the connection and dispose the DataStore if closing the reader throws.
If (Not m_Disposed) Then
m_Disposed = True
Try
If (xUsersSelect3 IsNot Nothing) Then
xUsersSelect3.Close
End If
Finally
Try
	If (connDefault IsNot Nothing) Then
	connDefault.Close
	End If
Finally
	Cleanup()
End Try
End Try
End If
End Sub

Public Sub Close()
Dispose()
End Sub

''' <summary>
''' The column text is looked up once, at construction, from attributeNames by the enum value.
''' </summary>
Public Class OrderAttribute
Public OrderAttributeName as Attribute 
Public OrderAttributeAscending As Boolean
Public OrderAttributeString As String

Public Sub New(orderAttributeName as Attribute , orderAttributeAscending As Boolean)
Me.OrderAttributeName = orderAttributeName
Me.OrderAttributeAscending = orderAttributeAscending
OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
End Sub

Public Sub New(orderAttributeName as Attribute )
Me.OrderAttributeName = orderAttributeName
Me.OrderAttributeAscending = true
OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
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
''' When AscendingOrder is False every item's direction is flipped. For the default order, True
''' gives " ORDER BY  TM1.[UserName]" and False gives " ORDER BY  TM1.[UserName] DESC". An empty
''' list gives "". Every element must be an OrderAttribute, or the loop's conversion fails.
''' </summary>
Public Shared Function GetOrderString(ListOrder As ArrayList, AscendingOrder As Boolean) As String
Dim orderItem As OrderAttribute
Dim orderStr, strSeparator As String

orderStr = ""
strSeparator = ""

If (ListOrder.Count > 0) Then
strSeparator = " ORDER BY "
End If

For Each orderItem in ListOrder

If (orderItem.OrderAttributeAscending = AscendingOrder) Then
orderStr = orderStr & strSeparator & " " & orderItem.OrderAttributeString
Else
orderStr = orderStr & strSeparator & " " & orderItem.OrderAttributeString & " DESC"
End If

strSeparator = ", "
Next

Return orderStr
End Function

Public Property Filter() As String
Get
Return filterCondition
End Get
Set(ByVal Value As String)
filterCondition = Value
' Only the derived filterString is used in queries, so setting it takes effect on the next Open.
filterString = QueryHelper.AddFilterString(filterCondition)
End Set
End Property


Private Sub Init_order_Xusers()

Order = New ArrayList

Order.Add(New OrderAttribute(Attribute.UserName, True))

End Sub

Public Enum Attribute
UserID = 0
UserName = 1
UserPassword = 2
PrivilegeDescription = 3
PrivilegeID = 4
UserIsActive = 5
End Enum

''' <summary>
''' The array positions must match the Attribute enum values, because both GetAttributeName and
''' OrderAttribute index it directly.
''' </summary>
Private Shared attributeNames() As String = {"TM1.[UserID]", _
"TM1.[UserName]", _
"TM1.[UserPassword]", _
"T2.[PrivilegeDescription]", _
"TM1.[PrivilegeID]", _
"TM1.[UserIsActive]"}

Public Shared Function GetAttributeName(attribute As Attribute) As String
  ' A value outside 0 to 5 raises IndexOutOfRangeException.
  Return attributeNames(attribute)
End Function

Protected Sub Cleanup()
    If (dsDefault IsNot Nothing) Then
    dsDefault.Dispose()
    End If
End Sub

Private Sub Initialize()
m_Disposed = False
m_Closed = False
scmdbuf = ""
m_WhereString = ""
lV8strName = ""
lV9strDesc = ""

' A transaction stored in the thread's named slot is picked up only when none is set or the
' current one has no connection.
If (Transaction is Nothing OrElse Transaction.Connection is Nothing) Then
Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
End If
End Sub

End Class
