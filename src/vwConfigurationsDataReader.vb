' Runs the same search over xConfigurations as the adapter, but returns a live IDataReader instead
' of filling a dataset. Open disposes any earlier reader state and creates a fresh DataStore. It
' then builds the filtered, ordered SELECT and executes it on a read-write connection, inside
' Transaction when one is set or found in the thread's data slot. The caller reads the returned
' reader and must then call Close or Dispose, which closes the reader, then the connection, then
' the store.
Option Explicit On
Option Strict On

Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwConfigurationsDataReader
    Implements IDisposable

    'Transactions
    Private daCurrentTransaction As System.Data.IDbTransaction

    ' Filter members
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

    ' Attributes for order 
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList

    ' Query variables 
    Private scmdbuf As String
    Private m_WhereString As String

    ' State variables
    Private m_Disposed As Boolean
    ''' <summary>
    ''' m_Disposed guards Dispose so that a second call does nothing; init_reader clears it so the
    ''' object can be opened again.
    ''' </summary>
    Private m_Closed As Boolean

    ' Filters variables 
    ' ------------------
    ' Local variables 
    Private lV8strKey As String
    Private lV9strValu As String
    Private lV10strPC As String

    ' Store members 
    Private dsDefault As Deklarit.Data.DataStore
    ''' <summary>
    ''' Read-write connection taken from the store in Open and tied to Transaction; Dispose closes
    ''' it.
    ''' </summary>
    Private connDefault As Deklarit.Data.ReadWriteConnection

    ' Database objects
    Private cmxConfigurationsSelect3 As Deklarit.Data.ReadWriteCommand
    Private xConfigurationsSelect3 As IDataReader

    ' Attributes variables 
    Dim Shared attributeNames As String() = _
      { _
        "TM1.[ConfigurationKey]", _
        "TM1.[ConfigurationValue]", _
        "TM1.[ConfigurationPC]" _
      }

    ' Constructor:
    Public Sub New()
        ' Initialize attributes order
        Init_order_Xconfigurations()

        ' Store order strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' Prepares a fresh store for each Open.
    ''' </summary>
    Private Sub init_reader()
        ' Initialize variables 
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()

        ' rescan order strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        ' Initializes store 
        dsDefault = New DataStore(New SqlServerHandler(), _
                                  "System.Data.SqlClient", _
                                   Configuration.ConnectionString, _
                                   DeklaritTransaction.TransactionSlotName)

        ' Set the state variables 
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get

        Set(ByVal Value As System.Data.IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' The returned reader stays open on connDefault until Close or Dispose closes it.
    ''' </summary>
    Public Function Open(ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

        ' filterString sits right after WHERE and before the LIKE conditions, as in the adapter.
        m_WhereString = " WHERE " & _
            filterString & "  (TM1.[ConfigurationKey] like '%' + @strKey + '%') AND (TM1.[ConfigurationValue] like '%' + @strValue + '%') AND (TM1.[ConfigurationPC] like '%' + @strPC + '%')"

        scmdbuf = "SELECT TM1.[ConfigurationKey], TM1.[ConfigurationValue], TM1.[ConfigurationPC] FROM [xConfigurations] TM1" & m_WhereString & " " & orderString & "  "
        cmxConfigurationsSelect3 = connDefault.GetCommand(scmdbuf, False)
        If (cmxConfigurationsSelect3.IDbCommand.Parameters.Count = 0) Then
            cmxConfigurationsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
            cmxConfigurationsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
            cmxConfigurationsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPC", DbType.AnsiString, 50))
        End If

        ' Trailing blanks are trimmed and the text is padded with '%' to 50 characters, as in the
        ' adapter, so empty text matches any non-null value.
        lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")
        lV9strValu = StringUtil.PadRight(StringUtil.RTrim(strValue), 50, "%")
        lV10strPC = StringUtil.PadRight(StringUtil.RTrim(strPC), 50, "%")

        cmxConfigurationsSelect3.SetParameter(0, lV8strKey)
        cmxConfigurationsSelect3.SetParameter(1, lV9strValu)
        cmxConfigurationsSelect3.SetParameter(2, lV10strPC)
        cmxConfigurationsSelect3.ErrorMask = cmxConfigurationsSelect3.ErrorMask Or ErrorMask.ReturnWarnings

        ' Outside a transaction the behavior comes from Configuration.ReaderCommandBehavior;
        ' inside one, CommandBehavior.Default is used.
        xConfigurationsSelect3 = cmxConfigurationsSelect3.ExecuteReader(CType(CInt(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default)), CommandBehavior))

        Return xConfigurationsSelect3
    End Function

    ''' <summary>
    ''' The nested Try/Finally blocks make the connection close and the store disposal run even if
    ''' closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not (m_Disposed) Then
            m_Disposed = True
            Try
                ' Close the dataReader
                If Not xConfigurationsSelect3 Is Nothing Then xConfigurationsSelect3.Close()
            Finally
                Try
                    ' close the database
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

    Public Property Order() As System.Collections.ArrayList
        Get
            Return Me.orderArray
        End Get

        Set(ByVal Value As System.Collections.ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Works like the adapter's version but appends no ConfigurationKey, so rows with equal sort
    ''' values have no defined order among themselves.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, _
                                          ByVal AscendingOrder As Boolean) As String
        Dim orderStr As String = ""
        Dim auxStr As String = ""

        If (ListOrder.Count > 0) Then auxStr = " ORDER BY "
        For Each attribute As OrderAttribute In ListOrder
            If (attribute.OrderAttributeAscending = AscendingOrder) Then
                orderStr = orderStr & auxStr & " " & attribute.OrderAttributeString
            Else
                orderStr = orderStr & auxStr & " " & attribute.OrderAttributeString & " DESC"
            End If
            auxStr = ", "
        Next
        Return orderStr
    End Function

    ''' <summary>
    ''' The fragment is used by the next Open; changing it afterwards does not alter a query already
    ''' running.
    ''' </summary>
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get

        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xconfigurations()
        Order = New System.Collections.ArrayList
        Order.Add(New vwConfigurationsDataReader.OrderAttribute(vwConfigurationsDataReader.Attribute.ConfigurationPC, True))
    End Sub


    Public Shared Function GetAttributeName(ByVal attribute As vwConfigurationsDataReader.Attribute) As String
        Return attributeNames(attribute)
    End Function

    ''' <summary>
    ''' Disposes the store only when one exists, since none is created before the first Open.
    ''' </summary>
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the reader state. Transaction is replaced from the thread's data slot only when it is
    ''' unset or has no connection.
    ''' </summary>
    Private Sub Initialize()
        ' Reader parameters 
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' Filters parameters
        lV8strKey = ""
        lV9strValu = ""
        lV10strPC = ""

        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If

    End Sub

    Public Class OrderAttribute
        Public OrderAttributeName As vwConfigurationsDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As vwConfigurationsDataReader.Attribute, _
                       ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        Public Sub New(ByVal orderAttributeName As vwConfigurationsDataReader.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' Members index attributeNames by value and must stay in its order.
    ''' </summary>
    Public Enum Attribute
        ConfigurationKey
        ConfigurationValue
        ConfigurationPC

    End Enum
End Class
