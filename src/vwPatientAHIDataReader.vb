' Opens a forward-only reader over one patient's ptPatientAHI rows, applying Filter and Order to
' the SELECT. Each Open first tears down any earlier reader, then builds a fresh data store and
' connection and returns the live IDataReader. The caller owns that reader until Close or Dispose,
' which closes the reader, then the connection, then the data store. The transaction comes from
' Transaction or, when that is empty or has no connection, from the thread's named slot.
Option Explicit On 

Imports System
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Resources
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwPatientAHIDataReader
    Implements IDisposable

    '------------------------------------------------------------
    ' ATTRIBUTES
    '------------------------------------------------------------

    Private daCurrentTransaction As IDbTransaction

    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Private scmdbuf As String
    Private m_WhereString As String
    ''' <summary>
    ''' m_Disposed makes Dispose run its teardown once per Open.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ''' <summary>
    ''' Created per Open in init_reader rather than in the constructor.
    ''' </summary>
    Private dsDefault As DataStore

    Private connDefault As ReadWriteConnection

    Private cmptPatientAHISelect3 As ReadWriteCommand

    Private ptPatientAHISelect3 As IDataReader

    Public Sub New()
        Init_order_Ptpatientahi()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()
        ' Closes any reader still open from an earlier Open before a new query starts. On the
        ' first call nothing is open, and Cleanup skips the data store while it is Nothing.
        If Not m_Disposed Then Dispose()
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
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    '*******************************************************************************************
    '* Mandatory: True
    '*
    '* Define Limit To Rows: False
    '* Define Limit To Range: False
    '* Target to Client: True
    '* Returns Single Row: False
    '*******************************************************************************************
    '        <parm name="PatientID" type="Long" io="In" mandatory="True">Patient identification number</parm>
    '        <parm name="PatientAHIID" type="Long" io="Out" mandatory="True">Patient identification number</parm>
    '        <parm name="AHI" type="Decimal" io="Out">The average daily rate of difficulty breathing</parm>
    '        <parm name="PatientAHIDate" type="Date" io="Out" title="Date [1 SEPARATOR=;]">The date when the record was created</parm>
    '*
    '* Update/Insert Parms:
    '*
    Public Function Open(ByVal longPatientID As Long) As System.Data.IDataReader

        Me.init_reader()
        m_Closed = False

        ' Daycurrent transaction may be Nothing here, in which case the connection is not bound to
        ' any transaction.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' The Filter text is spliced in between WHERE and the patient test, exactly as in the
        ' adapter.
        m_WhereString = " WHERE " & Me.filterString & "  TM1.[PatientID] = @longPatientID"

        scmdbuf = "SELECT TM1.[PatientAHIID], TM1.[PatientID], TM1.[AHI], TM1.[PatientAHIDate] FROM [ptPatientAHI] TM1" & m_WhereString & " " & orderString & "  "
        cmptPatientAHISelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmptPatientAHISelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientAHISelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        cmptPatientAHISelect3.SetParameter(0, longPatientID)
        cmptPatientAHISelect3.ErrorMask = cmptPatientAHISelect3.ErrorMask Or ErrorMask.IgnoreNoRowsChanged
        ' Outside a transaction the configured reader behavior applies. Inside one,
        ' CommandBehavior.Default is used.
        ptPatientAHISelect3 = cmptPatientAHISelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientAHISelect3

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If (Not m_Disposed) Then
            ' The flag is set first, so later calls, including the one from the next Open, do
            ' nothing.
            m_Disposed = True
            ' The nested Finally blocks still close the connection and dispose the data store when
            ' closing the reader throws.
            Try
                If Not ptPatientAHISelect3 Is Nothing Then ptPatientAHISelect3.Close()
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
    ''' Unlike the adapter's version, this appends no PatientAHIID term, and an empty list yields no
    ''' ORDER BY at all.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim objorder As vwPatientAHIDataReader.OrderAttribute
        Dim orderString As String = ""
        Dim comma As String = ""
        If ListOrder.Count > 0 Then comma = " ORDER BY "
        For Each objorder In ListOrder
            If objorder.OrderAttributeAscending = AscendingOrder Then
                orderString &= comma & " " & objorder.OrderAttributeString
            Else
                orderString &= comma & " " & objorder.OrderAttributeString & " DESC"
            End If
            comma = ", "
        Next
        Return orderString
    End Function

#Region "Properties"
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' Takes effect at the next Open, not on a reader that is already open.
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientahi()
        Me.Order = New ArrayList
        Me.Order.Add(New OrderAttribute(Attribute.PatientAHIID, False))
    End Sub
#End Region

    Public Enum Attribute
        PatientAHIID
        PatientID
        AHI
        PatientAHIDate
    End Enum

    Public Shared Function GetAttributeName(ByVal attribute As vwPatientAHIDataReader.Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function
    ''' <summary>
    ''' The order must match the Attribute enum, because the enum values index this array.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientAHIID]", "TM1.[PatientID]", "TM1.[AHI]", "TM1.[PatientAHIDate]"}

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' The thread's named slot supplies the transaction only when none is set or the set one
        ' has no connection.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub
    ''' <summary>
    ''' The column text is fixed at construction, so changing OrderAttributeName later does not
    ''' change the SQL.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal orderAttributeName As Attribute, _
            ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = vwPatientAHIDataReader.attributeNames(CInt(Me.OrderAttributeName))
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = vwPatientAHIDataReader.attributeNames(CInt(Me.OrderAttributeName))
        End Sub
    End Class
End Class
