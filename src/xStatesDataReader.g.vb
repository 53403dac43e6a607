Imports Deklarit.Data
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Threading

Public Class xStatesDataReader
	Inherits Object
	Implements IDisposable

    Private daCurrentTransaction As IDbTransaction
	Private scmdbuf As String

	Private m_Disposed As Boolean
	Private m_Closed As Boolean

	Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxStatesSelect5 As ReadWriteCommand
    Private xStatesSelect5 As IDataReader


    Private Sub init_reader()
        If Not (dsDefault Is Nothing) Then
            Dispose()
            xStatesSelect5 = Nothing
            connDefault = Nothing
        End If
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, _
          "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Function Open() As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxStatesSelect5 = connDefault.GetCommand( _
            "SELECT TM1.[StateID], " & _
            "TM1.[StateName] " & _
            "FROM [xStates] TM1 WITH (NOLOCK) " & _
            "ORDER BY TM1.[StateID] " _
            , False _
        )
         xStatesSelect5 = cmxStatesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        
        Return xStatesSelect5
    End Function

    Public Function OpenByStateID(ByVal stateID As Long) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxStatesSelect5 = connDefault.GetCommand( _
            "SELECT TM1.[StateID], " & _
            "TM1.[StateName] " & _
            "FROM [xStates] TM1 WITH (NOLOCK) " & _
            "WHERE TM1.[StateID] = @StateID " & _
            "ORDER BY TM1.[StateID] " _
            , False _
        )
        If (cmxStatesSelect5.IDbCommand.Parameters.Count = 0) Then 
            cmxStatesSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
        End If 
        cmxStatesSelect5.SetParameter(0, stateID)

        xStatesSelect5 = cmxStatesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        Return xStatesSelect5
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True

            Try
                If m_Closed = False AndAlso Not (xStatesSelect5 Is Nothing) Then
                    m_Closed = True
                    xStatesSelect5.Close()
                End If
            Finally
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

    Protected Sub Cleanup()
        If Not (dsDefault Is Nothing) Then
            dsDefault.Dispose()
        End If
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


    Public Property Transaction() As System.Data.IDbTransaction
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
        Get
            Return daCurrentTransaction
        End Get
    End Property

End Class
