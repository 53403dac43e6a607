' Opens a forward-only data reader over xStates rows whose StateName contains a search text,
' sorted by Order and narrowed by Filter. Open first releases anything left from an earlier call,
' then builds a fresh DataStore, connection and command, and returns the live reader. The caller
' reads it and must then call Dispose or Close, which closes the reader and connection and
' disposes the DataStore. Order and Filter set before Open are used, since Open rebuilds the order
' strings each time.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Collections
Imports System.Configuration
Imports System.Threading
Imports System.Resources
Imports Deklarit
Imports Deklarit.Utils

Public Class vwStatesDataReader
    Implements IDisposable


    ''' <summary>
    ''' Passed to the DataStore when the connection is opened; Initialize may fill it from the
    ''' thread's transaction slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

#Region "  select  "

    'filter

    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

    'order

    Private orderString, reverseOrderString As String
    Private orderArray As ArrayList
    'addedbydc
    Private scmdbuf As String


    Public Sub New()

        ' Order

        Init_order_Xstates()

        ' Define default ORDER BY

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub


    Private m_WhereString As String
    ''' <summary>
    ''' m_Disposed makes Dispose do its work once per Open; init_reader and Initialize reset both
    ''' flags.
    ''' </summary>
    Private m_Disposed, m_Closed As Boolean

    Dim lV8strName As String

    'dsDefault
    Private dsDefault As Deklarit.Data.DataStore

    'connDefault
    Private connDefault As Deklarit.Data.ReadWriteConnection

    'cmxStatesSelect3
    Private cmxStatesSelect3 As Deklarit.Data.ReadWriteCommand

    'xStatesSelect3
    Private xStatesSelect3 As System.Data.IDataReader

    Private Sub init_reader()
        ' A reader opened earlier is closed, and its DataStore disposed, before new ones are made.
        If Not dsDefault Is Nothing Then Dispose()

        Initialize()

        ' Default ORDER BY

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New Deklarit.Data.DataStore( _
           New Deklarit.Data.SqlServerHandler(), _
           "System.Data.SqlClient", _
           Configuration.ConnectionString, _
           DeklaritTransaction.TransactionSlotName _
           )
        ' Set after Initialize so the new DataStore starts undisposed; Open then clears m_Closed.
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
    End Property   'Transaction

    Public Function Open(ByVal strName As String) As System.Data.IDataReader

        init_reader()
        m_Closed = False


        ' Open Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' generate WhereString including Foreign Keys
        m_WhereString = " WHERE " & filterString & "  TM1.[StateName] like '%' + @strName + '%'"


        ' using Mask
        scmdbuf = "SELECT TM1.[StateID], TM1.[StateName] FROM [xStates] TM1" + m_WhereString + " " & orderString & "  "

        cmxStatesSelect3 = connDefault.GetCommand(scmdbuf, False)

        If cmxStatesSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxStatesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' Same binding as the adapter: the right-trimmed text padded with % to the 50-character
        ' parameter size.
        lV8strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxStatesSelect3.SetParameter(0, lV8strName)
        cmxStatesSelect3.ErrorMask = cmxStatesSelect3.ErrorMask Or Deklarit.Data.ErrorMask.SqlReturnCode

        ' Configuration.ReaderCommandBehavior is used only when there is no transaction; under a
        ' caller's transaction the default behavior is used.
        xStatesSelect3 = cmxStatesSelect3.ExecuteReader(IIf((daCurrentTransaction Is Nothing), Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        ' The reader stays open and owned by this object until Dispose or Close.
        Return xStatesSelect3

    End Function   'Open

    Public Sub Dispose() Implements IDisposable.Dispose

        If Not m_Disposed Then

            ' Set before any closing step, so a second call, even after a failure while closing,
            ' does not run the steps again.
            m_Disposed = True

            Try

                If Not xStatesSelect3 Is Nothing Then xStatesSelect3.Close()

            Finally

                ' The nested Finally blocks make sure the connection close and Cleanup still run
                ' if closing the reader throws.
                Try

                    If Not connDefault Is Nothing Then connDefault.Close()

                Finally

                    Cleanup()

                End Try

            End Try
        End If

    End Sub   'Dispose

    Public Sub Close()
        Dispose()
    End Sub   'Close

#End Region


#Region "  Order  "

    Public Property [Order]() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property   'Order

    ''' <summary>
    ''' Unlike the adapter's version, no StateID key is appended. An empty list gives an empty
    ''' string, and the default order gives " ORDER BY  TM1.[StateName]", so rows with equal names
    ''' have no fixed order.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim listAttribute As OrderAttribute
        Dim strOrder As String = ""
        Dim strSeparator As String = ""

        If ListOrder.Count > 0 Then
            strSeparator = " ORDER BY "
        End If

        For Each listAttribute In ListOrder
            If listAttribute.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder & strSeparator & " " & listAttribute.OrderAttributeString
            Else
                strOrder = strOrder & strSeparator & " " & listAttribute.OrderAttributeString & " DESC"
            End If
            strSeparator = ", "
        Next listAttribute

        Return strOrder

    End Function   'GetOrderString

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Public Enum Attribute

        StateID
        StateName

    End Enum   'Attribute

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub   ' New

        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub   ' New

    End Class   'OrderAttribute

    ''' <summary>
    ''' Indexed by Attribute value, so the entries must stay in the enum's order.
    ''' </summary>
    Private Shared attributeNames() As String = New String() { _
                                                                        "TM1.[StateID]", _
                                                                        "TM1.[StateName]" _
                                                                    }

    ' xStates

    Private Sub Init_order_Xstates()

        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.StateName, True))

    End Sub   'Init_order_Xstates
#End Region

    Public Shared Function GetAttributeName(ByVal [attribute] As Attribute) As String
        Return attributeNames([attribute])
    End Function   'GetAttributeName

    Protected Sub Cleanup()
        ' Guarded because Dispose can run before Open has ever created a DataStore.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub   'Cleanup

    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strName = ""

        ' The thread's transaction slot is read only when no transaction is set or the set one no
        ' longer has a connection.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub   'Initialize


End Class   'vwStatesDataReader
