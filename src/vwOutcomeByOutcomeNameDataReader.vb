' Opens a forward-only reader over the active ptOutcome rows whose OutcomeDescription equals a
' name, with the same Filter and Order handling as the adapter. Each Open first releases what an
' earlier Open left, builds a new data store, and returns a live IDataReader for the caller to
' read. Dispose or Close then closes that reader and its connection and disposes the store. Order
' and Filter must be set before Open, because the query text is built there.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Threading

Imports Deklarit.Data

Public Class vwOutcomeByOutcomeNameDataReader
Implements IDisposable

Private daCurrentTransaction As IDbTransaction

Private filterCondition As String
Private filterString As String
Private filterStringCond As String
Private orderString As String
Private reverseOrderString As String
Private orderArray As ArrayList

Public Sub New()
	Init_order_Ptoutcome()
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)
End Sub

''' <summary>
''' Runs on every Open: an earlier Open's reader, connection and store are released first, then a
''' new DataStore is made and m_Disposed is cleared so that Dispose works again.
''' </summary>
Private Sub init_reader()
	If Not dsDefault Is Nothing Then Dispose()
	Initialize()
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)
	dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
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


Public Function Open(ByVal strOutcomeName as String) As IDataReader
	init_reader()
	m_Closed = False
	' Read-write connection tied to the current transaction, which Initialize may have taken from
	' the thread's slot.
	connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

	' Same predicate as the adapter, with the Filter text placed right after WHERE.
	m_WhereString = " WHERE " + filterString + "  (TM1.[OutcomeIsActive] = 1) AND (TM1.[OutcomeDescription] = @strOutcomeName)"

	scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" + m_WhereString + " " & orderString & _
		"  "
	cmptOutcomeSelect3 = connDefault.GetCommand(scmdbuf, False)
	If cmptOutcomeSelect3.IDbCommand.Parameters.Count = 0 Then
		cmptOutcomeSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcomeName", DbType.AnsiString, 50))
	End If
	cmptOutcomeSelect3.SetParameter(0, strOutcomeName)
	cmptOutcomeSelect3.ErrorMask = cmptOutcomeSelect3.ErrorMask or ErrorMask.NO_DATA_FOUND_ON_FETCH
	' Without a transaction the configured reader behavior is used; inside one, Default is used.
	ptOutcomeSelect3 = cmptOutcomeSelect3.ExecuteReader(CType(IIf(daCurrentTransaction is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
	' The reader stays open and belongs to this object until Dispose closes it.
	Return ptOutcomeSelect3
End Function


''' <summary>
''' m_Disposed makes repeated calls do nothing; the nested Finally blocks still close the connection
''' and dispose the store if closing the reader throws.
''' </summary>
Public Sub Dispose() Implements IDisposable.Dispose
	If Not m_Disposed Then
		m_Disposed = True
		Try
			If Not ptOutcomeSelect3 Is Nothing Then ptOutcomeSelect3.Close()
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
''' Unlike the adapter's version, this adds no OutcomeID tie-breaker, so an empty Order gives an
''' empty string and the query has no ORDER BY.
''' </summary>
Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
	Dim rc As String = ""
	Dim sSep As String = ""
	If ListOrder.Count > 0 Then
		sSep = " ORDER BY "
	End If
	For Each orderAttribute2 As OrderAttribute In ListOrder
		If orderAttribute2.OrderAttributeAscending = AscendingOrder Then
			rc = rc & sSep & " " & orderAttribute2.OrderAttributeString
		Else
			rc = rc & sSep & " " & orderAttribute2.OrderAttributeString & " DESC"
		End If
		sSep = ", "
	Next
	Return rc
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

Private Sub Init_order_Ptoutcome()
	Order = New ArrayList()
End Sub

Public Class OrderAttribute

	Public OrderAttributeName As Attribute
	Public OrderAttributeAscending As Boolean
	Public OrderAttributeString As String

	Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = orderAttributeAscending
		Me.OrderAttributeString = attributeNames(CType(Me.OrderAttributeName, Integer))
	End Sub

	Public Sub New(ByVal orderAttributeName As Attribute)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = True
		Me.OrderAttributeString = attributeNames(CType(Me.OrderAttributeName, Integer))
	End Sub

End Class

Public Enum Attribute
	OutcomeID = 0
End Enum

Private Shared attributeNames() As String = {"TM1.[OutcomeID]"}

Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
	Return attributeNames(CType(attribute, Integer))
End Function

Protected Sub Cleanup()
	If Not dsDefault Is Nothing Then dsDefault.Dispose()
End Sub


''' <summary>
''' Resets the query text and picks the transaction before init_reader builds the store.
''' </summary>
Private Sub Initialize()
	m_Disposed = False
	m_Closed = False
	scmdbuf = ""
	m_WhereString = ""

	' Falls back to the transaction in the thread's named data slot, which then stays set for
	' later Opens until it completes.
	If Transaction is Nothing OrElse Transaction.Connection is Nothing Then
		Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
	End If
End Sub

''' <summary>
''' Nothing until the first Open, which is why Cleanup and init_reader check it.
''' </summary>
Private dsDefault As DataStore

Private scmdbuf As String
Private m_WhereString As String
' Connection handle
Private connDefault As ReadWriteConnection

Private cmptOutcomeSelect3 As ReadWriteCommand
Private ptOutcomeSelect3 As IDataReader

Private m_Disposed As Boolean
Private m_Closed As Boolean


End Class
