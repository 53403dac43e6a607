' Reads rows of the xCompanies table through a forward-only data reader, either all rows or only
' those matching a company ID or a company type ID, and deletes rows by company type ID. Every
' public method first calls init_reader, which releases the previous call's resources, takes a
' transaction from a named thread data slot when none is usable, and builds a fresh DataStore. The
' Open methods return the live reader, which this instance still holds, so the caller must call
' Close or Dispose to release the reader, connection and store. Rows are selected WITH (NOLOCK)
' and ordered by CompanyID.
Imports Deklarit.Data
Imports System.Threading


Public Class xCompaniesDataReader
	Implements IDisposable

	Private daCurrentTransaction As System.Data.IDbTransaction

	Private m_Disposed As Boolean
	Private m_Closed As Boolean
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmxCompaniesSelect6 As ReadWriteCommand
	Private xCompaniesSelect6 As System.Data.IDataReader
	Private cmxCompaniesDelete2 As ReadWriteCommand

	Private Sub init_reader()

		' On a reused instance, this releases the reader, connection and store from the previous
		' call before new ones are created.
		If Not dsDefault Is Nothing Then Dispose()

		Initialize()


		dsDefault = new DataStore(new SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		m_Disposed = False
		' Marks no reader as open, so a Dispose before any reader exists skips closing one; the
		' Open methods then set it back to False.
		m_Closed = True

	End Sub

	Public Property Transaction() As System.Data.IDbTransaction 
	  Get 
		 Return daCurrentTransaction 
	  End Get 
	  Set (ByVal daTransaction As System.Data.IDbTransaction) 
		 daCurrentTransaction = daTransaction 
	  End Set 
	End Property


	Private scmdbuf As String ' SQL statement

	Public Function Open() As System.Data.IDataReader

		init_reader()

		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		
		cmxCompaniesSelect6 = connDefault.GetCommand("SELECT TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName], TM1.[CompanyABN], TM1.[CompanyDate], TM1.[CompanyIsActive], TM1.[CompanyNote], TM1.[CompanyWebsite], TM1.[CompanyTypeID] FROM [xCompanies] TM1 WITH (NOLOCK) ORDER BY TM1.[CompanyID] ", False)

		' Outside a transaction, the configured reader behaviour is used; inside one,
		' CommandBehavior.Default is used instead.
		xCompaniesSelect6 = cmxCompaniesSelect6.ExecuteReader(CType(iif(daCurrentTransaction Is Nothing, DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

		return xCompaniesSelect6

	End Function


	Public Function OpenByCompanyID(companyID As Int64) As System.Data.IDataReader

		init_reader()

		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		
		cmxCompaniesSelect6 = connDefault.GetCommand("SELECT TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName], TM1.[CompanyABN], TM1.[CompanyDate], TM1.[CompanyIsActive], TM1.[CompanyNote], TM1.[CompanyWebsite], TM1.[CompanyTypeID] FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] = @CompanyID ORDER BY TM1.[CompanyID] ", False)

		' Add 1 db arguments to the command;
		if cmxCompaniesSelect6.IDbCommand.Parameters.Count = 0 then
			cmxCompaniesSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", System.Data.DbType.Int64))
		End if
		cmxCompaniesSelect6.SetParameter(0, companyID)

		xCompaniesSelect6 = cmxCompaniesSelect6.ExecuteReader(CType(iif(daCurrentTransaction Is Nothing, DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

		return xCompaniesSelect6

	End Function


	Public Function OpenByCompanyTypeID(companyTypeID As Int64) As System.Data.IDataReader

		init_reader()

		m_Closed = False

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		
		cmxCompaniesSelect6 = connDefault.GetCommand("SELECT TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName], TM1.[CompanyABN], TM1.[CompanyDate], TM1.[CompanyIsActive], TM1.[CompanyNote], TM1.[CompanyWebsite], TM1.[CompanyTypeID] FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyTypeID] = @CompanyTypeID ORDER BY TM1.[CompanyID] ", False)

		' Add 1 db arguments to the command;
		if cmxCompaniesSelect6.IDbCommand.Parameters.Count = 0 then
			cmxCompaniesSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyTypeID", System.Data.DbType.Int64))
		End if
		cmxCompaniesSelect6.SetParameter(0, companyTypeID)

		xCompaniesSelect6 = cmxCompaniesSelect6.ExecuteReader(CType(iif(daCurrentTransaction Is Nothing, DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

		return xCompaniesSelect6

	End Function


	''' <summary>
	''' Unlike the Open methods, m_Closed stays True here, so a later Dispose closes only the
	''' connection and store. The result is the count that ExecuteStmt reports.
	''' </summary>
	Public Function DeleteByCompanyTypeID(companyTypeID As Int64) As Integer

		init_reader()

		Dim rowsAffected As Integer = 0

		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		
		cmxCompaniesDelete2 = connDefault.GetCommand("DELETE FROM [xCompanies]  WHERE [CompanyTypeID] = @CompanyTypeID", False)

		' Add 1 db arguments to the command;
		if cmxCompaniesDelete2.IDbCommand.Parameters.Count = 0 then
			cmxCompaniesDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyTypeID", System.Data.DbType.Int64))
		End if
		cmxCompaniesDelete2.SetParameter(0, companyTypeID)

		rowsAffected = cmxCompaniesDelete2.ExecuteStmt()

		return rowsAffected

	End Function


	Public Sub Dispose() Implements IDisposable.Dispose

		'Ensure object can only be disposed once
		If Not m_Disposed = True Then
			m_Disposed = True

			' The nested Finally blocks keep the order reader, then connection, then store, and
			' still run Cleanup if closing the reader or connection throws.
			Try
				'Close datareader if it is still open;
				If Not m_Closed = True AndAlso Not xCompaniesSelect6 Is Nothing Then
				
					m_Closed = True
					xCompaniesSelect6.Close()
				
				End If
			Finally
				Try
					If Not connDefault Is Nothing Then connDefault.Close()
				Finally
					Cleanup()
				End Try
			End Try
		End If

	End Sub

	' Close, just a wrapper
	Public Sub Close()
		Dispose()
	End Sub

	Protected Sub Cleanup()	

		' dsDefault stays assigned after disposal, so the next init_reader calls Dispose again,
		' which the m_Disposed flag turns into a no-op.
		If Not dsDefault Is Nothing Then dsDefault.Dispose()
	End Sub

	Private Sub Initialize()

		m_Disposed = False
		m_Closed = False

		scmdbuf = ""

		' A transaction whose Connection is Nothing is treated as finished and is replaced by the
		' one stored in the thread's named slot, which may itself be Nothing.
		If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
			Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If

	End Sub

 End Class
