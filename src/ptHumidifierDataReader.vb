''' <summary>
''' Opens forward-only readers over the ptHumidifier table, returning either every row or just the
''' row with one HumidifierID, sorted by HumidifierID and read WITH (NOLOCK). Each Open call runs
''' init_reader first, which disposes any earlier store, connection and reader, lets Initialize take
''' a transaction from the thread's named data slot, and then builds a new DataStore. The returned
''' reader stays owned by this object: Close or Dispose shuts the reader, then the connection, then
''' the store, and each step runs even if an earlier one throws.
''' </summary>
Public Class ptHumidifierDataReader
	Implements IDisposable

#Region "Variable declarations"
	Private daCurrentTransaction As IDbTransaction
	Private scmdbuf As String
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private dsDefault As Deklarit.Data.DataStore
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private cmptHumidifierSelect5 As Deklarit.Data.ReadWriteCommand
	Private ptHumidifierSelect5 As IDataReader
#End Region

#Region "Initialization"
	Public Sub New()
	End Sub

	Private Sub init_reader()
		' A second Open call disposes the previous store, so a reader returned by the earlier call
		' is closed.
		If Not dsDefault Is Nothing Then Dispose()
		Initialize()
		dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		m_Disposed = False
		m_Closed = True
	End Sub
#End Region

	Public Property Transaction() As IDbTransaction
		Get
			Transaction = daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property


#Region ""
	Public Function Open() As IDataReader
		init_reader()

		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptHumidifierSelect5 = connDefault.GetCommand("SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1 WITH (NOLOCK) ORDER BY TM1.[HumidifierID] ", False)
		' Outside a transaction the configured ReaderCommandBehavior is used; inside one,
		' CommandBehavior.Default is used instead.
		ptHumidifierSelect5 = cmptHumidifierSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, _
			Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		Open = ptHumidifierSelect5
	End Function

	Public Function OpenByHumidifierID(ByVal humidifierID As Long) As IDataReader
		init_reader()

		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptHumidifierSelect5 = connDefault.GetCommand("SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1 WITH (NOLOCK) WHERE TM1.[HumidifierID] = @HumidifierID ORDER BY TM1.[HumidifierID] ", False)
		' The parameter is added only when the command has none, so a command that already carries
		' it is reused and only its value at index 0 is set.
		If cmptHumidifierSelect5.IDbCommand.Parameters.Count = 0 Then
			cmptHumidifierSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
		End If
		cmptHumidifierSelect5.SetParameter(0, humidifierID)
		ptHumidifierSelect5 = cmptHumidifierSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, _
			Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByHumidifierID = ptHumidifierSelect5
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		' The m_Disposed flag makes repeated Dispose or Close calls do nothing until the next Open
		' resets it.
		If m_Disposed = False Then
			m_Disposed = True
			Try
				If m_Closed = False AndAlso ptHumidifierSelect5 Is Nothing = False Then
					m_Closed = True
					ptHumidifierSelect5.Close()
				End If
			Finally
				Try
					If connDefault Is Nothing = False Then connDefault.Close()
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
		If dsDefault Is Nothing = False Then dsDefault.Dispose()
	End Sub
#End Region


#Region " Initialize "
	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		' A transaction whose Connection is Nothing counts as finished and is replaced by the
		' value in the thread's named slot, which may itself be Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then Transaction = Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
	End Sub
#End Region

End Class
