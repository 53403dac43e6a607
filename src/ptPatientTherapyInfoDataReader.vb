' Reads rows of the ptPatientTherapyInfo table through DeKlarit data-store objects, either all
' rows or only those matching one ID column, and deletes rows that match one foreign-key column.
' Each Open or Delete method first calls init_reader, which releases the previous store,
' connection and reader, picks up a thread-bound transaction if none is usable, and builds a fresh
' DataStore. The method then takes a connection tied to the current transaction, binds a single
' Int64 parameter and runs the command. Open methods return the live IDataReader that this object
' still owns, so the caller must finish reading before calling Close, Dispose or another Open or
' Delete on the same instance.
Option Explicit On

imports System.Data
imports Deklarit.Data
imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

''' <summary>
''' Holds at most one store, connection and reader at a time, and each call replaces them, so one
''' instance serves one query at a time.
''' </summary>
Public Class ptPatientTherapyInfoDataReader
   Implements System.IDisposable

   ''' <summary>
   ''' Used for every connection this object opens; Initialize replaces it with the thread-slot
   ''' transaction when it is Nothing or its Connection is Nothing.
   ''' </summary>
   private daCurrentTransaction as System.Data.IDbTransaction
   private scmdbuf as string ' build command into here
   
   ''' <summary>
   ''' Guards Dispose so that it releases resources once per init_reader cycle; init_reader sets it
   ''' back to False.
   ''' </summary>
   private m_Disposed as boolean
   ''' <summary>
   ''' Tells Dispose whether a reader is open; only the Open methods set it to False.
   ''' </summary>
   private m_Closed as boolean
   
   private dsDefault as DeKlarit.Data.DataStore
   private connDefault as DeKlarit.Data.ReadWriteConnection

   private cmptPatientTherapyInfoSelect8 as DeKlarit.Data.ReadWriteCommand
   ''' <summary>
   ''' The same object the Open methods return, so disposing this instance closes the caller's
   ''' reader as well.
   ''' </summary>
   Private ptPatientTherapyInfoSelect8 as System.Data.IDataReader

   private cmptPatientTherapyInfoDelete2 as DeKlarit.Data.ReadWriteCommand
   private cmptPatientTherapyInfoDelete3 as DeKlarit.Data.ReadWriteCommand
   private cmptPatientTherapyInfoDelete4 as DeKlarit.Data.ReadWriteCommand

   public Sub New()
   End Sub
   
   ''' <summary>
   ''' On the first call dsDefault is Nothing and nothing is released; on later calls Dispose runs
   ''' first, which closes any reader returned by an earlier Open before the new store is built.
   ''' </summary>
   private Sub init_reader()
       If Not dsDefault Is Nothing Then Dispose()
       Initialize()
       ' Passes the same slot name that Initialize reads, with the SQL Server client and the
       ' connection string from Configuration.
       dsDefault = New DeKlarit.Data.DataStore(New DeKlarit.Data.SqlServerHandler(), "System.Data.SqlClient",  Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
       m_Disposed = False
       ' Left True here so that after a Delete call, which never opens a reader, Dispose does not
       ' try to close a reader left over from an earlier Open.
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

   Public Function Open() as System.Data.IDataReader

       init_reader()
       m_Closed = False
       ' Binding the connection to daCurrentTransaction makes the query run inside that
       ' transaction when one is set.
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       ' NOLOCK reads without taking shared locks, so rows written by uncommitted transactions
       ' elsewhere may be returned; rows come back in ascending PatientTherapyInfoID order.
       cmptPatientTherapyInfoSelect8 = connDefault.GetCommand( _
           "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], " &
           "TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], " & 
           "TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], " & 
           "TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], " & 
           "TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], " & 
           "TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID] " & 
           "FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) " & 
           "ORDER BY TM1.[PatientTherapyInfoID] ", _
           False)
       ' IIf evaluates both arms and returns Object, which is converted to CommandBehavior;
       ' Configuration.ReaderCommandBehavior applies only when there is no transaction, otherwise
       ' CommandBehavior.Default is used.
       ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

       ' The caller gets this object's own reader, so the reader stays usable only until this
       ' instance is closed or reused.
       Open = ptPatientTherapyInfoSelect8

   End Function
   
   
   Public Function OpenByPatientTherapyInfoID(patientTherapyInfoID as Long) as System.Data.IDataReader

       init_reader()
       m_Closed = False
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoSelect8 = connDefault.GetCommand( _
           "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], " &
           "TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], " & 
           "TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], " & 
           "TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], " & 
           "TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], " & 
           "TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID] " & 
           "FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) " & 
           "WHERE TM1.[PatientTherapyInfoID] = @PatientTherapyInfoID " & 
           "ORDER BY TM1.[PatientTherapyInfoID] ", _
           False)
       ' The parameter is added only when the command has none, so if GetCommand returns a command
       ' that already carries it, no duplicate is added and index 0 is simply overwritten.
       If (cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientTherapyInfoID", DbType.Int64))
       End If
       ' The only parameter sits at index 0; for example, passing 42 runs the query with
       ' PatientTherapyInfoID = 42.
       cmptPatientTherapyInfoSelect8.SetParameter(0, patientTherapyInfoID)
       ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

       OpenByPatientTherapyInfoID = ptPatientTherapyInfoSelect8

   End Function
   
   ''' <summary>
   ''' Same steps as OpenByPatientTherapyInfoID, but filters on MachineID, so several rows can
   ''' match, still ordered by PatientTherapyInfoID.
   ''' </summary>
   Public Function OpenByMachineID(machineID as Long) as System.Data.IDataReader

       init_reader()
       m_Closed = False
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoSelect8 = connDefault.GetCommand( _
           "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], " &
           "TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], " & 
           "TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], " & 
           "TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], " & 
           "TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], " & 
           "TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID] " & 
           "FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) " & 
           "WHERE TM1.[MachineID] = @MachineID " & 
           "ORDER BY TM1.[PatientTherapyInfoID] ", _
           False)
       If (cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
       End If
       cmptPatientTherapyInfoSelect8.SetParameter(0, machineID)
       ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

       OpenByMachineID = ptPatientTherapyInfoSelect8

   End Function
   
   ''' <summary>
   ''' Same steps as OpenByMachineID, but filters on HumidifierID.
   ''' </summary>
   Public Function OpenByHumidifierID(humidifierID as Long) as System.Data.IDataReader

       init_reader()
       m_Closed = False
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoSelect8 = connDefault.GetCommand( _
           "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], " &
           "TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], " & 
           "TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], " & 
           "TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], " & 
           "TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], " & 
           "TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID] " & 
           "FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) " & 
           "WHERE TM1.[HumidifierID] = @HumidifierID " & 
           "ORDER BY TM1.[PatientTherapyInfoID] ", _
           False)
       If (cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
       End If
       cmptPatientTherapyInfoSelect8.SetParameter(0, humidifierID)
       ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

       OpenByHumidifierID = ptPatientTherapyInfoSelect8

   End Function
   
   ''' <summary>
   ''' Same steps as OpenByMachineID, but filters on PatientID, returning every therapy row of one
   ''' patient in ID order.
   ''' </summary>
   Public Function OpenByPatientID(patientID as Long) as System.Data.IDataReader

       init_reader()
       m_Closed = False
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoSelect8 = connDefault.GetCommand( _
           "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS], TM1.[PatientTherapyInfoAHI], " &
           "TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], " & 
           "TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], " & 
           "TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyMachineSerial], " & 
           "TM1.[PatientTherapyEquipmentDueDate], TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyOutcome], " & 
           "TM1.[PatientTherapyReviewingClinician], TM1.[PatientID], TM1.[HumidifierID], TM1.[MachineID] " & 
           "FROM [ptPatientTherapyInfo] TM1 WITH (NOLOCK) " & 
           "WHERE TM1.[PatientID] = @PatientID " & 
           "ORDER BY TM1.[PatientTherapyInfoID] ", _
           False)
       If (cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
       End If
       cmptPatientTherapyInfoSelect8.SetParameter(0, patientID)
       ptPatientTherapyInfoSelect8 = cmptPatientTherapyInfoSelect8.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

       OpenByPatientID = ptPatientTherapyInfoSelect8

   End Function
   
   ''' <summary>
   ''' Deletes every row of the given patient and returns the count from ExecuteStmt; the connection
   ''' stays open until the next init_reader or Dispose.
   ''' </summary>
   Public Function DeleteByPatientID(patientID as Long) As Integer

       init_reader()
       ' Overwritten by the ExecuteStmt result; if the statement throws, the exception propagates
       ' and no value is returned.
       DeleteByPatientID = 0
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       ' Unlike the reads, the delete runs without NOLOCK, inside daCurrentTransaction when one is
       ' set, so a rollback of that transaction undoes it.
       cmptPatientTherapyInfoDelete2 = connDefault.GetCommand( _
           "DELETE FROM [ptPatientTherapyInfo] " & 
           " WHERE [PatientID] = @PatientID", _
           False)
       If (cmptPatientTherapyInfoDelete2.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
       End If
       cmptPatientTherapyInfoDelete2.SetParameter(0, patientID)
       DeleteByPatientID = cmptPatientTherapyInfoDelete2.ExecuteStmt()

   End Function
   
   ''' <summary>
   ''' Same pattern as DeleteByPatientID, using its own command field and filtering on HumidifierID.
   ''' </summary>
   Public Function DeleteByHumidifierID(humidifierID as Long) As Integer

       init_reader()
       DeleteByHumidifierID = 0
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoDelete3 = connDefault.GetCommand( _
           "DELETE FROM [ptPatientTherapyInfo] " & 
           " WHERE [HumidifierID] = @HumidifierID", _
           False)
       If (cmptPatientTherapyInfoDelete3.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@HumidifierID", DbType.Int64))
       End If
       cmptPatientTherapyInfoDelete3.SetParameter(0, humidifierID)
       DeleteByHumidifierID = cmptPatientTherapyInfoDelete3.ExecuteStmt()

   End Function
   
   ''' <summary>
   ''' Same pattern as DeleteByPatientID, using its own command field and filtering on MachineID.
   ''' </summary>
   Public Function DeleteByMachineID(machineID as Long) As Integer

       init_reader()
       DeleteByMachineID = 0
       connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
       cmptPatientTherapyInfoDelete4 = connDefault.GetCommand( _
           "DELETE FROM [ptPatientTherapyInfo] " & 
           " WHERE [MachineID] = @MachineID", _
           False)
       If (cmptPatientTherapyInfoDelete4.IDbCommand.Parameters.Count = 0) Then
           cmptPatientTherapyInfoDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@MachineID", DbType.Int64))
       End If
       cmptPatientTherapyInfoDelete4.SetParameter(0, machineID)
       DeleteByMachineID = cmptPatientTherapyInfoDelete4.ExecuteStmt()

   End Function
   

   ''' <summary>
   ''' Releases the reader, then the connection, then the store; the nested Finally blocks ensure
   ''' the connection is still closed and Cleanup still runs when an earlier step throws.
   ''' </summary>
   Public Sub Dispose() implements IDisposable.Dispose
       If Not (m_Disposed) Then
           ' Set before any release step, so a repeated call, including the one made from
           ' init_reader after Close, returns at once.
           m_Disposed = True
           Try
               ' Skipped after a Delete or an earlier Dispose, because m_Closed is True then.
               If Not (m_Closed) AndAlso Not (ptPatientTherapyInfoSelect8 Is Nothing) Then
                   m_Closed = True
                   ptPatientTherapyInfoSelect8.Close()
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
   

   ''' <summary>
   ''' Close and Dispose are the same, and the instance stays reusable: a later Open or Delete
   ''' rebuilds the store and connection through init_reader.
   ''' </summary>
   Public Sub Close()
       Me.Dispose()
   End Sub
   
   ''' <summary>
   ''' The store is disposed but its reference is kept, so the next init_reader still calls Dispose,
   ''' which the m_Disposed guard turns into a no-op.
   ''' </summary>
   Protected Sub Cleanup()
       If Not dsDefault Is Nothing Then dsDefault.Dispose()
   End Sub 'Cleanup

   ''' <summary>
   ''' Resets the state flags and picks the transaction to use. If Transaction is unset, or its
   ''' Connection is Nothing, it is replaced with whatever is stored in the thread's named data
   ''' slot. GetNamedDataSlot creates the slot if it does not exist yet. When the slot is empty the
   ''' transaction stays Nothing, and the commands run outside a transaction.
   ''' </summary>
   Private Sub Initialize()
       m_Disposed = False
       m_Closed = False
       ' set defaults
       scmdbuf = ""
       'Transaction assignment.
       If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)

   End Sub 'Initialize

End Class 'ptPatientTherapyInfoDataReader
