' Reads rows of the ptPatient table through a Deklarit DataStore (every patient, one patient by
' ID, or the patients of one site) and deletes all patients of a site. Each public query first
' calls init_reader. That disposes any earlier store, settles the transaction and builds a fresh
' DataStore. The query then takes a connection tied to that transaction, prepares its SQL command
' and runs it. The returned IDataReader depends on this object's connection and store, so the
' caller must call Close or Dispose once done. That closes the reader, then the connection, then
' disposes the store, in that order.
Imports Deklarit.Data
Imports System.Configuration
Imports System.Threading
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Public Class ptPatientDataReader
    Implements IDisposable
    
    ''' <summary>
    ''' The transaction used for every connection. When it is Nothing or has lost its connection,
    ''' Initialize replaces it with whatever is stored in the thread's named data slot.
    ''' </summary>
    Dim daCurrentTransaction As IDbTransaction
    Dim scmdbuf As String
    ''' <summary>
    ''' m_Disposed stops Dispose from running its cleanup twice, and m_Closed tells Dispose whether
    ''' an open reader still has to be closed.
    ''' </summary>
    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean
    Dim dsDefault As DataStore
    Dim connDefault As ReadWriteConnection
    
    Dim cmptPatientSelect6 As ReadWriteCommand
    Dim ptPatientSelect6 As IDataReader
    Dim cmptPatientDelete2 As ReadWriteCommand
    
    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub init_reader()
        ' Cleans up a store left by an earlier call on this instance before a new one replaces it.
        ' This runs only if that earlier store was not already disposed through Close.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Starts as closed, so DeleteBySiteID, which never opens a reader, leaves Dispose nothing
        ' to close; the Open methods set it back to False.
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
        cmptPatientSelect6 = connDefault.GetCommand("SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientWeight], TM1.[PatientReferralDate], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[PatientTherapyInfoMaskIssued], TM1.[PatientTherapyInfoChinstrap], TM1.[PatientTherapyInfoGeneralComment], TM1.[SiteID] FROM [ptPatient] TM1 WITH (NOLOCK) ORDER BY TM1.[PatientID] ", False)
        ' Without a transaction the reader uses the configured behavior; inside a transaction it
        ' always uses CommandBehavior.Default.
        ptPatientSelect6 = cmptPatientSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientSelect6
    End Function
    
    Public Function OpenByPatientID(ByVal patientID as Int64) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmptPatientSelect6 = connDefault.GetCommand("SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientWeight], TM1.[PatientReferralDate], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[PatientTherapyInfoMaskIssued], TM1.[PatientTherapyInfoChinstrap], TM1.[PatientTherapyInfoGeneralComment], TM1.[SiteID] FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] = @PatientID ORDER BY TM1.[PatientID] ", False)
        ' The parameter is added only when the command has none, so a command that already carries
        ' it is not given a second one. SetParameter(0) relies on @PatientID sitting at index 0.
        If cmptPatientSelect6.IDbCommand.Parameters.Count = 0 Then
            cmptPatientSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmptPatientSelect6.SetParameter(0, patientID)
        ptPatientSelect6 = cmptPatientSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientSelect6
    End Function
    
    Public Function OpenBySiteID(ByVal siteID as Int64) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmptPatientSelect6 = connDefault.GetCommand("SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientWeight], TM1.[PatientReferralDate], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[PatientTherapyInfoMaskIssued], TM1.[PatientTherapyInfoChinstrap], TM1.[PatientTherapyInfoGeneralComment], TM1.[SiteID] FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[SiteID] = @SiteID ORDER BY TM1.[PatientID] ", False)
        ' Same guard as OpenByPatientID, here with @SiteID as the only parameter at index 0.
        If cmptPatientSelect6.IDbCommand.Parameters.Count = 0 Then
            cmptPatientSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptPatientSelect6.SetParameter(0, siteID)
        ptPatientSelect6 = cmptPatientSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientSelect6
    End Function
    
    ''' <summary>
    ''' Unlike the Open methods, this leaves m_Closed True, yet the connection stays open until the
    ''' caller calls Close or Dispose.
    ''' </summary>
    Public Function DeleteBySiteID(ByVal siteID as Int64) As Integer
        init_reader()
        Dim ivoid As Integer = 0
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmptPatientDelete2 = connDefault.GetCommand("DELETE FROM [ptPatient] " & _
		" WHERE [SiteID] = @SiteID", False)
        If cmptPatientDelete2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptPatientDelete2.SetParameter(0, siteID)
        ' The method returns whatever ExecuteStmt reports; the 0 that ivoid starts with is never
        ' returned.
        ivoid = cmptPatientDelete2.ExecuteStmt()
        Return ivoid
    End Function
    
    
    
    ' IDisposable
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Once set, the flag makes further Dispose or Close calls do nothing until init_reader
        ' resets it.
        If Not m_Disposed Then
            m_Disposed = True
            ' The nested Try/Finally blocks make the connection close and the store get disposed
            ' even when closing the reader throws, and the exception still propagates afterwards.
            Try
                If Not m_Closed AndAlso ptPatientSelect6 IsNot Nothing Then
                    m_Closed = True
                    ptPatientSelect6.Close()
                End If
            Finally
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Overloads Sub Close()
        ' make sure that Dispose cleans everything up
        Dispose()
    End Sub

    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' Keeps a transaction the caller set while it still has a connection. Otherwise it takes
        ' the thread slot's value, and Nothing there means commands run without a transaction.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
    
End Class
