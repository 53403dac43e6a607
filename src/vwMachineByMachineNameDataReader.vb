' Opens a forward-only data reader over active ptMachine rows whose MachineName equals a given
' name, ordered by Order and narrowed by Filter. Open first calls init_reader, which releases any
' earlier reader, resets state, rebuilds the order strings and creates a fresh DataStore. It then
' runs the query and hands the reader to the caller. Afterwards the caller must Close or Dispose
' this object, which closes the reader and connection and disposes the DataStore. Transaction
' comes from the property, or from the thread's named slot when unset.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Threading

Imports System.Resources

Imports Deklarit.Utils
Imports Deklarit.Data

Imports Deklarit.Data.SqlServerHandler
Imports Deklarit.Data.QueryHelper

Public Class vwMachineByMachineNameDataReader
    Implements IDisposable

    ''' <summary>
    ''' Starts with an empty Order, for which GetOrderString returns "", so the query has no ORDER
    ''' BY until keys are added.
    ''' </summary>
    Public Sub New()
        Init_order_Ptmachine()
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub

    Private daCurrentTransaction As IDbTransaction
    Public Property Transaction() As IDbTransaction

        Get
            Return daCurrentTransaction
        End Get

        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set

    End Property

    Private filterCondition As String 'Filter condition
    Private filterString As String 'Filter condition
    Private filterStringCond As String 'Filter condition

    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList 'Order Array

    Public Property [Order]() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Keys are joined with ", " after " ORDER BY ", and passing False flips each key's direction.
    ''' An empty list returns "", and a list of Nothing throws on Count.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim OrderString As String = ""
        Dim StringSep As String = ""


        If ListOrder.Count > 0 Then
            StringSep = " ORDER BY "
        End If

        For Each oa As OrderAttribute In ListOrder
            If oa.OrderAttributeAscending = AscendingOrder Then
                OrderString += StringSep + " " + oa.OrderAttributeString
            Else
                OrderString += StringSep + " " + oa.OrderAttributeString + " DESC"
            End If
            StringSep = ", "
        Next
        Return OrderString
    End Function

    Private Sub init_reader()
        ' Releases a reader still open from a previous Open. This runs before Initialize resets
        ' m_Disposed, and does nothing if Dispose already ran.
        If Not dsDefault Is Nothing Then Dispose()

        'start of initialize
        Initialize()


        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
        'end of initialize
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, _
                                                        "System.Data.SqlClient", _
                                                        Configuration.ConnectionString, _
                                                        DeklaritTransaction.TransactionSlotName)

        ' The new DataStore is live, so a later Dispose will act again; Open then sets m_Closed to
        ' False.
        m_Disposed = False
        m_Closed = True

    End Sub

    ' Variables to access the Datastore
    Private dsDefault As Deklarit.Data.DataStore
    ''' <summary>
    ''' Connection for the current Open; Dispose closes it.
    ''' </summary>
    Private connDefault As ReadWriteConnection

    ' Private variables used to execute the command

    ' -----------------------------------------------------------------

    Private scmdbuf As String
    Private m_WhereString As String

    ' -----------------------------------------------------------------

    ' Variables for the ptMachine primary table
    ' -----------------------------------------------------------------

    Private cmptMachineSelect3 As ReadWriteCommand
    ''' <summary>
    ''' Reader returned by Open, kept so that Dispose can close it.
    ''' </summary>
    Private ptMachineSelect3 As IDataReader

    ' -----------------------------------------------------------------
Private m_Disposed As Boolean
    Private m_Closed As Boolean

' -----------------------------------------------------------------
    Public Enum Attribute
        MachineID
    End Enum

    ' -----------------------------------------------------------------
    Private Shared attributeNames() As String = { _
        "TM1.[MachineID]" _
    }
' -----------------------------------------------------------------
    Public Class OrderAttribute

        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        ' -----------------------------------------------------------------
        Public Sub New(ByVal orderAttributeName As Attribute, _
                        ByVal orderAttributeAscending As Boolean)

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

    ' -----------------------------------------------------------------
    Public Function Open(ByVal strMachineName As String) As IDataReader

        init_reader()
        Me.m_Closed = False

        ' Passes the current Transaction, which may be Nothing.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' The Filter text goes right after WHERE; when Filter is unset it is Nothing and
        ' concatenates as empty.
        m_WhereString = " WHERE " + filterString + "  (TM1.[MachineActive] = 1) AND (TM1.[MachineName] = @strMachineName)"

        scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & m_WhereString & " " + orderString + "  "
        cmptMachineSelect3 = connDefault.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none, so it is never doubled.
        If cmptMachineSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptMachineSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strMachineName", System.Data.DbType.AnsiString, 50))
        End If

        cmptMachineSelect3.SetParameter(0, strMachineName)

        cmptMachineSelect3.ErrorMask = (cmptMachineSelect3.ErrorMask Or Deklarit.Data.ErrorMask.Command)
        ' Without a transaction the configured ReaderCommandBehavior applies; inside a
        ' transaction, Default is used.
        ptMachineSelect3 = cmptMachineSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default))


        ' The caller reads from this reader, but should release it through Close or Dispose on
        ' this object so the connection and DataStore are released too.
        Return ptMachineSelect3


    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed is set first, so a repeated call does nothing. The nested Finally blocks make
        ' each release run even if the one before it throws.
        If (Not (m_Disposed)) Then
            m_Disposed = True
            Try
                If Not ptMachineSelect3 Is Nothing Then ptMachineSelect3.Close()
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

        ' Close and Dispose do the same thing.
        Dispose()
    End Sub


    ' -----------------------------------------------------------------
    Public Property Filter() As String
        Get
            Return Me.filterCondition
        End Get
        Set(ByVal Value As String)
            Me.filterCondition = Value
            ' The derived text is cached on assignment, so Filter must be set before Open.
            Me.filterString = AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptmachine()
        Order = New ArrayList()

    End Sub

Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ' Release allocated resources
    ' -----------------------------------------------------------------
    Protected Sub Cleanup()

        If Not dsDefault Is Nothing Then dsDefault.Dispose()

    End Sub


    ' -----------------------------------------------------------------
    Private Sub Initialize()

        ' Cleared here; init_reader then sets m_Closed to True once the new DataStore exists.
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' A Transaction set explicitly by the caller wins. Otherwise the thread's named slot
        ' is read, and that value stays on this instance for later opens until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then

            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))

        End If
    End Sub


End Class
