' Opens a forward-only reader over ptOutcome rows whose OutcomeIsActive matches a flag, narrowed
' by Filter and sorted by Order, and hands it to the caller. Each Open first disposes whatever an
' earlier Open left, builds a new DataStore and connection, and runs the SELECT with the flag
' bound to @boolIsActive. The caller reads the returned IDataReader and then calls Close or
' Dispose, which closes the reader, the connection and the DataStore.
Imports Deklarit
Imports Deklarit.Data
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Threading

Public Class vwOutcomeDataReader
	Implements IDisposable
	
	Private daCurrentTransaction As IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String	
	Private orderString As String
	Private reverseOrderString As String	
	Private orderArray As ArrayList
		
	Private dsDefault As DataStore
	'start readers ptOutcome
	Private connDefault As ReadWriteConnection
	Private scmdbuf As String
	Private m_WhereString As String
	Private cmptOutcomeSelect3 As ReadWriteCommand
	Private ptOutcomeSelect3 As IDataReader
	''' <summary>
	''' Guards Dispose so that repeat calls do nothing. init_reader and Initialize set it back to
	''' False so the object can be opened again.
	''' </summary>
	Private m_Disposed As Boolean
    Private m_Closed As Boolean
	'end readers ptOutcome

	Public Class OrderAttribute
		Public OrderAttributeName As Attribute
		Public OrderAttributeAscending As Boolean
		Public OrderAttributeString As String
		
		Public Sub New(ByVal attributeName As Attribute, _
		               ByVal ascending As Boolean)
			OrderAttributeName = attributeName
			OrderAttributeAscending = ascending
	        OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
		
		Public Sub New(ByVal attributeName As Attribute)
			OrderAttributeName = attributeName
			OrderAttributeAscending = True
	        OrderAttributeString = attributeNames(OrderAttributeName)
		End Sub
	End Class

  'start attributes	
  Public Enum Attribute
	OutcomeID = 0
	OutcomeDescription = 1
	OutcomeIsActive = 2
  End enum	
 
  Private Shared attributeNames() As String = _
  New String(){"TM1.[OutcomeID]" _
	              ,"TM1.[OutcomeDescription]" _
	              ,"TM1.[OutcomeIsActive]"}
  'end attributes
	
  	Public Sub New()
		' Order starts empty, so without sort keys the reader's SELECT has no ORDER BY.
		Init_order_Ptoutcome()   
		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)
   	End Sub
	
	
   	#Region "connection_initialization"
   	Private Sub init_reader()
		' Resources from a previous Open are released before new state is built.
		If Not dsDefault Is Nothing Then Dispose()
		Initialize()
 		orderString = GetOrderString(Order, true)
		reverseOrderString = GetOrderString(Order, false)	
		' A fresh DataStore for each Open, which Dispose releases through Cleanup.
		dsDefault = New  _
		DataStore(New SqlServerHandler(), "System.Data.SqlClient",  _
		Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		m_Disposed = false
        m_Closed = true
   	End Sub
   	#End Region
	
	#Region "Common Interface"
		Public Property Transaction() As IDbTransaction
			Get
				Return daCurrentTransaction
			End Get
			Set
				daCurrentTransaction = Value
			End Set
		End Property
 
		Public Function Open(ByVal boolIsActive As Boolean) As IDataReader
			init_reader()
			m_Closed = false

			' Passes the current transaction, which Initialize may have taken from the thread
			' slot.
			connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
			m_WhereString = " WHERE " + filterString + "  TM1.[OutcomeIsActive] = @boolIsActive" 
			scmdbuf = "SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1" + m_WhereString + " " + orderString + "  "
			
			cmptOutcomeSelect3 = connDefault.GetCommand(scmdbuf, False)
			If (cmptOutcomeSelect3.IDbCommand.Parameters.Count = 0) Then
				cmptOutcomeSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
			End If
			
			cmptOutcomeSelect3.SetParameter(0, boolIsActive)

			cmptOutcomeSelect3.ErrorMask = cmptOutcomeSelect3.ErrorMask or ErrorMask.ThrowException
				
			ptOutcomeSelect3 = cmptOutcomeSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
			' The reader stays open until Close or Dispose, and the caller must call one of them
			' to release the connection and DataStore.
			Return ptOutcomeSelect3
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			If Not m_Disposed Then
                m_Disposed = true
				' The nested Try/Finally blocks make each release step run even if the one before
				' it throws.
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
			Set
				orderArray = value
			End Set
		End Property
		
		''' <summary>
		''' No OutcomeID tie-break is appended here, so an empty Order gives an empty string.
		''' Passing False flips each key; for example, OutcomeDescription ascending becomes
		''' TM1.[OutcomeDescription] DESC.
		''' </summary>
		Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
			Dim sep As String = ""
            Dim res As String = ""
			If ListOrder.Count > 0 Then
				sep = " ORDER BY "
			End If
			For Each currentOrder As OrderAttribute In ListOrder
				If currentOrder.OrderAttributeAscending = AscendingOrder Then
	            	res = res + sep + " " + currentOrder.OrderAttributeString
	            Else
	            	res = res + sep + " " +  currentOrder.OrderAttributeString + " DESC"
	        	End If
	            sep = ", "

			Next
			Return res
		End Function
	#End Region

    ''' <summary>
    ''' Recomputes filterString when set, and it takes effect at the next Open.
    ''' </summary>
    Public Property  Filter() as String
    	Get
    	    Return filterCondition
    	End Get
    	Set
        	filterCondition = Value 
        	filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

   	
  	Private Sub Init_order_Ptoutcome() 
		Order = New ArrayList()	
  	End Sub

	Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
		Return attributeNames(attributeValue)
	End Function

	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
        m_Disposed = false
        m_Closed = false
		scmdbuf = ""
		m_WhereString = ""
	
		' When no usable transaction is set, the one in the thread's named data slot is taken, and
		' that slot may hold Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
		End If
	End Sub

End Class
