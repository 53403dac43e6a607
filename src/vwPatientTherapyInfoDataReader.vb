' Returns a data reader over the ptPatientTherapyInfo rows of one patient, sorted by a
' configurable list of columns and optionally narrowed by a filter clause. The constructor sets a
' default order of PatientID ascending. Each Open first disposes any reader, connection and data
' store left by an earlier Open, then rebuilds the store, picks up a transaction, composes the
' SELECT text and runs it. The caller must Close or Dispose to release the reader, its connection
' and the store, in that order.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Collections
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Deklarit.Data
Public Class vwPatientTherapyInfoDataReader
    Implements IDisposable
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Public Sub New()

        ' The default order must exist before GetOrderString runs, because that function reads
        ' Order.Count and fails on a Nothing list.
        Init_order_Ptpatienttherapyinfo()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Private Sub init_reader()

        Initialize()
        ' Order strings are rebuilt on every Open, so a list assigned to Order after construction
        ' takes effect at the next Open.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        ' A new data store per Open; it is disposed by Cleanup when this reader is closed.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property
    Public Function Open(ByVal longPatientID As Long) As IDataReader

        ' Dispose is a no-op once m_Disposed is set, so the earlier reader, connection and store
        ' are released at most once; init_reader below clears the flag so the new objects can be
        ' disposed later.
        If dsDefault IsNot Nothing AndAlso Not m_Disposed Then
            Dispose()
        End If
        ptPatientTherapyInfoSelect3 = Nothing
        connDefault = Nothing

        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' The filter text is inserted verbatim just before the PatientID condition; when Filter
        ' was never set, filterString is Nothing and VB concatenation treats it as empty.
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[MachineID], TM1.[PatientTherapyMachineSerial], TM1.[PatientTherapyEquipmentDueDate], TM1.[HumidifierID], TM1.[PatientTherapyOutcome], TM1.[PatientTherapyReviewingClinician] FROM [ptPatientTherapyInfo] TM1" & m_WhereString & " " & orderString & "  "

        cmptPatientTherapyInfoSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' The parameter is only added when the command has none, so a command already carrying
        ' @longPatientID is not given a second one.
        If cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If

        cmptPatientTherapyInfoSelect3.SetParameter(0, longPatientID)
        ' Ors the flag into the existing mask so other error bits already set are kept.
        cmptPatientTherapyInfoSelect3.ErrorMask = (cmptPatientTherapyInfoSelect3.ErrorMask Or ErrorMask.ReturnNullIfError)
        ' Uses the configured reader behaviour only when no transaction is active; inside a
        ' transaction the default behaviour is used.
        ptPatientTherapyInfoSelect3 = cmptPatientTherapyInfoSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientTherapyInfoSelect3
    End Function

#Region "Members"
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmptPatientTherapyInfoSelect3 As ReadWriteCommand
    Private ptPatientTherapyInfoSelect3 As IDataReader
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

#End Region

#Region "Methods"

#End Region

#Region "Events"


#End Region

#Region "Functions"

#Region "IDisposable support"
    ''' <summary>
    ''' The nested Try/Finally blocks make sure the connection is closed and the store disposed even
    ''' if closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        If Not m_Disposed Then
            m_Disposed = True

            Try
                If Me.ptPatientTherapyInfoSelect3 IsNot Nothing Then Me.ptPatientTherapyInfoSelect3.Close()
            Finally
                Try
                    If Me.connDefault IsNot Nothing Then Me.connDefault.Close()
                Finally
                    cleanup()
                End Try
            End Try
        End If

    End Sub
    Public Sub Close()
        Dispose()
    End Sub
#End Region

    Public Enum Attribute
    
        PatientTherapyInfoID
        PatientID
        PatientTherapyInfoDate
        PatientTherapyInfoESS
        PatientTherapyInfoAHI
        PatientTherapyBloodPressure
        PatientTherapyInfoPressure
        PatientTherapyPercentNights
        PatientTherapyInfoCompliance
        PatientTherapyInfoProblemLeak
        PatientTherapyInfoSymptomReport
        PatientTherapyCPAPSideEffects
        PatientTherapyTechnicalComment
        PatientTherapyPrescribedPressure
        PatientTherapyMask
        PatientTherapyChinstrap
        MachineID
        PatientTherapyMachineSerial
        PatientTherapyEquipmentDueDate
        HumidifierID
        PatientTherapyOutcome
        PatientTherapyReviewingClinician

    End Enum

    ''' <summary>
    ''' Positions must match the Attribute enum, since both GetAttributeName and OrderAttribute
    ''' index this array by the enum's integer value; a new enum member needs its column text at the
    ''' same position.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientTherapyInfoID]", "TM1.[PatientID]", "TM1.[PatientTherapyInfoDate]", "TM1.[PatientTherapyInfoESS]", "TM1.[PatientTherapyInfoAHI]", "TM1.[PatientTherapyBloodPressure]", "TM1.[PatientTherapyInfoPressure]", "TM1.[PatientTherapyPercentNights]", "TM1.[PatientTherapyInfoCompliance]", "TM1.[PatientTherapyInfoProblemLeak]", "TM1.[PatientTherapyInfoSymptomReport]", "TM1.[PatientTherapyCPAPSideEffects]", "TM1.[PatientTherapyTechnicalComment]", "TM1.[PatientTherapyPrescribedPressure]", "TM1.[PatientTherapyMask]", "TM1.[PatientTherapyChinstrap]", "TM1.[MachineID]", "TM1.[PatientTherapyMachineSerial]", "TM1.[PatientTherapyEquipmentDueDate]", "TM1.[HumidifierID]", "TM1.[PatientTherapyOutcome]", "TM1.[PatientTherapyReviewingClinician]"}

    ''' <summary>
    ''' Each element gets DESC when its own direction differs from AscendingOrder, so False yields
    ''' the reverse sort. Example: PatientID ascending with True gives " ORDER BY  TM1.[PatientID]";
    ''' with False it gives " ORDER BY  TM1.[PatientID] DESC". An empty list gives "".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim Res As String = ""
        Dim Sep As String = ""

        If ListOrder.Count > 0 Then
            Sep = " ORDER BY "
        End If

        For Each Elem As OrderAttribute In ListOrder

            If Elem.OrderAttributeAscending = AscendingOrder Then
                Res &= Sep & " " & Elem.OrderAttributeString
            Else
                Res &= Sep & " " & Elem.OrderAttributeString & " DESC"
            End If

            Sep = ", "

        Next

        Return Res
    End Function

    ''' <summary>
    ''' Setting keeps the raw condition for the getter and stores the helper's transformed text for
    ''' use in Open's WHERE clause.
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

#End Region

#Region "Properties"

    ''' <summary>
    ''' The list is stored by reference, so items added to it later also affect the next Open.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    Private Sub Init_order_Ptpatienttherapyinfo()
        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.PatientID, True))
    End Sub

#End Region

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String

        ' An Attribute value outside the enum's range throws IndexOutOfRangeException here.
        Return attributeNames(CInt(attribute))

    End Function

    ''' <summary>
    ''' Disposes only the store; the reader and connection are closed earlier in Dispose.
    ''' </summary>
    Protected Sub Cleanup()

        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        ' When no transaction is set, or the set one no longer has a connection, the transaction
        ' stored in the thread's named slot is used instead; that may be Nothing, in which case
        ' the query runs without one.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

    ''' <summary>
    ''' Each instance captures its column text at construction, so GetOrderString needs no lookup.
    ''' </summary>
    Public Class OrderAttribute

        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        ''' <summary>
        ''' Same as the two-argument form with ascending order.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

    End Class

End Class
