' Opens a forward-only reader over the xStatus rows whose StatusName contains a search string,
' ordered by Order, and releases it on Dispose or Close. Each Open first runs init_reader. That
' releases the previous reader and connection if they are still open, resets the fields, rebuilds
' the order strings and creates a new DataStore. The returned IDataReader stays bound to that
' connection until Dispose. Filter and Order set before Open shape the query.
#If Config <> "Without_Condition" Then
Imports Deklarit.Data
Imports System.Threading
Imports Deklarit.Utils

Public Class vwStatusDataReader
    Implements IDisposable

    '/-------------------------------------------------------------------/ 
#Region "Constructors and Finalizers"
    ''' <summary>
    ''' Builds order strings for the default StatusName ascending order; Open rebuilds them from the
    ''' current Order.
    ''' </summary>
    Public Sub New()
        Init_order_Xstatus()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    ''' <summary>
    ''' Dispose does nothing when m_Disposed is already true, so only a reader left open by an
    ''' earlier Open is closed here; Initialize then clears m_Disposed for the new one.
    ''' </summary>
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New DataStore(New SqlServerHandler(), _
                        "System.Data.SqlClient", Configuration.ConnectionString, DeKlaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True
        connDefault = Nothing
        xStatusSelect3 = Nothing

    End Sub
#End Region ' Constructors and Finalizers

    '/-------------------------------------------------------------------/ 
#Region "Command level methods"
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get

        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set

    End Property

    ''' <summary>
    ''' The caller owns the returned reader and must call Dispose or Close to release it together
    ''' with its connection.
    ''' </summary>
    Public Function Open(ByVal strStatus As String) As IDataReader

        init_reader()

        m_Closed = False

        ' A read-write connection is used, joined to daCurrentTransaction when there is one.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' filterString goes straight after WHERE; when Filter was never set it is Nothing, which
        ' concatenates as an empty string.
        m_WhereString = " WHERE " & filterString & "  TM1.[StatusName] like '%' + @strStatus + '%'"
        scmdbuf = "SELECT TM1.[StatusID], TM1.[StatusName] FROM [xStatus] TM1" & m_WhereString & " " & orderString & "  "
        cmxStatusSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmxStatusSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxStatusSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStatus", DbType.AnsiString, 50))
        End If

        ' Pads the trimmed text to 50 characters with the LIKE wildcard %, so the condition still
        ' matches names containing the text.
        lV8strStat = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strStatus), 50, "%")
        cmxStatusSelect3.SetParameter(0, lV8strStat)
        cmxStatusSelect3.ErrorMask = cmxStatusSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NotFound
        ' Without a transaction the configured ReaderCommandBehavior applies; inside one, Default
        ' is used.
        xStatusSelect3 = cmxStatusSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))


        Return xStatusSelect3
    End Function

    ''' <summary>
    ''' Nested Finally blocks run each step even if an earlier one throws: reader first, then
    ''' connection, then the data store.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

        ' m_Disposed makes repeated calls do nothing until the next Open resets it.
        If Not m_Disposed Then
            m_Disposed = True

            Try
                If xStatusSelect3 IsNot Nothing Then
                    xStatusSelect3.Close()
                End If

            Finally
                Try
                    If connDefault IsNot Nothing Then
                        connDefault.Close()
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

#End Region ' Command level methods

    '/-------------------------------------------------------------------/ 
#Region "Order management methods"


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

    Private orderArray As ArrayList


    Private Sub Init_order_Xstatus()
        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.StatusName, True))
    End Sub


    ''' <summary>
    ''' An empty list gives an empty string, so the query then has no ORDER BY; no StatusID
    ''' tiebreaker is added.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim ReturnString = ""
        Dim Separator = ""
        If ListOrder.Count > 0 Then
            Separator = " ORDER BY "
        End If
        For Each Elem As OrderAttribute In ListOrder
            If Elem.OrderAttributeAscending = AscendingOrder Then
                ReturnString = ReturnString + Separator + " " + Elem.OrderAttributeString
            Else
                ReturnString = ReturnString + Separator + " " + Elem.OrderAttributeString + " DESC"
            End If
            Separator = ", "
        Next

        Return ReturnString
    End Function

    Public Overloads Property Order() As ArrayList
        Get
            Return orderArray
        End Get

        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    Dim orderString As String
    Dim reverseOrderString As String


    Public Enum Attribute
        StatusID
        StatusName
    End Enum


    ''' <summary>
    ''' Indexed by Attribute values, so entries must stay in the enum's order.
    ''' </summary>
    Private Shared attributeNames As String() = _
        {
            "TM1.[StatusID]", _
            "TM1.[StatusName]" _
        }


    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

#End Region ' Order management methods


#Region "Customization Part"
#End Region ' Customization Part


    '/-------------------------------------------------------------------/ 
#Region "Initialize and Cleanup methods"
    Protected Sub Cleanup()

        If Not dsDefault Is Nothing Then dsDefault.Dispose()

    End Sub


    ''' <summary>
    ''' Takes the transaction from the thread's named data slot when none with a connection was set.
    ''' </summary>
    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""
        lV8strStat = ""

        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeKlaritTransaction.TransactionSlotName))
        End If


    End Sub
#End Region ' Initialize and Cleanup methods


    '/-------------------------------------------------------------------/ 
#Region "Fill parameter variables"
    Dim lV8strStat As String
#End Region ' fill parameter variables  

    '/-------------------------------------------------------------------/ 
#Region "Default data store"
    Private dsDefault As DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean
    Dim daCurrentTransaction As IDbTransaction
#End Region ' Default data store

    '/-------------------------------------------------------------------/ 
    Private filterCondition As String
    ''' <summary>
    ''' Setting it rebuilds filterString, which the next Open places right after WHERE.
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
    Private filterString As String
    Private filterStringCond As String
    Private scmdbuf As String
    Private m_WhereString As String
    Private cmxStatusSelect3 As Deklarit.Data.ReadWriteCommand
    Private xStatusSelect3 As IDataReader

End Class ' vwStatusDataReader
#If Config <> "Without_Condition" Then
#End If
#End If
