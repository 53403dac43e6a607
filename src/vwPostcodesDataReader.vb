' Opens a forward-only reader over xPostcodes rows whose PostcodeNumber starts with a given
' prefix, in the current Order, without loading them into a DataSet. Open first releases anything
' a previous Open left behind. It then creates a fresh data store, runs the query on a read-write
' connection tied to the current transaction, and returns the live reader. The caller reads from
' it and then calls Close or Dispose on this object, which closes the reader, its connection and
' the data store.
Imports System
Imports System.Data
Imports System.Resources
Imports System.Configuration
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.Error


Public Class vwPostcodesDataReader
	Implements IDisposable

	' transaction executing update command
	Private daCurrentTransaction As System.Data.IDbTransaction

	' optional filter
	Private filterCondition As String
	Private filterString As String

	' optional filter
	Private filterStringCond As String

	' optional order
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray as ArrayList

	Public Sub New()
		MyBase.New()
		Init_order_Xpostcodes()
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
	End Sub

	''' <summary>
	''' Releases the previous reader, connection and store before building new ones; clearing
	''' m_Disposed lets the next Dispose do its work again.
	''' </summary>
	Private Sub init_reader()
		Dispose()
		Initialize()
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
		dsDefault = new Deklarit.Data.DataStore(new Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		m_Closed = True
	End Sub

	Public Property Transaction as System.Data.IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(Value As System.Data.IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property


	Public Function Open(strPostcodeNumber as string) AS System.Data.IDataReader
	    init_reader()
        m_Closed = False
		' The connection is taken with the current transaction, which Initialize may have pulled
		' from the thread's data slot.
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		m_WhereString = " WHERE " & filterString & "  TM1.[PostcodeNumber] like '' + @strPostcodeNumber + '%'"
		scmdbuf = "SELECT TM1.[PostcodeID], TM1.[PostcodeNumber] FROM [xPostcodes] TM1" & m_WhereString & " " & orderString & "  " 
		cmxPostcodesSelect3 = connDefault.GetCommand(scmdbuf, false)
		If cmxPostcodesSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxPostcodesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPostcodeNumber", DbType.AnsiString, 50))
		End If
		' Trimmed and right-padded with % to 50 characters, the same way as the adapter's count
		' and fill queries.
		lV8strPost = StringUtiL.PadRight(Deklarit.Utils.StringUtil.RTrim(strPostcodeNumber), 50, "%")
		cmxPostcodesSelect3.SetParameter(0, lV8strPost)
		cmxPostcodesSelect3.ErrorMask = cmxPostcodesSelect3.ErrorMask or Deklarit.Data.ErrorMask.NO_RECORD
		' Without a transaction the configured reader behavior applies; inside one,
		' CommandBehavior.Default is used. The returned reader stays open until this object is
		' closed or disposed.
		xPostcodesSelect3 = cmxPostcodesSelect3.ExecuteReader(ctype(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
		Return xPostcodesSelect3
	End Function

	''' <summary>
	''' Acts once per Open. The nested Finally blocks still close the connection and dispose the
	''' store if closing the reader or the connection throws.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If not m_Disposed Then
			m_Disposed = True
        	try
				If xPostcodesSelect3 IsNot Nothing Then xPostcodesSelect3.Close()
			Finally 
	            Try 
                	If connDefault IsNot Nothing Then connDefault.Close
	        	Finally	
        		    If dsDefault IsNot Nothing Then Cleanup()
            	End Try			
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub

	#Region "Order"
	
	Public Property Order() as ArrayList
		Get	
			Return orderArray
		End Get
		Set
			orderArray = value
		End Set
	End Property

	''' <summary>
	''' Unlike the adapter's version, this adds no PostcodeID key, and an empty list gives an empty
	''' string.
	''' </summary>
	Public Shared Function GetOrderString(ListOrder as ArrayList, AscendingOrder as Boolean) as String
		Dim s as String = ""
		Dim sTemp as String = ""
		Dim att as vwPostcodesDataReader.OrderAttribute
		If ListOrder.Count > 0 Then
			sTemp = " ORDER BY "
		End If
		For Each att In ListOrder
			If att.OrderAttributeAscending = AscendingOrder Then
				s &= sTemp & " " & att.OrderAttributeString
			Else 
				s &= sTemp & " " & att.OrderAttributeString & " DESC"
			End If
			sTemp = ", "
		Next att
		Return s
	End Function
	
	#End Region
	
	#Region "Filter"
	
    Public Property Filter() as String
      Get
   			Return filterCondition
      End Get
      Set
            ' set the filter if defined
			filterCondition = Value
            ' The returned text is placed between WHERE and the prefix condition in the next
            ' Open's query.
            filterString = QueryHelper.AddFilterString(filterCondition)
      End Set
   End Property

    Private Sub Init_order_Xpostcodes()

       Order = new ArrayList()
       Order.Add(new vwPostcodesDataReader.OrderAttribute(vwPostcodesDataReader.Attribute.PostcodeNumber,True))
    End Sub

    Public Shared Function GetAttributeName(attribute as vwPostcodesDataReader.Attribute) As String
        Return attributeNames(attribute)
    End Function


    Public Class OrderAttribute
        public OrderAttributeName as vwPostcodesDataReader.Attribute
        public OrderAttributeAscending as Boolean
        public OrderAttributeString as String

        Public Sub New(orderAttributeName as vwPostcodesDataReader.Attribute, orderAttributeAscending as Boolean)
            MyBase.New()
	        Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = vwPostcodesDataReader.attributeNames(Me.OrderAttributeName)
        End Sub

        Public Sub New(orderAttributeName as vwPostcodesDataReader.Attribute)
            MyBase.New()
	        Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = true
            Me.OrderAttributeString = vwPostcodesDataReader.attributeNames(Me.OrderAttributeName)
        End Sub
    End Class


        Public Enum Attribute
    	PostcodeID
		PostcodeNumber
    End Enum

    ''' <summary>
    ''' Indexed by Attribute's numeric value, so its order must match the enum.
    ''' </summary>
    Private Shared attributeNames() As String = { _
    	"TM1.[PostcodeID]", _
		"TM1.[PostcodeNumber]" _
	}

	#End Region
	
	#Region "Internal Data and Methods"

    Protected Sub Cleanup()
            dsDefault.Dispose()
    End Sub

	''' <summary>
	''' Falls back to the transaction in the thread's named data slot when none with a connection is
	''' set.
	''' </summary>
	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
		lV8strPost = ""
		if Transaction is Nothing OrElse Transaction.Connection is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
		End If
	End SUb

	' data store used to execute statements
	Private dsDefault As Deklarit.Data.DataStore
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private scmdbuf As String
	Private m_WhereString as String
	''' <summary>
	''' Stays True after Dispose until the next Open, so repeated Close or Dispose calls do nothing.
	''' </summary>
	Private m_Disposed as Boolean
	Private m_Closed as Boolean
	
	Private lV8strPost As String
	
	Private cmxPostcodesSelect3 As Deklarit.Data.ReadWriteCommand
	Private xPostcodesSelect3 As System.Data.IDataReader
	#End Region
End Class
