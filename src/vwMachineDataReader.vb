Option Strict On
Option Explicit On

Imports Deklarit.Data

''' <summary>
''' Provides a data reader for query vwMachine
''' </summary>
Public Class vwMachineDataReader
	Implements IDisposable

#Region "Database layer variables"
	''' <summary>
	''' Passed to GetReadWriteConnection in Open. Initialize replaces it with the thread's slot
	''' transaction when it is Nothing or has no connection.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
#End Region

#Region "Internal variables"
	''' <summary>Filter for the search (AND)</summary>
	Private filterCondition As String
	''' <summary>
	''' Spliced between " WHERE " and the MachineActive test in Open. It stays Nothing, and so adds
	''' nothing, until Filter is set.
	''' </summary>
	Private filterString As String
	''' <summary>Filter with additional AND</summary>
	Private filterStringCond As String

	''' <summary>
	''' Built by this class's GetOrderString, which adds no key column, so an empty Order leaves the
	''' query unordered.
	''' </summary>
	Private orderString As String
	Private reverseOrderString As String

	Private orderArray As ArrayList
	Private scmdbuf As String
	Private m_WhereString As String
#End Region

	''' <summary>
	''' Makes Dispose run its close steps only once per Open; init_reader clears it again.
	''' </summary>
	Private m_Disposed As Boolean
	Private m_Closed As Boolean

	''' <summary>
	''' Stays Nothing until the first Open and is replaced on every Open.
	''' </summary>
	Private dsDefault As DataStore

#Region "Query variables"
	''' <summary>
	''' Connection, command and reader stay open after Open returns, until Close or Dispose releases
	''' them.
	''' </summary>
	Private connDefault As ReadWriteConnection
	Private cmptMachineSelect3 As ReadWriteCommand
	Private ptMachineSelect3 As IDataReader
#End Region

#Region "Attributes"
	''' <summary>
	''' Returns the real name of the attribute
	''' </summary>
	''' <seealso cref="GetAttributeName"></seealso>
	Private Shared attributeNames As String() = { _
	"TM1.[MachineID]", _
	"TM1.[MachineName]", _
	"TM1.[MachineActive]"}
#End Region

#Region "Constructor"
	''' <summary>
	''' Only sets up ordering; the data store is created on each Open.
	''' </summary>
	Public Sub New()
		Init_order_Ptmachine()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
	End Sub

	''' <summary>
	''' Runs at each Open. A new DataStore is created and m_Disposed is cleared so the next Dispose
	''' releases this run's resources.
	''' </summary>
	Private Sub init_reader()
		Initialize()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		m_Closed = True
	End Sub
#End Region

#Region "Transaction"
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal value As IDbTransaction)
			daCurrentTransaction = value
		End Set
	End Property
#End Region

#Region "Open, Dispose, Close"
	''' <summary>
	''' Returns a live reader over the matching rows. The caller must call Close or Dispose, which
	''' closes the reader and connection and disposes the data store.
	''' </summary>
	Public Function Open(ByVal active As Boolean) As IDataReader
		' Releases the previous reader, connection and store first, so one instance can be opened
		' again.
		If dsDefault IsNot Nothing Then Dispose()
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		m_WhereString = " WHERE " & filterString & "  TM1.[MachineActive] = @Active"
		scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & _
					m_WhereString & " " & _
					orderString & "  "

		cmptMachineSelect3 = connDefault.GetCommand(scmdbuf, False)
		If cmptMachineSelect3.IDbCommand.Parameters.Count = 0 Then
			cmptMachineSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@Active", DbType.Boolean))
		End If
		cmptMachineSelect3.SetParameter(0, active)
		cmptMachineSelect3.ErrorMask = cmptMachineSelect3.ErrorMask Or ErrorMask.RecordNotFound

		' Inside a transaction, CommandBehavior.Default is used instead of
		' Configuration.ReaderCommandBehavior.
		ptMachineSelect3 = cmptMachineSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
		Return ptMachineSelect3

	End Function

	''' <summary>
	''' The nested Finally blocks make sure the connection is closed and Cleanup runs even when
	''' closing the reader throws.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If Not m_Disposed Then
			m_Disposed = True
			Try
				If ptMachineSelect3 IsNot Nothing Then ptMachineSelect3.Close()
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
		Me.Dispose()
	End Sub
#End Region

#Region "Order Property"
	''' <summary>Determines the order of the data</summary>
	Public Property Order() As ArrayList
		Get
			Return orderArray
		End Get
		Set(ByVal value As ArrayList)
			orderArray = value
		End Set
	End Property
#End Region

	''' <summary>
	''' Unlike the adapter's version, it appends no MachineID column; an empty list returns "".
	''' Example: [MachineID descending] with True gives " ORDER BY  TM1.[MachineID] DESC".
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim strOrder As String = ""
		Dim sCS As String = ""

		If ListOrder.Count > 0 Then
			sCS = " ORDER BY "
		End If

		For Each oa As OrderAttribute In ListOrder

			If oa.OrderAttributeAscending = AscendingOrder Then
				strOrder = strOrder & sCS & " " & oa.OrderAttributeString
			Else
				strOrder = strOrder & sCS & " " & oa.OrderAttributeString & " DESC"
			End If
			sCS = ", "
		Next

		Return strOrder

	End Function

#Region "Filter"
	''' <summary>Filter for the search (AND)</summary>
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

#Region "Order"
	Private Sub Init_order_Ptmachine()
		Order = New ArrayList()
	End Sub
#End Region

	''' <summary>
	''' Returns the real name of the query vwMachine
	''' </summary>
	''' <param name="attributeValue">Column definition of vwMachine</param>
	''' <returns>The real column name</returns>
	Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
		Return attributeNames(attributeValue)
	End Function

#Region "Cleanup"

	Protected Sub Cleanup()
		' dsDefault is Nothing before the first Open, hence the guard.
		If dsDefault IsNot Nothing Then dsDefault.Dispose()
	End Sub

#End Region

#Region "Initialize"
	''' <summary>Initializes the object</summary>
	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
		' Uses the thread's slot transaction when none is set or the current one has no
		' connection.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub
#End Region

	''' <summary>
	''' Defines an order of the retrieved data
	''' </summary>
	Public Class OrderAttribute

		''' <summary>Name of the attribute</summary>
		Public OrderAttributeName As Attribute
		''' <summary>Flag to indicate if order is ascending or descending</summary>
		Public OrderAttributeAscending As Boolean
		''' <summary>Atribute as string</summary>
		Public OrderAttributeString As String

		''' <summary>Constructor</summary>
		''' <param name="attributeName">Attribute name</param>
		''' <param name="attributeAscending">Ascending or descending</param>
		Public Sub New(ByVal attributeName As Attribute, ByVal attributeAscending As Boolean)
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = attributeAscending
			' The column text comes from this class's own attributeNames array.
			Me.OrderAttributeString = vwMachineDataReader.attributeNames(Me.OrderAttributeName)
		End Sub

		''' <summary>Constructor (Ascending by default)</summary>
		''' <param name="attributeName">Attribute name</param>
		Public Sub New(ByVal attributeName As Attribute)
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = vwMachineDataReader.attributeNames(Me.OrderAttributeName)
		End Sub
	End Class

	''' <summary>Column definition of table vwMachine (Do not use: only used for internal purposes)</summary>
	Public Enum Attribute
		''' <summary>
		''' These values index attributeNames, so the two must keep the same order.
		''' </summary>
		MachineID
		MachineName
		MachineActive
	End Enum

End Class
