' Reads rows of the xAddresses table and deletes them by one foreign-key column, through a
' Deklarit DataStore and ReadWriteConnection. Every public Open or Delete call first runs
' init_reader. That call disposes whatever the previous call left open, resolves the transaction
' and builds a fresh DataStore. It then gets a connection for that transaction, runs one SQL
' statement and returns either the live IDataReader, kept in a field, or the ExecuteStmt result.
' So one instance holds at most one open reader: read it fully before the next call, then call
' Close or Dispose to release the reader, connection and data store.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Diagnostics
Imports Deklarit.IO.TextFile

Public Class xAddressesDataReader : Implements IDisposable

       ''' <summary>
       ''' Backing field for Transaction; every Open and Delete passes it to GetReadWriteConnection
       ''' and tests it to choose the reader's CommandBehavior.
       ''' </summary>
       Private daCurrentTransaction As IDbTransaction

	Private scmdbuf As String

	Private m_Disposed As Boolean 'use to detect redundant calls. Starts equal false.
	''' <summary>
	''' False only while a reader from an Open method may still need closing; init_reader and
	''' Dispose set it to True, and each Open method sets it to False.
	''' </summary>
	Private m_Closed As Boolean

	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection

	''' <summary>
	''' One command and reader pair shared by all Open methods, so each Open replaces the previous
	''' reader in these fields.
	''' </summary>
	Private cmxAddressesSelect11 As ReadWriteCommand
	Private xAddressesSelect11 As IDataReader

	''' <summary>
	''' Each Delete method has its own command field: 2 postcode, 3 address type, 4 state, 5 suburb,
	''' 6 country, 7 company.
	''' </summary>
	Private cmxAddressesDelete2 As ReadWriteCommand
	Private cmxAddressesDelete3 As ReadWriteCommand
	Private cmxAddressesDelete4 As ReadWriteCommand
	Private cmxAddressesDelete5 As ReadWriteCommand
	Private cmxAddressesDelete6 As ReadWriteCommand
	Private cmxAddressesDelete7 As ReadWriteCommand


	''' <summary>
	''' Nothing is built here; the data store is created afresh by init_reader on each Open or
	''' Delete call.
	''' </summary>
	Public Sub New()

	End Sub

	''' <summary>
	''' Tears down the previous call's reader, connection and data store, resolves the transaction,
	''' then builds a new DataStore; it leaves m_Closed True so a later Dispose ignores any stale
	''' reader reference.
	''' </summary>
	Private Sub init_reader()

		' After a Close the field still holds the disposed store, but Dispose then returns at once
		' because m_Disposed is already True.
		If Not dsDefault Is Nothing Then
			Dispose()
		End If

		Initialize()

           ' The same slot name is the one Initialize reads, so the store and the transaction
           ' lookup refer to the same thread-local slot.
           dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = false          'use to detect redundant calls. Starts equal false.
		m_Closed = true

	End Sub

       ''' <summary>
       ''' Set before calling Open or Delete; Initialize keeps a value whose Connection is still
       ''' set, and otherwise replaces it with the thread's slot value.
       ''' </summary>
       Public Property Transaction() As IDbTransaction
           Get
               Return daCurrentTransaction
           End Get
           Set(ByVal Value As IDbTransaction)
               daCurrentTransaction = Value
           End Set
       End Property

	''' <summary>
	''' Returns every row of xAddresses, all nine columns, ordered by AddressID.
	''' </summary>
	Public Function Open() As IDataReader

		init_reader()

		' Must follow init_reader, which sets m_Closed True; otherwise Dispose would not close
		' this reader.
		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           ' NOLOCK makes SQL Server read without shared locks, so the rows may include changes
           ' not yet committed.
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) ORDER BY TM1.[AddressID] ", False)
           ' Without a transaction the configured ReaderCommandBehavior applies; inside one,
           ' CommandBehavior.Default is used instead.
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		' The caller gets the same object held in xAddressesSelect11, so Close on this class
		' closes the caller's reader too.
		Open = xAddressesSelect11

	End Function

	Public Function OpenByAddressID(ByVal addressID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] = @AddressID ORDER BY TM1.[AddressID] ", False)
		' The parameter is added only when the command has none, so a command that already carries
		' it gets no duplicate; SetParameter then fills slot 0.
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
		End If

		' For example OpenByAddressID(42) binds 42 as Int64 to @AddressID and yields the rows
		' whose AddressID is 42.
		cmxAddressesSelect11.SetParameter(0, addressID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByAddressID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern as OpenByAddressID, filtering on CompanyID and still ordering by AddressID.
	''' </summary>
	Public Function OpenByCompanyID(ByVal companyID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] = @CompanyID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, companyID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByCompanyID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern, filtering on CountryID.
	''' </summary>
	Public Function OpenByCountryID(ByVal countryID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[CountryID] = @CountryID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, countryID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByCountryID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern, filtering on SuburbID.
	''' </summary>
	Public Function OpenBySuburbID(ByVal suburbID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[SuburbID] = @SuburbID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, suburbID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenBySuburbID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern, filtering on StateID.
	''' </summary>
	Public Function OpenByStateID(ByVal stateID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[StateID] = @StateID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, stateID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByStateID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern, filtering on AddressTypeID.
	''' </summary>
	Public Function OpenByAddressTypeID(ByVal addressTypeID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressTypeID] = @AddressTypeID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, addressTypeID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByAddressTypeID = xAddressesSelect11


	End Function

	''' <summary>
	''' Same pattern, filtering on PostcodeID.
	''' </summary>
	Public Function OpenByPostcodeID(ByVal postcodeID As Long) As IDataReader

		init_reader()

		m_Closed = false

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesSelect11 = connDefault.GetCommand("SELECT TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[PostcodeID] = @PostcodeID ORDER BY TM1.[AddressID] ", False)
		If cmxAddressesSelect11.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesSelect11.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
		End If

		cmxAddressesSelect11.SetParameter(0, postcodeID)
           xAddressesSelect11 = cmxAddressesSelect11.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

		OpenByPostcodeID = xAddressesSelect11


	End Function

	''' <summary>
	''' Deletes every xAddresses row with the given PostcodeID and returns ExecuteStmt's integer
	''' result; no reader is opened, so m_Closed stays True.
	''' </summary>
	Public Function DeleteByPostcodeID(ByVal postcodeID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           ' The connection stays open after the statement until Close, Dispose or the next call's
           ' init_reader closes it.
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete2 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [PostcodeID] = @PostcodeID", False)
		If cmxAddressesDelete2.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
		End If

		cmxAddressesDelete2.SetParameter(0, postcodeID)
		rowCount = cmxAddressesDelete2.ExecuteStmt()
		DeleteByPostcodeID = rowCount


	End Function

	''' <summary>
	''' Same pattern as DeleteByPostcodeID, on AddressTypeID.
	''' </summary>
	Public Function DeleteByAddressTypeID(ByVal addressTypeID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete3 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [AddressTypeID] = @AddressTypeID", False)
		If cmxAddressesDelete3.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
		End If

		cmxAddressesDelete3.SetParameter(0, addressTypeID)
		rowCount = cmxAddressesDelete3.ExecuteStmt()
		DeleteByAddressTypeID = rowCount


	End Function

	''' <summary>
	''' Same pattern, on StateID.
	''' </summary>
	Public Function DeleteByStateID(ByVal stateID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete4 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [StateID] = @StateID", False)
		If cmxAddressesDelete4.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
		End If

		cmxAddressesDelete4.SetParameter(0, stateID)
		rowCount = cmxAddressesDelete4.ExecuteStmt()
		DeleteByStateID = rowCount


	End Function

	''' <summary>
	''' Same pattern, on SuburbID.
	''' </summary>
	Public Function DeleteBySuburbID(ByVal suburbID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete5 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [SuburbID] = @SuburbID", False)
		If cmxAddressesDelete5.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
		End If

		cmxAddressesDelete5.SetParameter(0, suburbID)
		rowCount = cmxAddressesDelete5.ExecuteStmt()
		DeleteBySuburbID = rowCount


	End Function

	''' <summary>
	''' Same pattern, on CountryID.
	''' </summary>
	Public Function DeleteByCountryID(ByVal countryID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete6 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [CountryID] = @CountryID", False)
		If cmxAddressesDelete6.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
		End If

		cmxAddressesDelete6.SetParameter(0, countryID)
		rowCount = cmxAddressesDelete6.ExecuteStmt()
		DeleteByCountryID = rowCount


	End Function

	''' <summary>
	''' Same pattern, on CompanyID.
	''' </summary>
	Public Function DeleteByCompanyID(ByVal companyID As Long) As Integer

		init_reader()

		Dim rowCount As Integer = 0
           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
           cmxAddressesDelete7 = connDefault.GetCommand("DELETE FROM [xAddresses]  WHERE [CompanyID] = @CompanyID", False)
		If cmxAddressesDelete7.IDbCommand.Parameters.Count = 0 Then
			cmxAddressesDelete7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
		End If

		cmxAddressesDelete7.SetParameter(0, companyID)
		rowCount = cmxAddressesDelete7.ExecuteStmt()
		DeleteByCompanyID = rowCount


	End Function

	'IDisposable
	Public Sub Dispose() Implements IDisposable.Dispose
		' The flag makes repeat calls do nothing until Initialize clears it again.
		If Not m_Disposed Then
			Dim IsReaderStillOpen As Boolean
			m_Disposed = true					   'use to detect redundant calls. Starts equal false.
			Try
				' A reader is closed only if an Open method set m_Closed False and the field holds
				' a reader.
				IsReaderStillOpen = (Not m_Closed) And (Not (xAddressesSelect11 Is Nothing))
				If IsReaderStillOpen Then
					m_Closed = true
					xAddressesSelect11.Close()
				End If
			Finally
				' The nested Finally blocks close the connection and dispose the data store even
				' when closing the reader throws.
				Try

					If Not connDefault Is Nothing Then
						connDefault.Close()
					End If

				Finally
					' The data store is disposed but the field keeps its reference, which
					' init_reader later sees as non-Nothing.
					Cleanup()
				End Try
			End Try
		End If
	End Sub


	'This method shoud be called to close the opened xAddresses object data reader manually.
	Public Sub Close()
		' Same effect as Dispose; the instance stays usable, because the next Open or Delete
		' rebuilds everything through init_reader.
		Dispose()
	End Sub


	''' <summary>
	''' Disposes only the data store; the reader and connection are closed in Dispose before this
	''' runs.
	''' </summary>
	Protected Sub Cleanup()
		If Not dsDefault Is Nothing Then
			dsDefault.Dispose()
		End If
	End Sub


	''' <summary>
	''' Resets the flags for a new call; init_reader then sets m_Closed True once the store is
	''' built.
	''' </summary>
	Private Sub Initialize()
		m_Disposed = false          'use to detect redundant calls. Starts equal false.
		m_Closed = false
		scmdbuf = ""

		' OrElse short-circuits, so Transaction.Connection is read only when a transaction is set.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			' If the thread's slot is empty this gives Nothing, and the Open methods then use
			' Configuration.ReaderCommandBehavior.
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub


End Class
