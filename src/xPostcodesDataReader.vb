' Reads the xPostcodes table as a forward-only IDataReader, returning either every row ordered by
' PostcodeID or the rows matching one PostcodeID. Each Open call first releases any earlier
' reader, connection and store through Dispose, then builds a new DataStore, takes a connection
' tied to the current transaction and runs a fixed SQL command. The transaction comes from the
' Transaction property or, if that has none usable, from a named thread data slot. The caller
' reads the returned reader, then calls Close or Dispose here, which closes the reader, then the
' connection, then the store.
Option Strict On
Option Explicit On

Imports System.Data
Imports Deklarit.Data

Public Class xPostcodesDataReader
    Implements IDisposable
#Region " Component Designer generated code "

    Private daCurrentTransaction As IDbTransaction
    Dim scmdbuf As String
    ''' <summary>
    ''' Set at the start of Dispose, so later calls to Dispose do nothing until init_reader clears
    ''' it again.
    ''' </summary>
    Private m_Disposed As Boolean
    ''' <summary>
    ''' True means no reader from this object needs closing.
    ''' </summary>
    Private m_Closed As Boolean


    Sub New()
    End Sub

    'Instantiate components for the connection defined for this class.
    'Instantiate open the result set as needed
    Dim dsDefault As DataStore
    Dim connDefault As ReadWriteConnection
    Dim cmxPostcodesSelect5 As ReadWriteCommand
    Dim xPostcodesSelect5 As IDataReader


    Private Sub init_reader()
        ' Calling Open twice on one instance releases the first reader and store before the second
        ' is built.
        If dsDefault IsNot Nothing Then Dispose()
        Initialize()

        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Cleared after Initialize so a later Close really runs Dispose; m_Closed stays True until
        ' a command executes.
        m_Disposed = False
        m_Closed = True

    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    ' SELECT statement for method xPostcodesSelect5
    Const cmdxPostcodesSelect5 As String = _
        "SELECT TM1.[PostcodeID], " + _
               "TM1.[PostcodeNumber] " + _
        "FROM [xPostcodes] TM1 WITH (NOLOCK) " + _
        "ORDER BY TM1.[PostcodeID] "


    Public Function Open() As IDataReader

        init_reader()

        m_Closed = False

        ' Configuration.ReaderCommandBehavior applies only without a transaction; inside one,
        ' CommandBehavior.Default is used.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Initialize command for method xPostcodesSelect5
        cmxPostcodesSelect5 = connDefault.GetCommand( _
            cmdxPostcodesSelect5, False)

        ' Create datareader method for xPostcodesSelect5
        xPostcodesSelect5 = cmxPostcodesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        Return xPostcodesSelect5
    End Function


    ' SELECT statement for method xPostcodesSelectByPostcodeID
    Const cmdxPostcodesSelectByPostcodeID As String = _
        "SELECT TM1.[PostcodeID], " + _
               "TM1.[PostcodeNumber] " + _
        "FROM [xPostcodes] TM1 WITH (NOLOCK) " + _
        "WHERE TM1.[PostcodeID] = @PostcodeID " + _
        "ORDER BY TM1.[PostcodeID] "

    Public Function OpenByPostcodeID(ByVal postcodeID As Long) As IDataReader

        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Initialize command for method xPostcodesSelectByPostcodeID
        cmxPostcodesSelect5 = connDefault.GetCommand( _
            cmdxPostcodesSelectByPostcodeID, False)

        ' Add parameters for method xPostcodesSelectByPostcodeID 
        If cmxPostcodesSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxPostcodesSelect5.IDbCommand.Parameters.Add( _
            dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
        End If
        cmxPostcodesSelect5.SetParameter(0, postcodeID)

        ' Create datareader method for xPostcodesSelectByPostcodeID
        xPostcodesSelect5 = cmxPostcodesSelect5.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        Return xPostcodesSelect5
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not (m_Closed _
                    OrElse xPostcodesSelect5 Is Nothing) Then
                    m_Closed = True
                    xPostcodesSelect5.Close()
                End If
            Finally
                ' Nested Finally blocks make the connection close and store disposal run even if
                ' closing the reader throws.
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try

        End If
    End Sub

    Public Sub Close()
        ' Close/Dispose pattern pointing at IDisposable
        Dispose()
    End Sub

    ''' <summary>
    ''' The field is not cleared, so the next init_reader still sees a store and calls Dispose,
    ''' which returns at once because m_Disposed is True.
    ''' </summary>
    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

#End Region

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""

        ' A transaction whose Connection is Nothing is replaced by whatever the thread slot holds,
        ' which may itself be Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then Me.Transaction = _
                CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)

    End Sub

End Class
