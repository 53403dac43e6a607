' Reads rows of the xDefaults table through a Deklarit DataStore, either every row or the row with
' one DefaultID, ordered by DefaultID. Each Open call disposes any earlier store, takes the
' thread's transaction from a named data slot when needed, and builds a new store. The caller
' reads the returned reader, then calls Close or Dispose, which closes the reader, then the
' connection, then disposes the store.
Option Strict Off
Imports Deklarit.Data

Public Class xDefaultsDataReader
	Implements IDisposable

	Private Sub init_reader()
		If dsDefault IsNot Nothing Then Dispose()
		Initialize()
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		' Marked closed until a reader exists, so Dispose before any Open skips closing a reader.
		m_Closed = True

	End Sub

	Private daCurrentTransaction As IDbTransaction
	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	Dim scmdbuf As String
	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmxDefaultsSelect5 As ReadWriteCommand
	Private xDefaultsSelect5 As IDataReader

	Public Function Open() As IDataReader
		init_reader()
		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmxDefaultsSelect5 = connDefault.GetCommand( _
		  "SELECT" & _
		  " TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] " & _
		  "FROM [xDefaults] TM1 WITH (NOLOCK) " & _
		  "ORDER BY" & _
		  " TM1.[DefaultID] ", False)

		' Outside a transaction the configured reader behavior is used; inside one,
		' CommandBehavior.Default.
		xDefaultsSelect5 = cmxDefaultsSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return (xDefaultsSelect5)

	End Function

	Public Function OpenByDefaultID(ByVal defaultID As Long) As IDataReader
		init_reader()
		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		cmxDefaultsSelect5 = connDefault.GetCommand( _
		  "SELECT" & _
		  " TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] " & _
		  "FROM [xDefaults] TM1 WITH (NOLOCK) " & _
		  "WHERE" & _
		  " TM1.[DefaultID] = @DefaultID " & _
		  "ORDER BY" & _
		  " TM1.[DefaultID] ", False)

		' The parameter is added only when the command has none, then set at position 0.
		If cmxDefaultsSelect5.IDbCommand.Parameters.Count = 0 Then _
		  cmxDefaultsSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DefaultID", DbType.Int64))
		cmxDefaultsSelect5.SetParameter(0, defaultID)
		xDefaultsSelect5 = cmxDefaultsSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		Return (xDefaultsSelect5)

	End Function

#Region "IDisposable"

	Public Sub Dispose() Implements IDisposable.Dispose
		If Not m_Disposed Then
			m_Disposed = True
			Try
				' The nested Finally blocks still close the connection and dispose the store if
				' closing the reader throws.
				If Not m_Closed AndAlso xDefaultsSelect5 IsNot Nothing Then
					m_Closed = True
					xDefaultsSelect5.Close()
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

#Region "Initialization"

	Private Sub Initialize()
		m_Disposed = False
		m_Closed = False
		scmdbuf = ""
		' A transaction whose connection is gone is replaced by the thread slot's value, which may
		' be Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

#End Region

End Class
