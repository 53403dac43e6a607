''' <summary>
''' Opens forward-only readers over the xStatus table, returning either all rows or the rows with
''' one StatusID, both ordered by StatusID. Each Open call first runs init_reader, which disposes
''' any earlier data store and picks up the thread's ambient transaction if no usable one is set. It
''' then builds a new SQL Server data store. Dispose closes the reader if it is open, then the
''' connection, then the data store, and each step runs even if an earlier one throws. Close does
''' exactly what Dispose does.
''' </summary>
Public Class xStatusDataReader
  Implements IDisposable
  Private daCurrentTransaction As System.Data.IDbTransaction
  Private scmdbuf As String
  Private m_Disposed As Boolean
  Private m_Closed As Boolean

  Private dsDefault As Deklarit.Data.DataStore
  Private connDefault As Deklarit.Data.ReadWriteConnection
  Private cmxStatusSelect5 As Deklarit.Data.ReadWriteCommand
  Private xStatusSelect5 As System.Data.IDataReader
  Public Sub New()
  End Sub

  Private Sub init_reader()
    ' A store left by an earlier Open is disposed first, which closes its reader and connection
    ' before a new store replaces it.
    If Not dsDefault Is Nothing Then
      Dispose()
    End If
    Initialize()

    dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeKlaritPatientTracking.DeklaritTransaction.TransactionSlotName)

    m_Disposed = False
    m_Closed = True
  End Sub


  Public Property Transaction() As System.Data.IDbTransaction
    Get
      Transaction = daCurrentTransaction
    End Get
    Set(ByVal Value As System.Data.IDbTransaction)
      daCurrentTransaction = Value
    End Set
  End Property

  Public Function Open() As System.Data.IDataReader
    init_reader()
    ' Marks the reader as open, so Dispose will close it.
    m_Closed = False

    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmxStatusSelect5 = connDefault.GetCommand("SELECT TM1.[StatusID], TM1.[StatusName] " & _
                                              "FROM [xStatus] TM1 WITH (NOLOCK) " & _
                                              "ORDER BY TM1.[StatusID] ", False)

    ' The configured behavior applies only when no transaction is set; inside a transaction the
    ' reader uses CommandBehavior.Default.
    xStatusSelect5 = cmxStatusSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
    Open = xStatusSelect5
  End Function

  Public Function OpenByStatusID(ByVal statusID As Int64) As System.Data.IDataReader
    init_reader()
    m_Closed = False

    connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
    cmxStatusSelect5 = connDefault.GetCommand("SELECT TM1.[StatusID], TM1.[StatusName] " & _
                                              "FROM [xStatus] TM1 WITH (NOLOCK) " & _
                                              "WHERE TM1.[StatusID] = @StatusID " & _
                                              "ORDER BY TM1.[StatusID] ", False)
    ' Adds the parameter only when the command has none, so a command that already carries it gets
    ' no duplicate; SetParameter then fills slot 0.
    If cmxStatusSelect5.IDbCommand.Parameters.Count = 0 Then
      cmxStatusSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StatusID", System.Data.DbType.Int64))
    End If
    cmxStatusSelect5.SetParameter(0, statusID)

    xStatusSelect5 = cmxStatusSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
    OpenByStatusID = xStatusSelect5
  End Function

  ' IDisposable
  Public Sub Dispose() Implements System.IDisposable.Dispose
    If Not m_Disposed Then
      m_Disposed = True
      Try
        ' The reader is closed only when it exists and is still marked open.
        If IIf(m_Closed OrElse xStatusSelect5 Is Nothing, False, True) Then
          m_Closed = True
          xStatusSelect5.Close()
        End If
      Finally
        ' The nested Finally blocks close the connection and run Cleanup even if closing the
        ' reader throws.
        Try
          If Not connDefault Is Nothing Then
            connDefault.Close()
          End If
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
    If Not dsDefault Is Nothing Then
      dsDefault.Dispose()
    End If
  End Sub

  Private Sub Initialize()
    m_Disposed = False
    m_Closed = False
    scmdbuf = ""

    ' A set transaction whose Connection is Nothing is replaced by the one in the thread's named
    ' data slot, which may itself be Nothing.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
      Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeKlaritPatientTracking.DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
    End If
  End Sub
End Class
