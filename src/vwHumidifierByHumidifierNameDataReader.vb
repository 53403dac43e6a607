' Opens a live data reader over active ptHumidifier rows with a given HumidifierName, narrowed by
' Filter and sorted by Order. Each Open disposes anything left from the previous Open, builds a
' new DataStore and read-write connection, runs the query and returns the reader to the caller.
' The caller reads from that reader and must then call Close or Dispose on this object. Those
' calls close the reader and the connection, then dispose the DataStore.
Option Strict Off
Option Explicit On 

Imports Deklarit.Data
Imports System.Resources
Imports System.Threading


Public Class vwHumidifierByHumidifierNameDataReader
    Implements IDisposable
    Private daCurrentTransaction As System.Data.IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList
    Private scmdbuf As String
    Private m_WhereString As String
    ''' <summary>
    ''' Guards Dispose so the close steps run once per Open; init_reader clears it again.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmptHumidifierSelect3 As ReadWriteCommand
    Private ptHumidifierSelect3 As IDataReader
    Private Shared attributeNames As String() = New String() { _
        "TM1.[HumidifierID]"}

    ''' <summary>
    ''' No DataStore is created here; Open creates one each time it is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Init_order_Pthumidifier()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub
    ''' <summary>
    ''' Disposes what an earlier Open left open, resets state, rebuilds the ORDER BY text from Order
    ''' and creates a new DataStore.
    ''' </summary>
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the reader while it is still open; its connection stays open until Close or Dispose
    ''' is called on this object.
    ''' </summary>
    Public Function Open(ByVal strHumidifierName As String) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        ' The connection is requested with the current transaction, which Initialize may have
        ' taken from the thread slot.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        m_WhereString = " WHERE " + filterString + "  (TM1.[HumidifierActive] = 1) AND (TM1.[HumidifierName] = @strHumidifierName)"
        ' With an empty Order list, orderString is empty and the query has no ORDER BY.
        scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1" + m_WhereString + " " + orderString + "  "
        cmptHumidifierSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmptHumidifierSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strHumidifierName", DbType.AnsiString, 50))
        End If
        cmptHumidifierSelect3.SetParameter(0, strHumidifierName)
        cmptHumidifierSelect3.ErrorMask = cmptHumidifierSelect3.ErrorMask Or ErrorMask.NoRecord
        ' Outside a transaction the configured reader behavior is used; inside one,
        ' CommandBehavior.Default is used.
        ptHumidifierSelect3 = cmptHumidifierSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptHumidifierSelect3
    End Function

    ''' <summary>
    ''' The nested Finally blocks ensure that the connection close and Cleanup still run when
    ''' closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not ptHumidifierSelect3 Is Nothing Then ptHumidifierSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Close and Dispose do the same thing.
    ''' </summary>
    Public Sub Close()
        Dispose()
    End Sub
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal value As ArrayList)
            orderArray = value
        End Set
    End Property
    ''' <summary>
    ''' The Else branch appends " DESC" for entries whose direction differs from AscendingOrder.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim attr As OrderAttribute
        Dim result, separator As String
        Dim termination() As String
        result = ""
        separator = ""
        If ListOrder.Count > 0 Then
            separator = " ORDER BY "
        End If
        For Each attr In ListOrder
            If attr.OrderAttributeAscending = AscendingOrder Then
                result = result + separator + " " + attr.OrderAttributeString
            Else
                ReDim termination(4)
                termination(0) = result
                termination(1) = separator
                termination(2) = " "
                termination(3) = attr.OrderAttributeString
                termination(4) = " DESC"
                result = String.Concat(termination)
            End If
            separator = ", "
        Next
        ' Unlike the adapter's version, nothing is appended for an empty list, so an empty Order
        ' gives "".
        Return result
    End Function

    ''' <summary>
    ''' The converted filter text is placed just before the fixed active-and-name conditions in
    ''' Open.
    ''' </summary>
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Pthumidifier()
        Order = New ArrayList()
    End Sub
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ''' <summary>
    ''' Checks for Nothing, because Dispose can run before any Open has created a DataStore.
    ''' </summary>
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Runs inside init_reader before the new DataStore is created, clearing query text and flags
    ''' from the last Open.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        ' The transaction is read from the thread's named slot only when none was set, and it is
        ' then kept for later Open calls until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeKlaritPatientTracking.DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' One ORDER BY entry whose column text comes from this reader's attributeNames; the
    ''' one-argument constructor sorts ascending.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal orderAttributeNameValue As Attribute, ByVal orderAttributeAscendingValue As Boolean)
            OrderAttributeName = orderAttributeNameValue
            OrderAttributeAscending = orderAttributeAscendingValue
            OrderAttributeString = vwHumidifierByHumidifierNameDataReader.attributeNames(OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeNameValue As Attribute)
            OrderAttributeName = orderAttributeNameValue
            OrderAttributeAscending = True
            OrderAttributeString = vwHumidifierByHumidifierNameDataReader.attributeNames(OrderAttributeName)
        End Sub
    End Class

    Public Enum Attribute
        HumidifierID = 0
    End Enum
End Class
