''' <summary>
''' Reads the MachineID, MachineName and MachineActive columns of ptMachine, ordered by MachineID,
''' either for every row or for one ID, and returns the open data reader. Each open rebuilds its
''' DataStore, first releasing the store, connection and reader from any earlier open. A transaction
''' set on the property is used; if none is set or its Connection is Nothing, one is taken from the
''' thread's named data slot. The caller reads from the returned reader, then calls Close or Dispose
''' to release it.
''' </summary>
Public Class ptMachineDataReader
	Implements IDisposable


	Private daCurrentTransaction As System.Data.IDbTransaction

	Private scmdbuf As String

	Private m_Disposed As Boolean
	Private m_Closed As Boolean


	Private dsDefault As Deklarit.Data.DataStore
	Private connDefault As Deklarit.Data.ReadWriteConnection
	Private cmptMachineSelect5 As Deklarit.Data.ReadWriteCommand
	Private ptMachineSelect5 As System.Data.IDataReader

	Private Sub init_reader()
		' A store left from an earlier open is released through Dispose before it is replaced.
		If Not dsDefault Is Nothing Then Dispose()
		Initialize()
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
	Public Function Open() As System.Data.IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptMachineSelect5 = connDefault.GetCommand("SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1 WITH (NOLOCK) ORDER BY TM1.[MachineID] ", False)
		' With a transaction, CommandBehavior.Default is used; without one, the configured reader
		' behavior applies.
		ptMachineSelect5 = cmptMachineSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return ptMachineSelect5
	End Function
	Public Function OpenByMachineID(ByVal machineID As Long) As System.Data.IDataReader
		init_reader()
		m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmptMachineSelect5 = connDefault.GetCommand("SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1 WITH (NOLOCK) WHERE TM1.[MachineID] = @MachineID ORDER BY TM1.[MachineID] ", False)
		' The Int64 parameter is added only when the command has none, so it is never added twice.
		If cmptMachineSelect5.IDbCommand.Parameters.Count = 0 Then cmptMachineSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
		cmptMachineSelect5.SetParameter(0, machineID)
		ptMachineSelect5 = cmptMachineSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return ptMachineSelect5
	End Function


	Public Sub Dispose() Implements IDisposable.Dispose
		' Close and init_reader both call this, and the flag makes repeated calls do nothing.
		If Not m_Disposed Then
			m_Disposed = True
			Try
				' m_Closed is set before Close, so a reader whose Close throws is not closed
				' again.
				If Not m_Closed AndAlso Not ptMachineSelect5 Is Nothing Then
					m_Closed = True
					ptMachineSelect5.Close()
				End If
			Finally
				' The nested Finally blocks still close the connection and dispose the store if
				' closing the reader throws.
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

	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		' If the slot is empty, GetData returns Nothing and Transaction stays Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then ' Set Transaction from thread context
			Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
		End If
	End Sub

End Class
