''' <summary>
''' Reads rows from the xDepartment table as a live IDataReader, ordered by DepartmentID: either
''' every row or the one matching an ID. Each Open call first runs init_reader, which releases any
''' earlier reader, connection and data store. It then takes a transaction from the thread's named
''' data slot when needed and builds a fresh SQL Server data store. The caller reads the returned
''' reader and then calls Close or Dispose, which closes the reader, then the connection, then
''' disposes the data store.
''' </summary>
Public Class xDepartmentDataReader
	Implements IDisposable

    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private cmxDepartmentSelect5 As Deklarit.Data.ReadWriteCommand
    Private xDepartmentSelect5 As IDataReader

	Public Sub New()

	End Sub

	Private Sub init_reader()
		' Dispose runs first so that a reader left open by an earlier Open is closed before its
		' fields are replaced; Initialize then clears the disposed flag that Dispose just set.
		Me.Dispose()
		Me.Initialize()

		Me.dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", DeKlaritPatientTracking.Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

		m_Disposed = False

		m_Closed = True
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Transaction = Me.daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property


    ' Methods
    Public Function Open() As System.Data.IDataReader
        Me.init_reader()

        ' The reader is marked open before it exists, so Dispose will close it once it has been
        ' assigned.
        Me.m_Closed = False

        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

        Me.cmxDepartmentSelect5 = Me.connDefault.GetCommand("SELECT TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1 WITH (NOLOCK) ORDER BY TM1.[DepartmentID] ", False)

        ' Without a transaction the configured reader behavior is used; inside a transaction
        ' CommandBehavior.Default is passed instead.
        Me.xDepartmentSelect5 = Me.cmxDepartmentSelect5.ExecuteReader(CInt(IIf((Me.daCurrentTransaction Is Nothing), DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default)))

        Return Me.xDepartmentSelect5
    End Function

    Public Function OpenByDepartmentID(ByVal departmentID As Long) As System.Data.IDataReader
		Me.init_reader()

        Me.m_Closed = False

        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)

        Me.cmxDepartmentSelect5 = Me.connDefault.GetCommand("SELECT TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1 WITH (NOLOCK) WHERE TM1.[DepartmentID] = @DepartmentID ORDER BY TM1.[DepartmentID] ", False)

        ' The parameter is added only when the command has none, so a command returned with
        ' @DepartmentID already present gets no duplicate; SetParameter then fills slot 0 either
        ' way.
        If (Me.cmxDepartmentSelect5.IDbCommand.Parameters.Count = 0) Then
            Me.cmxDepartmentSelect5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
        End If
        Me.cmxDepartmentSelect5.SetParameter(0, CObj(departmentID))

        Me.xDepartmentSelect5 = Me.cmxDepartmentSelect5.ExecuteReader(CInt(IIf((Me.daCurrentTransaction Is Nothing), DeKlaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default)))

        Return Me.xDepartmentSelect5
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose

        If Not m_Disposed Then
            m_Disposed = True

            ' The nested Try/Finally blocks still close the connection and dispose the data store
            ' when closing the reader throws.
            Try
                If (Not Me.m_Closed AndAlso (Me.xDepartmentSelect5 IsNot Nothing)) Then
                    Me.m_Closed = True
                    Me.xDepartmentSelect5.Close()
                End If
            Finally
                Try
                    If (Me.connDefault IsNot Nothing) Then
                        Me.connDefault.Close()
                    End If
                Finally
                    Me.Cleanup()
                End Try
            End Try

        End If

    End Sub

    Public Sub Close()
        Me.Dispose()
    End Sub

    Protected Sub Cleanup()
        If (Me.dsDefault IsNot Nothing) Then
            Me.dsDefault.Dispose()
        End If
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' A transaction that is unset or no longer has a connection is replaced by whatever the
        ' thread's named data slot holds, which may be Nothing.
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = DirectCast(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

End Class
