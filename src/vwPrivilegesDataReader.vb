' Opens a forward-only reader over the rows of xPrivileges whose PrivilegeDescription contains a
' given text, ordered by the Order list, and leaves reading and closing to the caller. Each Open
' first runs init_reader, which disposes anything left from an earlier Open, resets state,
' rebuilds the order strings and creates a new DataStore. Open then builds the query, binds the
' padded description and returns the live reader. Dispose, or Close, releases the reader, the
' connection and the DataStore, and must be called once reading is done.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.XML
Imports System.Resources

Imports Deklarit.Data
Imports Deklarit.Utils

Imports Microsoft.Practices.EnterpriseLibrary.Common


Public Class vwPrivilegesDataReader
	Implements System.IDisposable

    Private daCurrentTransaction As System.Data.IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private lV8strDesc As String

    Private dsDefault As DataStore

    Private connDefault As ReadWriteConnection
    Private cmxPrivilegesSelect3 As ReadWriteCommand
    Private xPrivilegesSelect3 As IDataReader

    ''' <summary>
    ''' No DataStore exists until Open, so a Dispose before any Open finds nothing to close.
    ''' </summary>
    Public Sub New()
        Init_order_Xprivileges()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Private Sub init_reader()
        ' A reader opened earlier is closed along with its connection before the new one is set
        ' up, so one instance holds at most one open reader.
        If Not dsDefault Is Nothing Then Dispose()

        Initialize()

        orderString = vwPrivilegesDataReader.GetOrderString(Order, True)
        reverseOrderString = vwPrivilegesDataReader.GetOrderString(Order, False)

        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Clearing m_Disposed lets the next Dispose release this new DataStore even after an
        ' earlier one was disposed.
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal strDescription As System.String) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)


        ' As in the adapter, an unset Filter leaves filterString Nothing, which & turns into an
        ' empty string, so only the LIKE test follows WHERE.
        m_WhereString = " WHERE " & filterString & "  TM1.[PrivilegeDescription] like '%' + @strDescription + '%'"
        scmdbuf = "SELECT TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1" & m_WhereString & " " & orderString & "  "

        cmxPrivilegesSelect3 = connDefault.GetCommand(scmdbuf, False)

        If (cmxPrivilegesSelect3.IDbCommand.Parameters.Count = 0) Then
            cmxPrivilegesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
        End If
        ' The description gets the same treatment as in the adapter: right-trimmed and padded with
        ' '%' to the 50-character parameter size.
        lV8strDesc = StringUtil.PadRight(StringUtil.RTrim(strDescription), 50, "%")
        cmxPrivilegesSelect3.SetParameter(0, lV8strDesc)
        cmxPrivilegesSelect3.ErrorMask = cmxPrivilegesSelect3.ErrorMask Or ErrorMask.Ignore232

        ' Without a transaction the configured reader behavior applies; inside one,
        ' CommandBehavior.Default leaves the transaction's connection open when the reader is
        ' closed.
        xPrivilegesSelect3 = cmxPrivilegesSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xPrivilegesSelect3
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' The flag makes repeated Dispose or Close calls do nothing until the next Open resets it.
        If Not m_Disposed Then
            m_Disposed = True

            ' The nested Finally blocks still close the connection and dispose the DataStore when
            ' closing the reader throws.
            Try
                If xPrivilegesSelect3 IsNot Nothing Then xPrivilegesSelect3.Close()

            Finally
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
                Finally
                    If dsDefault IsNot Nothing Then Cleanup()
                End Try
            End Try

        End If
    End Sub

    Public Sub Close()
        Dispose()
    End Sub

    Public Property Order() As System.Collections.ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the adapter's GetOrderString, no TM1.[PrivilegeID] key is appended, so an empty Order
    ''' list yields an empty string and the query has no ORDER BY.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim Order As DeKlaritPatientTracking.vwPrivilegesDataReader.OrderAttribute
        Dim orderStringLocal As String = ""
        Dim sOrderSep As String = ""
        If ListOrder.Count > 0 Then
            sOrderSep = " ORDER BY "
        End If
        For Each Order In ListOrder
            If Order.OrderAttributeAscending = AscendingOrder Then
                orderStringLocal = orderStringLocal & sOrderSep & " " & Order.OrderAttributeString
            Else
                orderStringLocal = orderStringLocal & sOrderSep & " " & Order.OrderAttributeString & " DESC"
            End If
            sOrderSep = ", "
        Next
        Return orderStringLocal
    End Function

    Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xprivileges()
        Order = New System.Collections.ArrayList
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As DeKlaritPatientTracking.vwPrivilegesDataReader.Attribute) As String
        Return attributeNames(attribute)
    End Function

    Public Enum Attribute
        PrivilegeID = 0
        PrivilegeLevel = 1
        PrivilegeDescription = 2
    End Enum
    Class OrderAttribute
        Public OrderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataReader.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataReader.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    ''' <summary>
    ''' Column text indexed by the Attribute value, so the enum and this array must stay in the same
    ''' order.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PrivilegeID]", "TM1.[PrivilegeLevel]", "TM1.[PrivilegeDescription]"}

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strDesc = ""

        ' Falls back to the transaction in the thread's named data slot when none is set or the
        ' one set has lost its connection.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub
End Class
