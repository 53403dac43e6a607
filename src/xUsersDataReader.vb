''' <summary>
''' Wraps read and delete queries on the xUsers table and keeps the data store, connection, command
''' and reader they need as instance state. Each Open or Delete call first goes through init_reader,
''' which tears down any earlier run and then builds a fresh data store. The Open methods hand back
''' a live IDataReader that the caller reads; that reader stays open until Close or Dispose, which
''' closes it, then the connection, then disposes the store. All commands run on the connection for
''' daCurrentTransaction, which is taken from the Transaction property or from the thread's
''' transaction slot.
''' </summary>
Public Class xUsersDataReader
    Implements IDisposable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passed to GetReadWriteConnection on every call, so the queries join this transaction when
    ''' one is set.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    Dim scmdbuf As String

    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean

    Dim dsDefault As Deklarit.Data.DataStore
    Dim connDefault As Deklarit.Data.ReadWriteConnection

    Private Sub init_reader()
        ' A second Open or Delete call on the same instance disposes the previous run first,
        ' closing its reader and connection, so the instance holds only one reader at a time.
        If Not dsDefault Is Nothing Then Dispose()

        Initialize()

        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' m_Disposed is reset so the next Dispose does its work again. m_Closed True marks that no
        ' reader exists yet, and the Open methods set it False.
        m_Disposed = False
        m_Closed = True

    End Sub

    Public Property Transaction() As IDbTransaction

        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal oTx As IDbTransaction)
            daCurrentTransaction = oTx
        End Set

    End Property

    Dim cmxUsersSelect6 As Deklarit.Data.ReadWriteCommand

    Dim xUsersSelect6 As IDataReader

    Public Function Open() As IDataReader

        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxUsersSelect6 = connDefault.GetCommand("SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive], TM1.[PrivilegeID] FROM [xUsers] TM1 WITH (NOLOCK) ORDER BY TM1.[UserID] ", False)

        ' With no transaction, Configuration.ReaderCommandBehavior is used. Inside a transaction,
        ' CommandBehavior.Default is used.
        xUsersSelect6 = cmxUsersSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Open = xUsersSelect6

    End Function

    Public Function OpenByUserID(ByVal userID As Long) As IDataReader

        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxUsersSelect6 = connDefault.GetCommand("SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive], TM1.[PrivilegeID] FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[UserID] = @UserID ORDER BY TM1.[UserID] ", False)

        ' The parameter is added only when the command has none, so a command that already carries
        ' it does not get a second one.
        If cmxUsersSelect6.IDbCommand.Parameters.Count = 0 Then
            cmxUsersSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@UserID", DbType.Int64))
        End If
        ' Index 0 is the command's single parameter, @UserID.
        cmxUsersSelect6.SetParameter(0, userID)

        xUsersSelect6 = cmxUsersSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        OpenByUserID = xUsersSelect6

    End Function

    Public Function OpenByPrivilegeID(ByVal privilegeID As Long) As IDataReader

        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxUsersSelect6 = connDefault.GetCommand("SELECT TM1.[UserID], TM1.[UserName], TM1.[UserPassword], TM1.[UserIsActive], TM1.[PrivilegeID] FROM [xUsers] TM1 WITH (NOLOCK) WHERE TM1.[PrivilegeID] = @PrivilegeID ORDER BY TM1.[UserID] ", False)

        If cmxUsersSelect6.IDbCommand.Parameters.Count = 0 Then
            cmxUsersSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmxUsersSelect6.SetParameter(0, privilegeID)

        xUsersSelect6 = cmxUsersSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        OpenByPrivilegeID = xUsersSelect6

    End Function
    Dim cmxUsersDelete2 As Deklarit.Data.ReadWriteCommand

    Public Function DeleteByPrivilegeID(ByVal privilegeID As Long) As Integer

        init_reader()

        Dim retval As Int32 = 0

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxUsersDelete2 = connDefault.GetCommand("DELETE FROM [xUsers]  WHERE [PrivilegeID] = @PrivilegeID", False)

        If cmxUsersDelete2.IDbCommand.Parameters.Count = 0 Then
            cmxUsersDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        End If
        cmxUsersDelete2.SetParameter(0, privilegeID)

        ' m_Closed stays True on this path, so Dispose skips the reader and closes only the
        ' connection and store.
        retval = cmxUsersDelete2.ExecuteStmt()

        DeleteByPrivilegeID = retval

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose

        ' The flag makes repeated Close or Dispose calls no-ops until init_reader re-arms it.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not m_Closed AndAlso Not xUsersSelect6 Is Nothing Then
                    m_Closed = True
                    xUsersSelect6.Close()
                End If
            Finally
                ' Nested Finally blocks still close the connection and dispose the store when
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

        ' When no transaction is set, or the set transaction no longer has a connection, the one
        ' stored in the thread's named slot is used instead.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = System.Threading.Thread.GetData( _
               System.Threading.Thread.GetNamedDataSlot( _
               DeklaritTransaction.TransactionSlotName))
        End If

    End Sub

End Class
