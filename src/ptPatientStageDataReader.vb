' Reads and deletes rows of the ptPatientStage table through a Deklarit DataStore and
' ReadWriteConnection. Every public Open or Delete call first runs init_reader, which releases
' whatever the previous call left open and builds a fresh store. It then gets a connection tied to
' the current transaction and runs one parameterised statement. Open methods hand the caller a
' live IDataReader ordered by PatientStageID, which stays open until Close or Dispose. Delete
' methods return the count from ExecuteStmt. So an instance holds at most one reader and one
' connection at a time, and a new call ends the previous reader.
Imports System.Data
Imports System.Threading
Imports Deklarit.Data

Public Class ptPatientStageDataReader
    Implements IDisposable

    '-------------------------------------------
    '   Default Transaction
    '-------------------------------------------
    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String
    ''' <summary>
    ''' Set before cleanup starts so that a second Dispose or Close does nothing; init_reader clears
    ''' it again so the instance can be reused.
    ''' </summary>
    Private m_Disposed As Boolean
    ''' <summary>
    ''' True means there is no reader for Dispose to close. Only the Open methods set it to False,
    ''' and they do so after init_reader.
    ''' </summary>
    Private m_Closed As Boolean

#Region " Data Readers "

    '-------------------------------------------
    '   Reader Handles
    '-------------------------------------------
    Private dsDefault As DataStore

    '-- Connections --
    Private connDefault As ReadWriteConnection

#End Region

#Region " Commands "

    '-------------------------------------------
    '   Command Handles
    '-------------------------------------------
    Private cmptPatientStageSelect8 As ReadWriteCommand
    ''' <summary>
    ''' Reader shared by all Open methods and returned to the caller; Dispose closes it when
    ''' m_Closed is False.
    ''' </summary>
    Private ptPatientStageSelect8 As IDataReader

    '-- Commands --

    Private cmptPatientStageDelete2 As ReadWriteCommand

    Private cmptPatientStageDelete3 As ReadWriteCommand

    Private cmptPatientStageDelete4 As ReadWriteCommand

#End Region

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Prepares the instance for a new statement. Only when a store already exists does it call
    ''' Dispose, closing the old reader, connection and store. Initialize then picks the
    ''' transaction, and a new SqlServerHandler DataStore is built on the configured connection
    ''' string.
    ''' </summary>
    Private Sub init_reader()
        '- Release what an earlier Open or Delete call left behind
        If Not dsDefault Is Nothing Then
            Dispose()
            ' Cleared so that a later Dispose, run before a new connection is obtained, does not
            ' close the connection again.
            connDefault = Nothing
        End If

        '- Initialize reader
        Initialize()

        '- Create the Data Store
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        '- Set some other variables
        m_Disposed = False
        ' Initialize left this False; resetting it to True means Dispose after a Delete call skips
        ' the reader close, while Open methods set it back to False.
        m_Closed = True
    End Sub

    ''' <summary>
    ''' A value the caller sets is used as is, as long as it has a Connection. Otherwise Initialize
    ''' replaces it on the next call with the transaction stored in the thread's named data slot.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns every ptPatientStage row with no filter, ordered by PatientStageID.
    ''' </summary>
    Public Function Open() As IDataReader
        'Initialize reader
        init_reader()
        m_Closed = False
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageSelect8 = connDefault.GetCommand("SELECT TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID] FROM [ptPatientStage] TM1 WITH (NOLOCK) ORDER BY TM1.[PatientStageID] ", False)

        ' Outside a transaction the configured ReaderCommandBehavior applies; inside one,
        ' CommandBehavior.Default is used.
        ptPatientStageSelect8 = cmptPatientStageSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Open = ptPatientStageSelect8
    End Function ' Open

    Public Function OpenByPatientStageID(ByVal patientStageID As Int64) As IDataReader
        'Initialize reader
        init_reader()
        m_Closed = False
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageSelect8 = connDefault.GetCommand("SELECT TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID] FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientStageID] = @PatientStageID ORDER BY TM1.[PatientStageID] ", False)

        ' A parameter is added only when the command has none, so the command never carries a
        ' second @PatientStageID.
        If cmptPatientStageSelect8.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientStageID", DbType.Int64))
        End If

        ' Index 0 is the single parameter the command holds, added just above.
        cmptPatientStageSelect8.SetParameter(0, patientStageID)

        ptPatientStageSelect8 = cmptPatientStageSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        OpenByPatientStageID = ptPatientStageSelect8
    End Function ' OpenByPatientStageID

    ''' <summary>
    ''' Same flow as OpenByPatientStageID, filtering on StageID instead; rows still come back
    ''' ordered by PatientStageID.
    ''' </summary>
    Public Function OpenByStageID(ByVal stageID As Int64) As IDataReader
        'Initialize reader
        init_reader()
        m_Closed = False
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageSelect8 = connDefault.GetCommand("SELECT TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID] FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[StageID] = @StageID ORDER BY TM1.[PatientStageID] ", False)

        If cmptPatientStageSelect8.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
        End If

        cmptPatientStageSelect8.SetParameter(0, stageID)

        ptPatientStageSelect8 = cmptPatientStageSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        OpenByStageID = ptPatientStageSelect8
    End Function ' OpenByStageID

    ''' <summary>
    ''' Same flow, filtering on OutcomeID.
    ''' </summary>
    Public Function OpenByOutcomeID(ByVal outcomeID As Int64) As IDataReader
        'Initialize reader
        init_reader()
        m_Closed = False
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageSelect8 = connDefault.GetCommand("SELECT TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID] FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[OutcomeID] = @OutcomeID ORDER BY TM1.[PatientStageID] ", False)

        If cmptPatientStageSelect8.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
        End If

        cmptPatientStageSelect8.SetParameter(0, outcomeID)

        ptPatientStageSelect8 = cmptPatientStageSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        OpenByOutcomeID = ptPatientStageSelect8
    End Function ' OpenByOutcomeID

    ''' <summary>
    ''' Same flow, filtering on PatientID.
    ''' </summary>
    Public Function OpenByPatientID(ByVal patientID As Int64) As IDataReader
        'Initialize reader
        init_reader()
        m_Closed = False
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageSelect8 = connDefault.GetCommand("SELECT TM1.[PatientStageID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[PatientStageNote], TM1.[PatientID], TM1.[OutcomeID], TM1.[StageID] FROM [ptPatientStage] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] = @PatientID ORDER BY TM1.[PatientStageID] ", False)

        If cmptPatientStageSelect8.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If

        cmptPatientStageSelect8.SetParameter(0, patientID)

        ptPatientStageSelect8 = cmptPatientStageSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        OpenByPatientID = ptPatientStageSelect8
    End Function ' OpenByPatientID

    ''' <summary>
    ''' Runs a DELETE for every row with the given PatientID and returns ExecuteStmt's result. No
    ''' reader is opened and m_Closed stays True, so the connection stays open until Dispose, Close
    ''' or the next call.
    ''' </summary>
    Public Function DeleteByPatientID(ByVal patientID As Int64) As Int32
        'Initialize reader
        init_reader()
        Dim nret As Int32 = 0
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageDelete2 = connDefault.GetCommand("DELETE FROM [ptPatientStage]  WHERE [PatientID] = @PatientID", False)

        If cmptPatientStageDelete2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If

        cmptPatientStageDelete2.SetParameter(0, patientID)
        ' nret starts at 0 and takes whatever ExecuteStmt returns.
        nret = cmptPatientStageDelete2.ExecuteStmt()


        DeleteByPatientID = nret
    End Function ' DeleteByPatientID

    ''' <summary>
    ''' Same as DeleteByPatientID but matches OutcomeID.
    ''' </summary>
    Public Function DeleteByOutcomeID(ByVal outcomeID As Int64) As Int32
        'Initialize reader
        init_reader()
        Dim nret As Int32 = 0
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageDelete3 = connDefault.GetCommand("DELETE FROM [ptPatientStage]  WHERE [OutcomeID] = @OutcomeID", False)

        If cmptPatientStageDelete3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@OutcomeID", DbType.Int64))
        End If

        cmptPatientStageDelete3.SetParameter(0, outcomeID)
        nret = cmptPatientStageDelete3.ExecuteStmt()


        DeleteByOutcomeID = nret
    End Function ' DeleteByOutcomeID

    ''' <summary>
    ''' Same as DeleteByPatientID but matches StageID.
    ''' </summary>
    Public Function DeleteByStageID(ByVal stageID As Int64) As Int32
        'Initialize reader
        init_reader()
        Dim nret As Int32 = 0
        '- Connection

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        '-- Commands --
        cmptPatientStageDelete4 = connDefault.GetCommand("DELETE FROM [ptPatientStage]  WHERE [StageID] = @StageID", False)

        If cmptPatientStageDelete4.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
        End If

        cmptPatientStageDelete4.SetParameter(0, stageID)
        nret = cmptPatientStageDelete4.ExecuteStmt()


        DeleteByStageID = nret
    End Function ' DeleteByStageID

    ''' <summary>
    ''' Releases resources in a fixed order: reader, then connection, then store. The nested
    ''' Try/Finally blocks make the connection close and Cleanup run even when an earlier step
    ''' throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim fCleanup As Boolean

        fCleanup = Not m_Disposed
        If fCleanup Then
            m_Disposed = True
            Try
                ' For example, after Open, m_Closed is False and the reader exists, so it gets
                ' closed. After DeleteByStageID, m_Closed is True, so only the connection and
                ' store are released.
                fCleanup = Not m_Closed AndAlso Not ptPatientStageSelect8 Is Nothing
                If fCleanup Then
                    m_Closed = True
                    ptPatientStageSelect8.Close()
                End If
            Finally
                Try
                    ' connDefault can be Nothing when Dispose runs before any Open or Delete call.
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Identical to Dispose; a later Open or Delete still works because init_reader builds a new
    ''' store.
    ''' </summary>
    Public Sub Close()
        Dispose()
    End Sub

    '-------------------------------------------
    '   Sub Cleanup() - Disposes of the 
    '                   Data Store
    '-------------------------------------------
    Protected Sub Cleanup()
        ' Disposes the store only when one was created.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub
    '- Cleanup

    '-------------------------------------------
    ' Sub Initialize() - Sets some class 
    '                    variables if there is
    '                    no current transaction
    '-------------------------------------------
    Private Sub Initialize()
        ' Both flags are reset here; init_reader then sets m_Closed back to True.
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' If no usable transaction was set, the one in the thread slot is taken. When that slot is
        ' empty, Transaction stays Nothing and statements run outside a transaction with the
        ' configured reader behavior.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
