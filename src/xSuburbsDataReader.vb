Imports System
Imports System.Data
Imports Deklarit
Imports Deklarit.Data
Public Class xSuburbsDataReader
    Implements IDisposable

    ' Transaction
    Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
    Private daCurrentTransaction As System.Data.IDbTransaction
    ' Transaction
    Private scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    ' xSuburbs
    Private cmxSuburbsSelect5 As ReadWriteCommand
    Private xSuburbsSelect5 As IDataReader
    ' xSuburbs
    ' Automatically generate this method at design time:
    Private Sub init_reader()
        ' File automatically generated at design time from reader definition
        ' Don't modify the file since the contents will be overwritten at design time
        ' If you need to make any changes, include them at design time
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub
    ' Automatically generate this method at design time:
    Public Function Open() As System.Data.IDataReader
        ' Each Open builds a new data store. A transaction set before Open is kept.
        If Not m_Disposed AndAlso Not (dsDefault Is Nothing) Then Dispose()
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' xSuburbs - Read
        cmxSuburbsSelect5 = connDefault.GetCommand("SELECT TM1.[SuburbID], TM1.[SuburbName] FROM [xSuburbs] TM1 WITH (NOLOCK) ORDER BY TM1.[SuburbID] ", False)
        ' Inside a transaction the default behavior replaces the configured one, because the
        ' connection belongs to that transaction.
        xSuburbsSelect5 = cmxSuburbsSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xSuburbsSelect5
    End Function
    ' Automatically generate this code at design time:
    Public Function OpenBySuburbID(ByVal suburbID As Long) As System.Data.IDataReader
        If Not m_Disposed AndAlso Not (dsDefault Is Nothing) Then Dispose()
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' xSuburbs - Read
        cmxSuburbsSelect5 = connDefault.GetCommand("SELECT TM1.[SuburbID], TM1.[SuburbName] FROM [xSuburbs] TM1 WITH (NOLOCK) WHERE TM1.[SuburbID] = @SuburbID ORDER BY TM1.[SuburbID] ", False)
        ' The parameter is added only when the command has none, so it is never added twice. The
        ' value is then set by position 0.
        If cmxSuburbsSelect5.IDbCommand.Parameters.Count = 0 Then cmxSuburbsSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
        cmxSuburbsSelect5.SetParameter(0, suburbID)
        xSuburbsSelect5 = cmxSuburbsSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xSuburbsSelect5
    End Function
    'Dispose
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs once. A second Dispose or Close does nothing.
        If Not (m_Disposed) Then
            m_Disposed = True
            Try
                If (Not (m_Closed)) AndAlso Not (xSuburbsSelect5 Is Nothing) Then
                    m_Closed = True
                    xSuburbsSelect5.Close()
                End If
            Finally
                ' Nested Finally blocks close the connection and dispose the data store even when
                ' closing the reader throws.
                Try
                    If Not (connDefault Is Nothing) Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub
    'Close
    Public Sub Close()
        Dispose()
    End Sub
    'Cleanup
    Protected Sub Cleanup()
        ' Tidying up code here
        If Not (dsDefault Is Nothing) Then dsDefault.Dispose()
    End Sub
    'Initialize
    Private Sub Initialize()
        ' Automatically generated at design time
        m_Disposed = False
        m_Closed = False
        ' Automatically generated at design time
        scmdbuf = ""
        ' Transaction
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' Only when no transaction was set, take the one stored in the calling thread's named
            ' data slot, so the reader joins that thread's current transaction.
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
        ' Transaction
    End Sub
End Class
