' Reads rows of the ptOutcome table (ID, description and active flag) ordered by OutcomeID, either
' all rows or only those matching one ID. Each Open call first runs init_reader, which tears down
' any earlier reader, picks up a thread-bound transaction when none is usable, and builds a fresh
' DataStore. The caller must call Close or Dispose afterwards to close the reader and the
' connection and to dispose the DataStore.
Imports System
Imports System.Data
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Public Class ptOutcomeDataReader
	Implements IDisposable
	Private daCurrentTransaction As IDbTransaction
	Private scmdbuf As String
	#Region "Constructor"
	Public Sub New()
		
	End Sub

	Private Sub init_reader()
		' A reader reopened without closing is first disposed here, so the earlier reader and
		' connection are released before new ones replace them.
		If Not (dsDefault Is Nothing) AndAlso Not m_Disposed Then
			Dispose()
		End If
		connDefault = Nothing
		ptOutcomeSelect5 = Nothing

		Initialize()
           dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", DeKlaritPatientTracking.Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		m_Closed = True
	End Sub
	#End Region
	#Region "Transaction support"
	Public Property Transaction As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
	#End Region
	#Region "Open Reader"
	Public Function Open() As IDataReader
		init_reader()
		' Marks the reader as open so that Dispose will close the data reader it returns.
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptOutcomeSelect5 = connDefault.GetCommand("SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1 WITH (NOLOCK) ORDER BY TM1.[OutcomeID] ", False)
		' Outside a transaction the configured reader behaviour applies; inside one the default
		' behaviour is used instead.
		ptOutcomeSelect5 = cmptOutcomeSelect5.ExecuteReader(IIf (daCurrentTransaction Is Nothing, DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default))
		Return (ptOutcomeSelect5)
	End Function

	Public Function OpenByOutcomeID(ByVal outcomeID As Long) As IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptOutcomeSelect5 = connDefault.GetCommand("SELECT TM1.[OutcomeID], TM1.[OutcomeDescription], TM1.[OutcomeIsActive] FROM [ptOutcome] TM1 WITH (NOLOCK) WHERE TM1.[OutcomeID] = @OutcomeID ORDER BY TM1.[OutcomeID] ", False)
		' The parameter is added only when the command has none, so a command that already carries
		' parameters is reused without gaining a duplicate.
		If (cmptOutcomeSelect5.IDbCommand.Parameters.Count = 0) Then
			cmptOutcomeSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", System.Data.DbType.Int64))
		End If
		
		' Set by position, so @OutcomeID must stay the command's first parameter.
		cmptOutcomeSelect5.SetParameter(0, outcomeID)
		ptOutcomeSelect5 = cmptOutcomeSelect5.ExecuteReader(IIf (daCurrentTransaction Is Nothing, DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default))
		Return (ptOutcomeSelect5)
	End Function

	#End Region
	#Region "Dispose"
	Public Sub Dispose() Implements IDisposable.Dispose	
		If Not m_Disposed Then
			' Set before any cleanup, so repeated Dispose or Close calls do nothing.
			m_Disposed = True
			Try
				If m_Closed = False AndAlso Not (ptOutcomeSelect5 Is Nothing) Then
					m_Closed = True
					ptOutcomeSelect5.Close()	
				End If
			Finally
				' The nested Finally blocks still close the connection and dispose the DataStore
				' when closing the reader throws.
				Try
					If Not (connDefault Is Nothing) Then
						connDefault.Close()
					End If
				Finally
					Cleanup()
				End Try
			End Try
		End If
	End Sub

	Public Sub Close()
		Dispose()
	End Sub
	#End Region
	#Region "Cleanup"
	Protected Sub Cleanup()
		If Not (dsDefault Is Nothing) Then
			dsDefault.Dispose()
		End If
	End Sub
	#End Region
	#Region "Initialize"
	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""


		' If Transaction is not yet set, check if we are in a 
		' transaction. The DeklaritTransaction object uses 
		' thread static storage to keep the transaction in
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			' Used when no transaction is set or the set one has no connection.
			Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
		
	End Sub
	#End Region
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmptOutcomeSelect5 As ReadWriteCommand
	Private ptOutcomeSelect5 As IDataReader
End Class
