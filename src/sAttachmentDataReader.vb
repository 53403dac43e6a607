' Opens a forward-only IDataReader over the attachments of one foreign ID, joined to
' xAttachmentType, shaped by the Filter and Order set beforehand. Each Open goes through
' init_reader, which releases any earlier reader, connection and DataStore, resets state, rebuilds
' the order strings and creates a fresh DataStore. Open then runs the query on a read-write
' connection. Dispose or Close releases the reader, the connection and the DataStore once, so the
' returned reader is usable only until then.
Option Explicit On 

Imports System.Data
Imports System.Threading
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection


Public Class sAttachmentDataReader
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

    ''' <summary>
    ''' Created anew by every Open and disposed by Cleanup.
    ''' </summary>
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    Private cmxAttachmentSelect3 As Deklarit.Data.ReadWriteCommand
    Private xAttachmentSelect3 As IDataReader


    Public Sub New()
        init_order_xattachment()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub


    ''' <summary>
    ''' Dispose runs first so a second Open releases the first reader before replacing it. On a
    ''' fresh instance this Dispose reaches only Cleanup, where dsDefault is still Nothing.
    ''' Initialize then sets m_Disposed back to False so the next Dispose does its work.
    ''' </summary>
    Private Sub init_reader()
        Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New DataStore(New SqlServerHandler(), _
            "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True
    End Sub


    '
    ' Public
    '

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    ''' <summary>
    ''' The returned reader depends on this object, so the caller must call Close or Dispose when
    ''' done; the query is ordered only when Order holds items.
    ''' </summary>
    Public Function Open( _
            ByVal intForeignID As Int32) _
            As IDataReader

        init_reader()
        m_Closed = False

        ' daCurrentTransaction may still be Nothing here when the thread slot holds no
        ' transaction.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        m_WhereString = " WHERE " & filterString & "  TM1.[ForeignID] = @intForeignID"
        scmdbuf = "SELECT TM1.[AttachmentID], TM1.[AttachmentFileName], T2.[AttachmentTypeDescription], TM1.[AttachmentTypeID], TM1.[ForeignID] FROM (" & _
                "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                ")" & m_WhereString & " " & orderString & "  "
        cmxAttachmentSelect3 = connDefault.GetCommand(scmdbuf, False)
        If (cmxAttachmentSelect3.IDbCommand.Parameters.Count = 0) Then
            cmxAttachmentSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intForeignID", DbType.Int32))
        End If
        cmxAttachmentSelect3.SetParameter(0, intForeignID)
        cmxAttachmentSelect3.ErrorMask = cmxAttachmentSelect3.ErrorMask Or ErrorMask.IgnoreConstraints

        ' Outside a transaction the configured ReaderCommandBehavior applies; inside one, Default
        ' is used.
        xAttachmentSelect3 = cmxAttachmentSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return xAttachmentSelect3

    End Function


    ''' <summary>
    ''' m_Disposed makes repeated calls do nothing. The nested Finally blocks still close the
    ''' connection and dispose the DataStore when closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        If Not m_Disposed Then
            m_Disposed = True
            Try
                If xAttachmentSelect3 IsNot Nothing Then xAttachmentSelect3.Close()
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
    ''' Unlike the adapter's version, no AttachmentID key is added: an empty list gives an empty
    ''' string, and the query then has no ORDER BY.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim stringOrder As String = ""
        Dim sep As String = ""

        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If

        Dim oa As OrderAttribute

        For Each oa In ListOrder
            If oa.OrderAttributeAscending = AscendingOrder Then
                stringOrder = stringOrder & sep & " " & oa.OrderAttributeString
            Else
                stringOrder = stringOrder & sep & " " & oa.OrderAttributeString & " DESC"
            End If
            sep = ", "
        Next

        Return stringOrder

    End Function


    Public Property Filter() As String

        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xattachment()
        Order = New ArrayList
    End Sub


    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub


        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
    End Class


    Public Enum Attribute
        AttachmentID
        AttachmentFileName
        AttachmentTypeDescription
    End Enum


    Private Shared attributeNames() As String = {"TM1.[AttachmentID]", "TM1.[AttachmentFileName]", "T2.[AttachmentTypeDescription]"}


    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function


    Protected Sub Cleanup()

        If dsDefault IsNot Nothing Then dsDefault.Dispose()

    End Sub


    ''' <summary>
    ''' An explicit transaction with a live connection is kept; otherwise the one in the thread's
    ''' named slot is taken, which may be Nothing.
    ''' </summary>
    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
