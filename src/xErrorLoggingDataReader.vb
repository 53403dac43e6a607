' Reads and deletes rows of the xErrorLogging SQL Server table through a Deklarit DataStore. Each
' Open method and DeleteByUserID first calls init_reader, which releases the previous store, takes
' a transaction from the thread's named data slot when none is usable, and builds a fresh
' DataStore. It then gets a connection bound to that transaction and runs one command. Readers are
' returned still open, so the caller must call Close or Dispose, which closes the reader, then the
' connection, then disposes the store.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Deklarit.Data
Imports System.Threading

Public Class xErrorLoggingDataReader
    Implements IDisposable
    Dim daCurrentTransaction As System.Data.IDbTransaction
    Private scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Dim dsDefault As DataStore
    Dim connDefault As ReadWriteConnection
    Dim cmxErrorLoggingSelect6 As ReadWriteCommand
    ''' <summary>
    ''' Kept so Dispose can close the reader handed to the caller.
    ''' </summary>
    Dim xErrorLoggingSelect6 As System.Data.IDataReader
    Dim cmxErrorLoggingDelete2 As ReadWriteCommand

    Private Sub init_reader()
        ' Releases the previous reader, connection and store, so one instance holds at most one
        ' open reader at a time.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' True means no open reader. The Open methods set it to False, while DeleteByUserID leaves
        ' it True so Dispose skips closing a reader.
        m_Closed = True
    End Sub

    ''' <summary>
    ''' Set this before calling Open to run inside a caller's transaction; otherwise Initialize
    ''' fills it from the thread's data slot.
    ''' </summary>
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
        cmxErrorLoggingSelect6 = connDefault.GetCommand("SELECT TM1.[LogId], TM1.[LogDescription], TM1.[LogDate], TM1.[UserID] FROM [xErrorLogging] TM1 WITH (NOLOCK) ORDER BY TM1.[LogId] ", False)
        ' Inside a transaction the reader uses CommandBehavior.Default; without one it uses the
        ' configured behavior.
        xErrorLoggingSelect6 = cmxErrorLoggingSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, DeklaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xErrorLoggingSelect6
    End Function
    Public Function OpenByLogId(ByVal logId As Long) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxErrorLoggingSelect6 = connDefault.GetCommand("SELECT TM1.[LogId], TM1.[LogDescription], TM1.[LogDate], TM1.[UserID] FROM [xErrorLogging] TM1 WITH (NOLOCK) WHERE TM1.[LogId] = @LogId ORDER BY TM1.[LogId] ", False)
        ' The parameter is added only when the command has none, so it is never duplicated;
        ' SetParameter(0, ...) relies on it sitting at index 0.
        If (cmxErrorLoggingSelect6.IDbCommand.Parameters.Count = 0) Then
            cmxErrorLoggingSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@LogId", DbType.Int64))
        End If
        cmxErrorLoggingSelect6.SetParameter(0, logId)
        xErrorLoggingSelect6 = cmxErrorLoggingSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, DeklaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xErrorLoggingSelect6
    End Function

    ''' <summary>
    ''' Several rows can match one user, and they come back ordered by LogId; no match yields an
    ''' empty reader.
    ''' </summary>
    Public Function OpenByUserID(ByVal userID As Long) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxErrorLoggingSelect6 = connDefault.GetCommand("SELECT TM1.[LogId], TM1.[LogDescription], TM1.[LogDate], TM1.[UserID] FROM [xErrorLogging] TM1 WITH (NOLOCK) WHERE TM1.[UserID] = @UserID ORDER BY TM1.[LogId] ", False)
        If (cmxErrorLoggingSelect6.IDbCommand.Parameters.Count = 0) Then
            cmxErrorLoggingSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        cmxErrorLoggingSelect6.SetParameter(0, userID)
        xErrorLoggingSelect6 = cmxErrorLoggingSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, DeklaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xErrorLoggingSelect6
    End Function

    Public Function DeleteByUserID(ByVal userID As Long) As Integer
        init_reader()
        Dim RcII as Integer = 0
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxErrorLoggingDelete2 = connDefault.GetCommand("DELETE FROM [xErrorLogging]  WHERE [UserID] = @UserID", False)
        If (cmxErrorLoggingDelete2.IDbCommand.Parameters.Count = 0) Then
            cmxErrorLoggingDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        cmxErrorLoggingDelete2.SetParameter(0, userID)
        ' ExecuteStmt's result is returned unchanged to the caller.
        RcII = cmxErrorLoggingDelete2.ExecuteStmt
        Return RcII
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed is set first, so repeated Dispose or Close calls do nothing.
        If Not Me.m_Disposed Then
            Me.m_Disposed = True
            ' Each step sits in a Finally, so a failure closing the reader still closes the
            ' connection, and both still dispose the store.
            Try
                If Not Me.m_Closed AndAlso Not Me.xErrorLoggingSelect6 Is Nothing Then
                    Me.m_Closed = True
                    Me.xErrorLoggingSelect6.Close()
                End If
            Finally
                Try
                    If Not Me.connDefault Is Nothing Then Me.connDefault.Close()
                Finally
                    Me.Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Me.Dispose()
    End Sub

    Protected Sub Cleanup()
        If Not Me.dsDefault Is Nothing Then Me.dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        Me.m_Disposed = False
        Me.m_Closed = False
        Me.scmdbuf = ""
        ' A transaction whose Connection is Nothing is no longer usable, so it is replaced by the
        ' one stored in the thread slot.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
