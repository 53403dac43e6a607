' Runs the same filtered, sorted ptSite query as the adapter but gives the caller a live
' IDataReader instead of filling a data set. Open rebuilds its data store and ORDER BY text, gets
' a read-write connection on the current transaction, binds the description pattern and active
' flag, and executes. The caller reads rows from the returned reader and then calls Close or
' Dispose, which release the reader, the connection and the data store once. Calling Open again
' first disposes whatever the previous call left open.
Imports System.ComponentModel.Design

Imports Microsoft.VisualBasic
Imports Microsoft.Practices.EnterpriseLibrary.Security

Imports System
Imports System.Data
Imports System.Threading
Imports System.Resources

Imports System.Data.SqlClient
Imports System.Collections

Public Class vwSiteDataReader
    Implements IDisposable

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
    Dim daCurrentTransaction As IDbTransaction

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
    Private lV8strSite As String
    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private cmptSiteSelect3 As Deklarit.Data.ReadWriteCommand
    Private ptSiteSelect3 As IDataReader
    ''' <summary>
    ''' Indexed by Attribute values, so the two must stay in the same order.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[SiteID]", "TM1.[SiteDescription]", "TM1.[SiteIsActive]"}
    Public Sub New()
        Init_order_Ptsite()
        orderString = vwSiteDataReader.GetOrderString(Me.Order, True)
        reverseOrderString = vwSiteDataReader.GetOrderString(Me.Order, False)
    End Sub
    ''' <summary>
    ''' Ends any earlier Open, resets state, rebuilds the ORDER BY strings from the current Order
    ''' and creates a new data store, so the object can be opened repeatedly.
    ''' </summary>
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        orderString = vwSiteDataReader.GetOrderString(Me.Order, True)
        reverseOrderString = vwSiteDataReader.GetOrderString(Me.Order, False)
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub
    ''' <summary>
    ''' The returned reader stays tied to this object's connection, and Dispose closes it.
    ''' </summary>
    Public Function Open(ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As IDataReader
        init_reader()
        m_Closed = False
        ' Uses daCurrentTransaction, which Initialize may have taken from the thread's named data
        ' slot; it can still be Nothing.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        m_WhereString = " WHERE " + filterString + "  (TM1.[SiteDescription] like '%' + @strSiteDescription + '%') AND (TM1.[SiteIsActive] = @boolIsActive)"

        scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite] TM1" +
                  m_WhereString +
                  " " +
                  orderString +
                  "  "
        cmptSiteSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmptSiteSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
            cmptSiteSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
        End If

        ' Pattern built as in the adapter: trimmed, passed to PadRight with width 50 and '%', and
        ' wrapped in '%' by the SQL.
        lV8strSite = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strSiteDescription), 50, "%")
        cmptSiteSelect3.SetParameter(0, lV8strSite)
        cmptSiteSelect3.SetParameter(1, boolIsActive)
        cmptSiteSelect3.ErrorMask = cmptSiteSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NoError
        ' Without a transaction the configured reader behaviour applies; inside one, Default is
        ' used.
        ptSiteSelect3 = cmptSiteSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return ptSiteSelect3
    End Function
    ''' <summary>
    ''' The flag makes repeated calls do nothing. The nested Finally blocks still release the
    ''' connection and data store if closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If ptSiteSelect3 IsNot Nothing Then ptSiteSelect3.Close()
            Finally
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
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
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property
    ''' <summary>
    ''' Works like the adapter's GetOrderString, except that no SiteID tie-breaker is appended. An
    ''' empty Order therefore gives no ORDER BY, and the server's row order applies.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim GetOrderStringRet As String = ""

        Dim sep As String = ""

        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If
        Dim oa As OrderAttribute
        Dim myEnumerator As IEnumerator = ListOrder.GetEnumerator()
        While myEnumerator.MoveNext()
            oa = CType(myEnumerator.Current, OrderAttribute)
            If oa.OrderAttributeAscending = AscendingOrder Then
                GetOrderStringRet &= sep + " " + oa.OrderAttributeString
            Else
                GetOrderStringRet &= sep + " " + oa.OrderAttributeString + " DESC"
            End If
            sep = ", "
        End While
        Return GetOrderStringRet
    End Function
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
        SiteID
        SiteDescription
        SiteIsActive
    End Enum

    Public Class OrderAttribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public OrderAttributeName As Attribute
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
    Private Sub Init_order_Ptsite()
        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.SiteDescription, True))
    End Sub
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function
    ''' <summary>
    ''' Guarded because Dispose can run before any Open has created a data store.
    ''' </summary>
    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub
    ''' <summary>
    ''' Resets query text and flags and clears m_Disposed, so the next Dispose releases the new
    ''' resources. It adopts the thread's stored transaction when none usable is set.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strSite = ""
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
