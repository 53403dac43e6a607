' Opens forward-only readers over the xSalutation table, returning either every row or only the
' rows matching one SalutationID, sorted by SalutationID and read WITH (NOLOCK). Each Open call
' rebuilds its state through init_reader, which uses Initialize to pick up the thread's stored
' transaction when none with a connection is set. The transaction then supplies the connection for
' the query. Dispose closes the reader, then the connection, then the DataStore, each in a Finally
' so later steps still run if an earlier one throws.
Imports Deklarit.Data
Public Class xSalutationDataReader
	Implements IDisposable
#Region "DataReader"
	Public Sub New()
	End Sub
	Private Dim daCurrentTransaction As IDbTransaction
	Private Dim scmdbuf As String
	Private m_Disposed, m_Closed As Boolean
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmxSalutationSelect5 As ReadWriteCommand
	
	Private Sub init_reader()
		' Calling Open again disposes the previous reader, connection and store before new ones
		' are built.
		If dsDefault IsNot Nothing Then Dispose()
		Initialize()
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		m_Closed = True
	End Sub
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set (ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property
	Public Function Open() As IDataReader
        init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmxSalutationSelect5 = connDefault.GetCommand("SELECT TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1 WITH (NOLOCK) ORDER BY TM1.[SalutationID] ", False)
		' Without a transaction the configured reader behavior applies; inside a transaction
		' CommandBehavior.Default is used instead.
		xSalutationSelect5 = cmxSalutationSelect5.ExecuteReader(IIf((daCurrentTransaction Is Nothing), Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return xSalutationSelect5
	End Function
	
	Private Dim xSalutationSelect5 As IDataReader
	
	Public Function OpenBySalutationID(salutationID As Int64) As IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmxSalutationSelect5 = connDefault.GetCommand("SELECT TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1 WITH (NOLOCK) WHERE TM1.[SalutationID] = @SalutationID ORDER BY TM1.[SalutationID] ", False)
		' The parameter is added only when the command has none, so a command already carrying
		' @SalutationID does not get a second one.
		If cmxSalutationSelect5.IDbCommand.Parameters.Count = 0 Then
			cmxSalutationSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
		End If
		cmxSalutationSelect5.SetParameter(0, salutationID)
		xSalutationSelect5 = cmxSalutationSelect5.ExecuteReader(IIf((daCurrentTransaction Is Nothing), Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return xSalutationSelect5
	End Function
	
	Public Sub Dispose() Implements IDisposable.Dispose
		If Not m_Disposed Then
			m_Disposed = True
			Try
				' init_reader sets m_Closed True and Open sets it False, so the reader is closed
				' only after an Open call.
				If Not (m_Closed OrElse xSalutationSelect5 Is Nothing) Then
					m_Closed = True
					xSalutationSelect5.Close()
				End If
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
		Dispose()
	End Sub
	
	Protected Sub Cleanup()
		If dsDefault IsNot Nothing Then dsDefault.Dispose()
	End Sub
#End Region
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' A set Transaction whose Connection is not Nothing is kept; otherwise it is replaced by
        ' the thread slot value, which may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
