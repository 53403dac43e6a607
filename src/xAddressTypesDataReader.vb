' Reads rows of the xAddressTypes table through a forward-only data reader, either every row or
' the row matching one AddressTypeID, always ordered by AddressTypeID. Each open call first runs
' init_reader, which releases any earlier reader, picks up a transaction and builds a new
' DataStore. The open call then gets a connection bound to that transaction, runs the query and
' hands the live reader to the caller. Calling Close or Dispose afterwards closes that reader, its
' connection and the DataStore.
Option Strict On
Option Explicit On 

Imports Deklarit
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Deklarit.Data
Imports System.Threading
Imports System.Configuration

Public Class xAddressTypesDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction


    Private scmdbuf As String


    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxAddressTypesSelect5 As ReadWriteCommand
    Private xAddressTypesSelect5 As IDataReader

    '---BEGIN_GENERATED_CODE_CLASS_LEVEL---
    '---MANUAL---
    '---END_GENERATED_CODE_CLASS_LEVEL---

    '---BEGIN_GENERATED_CODE_METHODS_ADDITIONS---
    '---MANUAL---
    '---END_GENERATED_CODE_METHODS_ADDITIONS---

    Private Sub init_reader()
        ' Reopening on the same instance first tears down the previous reader, connection and
        ' store. Dispose sets m_Disposed to True, and Initialize then sets it back so the object
        ' stays usable.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()

        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

    	m_Disposed = False
        ' Set here and then cleared by the open call, so Dispose only closes a reader once an open
        ' call has reached the query.
        m_Closed = True

        '---BEGIN_GENERATED_CODE_CLASS_CONSTRUCTOR---
        '---MANUAL---
        '---END_GENERATED_CODE_CLASS_CONSTRUCTOR---
    End Sub

    ' Property Transaction: allows the user to set the database transaction
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property


    Public Function Open() As IDataReader

        init_reader()

        m_Closed = False
        ' The connection follows the caller's transaction, which may be Nothing.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxAddressTypesSelect5 = connDefault.GetCommand("SELECT TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] " & _
        "FROM [xAddressTypes] TM1 WITH (NOLOCK) " & _
        "ORDER BY TM1.[AddressTypeID] ", False)

        ' Configuration.ReaderCommandBehavior applies only outside a transaction. Inside one the
        ' reader uses CommandBehavior.Default.
        xAddressTypesSelect5 = cmxAddressTypesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))


        Return xAddressTypesSelect5
    End Function

    Public Function OpenByAddressTypeID(ByVal addressTypeID As System.Int64) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressTypesSelect5 = connDefault.GetCommand("SELECT TM1.[AddressTypeID], TM1.[AddressTypeName], TM1.[AddressTypeShow] " & _
        "FROM [xAddressTypes] TM1 WITH (NOLOCK) " & _
        "WHERE TM1.[AddressTypeID] = @AddressTypeID " & _
        "ORDER BY TM1.[AddressTypeID] ", False)

        ' Adds @AddressTypeID only when the command has no parameters yet, so it is never added a
        ' second time.
        If (cmxAddressTypesSelect5.IDbCommand.Parameters.Count = 0) Then
            cmxAddressTypesSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
        End If

        ' Index 0 is the single @AddressTypeID parameter, typed as Int64.
        cmxAddressTypesSelect5.SetParameter(0, addressTypeID)

        xAddressTypesSelect5 = cmxAddressTypesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        Return xAddressTypesSelect5
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Repeated calls do nothing. The nested Finally blocks still close the connection and run
        ' Cleanup if closing the reader throws.
        If (Not m_Disposed) Then
            m_Disposed = True
            Try
                ' m_Closed keeps the reader from being closed twice, and the null check covers
                ' Dispose before any open call.
                If Not m_Closed AndAlso Not xAddressTypesSelect5 Is Nothing Then
                    m_Closed = True
                    xAddressTypesSelect5.Close()
                End If
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Me.Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Close is the same as Dispose, so the instance can be reopened afterwards.
    ''' </summary>
    Public Sub Close()
        Me.Dispose()
    End Sub

    '-----------------------------------------------------------------

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()

        '---BEGIN_GENERATED_CODE_CLASS_CLEANUP---
        '---MANUAL---
        '---END_GENERATED_CODE_CLASS_CLEANUP---
    End Sub

    Private Sub Initialize()
        m_Disposed = False

        m_Closed = False

        scmdbuf = ""

        ' An explicitly set transaction that still has a connection is kept. Otherwise the
        ' transaction stored in the thread's named slot is used, and that may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

        '---BEGIN_GENERATED_CODE_CLASS_CLEANUP---
        '---MANUAL---
        '---END_GENERATED_CODE_CLASS_CLEANUP---

    End Sub

    '---BEGIN_GENERATED_CODE---
    '---MANUAL---
    '---END_GENERATED_CODE---
End Class
