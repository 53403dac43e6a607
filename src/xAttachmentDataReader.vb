' Opens forward-only readers over the xAttachment table and deletes its rows by type ID; the
' readers return all rows, or only those matching one attachment ID or type ID, always ordered by
' AttachmentID. Every public call first runs init_reader. That disposes any earlier store and
' connection, takes the thread's ambient transaction when no usable one is set, and builds a fresh
' DataStore. The returned reader stays bound to this object, so the caller must call Close or
' Dispose when finished. Reads use NOLOCK, so they can return uncommitted rows.
Imports System.Data.SqlClient
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Microsoft.Practices.EnterpriseLibrary.Common

Public Class xAttachmentDataReader
Implements IDisposable
#Region " Class Member Declarations "
    Private daCurrentTransaction As IDbTransaction
    Dim scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
 
    Private cmxAttachmentSelect6 As ReadWriteCommand
    Private xAttachmentSelect6 As IDataReader
    Private cmxAttachmentDelete2 As ReadWriteCommand
#End Region
    Private Sub init_reader()
        ' A second call on the same object goes through Dispose here, so a reader returned by an
        ' earlier Open stops working once any other method is called.
        If (Not dsDefault Is Nothing) AndAlso (Not connDefault Is Nothing) Then Me.Dispose()
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Marking the object closed makes Dispose skip the reader step until an Open method sets
        ' the flag to False. DeleteByAttachmentTypeID never clears it, so disposing after a delete
        ' only closes the connection and store.
        m_Closed = True
    End Sub ' init_reader
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property ' Transaction

    Public Function Open() As Data.IDataReader
        init_reader()
        m_Closed = False

        ' The current transaction, which may be Nothing, is passed so the command runs on that
        ' transaction's connection when one exists.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)


        cmxAttachmentSelect6 = connDefault.GetCommand( _
                "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentFileName], TM1.[AttachmentTypeID] FROM [xAttachment] TM1 WITH (NOLOCK) ORDER BY TM1.[AttachmentID] ", _
                False)

        ' The configured behavior applies only without a transaction. If it includes
        ' CloseConnection, closing the reader would also close the connection, which an open
        ' transaction still needs.
        xAttachmentSelect6 = cmxAttachmentSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return xAttachmentSelect6

    End Function 'Open

    Public Function OpenByAttachmentID(ByVal attachmentID As Long) As Data.IDataReader
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)


        cmxAttachmentSelect6 = connDefault.GetCommand( _
                "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentFileName], TM1.[AttachmentTypeID] FROM [xAttachment] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentID] = @AttachmentID ORDER BY TM1.[AttachmentID] ", _
                False)

        ' Adding the parameter only when the list is empty avoids a duplicate @AttachmentID if the
        ' returned command already carries one. SetParameter(0, ...) relies on it being the only
        ' parameter.
        If (cmxAttachmentSelect6.IDbCommand.Parameters.Count = 0) Then
            cmxAttachmentSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentID", DbType.Int64))
        End If
        cmxAttachmentSelect6.SetParameter(0, attachmentID)

        xAttachmentSelect6 = cmxAttachmentSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return xAttachmentSelect6

    End Function 'OpenByAttachmentID

    Public Function OpenByAttachmentTypeID(ByVal attachmentTypeID As Long) As Data.IDataReader
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)


        cmxAttachmentSelect6 = connDefault.GetCommand( _
                "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentFileName], TM1.[AttachmentTypeID] FROM [xAttachment] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentTypeID] = @AttachmentTypeID ORDER BY TM1.[AttachmentID] ", _
                False)

        If (cmxAttachmentSelect6.IDbCommand.Parameters.Count = 0) Then
            cmxAttachmentSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
        End If
        cmxAttachmentSelect6.SetParameter(0, attachmentTypeID)

        xAttachmentSelect6 = cmxAttachmentSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return xAttachmentSelect6

    End Function 'OpenByAttachmentTypeID


    ''' <summary>
    ''' Returns the affected row count, which is zero when no row has the given type. The connection
    ''' stays open until Close or Dispose is called.
    ''' </summary>
    Public Function DeleteByAttachmentTypeID(ByVal attachmentTypeID As Long) As Integer
        init_reader()


        Dim numRecsAffected As Integer = 0


        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxAttachmentDelete2 = connDefault.GetCommand( _
                "DELETE FROM [xAttachment]  WHERE [AttachmentTypeID] = @AttachmentTypeID", _
                False)

        If cmxAttachmentDelete2.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
        End If
        cmxAttachmentDelete2.SetParameter(0, attachmentTypeID)

        numRecsAffected = cmxAttachmentDelete2.ExecuteStmt()

        Return numRecsAffected

    End Function ' DeleteByAttachmentTypeID


#Region " IDisposable Members "


    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then

            m_Disposed = True

            Try

                ' The reader is closed before its connection because a data reader cannot be
                ' closed cleanly after the connection under it is gone.
                If (Not m_Closed) AndAlso (Not xAttachmentSelect6 Is Nothing) Then
                    m_Closed = True
                    xAttachmentSelect6.Close()
                End If

            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    ' The nested Finally blocks dispose the store even when closing the reader or
                    ' the connection throws.
                    Me.Cleanup()
                End Try
            End Try
        End If
    End Sub


    Public Sub Close()
        Me.Dispose()
    End Sub ' Close

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub ' Cleanup
#End Region

#Region " Initialize() "
    ''' <summary>
    ''' Resets state before each operation. init_reader then sets m_Closed back to True right after
    ''' this runs.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' A transaction that has been committed or rolled back reports no Connection, so a stale
        ' one is replaced by whatever the thread's named slot holds. This can be Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub ' Initialize
#End Region
End Class 'xAttachmentDataReader
