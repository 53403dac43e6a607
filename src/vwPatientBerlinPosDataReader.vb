Option Explicit On

Imports System.Data.Common
Imports System.Resources

Imports Configuration = DeKlaritPatientTracking.Configuration
Imports DeklaritTransaction = DeKlaritPatientTracking.DeklaritTransaction
Imports Deklarit.Data

''' <summary>
''' Opens a forward-only IDataReader over one patient's ptPatientBerlinPos rows, with the same
''' filter and order options as the adapter. The object owns the reader, connection and data store
''' until Dispose or Close.
''' </summary>
Public Class vwPatientBerlinPosDataReader
    Implements IDisposable

    ' Private
#Region "Private"

    ' Data Command
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' filterString is the QueryHelper.AddFilterString form of filterCondition and goes straight
    ''' into the WHERE clause.
    ''' </summary>
    Private filterCondition, filterString, filterStringCond As String
    Private orderString, reverseOrderString As String
    Private orderArray As ArrayList
    ' Others
    Private scmdbuf, m_WhereString As String
    ''' <summary>
    ''' m_Disposed lets Dispose act once per Open; m_Closed is reset by Initialize, init_reader and
    ''' Open.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As DataStore
    ''' <summary>
    ''' Read-write connection taken in Open and closed in Dispose.
    ''' </summary>
    Private connDefault As ReadWriteConnection
    ' Select command for ptPatientBerlinPos
    Private cmptPatientBerlinPosSelect3 As ReadWriteCommand
    Private ptPatientBerlinPosSelect3 As IDataReader
#End Region

    ' Public
#Region "Public"

    ''' <summary>
    ''' Only sets the default order; the data store is not created until Open.
    ''' </summary>
    Public Sub New()
        ' Initialization of ordering
        Init_order_Ptpatientberlinpos()
        Me.orderString = Me.GetOrderString(Order, True)
        Me.reverseOrderString = Me.GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' Each Open gets a fresh data store; Initialize also picks up the thread's transaction when
    ''' none is usable.
    ''' </summary>
    Private Sub init_reader()
        Initialize()

        Me.orderString = Me.GetOrderString(Order, True)
        Me.reverseOrderString = Me.GetOrderString(Order, False)

        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, _
             "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Open sets this back to False right afterwards.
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

    ''' <summary>
    ''' Returns a reader over the patient's rows in the current order. The caller reads it and then
    ''' calls Close or Dispose on this object, which closes the reader, connection and data store
    ''' together.
    ''' </summary>
    Public Function Open(ByVal longPatientID As Int64) As IDataReader

        ' A previous Open that was not disposed is closed first, so its reader and connection are
        ' released before new ones are made.
        If dsDefault IsNot Nothing AndAlso Not m_Disposed Then Dispose()
        init_reader()

        m_Closed = False

        ' Tables TM1 WHERE
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' If Filter was never set, filterString is Nothing and adds nothing between WHERE and the
        ' patient test.
        m_WhereString = " WHERE " & Me.filterString & "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT TM1.[PatientBerlinPosID], TM1.[PatientID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate] FROM [ptPatientBerlinPos] TM1" _
                 & m_WhereString & " " & orderString & "  "
        cmptPatientBerlinPosSelect3 = connDefault.GetCommand(scmdbuf, False)


        ' Adds @longPatientID only if the command has no parameters, keeping it at index 0.
        If cmptPatientBerlinPosSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientBerlinPosSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        cmptPatientBerlinPosSelect3.SetParameter(0, longPatientID)

        cmptPatientBerlinPosSelect3.ErrorMask = cmptPatientBerlinPosSelect3.ErrorMask Or ErrorMask.IgnoreNotFound

        ' Without a transaction, the configured ReaderCommandBehavior is used; inside a
        ' transaction, CommandBehavior.Default is used.
        ptPatientBerlinPosSelect3 = cmptPatientBerlinPosSelect3.ExecuteReader( _
                CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        Return ptPatientBerlinPosSelect3

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Repeated calls do nothing until the next Open resets the flag.
        If Not m_Disposed Then
            m_Disposed = True
            ' The nested Finally blocks make the connection close and Cleanup run even if closing
            ' the reader throws.
            Try
                If ptPatientBerlinPosSelect3 IsNot Nothing Then ptPatientBerlinPosSelect3.Close()
            Finally
                Try
                    If Me.connDefault IsNot Nothing Then CType(Me.connDefault, Connection).Close()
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
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the adapter's version, this appends no PatientBerlinPosID tiebreaker, so an empty
    ''' Order gives an empty string and no ORDER BY.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim OrderAttribute As vwPatientBerlinPosDataReader.OrderAttribute
        Dim strResult As String = ""
        Dim addString As String = ""
        If ListOrder.Count > 0 Then
            addString = " ORDER BY "
        End If
        For Each OrderAttribute In ListOrder
            If OrderAttribute.OrderAttributeAscending = AscendingOrder Then
                strResult = strResult & addString & " " & OrderAttribute.OrderAttributeString
            Else
                strResult = strResult & addString & " " & OrderAttribute.OrderAttributeString & " DESC"
            End If
            addString = ", "
        Next
        Return strResult
    End Function

    Public Property Filter() As String
        Get
            Return Me.filterCondition
        End Get
        Set(ByVal Value As String)
            Me.filterCondition = Value
            Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientberlinpos()
        ' Initialization function for the default order (PatientBerlinPosID DESC)
        Me.Order = New ArrayList()
        ' Ascending is False, so the ascending order string writes DESC for this key.
        Me.Order.Add(New vwPatientBerlinPosDataReader.OrderAttribute(vwPatientBerlinPosDataReader.Attribute.PatientBerlinPosID, False))
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As vwPatientBerlinPosDataReader.Attribute) As String
        Return vwPatientBerlinPosDataReader.attributeNames(CInt(attribute))
    End Function

    ''' <summary>
    ''' The check covers a Dispose before any Open, when no data store exists yet.
    ''' </summary>
    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

#End Region

    ' Internal
#Region "Internal"

    ''' <summary>
    ''' Indexed by the Attribute enum value, so the two must stay in the same order.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientBerlinPosID]", "TM1.[PatientID]", "TM1.[BerlinPos]", "TM1.[PatientBerlinPosDate]"}

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        ' A missing transaction, or one without a connection, is replaced by the transaction in
        ' the thread's named slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

#End Region

    ' Order Attribute
#Region "OrderAttribute"

    Enum Attribute
        PatientBerlinPosID
        PatientID
        BerlinPos
        PatientBerlinPosDate
    End Enum

    Class OrderAttribute

        Public OrderAttributeName As vwPatientBerlinPosDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Sub New(ByVal orderAttributeName As vwPatientBerlinPosDataReader.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        ''' <summary>
        ''' Without a direction argument, the key sorts ascending.
        ''' </summary>
        Sub New(ByVal orderAttributeName As vwPatientBerlinPosDataReader.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

    End Class

#End Region

End Class
