' Reads rows of the xAttachmentType table from SQL Server, either all rows or the rows matching
' one ID, ordered by ID. Each Open call first runs init_reader, which releases any earlier state,
' takes the ambient transaction from a named thread data slot when no usable one is set, and
' builds a fresh DataStore. The open method then gets a connection tied to that transaction and
' hands back a live IDataReader. The caller reads from it and must then call Close or Dispose,
' which closes the reader, then the connection, then disposes the DataStore, with each step still
' running if an earlier one throws.
Option Strict Off
Option Explicit On 

Imports Deklarit.Data
Imports System.Data
Imports System.Data.SqlClient

Public Class xAttachmentTypeDataReader : Implements IDisposable

        Private daCurrentTransaction As System.Data.IDbTransaction
        Private scmdbuf As String

        Private m_Disposed As Boolean
        Private m_Closed As Boolean

        Dim dsDefault As DataStore
        Dim connDefault As ReadWriteConnection
        Dim cmxAttachmentTypeSelect5 As ReadWriteCommand
        Dim xAttachmentTypeSelect5 As IDataReader

        Public Sub New()
        End Sub

        Private Sub init_reader()
            ' When the object is opened a second time, the previous reader, connection and store
            ' are released before new ones are built.
            If Not dsDefault Is Nothing Then Dispose()
            Initialize()
            dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
            m_Disposed = False
            ' Marked closed until an Open method actually runs a query, so a Dispose before that
            ' does not try to close a reader.
            m_Closed = True
        End Sub

        Public Property Transaction() As System.Data.IDbTransaction
            Get
                Return daCurrentTransaction
            End Get
            Set(ByVal Value As System.Data.IDbTransaction)
                daCurrentTransaction = Value
            End Set
        End Property

    Public Function Open() As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxAttachmentTypeSelect5 = connDefault.GetCommand("SELECT TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeIsActive] FROM [xAttachmentType] TM1 WITH (NOLOCK) ORDER BY TM1.[AttachmentTypeID] ", False)
        ' Without a transaction, the behaviour set in Configuration applies; inside a transaction,
        ' CommandBehavior.Default is used instead.
        xAttachmentTypeSelect5 = cmxAttachmentTypeSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Open = xAttachmentTypeSelect5

    End Function
    Public Function OpenByAttachmentTypeID(ByVal attachmentTypeID As Int64) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxAttachmentTypeSelect5 = connDefault.GetCommand("SELECT TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeIsActive] FROM [xAttachmentType] TM1 WITH (NOLOCK) WHERE TM1.[AttachmentTypeID] = @AttachmentTypeID ORDER BY TM1.[AttachmentTypeID] ", False)
        ' The parameter is added only when the command has none, so it is never added twice; slot
        ' 0 is then filled below.
        If cmxAttachmentTypeSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentTypeSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AttachmentTypeID", DbType.Int64))
        End If
        cmxAttachmentTypeSelect5.SetParameter(0, attachmentTypeID) 
        xAttachmentTypeSelect5 = cmxAttachmentTypeSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        OpenByAttachmentTypeID = xAttachmentTypeSelect5

    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            ' Set before any cleanup, so repeated Close or Dispose calls do nothing.
            m_Disposed = True
            Try
                ' The reader is closed only after an Open method has run and produced one.
                If Not (m_Closed OrElse xAttachmentTypeSelect5 Is Nothing) Then
                    m_Closed = True
                    xAttachmentTypeSelect5.Close()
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
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""


        ' A missing transaction, or one whose Connection is Nothing, is replaced by whatever the
        ' thread's named slot holds, which may itself be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If

    End Sub


End Class
