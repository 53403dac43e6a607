' Opens a forward-only data reader over the same SalutationName substring search, letting the
' caller stream rows without filling a DataSet. Open first disposes any earlier reader, then
' builds a new data store. It gets a read-write connection, optionally bound to Transaction, and
' returns the executed reader. Dispose, or Close, closes the reader, then the connection, then the
' data store, each in a Finally. The caller must therefore close through this object rather than
' only through the returned reader.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources

Public Class vwSaluteDataReader 
	Implements IDisposable

#Region " Private Declarations "

	Private daCurrentTransaction as IDbTransaction
	Private filterCondition as String
	Private filterString as String
	Private filterStringCond as String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList

	Private scmdbuf as String
	Private m_WhereString As String
	''' <summary>
	''' Guards Dispose so it releases resources once; init_reader clears it so the object can be
	''' opened again.
	''' </summary>
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private lV8strSalu as String


	Private dsDefault as DataStore

	Private connDefault as ReadWriteConnection
	Private cmxSalutationSelect3 as ReadWriteCommand
	Private xSalutationSelect3 as IDataReader

	Private Shared attributeNames As String() = New String () {"TM1.[SalutationID]", "TM1.[SalutationName]"}

	Public Sub New ()
		MyBase.New ()
		Init_order_Xsalutation
		orderString = GetOrderString (Order, True)
		reverseOrderString = GetOrderString (Order, False)
	End Sub

	Private Sub init_reader()
		Initialize()
		orderString = GetOrderString (Order, TRUE)
		reverseOrderString = GetOrderString (Order, FALSE)
		' A new data store per Open, since Dispose releases the previous one.
		dsDefault = New DataStore (new SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = false
		m_Closed = true
	End Sub
#End Region

#Region " Implementation of TransactionalDataReader"

#Region " Property Transaction"
	Public Property Transaction As IDbTransaction
		Get
			return daCurrentTransaction
	    End Get
	    Set(ByVal Value As IDbTransaction)
  			daCurrentTransaction = Value
		End Set
	End Property
#End Region

#End Region

	Public Function Open  (ByVal strSalute as String) As IDataReader
		' Releases any reader from an earlier Open; on a first call the fields are still Nothing,
		' so nothing is closed.
		Dispose()
		init_reader()
		m_Closed = false
		connDefault = dsDefault.GetReadWriteConnection (daCurrentTransaction)
		Dim sWhereString2 As String
		sWhereString2 = " WHERE " & filterString & "  TM1.[SalutationName] like '%' + @strSalute + '%'"
		Me.m_WhereString = sWhereString2

		scmdbuf = "SELECT TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1" & m_WhereString & " " & orderString & "  "
		cmxSalutationSelect3 = connDefault.GetCommand (scmdbuf, False)

		If cmxSalutationSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxSalutationSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strSalute", DbType.AnsiString, 50))
		End If
		' Same padding as the adapter: the trimmed text is filled with '%' to 50 characters.
		lV8strSalu = StringUtil.PadRight (StringUtil.RTrim (strSalute), 50, "%")
		cmxSalutationSelect3.SetParameter (0, lV8strSalu)

		cmxSalutationSelect3.ErrorMask = CType(cmxSalutationSelect3.ErrorMask OR ErrorMask.DataAccess, ErrorMask)

		' Without a transaction the configured behavior applies; inside one, Default is used so
		' the shared connection stays open.
		xSalutationSelect3 = cmxSalutationSelect3.ExecuteReader (CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default), System.Data.CommandBehavior))
		Return xSalutationSelect3
	End Function

#Region " Implementation of IDisposable"
	Public Sub Dispose() Implements IDisposable.Dispose
		' The nested Finally blocks ensure the connection and data store are released even if
		' closing the reader throws.
		If Not m_Disposed Then
		   m_Disposed = true

			Try
			   If Not xSalutationSelect3 Is Nothing Then xSalutationSelect3.Close
			Finally
				Try
				   If Not connDefault Is Nothing Then connDefault.Close
				Finally
				   Cleanup
				End Try
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose
	End Sub
#End Region

#Region " Functions GetOrderString "

	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder as Boolean) As String

		Dim res As String = ""
		Dim resOrder As String = ""
		Dim attr As DeKlaritPatientTracking.vwSaluteDataReader.OrderAttribute
		If (ListOrder.Count > 0) Then
			resOrder = " ORDER BY "
		End If
		For Each attr In ListOrder
			If attr.OrderAttributeAscending = AscendingOrder Then
					res = res & resOrder & " " & attr.OrderAttributeString
			Else
					res = res & resOrder & " " & attr.OrderAttributeString & " DESC"
			End If
			resOrder = ", "
		Next
		' Unlike the adapter, no SalutationID tiebreaker is appended, so an empty Order list
		' yields no ORDER BY at all.
		Return res
	End Function

#End Region

       Public Property Filter() As String
           Get
               Return filterCondition
           End Get
           Set(ByVal Value As String)
               filterCondition = Value
               filterString = QueryHelper.AddFilterString(filterCondition)
           End Set
       End Property


       Public Property Order() As ArrayList
           Get
               Return orderArray
           End Get
           Set(ByVal Value As ArrayList)
               orderArray = Value
           End Set
       End Property

#Region " Init order Xsalutation"
	Public Enum [Attribute] As Integer
		SalutationID = 0 
		SalutationName = 1 
	End Enum ' Attribute

	Public Class OrderAttribute
		Public OrderAttributeName As [Attribute]
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
		Public Sub New(ByVal attributeName As [Attribute], ByVal ascending As Boolean)
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = ascending
			Me.OrderAttributeString = vwSaluteDataReader.attributeNames(CInt(Me.OrderAttributeName))
		End Sub
		Public Sub New(ByVal attributeName As [Attribute])
			Me.OrderAttributeName = attributeName
			Me.OrderAttributeAscending = True
			Me.OrderAttributeString = vwSaluteDataReader.attributeNames(CInt(Me.OrderAttributeName))
		End Sub
	End Class 	' OrderAttribute


	Public Shared Function GetAttributeName(ByVal attributeValue As [Attribute]) As String
				Return attributeNames(CInt(attributeValue))
	End Function

	Private Sub Init_order_Xsalutation()
		' Default order is SalutationName ascending.
		Order = New ArrayList
		Order.Add( new OrderAttribute([Attribute].SalutationName, true) )
	End Sub

#End Region

	protected Sub Cleanup ()
		If Not dsDefault Is Nothing Then dsDefault.Dispose
	End Sub

	Private Sub Initialize()
		m_Disposed = false
		m_Closed = false
		scmdbuf = ""
		m_WhereString = ""
		lV8strSalu = ""
		' Falls back to the transaction stored in the named thread data slot when none, or one
		' without a connection, is set.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

End Class
