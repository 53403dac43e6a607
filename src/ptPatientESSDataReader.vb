' Gives read access to the ptPatientESS table, plus deletion by patient, through a Deklarit
' DataStore. Each Open method first resets the object through init_reader, which disposes any
' earlier store, connection and reader. It then takes a connection bound to the current
' transaction, runs a NOLOCK select ordered by PatientESSID and hands the live reader to the
' caller. The caller must call Close or Dispose afterwards, which closes the reader and connection
' and disposes the store. The transaction comes from the Transaction property or, failing that,
' from a named thread data slot.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Imports Deklarit.Data

Public Class ptPatientESSDataReader
    Implements IDisposable


    Private daCurrentTransaction  As IDbTransaction
    Private scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmptPatientESSSelect6 As ReadWriteCommand
    Private ptPatientESSSelect6 As IDataReader
    Private cmptPatientESSDelete2 As ReadWriteCommand
    


#Region "Public Methods"


Private Sub init_reader()
    ' Disposal must come before Initialize, because Initialize sets m_Disposed back to False and a
    ' later Dispose would otherwise have nothing to release.
    If Not dsDefault Is Nothing Then Dispose()

    
    Initialize()

    ' A fresh DataStore is built on every call, so no state carries over from a previous Open or
    ' Delete.
    dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    m_Disposed = False
    ' m_Closed stays True here. DeleteByPatientID never opens a reader, so Dispose will not try to
    ' close one after it; the Open methods set it to False.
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
    cmptPatientESSSelect6 = connDefault.GetCommand("SELECT TM1.[PatientESSID], TM1.[ESS], TM1.[PatientESSDate], TM1.[PatientID] FROM [ptPatientESS] TM1 WITH (NOLOCK) ORDER BY TM1.[PatientESSID] ", False)

    ' Outside a transaction the configured reader behavior is applied; inside one,
    ' CommandBehavior.Default is used instead.
    ptPatientESSSelect6 = cmptPatientESSSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

    Return ptPatientESSSelect6
End Function

Public Function OpenByPatientESSID(ByVal patientESSID As Long) As IDataReader

    
    init_reader()

    m_Closed = False

    
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientESSSelect6 = connDefault.GetCommand("SELECT TM1.[PatientESSID], TM1.[ESS], TM1.[PatientESSDate], TM1.[PatientID] FROM [ptPatientESS] TM1 WITH (NOLOCK) WHERE TM1.[PatientESSID] = @PatientESSID ORDER BY TM1.[PatientESSID] ", False)
    ' A command that already has parameters is left as it is, so the Int64 parameter is added only
    ' once.
    If cmptPatientESSSelect6.IDbCommand.Parameters.Count = 0 Then
        cmptPatientESSSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientESSID", DbType.Int64))
    End If

    ' Index 0 is the command's single parameter.
    cmptPatientESSSelect6.SetParameter(0, patientESSID)

    ptPatientESSSelect6 = cmptPatientESSSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

    Return ptPatientESSSelect6
End Function

Public Function OpenByPatientID(ByVal patientID As Long) As IDataReader

    
    init_reader()

    m_Closed = False

    
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientESSSelect6 = connDefault.GetCommand("SELECT TM1.[PatientESSID], TM1.[ESS], TM1.[PatientESSDate], TM1.[PatientID] FROM [ptPatientESS] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] = @PatientID ORDER BY TM1.[PatientESSID] ", False)
    If cmptPatientESSSelect6.IDbCommand.Parameters.Count = 0 Then
        cmptPatientESSSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
    End If

    cmptPatientESSSelect6.SetParameter(0, patientID)

    ptPatientESSSelect6 = cmptPatientESSSelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

    Return ptPatientESSSelect6
End Function


Public Function DeleteByPatientID(ByVal patientID As Long) As Integer
    
    init_reader()

    Dim intReturnValue As Integer = 0

    
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientESSDelete2 = connDefault.GetCommand("DELETE FROM [ptPatientESS]  WHERE [PatientID] = @PatientID", False)
    If cmptPatientESSDelete2.IDbCommand.Parameters.Count = 0 Then
        cmptPatientESSDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
    End If

    cmptPatientESSDelete2.SetParameter(0, patientID)

    ' The value from ExecuteStmt is returned unchanged.
    intReturnValue = cmptPatientESSDelete2.ExecuteStmt()

    Return intReturnValue
End Function

Public Sub Dispose() Implements IDisposable.Dispose
    ' m_Disposed is set first, so repeated or nested calls do nothing.
    If (Not m_Disposed) Then
        m_Disposed = True

        Try

            If (Not m_Closed) AndAlso Not (ptPatientESSSelect6 Is Nothing) Then
                m_Closed = True
                ptPatientESSSelect6.Close()
            End If

        Finally
            ' The nested Finally blocks ensure the connection close and Cleanup still run if
            ' closing the reader throws.
            Try
                If Not (connDefault Is Nothing) Then connDefault.Close()
            Finally
                Cleanup()
            End Try
        End Try
    End If
End Sub

Public Sub Close()
    Dispose()
End Sub


#End Region

#Region "Protected Methods"

    ' Performs any specific cleanup
Protected Sub Cleanup()
    If Not (dsDefault Is Nothing) Then dsDefault.Dispose()
End Sub



#End Region

#Region "Private Methods"

    ' Initializes global data structures
Private Sub Initialize()
    m_Disposed = False
    m_Closed = False
    scmdbuf = ""

    ' If no transaction is set, or its Connection is gone, the transaction stored in the thread's
    ' named data slot is used instead.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
        Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
    End If
End Sub

#End Region

End Class
