' Opens forward-only readers over the xConfigurations table: one returns all rows ordered by key,
' the other returns only the rows whose key matches. Each Open call first runs init_reader. It
' disposes any previous data store, picks up a transaction from the thread's named data slot when
' needed, and builds a new SQL Server data store. Dispose closes the reader, then the connection,
' then the store, with each step in a Finally so later steps still run if an earlier one throws.
Option Strict On
Option Explicit On 
Option Compare Binary

Imports Deklarit.Data

Public Class xConfigurationsDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String
    
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As ReadWriteConnection
    Private cmxConfigurationsSelect5 As ReadWriteCommand
    Private xConfigurationsSelect5 As IDataReader

#Region " Initialization, Open, Dispose"
    Public Sub New()
    End Sub

    Private Overloads Sub init_reader()
        ' A store left from an earlier Open means that call's reader and connection are still
        ' held, so they are released before new ones are made.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()

        dsDefault = New Deklarit.Data.DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' The Open methods set this back to False once they go on to run a query, which tells
        ' Dispose there is a reader to close.
        m_Closed = True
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
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxConfigurationsSelect5 = connDefault.GetCommand("SELECT TM1.[ConfigurationKey], " & _
            "TM1.[ConfigurationValue], " & _
            "TM1.[ConfigurationPC] " & _
            "FROM [xConfigurations] TM1 WITH (NOLOCK) " & _
            "ORDER BY TM1.[ConfigurationKey] ", False)
        ' With no transaction the configured reader behavior is used; inside a transaction the
        ' reader runs with CommandBehavior.Default instead.
        xConfigurationsSelect5 = cmxConfigurationsSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, _
            Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        Open = xConfigurationsSelect5
    End Function

    Public Function OpenByConfigurationKey(ByVal configurationKey As String) As IDataReader
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxConfigurationsSelect5 = connDefault.GetCommand("SELECT TM1.[ConfigurationKey], " & _
            "TM1.[ConfigurationValue], " & _
            "TM1.[ConfigurationPC] " & _
            "FROM [xConfigurations] TM1 WITH (NOLOCK) " & _
            "WHERE TM1.[ConfigurationKey] = @ConfigurationKey " & _
            "ORDER BY TM1.[ConfigurationKey] ", False)
        ' The parameter is added only when the command's list is empty, so a command that already
        ' holds it is not given a second one before slot 0 is set.
        If cmxConfigurationsSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxConfigurationsSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ConfigurationKey", DbType.AnsiString, 50))
        End If
        cmxConfigurationsSelect5.SetParameter(0, configurationKey)

        xConfigurationsSelect5 = cmxConfigurationsSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, _
            Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        OpenByConfigurationKey = xConfigurationsSelect5
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' m_Closed keeps the reader from being closed twice, and a reader never opened is
                ' skipped.
                If Not m_Closed AndAlso _
                    Not xConfigurationsSelect5 Is Nothing Then
                    m_Closed = True
                    xConfigurationsSelect5.Close()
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

    Public Sub Close()
        Dispose()
    End Sub
    
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub
#End Region

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        ' A transaction already set is kept only while its connection is still present; otherwise
        ' the one stored for this thread, which may be Nothing, takes its place.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End Sub

End Class
