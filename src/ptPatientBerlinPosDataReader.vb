' Reads rows of the ptPatientBerlinPos table as a forward-only data reader (all rows, one row by
' ID, or one patient's rows), always ordered by PatientBerlinPosID, and deletes all rows for a
' patient. Every public call first runs init_reader, which tears down any previous store and
' connection, takes the thread's transaction if none is usable, and builds a fresh DataStore. The
' returned reader stays open until the caller calls Close or Dispose, which closes the reader,
' then the connection, then the store. An instance therefore holds at most one open reader at a
' time.
Imports Deklarit.Data

Public Class ptPatientBerlinPosDataReader
  Implements IDisposable
  
  Private daCurrentTransaction As IDbTransaction
  
  ' Plain SQL statement
  Private scmdbuf As String
  
  Private m_Disposed As Boolean
  Private m_Closed As Boolean
  
  Private dsDefault As DataStore
  Private connDefault As ReadWriteConnection
  Private cmptPatientBerlinPosSelect6 As ReadWriteCommand
  Private ptPatientBerlinPosSelect6 As IDataReader
  Private cmptPatientBerlinPosDelete2 As ReadWriteCommand
  
  Public Sub New()
    
  End Sub

  Private Sub init_reader()
    ' Reusing an instance disposes the earlier reader and connection first, so any reader returned
    ' by a previous Open call is closed at this point.
    If Not dsDefault Is Nothing Then Dispose()
    Initialize()
    dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    m_Disposed = False
    ' m_Closed starts True so that Dispose does not try to close a reader until an Open method
    ' sets it False. DeleteByPatientID leaves it True because it opens no reader.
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
    cmptPatientBerlinPosSelect6 = connDefault.GetCommand("SELECT TM1.[PatientBerlinPosID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate], TM1.[PatientID] FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) ORDER BY TM1.[PatientBerlinPosID] ", False)
    ' The configured reader behaviour applies only when no transaction is attached. When there is
    ' a transaction, CommandBehavior.Default is used instead.
    ptPatientBerlinPosSelect6 = cmptPatientBerlinPosSelect6.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
    Return ptPatientBerlinPosSelect6
  End Function
  
  Public Function OpenByPatientBerlinPosID(ByVal patientBerlinPosID As Int64) As IDataReader
    init_reader()
    m_Closed = False
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBerlinPosSelect6 = connDefault.GetCommand("SELECT TM1.[PatientBerlinPosID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate], TM1.[PatientID] FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientBerlinPosID] = @PatientBerlinPosID ORDER BY TM1.[PatientBerlinPosID] ", False)
    ' The parameter is added only when the command has none, which avoids a duplicate if the
    ' returned command already carries it. SetParameter(0, ...) then fills that single slot.
    If cmptPatientBerlinPosSelect6.IDbCommand.Parameters.Count = 0 Then
      cmptPatientBerlinPosSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBerlinPosID", System.Data.DbType.Int64))
    End If
    
    cmptPatientBerlinPosSelect6.SetParameter(0, patientBerlinPosID)
    ptPatientBerlinPosSelect6 = cmptPatientBerlinPosSelect6.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
    Return ptPatientBerlinPosSelect6
  End Function
  
  Public Function OpenByPatientID(ByVal patientID As Int64) As IDataReader
    init_reader()
    m_Closed = False
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBerlinPosSelect6 = connDefault.GetCommand("SELECT TM1.[PatientBerlinPosID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate], TM1.[PatientID] FROM [ptPatientBerlinPos] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] = @PatientID ORDER BY TM1.[PatientBerlinPosID] ", False)
    ' The same guard applies here: the command ends up with exactly one parameter, at index 0, for
    ' the patient ID.
    If cmptPatientBerlinPosSelect6.IDbCommand.Parameters.Count = 0 Then
      cmptPatientBerlinPosSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
    End If
    
    cmptPatientBerlinPosSelect6.SetParameter(0, patientID)
    ptPatientBerlinPosSelect6 = cmptPatientBerlinPosSelect6.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
    Return ptPatientBerlinPosSelect6
  End Function
  
  Public Function DeleteByPatientID(ByVal patientID As Int64) As Int32
    init_reader()
    Dim rowsAffected As Int32 = 0
    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmptPatientBerlinPosDelete2 = connDefault.GetCommand("DELETE FROM [ptPatientBerlinPos]  WHERE [PatientID] = @PatientID", False)
    ' As with the readers, the delete command gets its single @PatientID parameter only once.
    If cmptPatientBerlinPosDelete2.IDbCommand.Parameters.Count = 0 Then
      cmptPatientBerlinPosDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
    End If
    
    cmptPatientBerlinPosDelete2.SetParameter(0, patientID)
    ' This is the count reported by ExecuteStmt, so it is zero when the patient has no rows.
    rowsAffected = cmptPatientBerlinPosDelete2.ExecuteStmt()
    Return rowsAffected
  End Function
  
  Public Sub Dispose() Implements IDisposable.Dispose
    ' m_Disposed makes repeated calls do nothing. The nested Finally blocks make sure the
    ' connection is closed and the store disposed even if closing the reader throws.
    If Not m_Disposed Then
      m_Disposed = True
      Try
        If Not m_Closed AndAlso Not ptPatientBerlinPosSelect6 Is Nothing Then
          m_Closed = True
          ptPatientBerlinPosSelect6.Close()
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
    ' Close and Dispose are interchangeable.
    Dispose()
  End Sub
  
  Protected Sub Cleanup()
    If Not dsDefault Is Nothing Then dsDefault.Dispose()
  End Sub
  
  Private Sub Initialize()
    ' Initialize
    m_Disposed = False
    m_Closed = False
    
    scmdbuf = ""
    
    ' A transaction whose Connection is Nothing has already been committed or rolled back. In that
    ' case it is replaced by the one stored in the thread's named data slot, which may itself be
    ' Nothing.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
      Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End If
  End Sub
End Class
