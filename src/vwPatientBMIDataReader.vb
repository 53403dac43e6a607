' Opens a forward-only data reader over ptPatientBMI rows for one PatientID, filtered by Filter
' and sorted by Order. Each call to Open disposes any reader still held from an earlier Open,
' builds a new data store and command, and hands the live reader to the caller. Dispose, or Close,
' then closes that reader, its connection and the data store. The m_Disposed flag makes repeat
' calls do nothing.
#If Not DEBUG Then
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#End If 
Option Strict On
Option Explicit On
Option Infer On

Imports System.Threading

'------------------------------------------------------------------------------
' DataReader for the 'ptPatientBMI' table. 
'----------------------------------------------------------------------------
Public Class vwPatientBMIDataReader
    Implements IDisposable

#Region "Private variables declarations"

    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Dim scmdbuf As String
    Dim m_WhereString As String
    ''' <summary>
    ''' Guards Dispose against running twice; init_reader resets it so each Open can be disposed
    ''' once.
    ''' </summary>
    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean
    Dim dsDefault As Deklarit.Data.DataStore
    Dim connDefault As Deklarit.Data.ReadWriteConnection
    Dim cmptPatientBMISelect3 As Deklarit.Data.ReadWriteCommand
    Dim ptPatientBMISelect3 As IDataReader

#End Region

    ''' <summary>
    ''' Column expressions indexed by the Attribute enum value, so the enum numbering must keep this
    ''' order.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[PatientBMIID]", "TM1.[PatientID]", "TM1.[BMI]", "TM1.[PatientBMIDate]"}

    Public Sub New()
        Init_order_Ptpatientbmi()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' A fresh data store is built for each Open because Dispose disposed the previous one.
    ''' </summary>
    Private Sub init_reader()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal longPatientID As Long) As System.Data.IDataReader
        ' A reader left open by an earlier Open is closed first, together with its connection and
        ' data store.
        If ptPatientBMISelect3 IsNot Nothing AndAlso Not m_Disposed Then Dispose()
        init_reader()
        m_Closed = False
        ' The read-write connection is bound to daCurrentTransaction when that is set.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' Generate SELECT and WHERE statement for cursor
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        ' Filter text comes first, then the PatientID condition, then the order; no paging is
        ' applied.
        scmdbuf = "SELECT TM1.[PatientBMIID], TM1.[PatientID], TM1.[BMI], TM1.[PatientBMIDate] " & _
        "FROM [ptPatientBMI] TM1" & _
        m_WhereString & " " & _
        orderString & "  "
        cmptPatientBMISelect3 = connDefault.GetCommand(scmdbuf, False)
        If (cmptPatientBMISelect3.IDbCommand.Parameters.Count = 0) Then cmptPatientBMISelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", System.Data.DbType.Int64))
        cmptPatientBMISelect3.SetParameter(0, longPatientID)
        cmptPatientBMISelect3.ErrorMask = cmptPatientBMISelect3.ErrorMask Or Deklarit.Data.ErrorMask.allowPartialKey
        ' Without a transaction the configured ReaderCommandBehavior is used; inside one, Default
        ' behavior is used.
        ptPatientBMISelect3 = cmptPatientBMISelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default), System.Data.CommandBehavior))
        ' The caller reads from this reader and must call Dispose or Close on this object
        ' afterwards to release the connection and data store.
        Return ptPatientBMISelect3
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            ' The nested Finally blocks still close the connection and dispose the data store when
            ' an earlier close throws.
            Try
                If Not ptPatientBMISelect3 Is Nothing Then ptPatientBMISelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub [Close]()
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

    Public Class OrderAttribute

        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub

        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub
    End Class

    Public Enum Attribute
        PatientBMIID = 0
        PatientID = 1
        BMI = 2
        PatientBMIDate = 3
    End Enum

    ''' <summary>
    ''' No PatientBMIID tiebreaker is appended here, so an Order list without that column leaves the
    ''' order of tied rows to the database.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim Result As String = ""
        Dim Separador As String = ""
        If (ListOrder.Count > 0) Then Separador = " ORDER BY "
        For Each AttributeOrder As OrderAttribute In ListOrder

            If (AttributeOrder.OrderAttributeAscending = AscendingOrder) Then
                Result &= Separador & " " & AttributeOrder.OrderAttributeString
            Else
                Result &= Separador & " " & AttributeOrder.OrderAttributeString & " DESC"
            End If
            Separador = ", "
        Next
        Return Result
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

    Private Sub Init_order_Ptpatientbmi()
        Me.Order = New ArrayList
        ' Default order: PatientBMIID descending.
        Me.Order.Add(New vwPatientBMIDataReader.OrderAttribute(Attribute.PatientBMIID, False))
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        ' When no usable transaction is set, the value in the thread's named slot is taken, which
        ' may be Nothing.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End Sub
End Class
