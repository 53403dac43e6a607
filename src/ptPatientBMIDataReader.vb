' Reads and deletes rows of the ptPatientBMI table through a DataStore bound to SQL Server. Each
' Open variant and DeleteByPatientID first calls init_reader, which disposes any earlier store and
' connection, takes a transaction from the thread's named data slot when no usable one is set, and
' builds a fresh DataStore. The Open methods return a live IDataReader ordered by PatientBMIID, so
' the caller must read it before calling Close or Dispose. Dispose closes the reader, then the
' connection, then the store.
Imports Deklarit.Data
Imports System.Threading
Imports DeKlaritLibrary

Public Class ptPatientBMIDataReader
  Implements System.IDisposable

#Region "Reader module variables"
  Private daCurrentTransaction As IDbTransaction
  Private scmdbuf As String

  Private m_Disposed As Boolean
  Private m_Closed As Boolean

  Private dsDefault As DataStore
  Private connDefault As ReadWriteConnection

  Private cmptPatientBMISelect6 As ReadWriteCommand
  Private ptPatientBMISelect6 As IDataReader
  Private cmptPatientBMIDelete2 As ReadWriteCommand
#End Region

  Private Sub init_reader()
    ' Disposing first releases the reader and connection left by a previous Open or delete, so
    ' each call works on its own new connection.
    If Not dsDefault Is Nothing Then Dispose()
    Initialize()
    dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    m_Disposed = False
    ' Open methods set this back to False so Dispose closes their reader. DeleteByPatientID leaves
    ' it True, so Dispose skips the reader and only closes the connection and store.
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

    Me.m_Closed = False
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBMISelect6 = connDefault.GetCommand("SELECT TM1.[PatientBMIID], TM1.[BMI], TM1.[PatientBMIDate], TM1.[PatientID] FROM [ptPatientBMI] TM1 WITH (NOLOCK) ORDER BY TM1.[PatientBMIID] ", False)
    ' Outside a transaction the configured reader behavior is used. Inside one,
    ' CommandBehavior.Default is passed instead.
    ptPatientBMISelect6 = cmptPatientBMISelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
    Return ptPatientBMISelect6
  End Function

  Public Function OpenByPatientBMIID(ByVal patientBMIID As Int64) As IDataReader
    init_reader()

    Me.m_Closed = False
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBMISelect6 = connDefault.GetCommand("SELECT TM1.[PatientBMIID], TM1.[BMI], TM1.[PatientBMIDate], TM1.[PatientID] FROM [ptPatientBMI] TM1 WITH (NOLOCK) WHERE TM1.[PatientBMIID] = @PatientBMIID ORDER BY TM1.[PatientBMIID] ", False)
    ' The parameter is added only when the command has none, which keeps a reused command from
    ' getting a second one. SetParameter(0) then fills that single slot.
    If Not cmptPatientBMISelect6.IDbCommand.Parameters.Count > 0 Then
      cmptPatientBMISelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", DbType.Int64))
    End If
    cmptPatientBMISelect6.SetParameter(0, patientBMIID)
    ptPatientBMISelect6 = cmptPatientBMISelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
    Return ptPatientBMISelect6
  End Function

  Public Function OpenByPatientID(ByVal patientID As Int64) As IDataReader
    init_reader()

    Me.m_Closed = False
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBMISelect6 = connDefault.GetCommand("SELECT TM1.[PatientBMIID], TM1.[BMI], TM1.[PatientBMIDate], TM1.[PatientID] FROM [ptPatientBMI] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] = @PatientID ORDER BY TM1.[PatientBMIID] ", False)
    If Not cmptPatientBMISelect6.IDbCommand.Parameters.Count > 0 Then
      cmptPatientBMISelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
    End If
    cmptPatientBMISelect6.SetParameter(0, patientID)
    ptPatientBMISelect6 = cmptPatientBMISelect6.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
    Return ptPatientBMISelect6
  End Function

  Public Function DeleteByPatientID(ByVal patientID As Int64) As Integer
    init_reader()
    Dim intReturnValue As Integer = 0

    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBMIDelete2 = connDefault.GetCommand("DELETE FROM [ptPatientBMI] " & " WHERE [PatientID] = @PatientID", False)
    If Not cmptPatientBMIDelete2.IDbCommand.Parameters.Count > 0 Then
      cmptPatientBMIDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
    End If
    cmptPatientBMIDelete2.SetParameter(0, patientID)
    ' The statement runs without opening a reader, and its result is passed straight back to the
    ' caller.
    intReturnValue = cmptPatientBMIDelete2.ExecuteStmt()
    Return intReturnValue
  End Function

#Region "Implement IDisposable:"
  Public Sub Dispose() Implements System.IDisposable.Dispose
    ' The flag stops a second Dispose from closing things twice. The nested Finally blocks still
    ' close the connection and dispose the store if closing the reader throws.
    If Not Me.m_Disposed Then
      Me.m_Disposed = True
      Try
        If Not Me.m_Closed AndAlso Not (Me.ptPatientBMISelect6 Is Nothing) Then
          Me.m_Closed = True
          Me.ptPatientBMISelect6.Close()
        End If
      Finally
        Try
          If Not connDefault Is Nothing Then connDefault.Close()
        Finally
          Me.Cleanup()
        End Try
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Close is the same as Dispose. The object can still be reused, because the next Open call
  ''' reinitializes it.
  ''' </summary>
  Public Sub Close()
    Me.Dispose()
  End Sub
#End Region

#Region "Cleanup and Initialization"
  Protected Sub Cleanup()
    If Not dsDefault Is Nothing Then dsDefault.Dispose()
  End Sub

  Private Sub Initialize()
    Me.m_Disposed = False
    Me.m_Closed = False
    Me.scmdbuf = ""

    ' A transaction whose Connection is Nothing has already been committed or rolled back, so it
    ' is replaced by whatever the thread slot holds, which may itself be Nothing.
    If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
      'get the current transaction from the thread
      Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End If
  End Sub
#End Region
End Class
