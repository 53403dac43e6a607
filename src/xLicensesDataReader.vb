' Reads rows of the xLicenses table (key, value and date, ordered by key) through a Deklarit
' DataStore and returns an open IDataReader. Each Open call first disposes any earlier store
' through init_reader, picks up the thread's transaction if needed, and builds a fresh store. The
' reader is also kept in a field, so Dispose or Close must be called to close it, then the
' connection, then the store.
Option Strict Off
Option Explicit On

Imports Deklarit.Data
Imports System.Data

Public Class xLicensesDataReader
	Implements IDisposable
'DbReader created on [DeKLARIT Database],[dbo].[xLicenses].

	Private daCurrentTransaction As IDbTransaction
	Private scmdbuf As String

	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private dsDefault As Deklarit.Data.DataStore
	Private connDefault as Deklarit.Data.ReadWriteConnection
	Private cmxLicensesSelect5 as Deklarit.Data.ReadWriteCommand
	Private xLicensesSelect5 As System.Data.IDataReader

	Sub New()
	End Sub

	Private Sub init_reader()
		' Reopening the same instance first releases the previous reader, connection and store.
		' Initialize then clears m_Disposed so that the next Dispose runs again.
		If Not dsDefault Is Nothing Then Dispose()

		Initialize()

		dsDefault = new Deklarit.Data.DataStore(new Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = false
		m_Closed = true

	End Sub

	Public Property Transaction() As IDbTransaction
		Get
			Return daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property

	Public Function Open() As IDataReader
		Dim tmpReader As IDataReader

		init_reader()
		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		cmxLicensesSelect5 = connDefault.GetCommand("SELECT TM1.[LicenseKey], TM1.[LicenseValue], TM1.[LicenseDate] FROM [xLicenses] TM1 WITH (NOLOCK) " &  "ORDER BY TM1.[LicenseKey] " , false)
		' Without a transaction the configured reader behavior is used. Inside a transaction,
		' CommandBehavior.Default is passed instead.
		tmpReader = cmxLicensesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		xLicensesSelect5 = tmpReader
		Open = tmpReader
	End Function

	Public Function OpenByLicenseKey(ByVal licenseKey As String) As IDataReader
		Dim tmpReader As IDataReader

		init_reader()
		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		cmxLicensesSelect5 = connDefault.GetCommand("SELECT TM1.[LicenseKey], TM1.[LicenseValue], TM1.[LicenseDate] FROM [xLicenses] TM1 WITH (NOLOCK) " & "WHERE TM1.[LicenseKey] = @LicenseKey " &  "ORDER BY TM1.[LicenseKey] " , false)
		' The parameter is added only when the command has none, so it is never added twice.
		If cmxLicensesSelect5.IDbCommand.Parameters.Count = 0 then
			cmxLicensesSelect5.IDbCommand.Parameters.Add( _
				dsDefault.GetDbParameter("@LicenseKey", DbType.AnsiString, 250))
		End If
		' Index 0 is the @LicenseKey parameter, which is compared as an AnsiString of up to 250
		' characters.
		cmxLicensesSelect5.SetParameter(0, licenseKey)
		tmpReader = cmxLicensesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		xLicensesSelect5 = tmpReader
		OpenByLicenseKey = tmpReader
	End Function

	                #Region "IDisposable Members"
    Public Sub Dispose() Implements IDisposable.Dispose

		' m_Disposed makes repeated calls do nothing. The nested finally blocks make sure the
		' connection is closed and the store is disposed even if closing the reader throws.
		if not m_Disposed then
			m_Disposed = true
			try
				if not m_Closed andalso xLicensesSelect5 IsNot Nothing then
					m_Closed = True
					xLicensesSelect5.Close()
				end if
			finally
				try
					If Not connDefault Is Nothing Then connDefault.Close()
				finally
					Cleanup()
				end try
			end try
		end if

    End Sub
                #End Region

    Public Sub Close()
        Dispose()
    End Sub

	Protected Sub Cleanup()

		If Not dsDefault Is Nothing Then dsDefault.Dispose()

	End Sub
	Private Sub Initialize()
		m_Disposed = false
		m_Closed = false
		scmdbuf = ""
		' A transaction whose connection is Nothing is replaced by the value in the thread's named
		' slot, which may itself be Nothing.
		if (Transaction is nothing OrElse Transaction.Connection is nothing) then
			Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		end if

	End Sub

End Class
