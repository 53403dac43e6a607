Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Data.SqlClient
Public Class ptStageDataReader
    Implements IDisposable

	Private daCurrentTransaction As IDbTransaction

    Dim scmdbuf As String
    Dim m_Disposed, m_Closed As Boolean

    'Add member variables for the major business objects (datastore, commands, etc)
    Dim dsDefault As DataStore
    Dim connDefault As ReadWriteConnection
    Dim cmptStageSelect5 As ReadWriteCommand
    Dim ptStageSelect5 As IDataReader

    Sub New()
    End Sub

    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        'Create the datastore
        dsDefault = New DataStore(New Deklarit.Data.SqlServerHandler, _
            "System.Data.SqlClient", Configuration.ConnectionString, _
            DeklaritTransaction.TransactionSlotName)
        '
        m_Disposed = False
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

        ' Each Open builds a new datastore and resets the flags, so the reader can be opened again
        ' after Close.
        init_reader()
        m_Closed = False

        'Open a connection to the datastore
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        'Create the commands for this connection and datareader
        cmptStageSelect5 = connDefault.GetCommand( _
            "SELECT TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] " + _
            "FROM [ptStage] TM1 WITH (NOLOCK) " + _
            "ORDER BY TM1.[StageID] ", _
            False)

        'Open the reader according to command specification
        ptStageSelect5 = cmptStageSelect5.ExecuteReader( _
 IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))


        Return ptStageSelect5

    End Function


    ''' <summary>
    ''' The returned reader is empty when no stage has this ID.
    ''' </summary>
    Public Function OpenByStageID(ByVal stageID As Int64) As IDataReader

        init_reader()
        m_Closed = False

        'Open a connection to the datastore
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        'Create the commands for this connection and datareader
        cmptStageSelect5 = connDefault.GetCommand( _
            "SELECT TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] " + _
            "FROM [ptStage] TM1 WITH (NOLOCK) " + _
             "WHERE TM1.[StageID] = @StageID " + _
            "ORDER BY TM1.[StageID] ", _
            False)

        'Add command parameters
        If cmptStageSelect5.IDbCommand.Parameters.Count = 0 Then
            ' The parameter is added only when the command has none, and SetParameter(0) below
            ' relies on @StageID being its first and only parameter.
            cmptStageSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", Data.DbType.Int64))

        End If
        cmptStageSelect5.SetParameter(0, stageID)
        'Open the reader according to command specification
        ptStageSelect5 = cmptStageSelect5.ExecuteReader( _
 IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))


        Return ptStageSelect5

    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True

            Try
                ' m_Closed is set before Close so that a throwing Close is never retried.
                If Not m_Closed AndAlso _
                   Not (ptStageSelect5 Is Nothing) Then
                    m_Closed = True
                    ptStageSelect5.Close()
                End If
            Finally
                ' The nested Finally blocks close the connection and dispose the datastore even if
                ' closing the reader throws.
                Try
                    'Close the connection to the datastore
                    If Not (connDefault Is Nothing) Then
                        connDefault.Close()
                    End If
                Finally
                    'Release the datastore
                    Cleanup()

                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Dispose()
    End Sub

    Protected Sub Cleanup()
        'Release the datastore resource
        If Not (dsDefault Is Nothing) Then
            dsDefault.Dispose()
        End If
    End Sub

    Private Sub Initialize()
        m_Disposed = False
		m_Closed = False

		scmdbuf = ""

		' An explicitly set Transaction wins; only when none is set, or the set one has completed, is
		' the transaction stored in the thread's named slot joined, so a caller already inside a
		' transaction on this thread reads through it.
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			Me.Transaction = CType(System.Threading.Thread.GetData( _
				Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

End Class
