' Opens forward-only readers over the xCompanyTypes table, returning either all rows or the rows
' with one CompanyTypeID, ordered by CompanyTypeID. Each Open call first runs init_reader, which
' releases any earlier reader, connection and data store and then builds a fresh SQL Server
' DataStore. The returned IDataReader is used through this object's connection, so callers keep
' this object until reading ends. Dispose, or Close, closes the reader, then the connection, then
' the data store, and each step runs even if the one before it throws.
Imports DeKlarit.Data
Public Class xCompanyTypesDataReader
    Implements IDisposable
    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxCompanyTypesSelect5 As ReadWriteCommand
    Private xCompanyTypesSelect5 As IDataReader

    Public Sub New()
    End Sub
    Private Sub init_reader()
        ' A data store here means an earlier Open ran, so its reader and connection are released
        ' before new ones are made.
        If Not dsDefault Is Nothing Then
            Dispose()
            connDefault = Nothing
            xCompanyTypesSelect5 = Nothing
        End If
        ' Initialize clears the flags that Dispose just set and picks up the thread's transaction
        ' before the store is built.
        Initialize()

        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        ' Stays marked closed until an Open call sets it back to False.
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

        cmxCompanyTypesSelect5 = connDefault.GetCommand( _
                       "SELECT TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow]" & _
                       " FROM [xCompanyTypes] TM1 WITH (NOLOCK) ORDER BY TM1.[CompanyTypeID] " _
                   , False)

        ' Without a transaction the configured reader behavior is used, and inside one the default
        ' behavior is used.
        xCompanyTypesSelect5 = cmxCompanyTypesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xCompanyTypesSelect5
    End Function
    Public Function OpenByCompanyTypeID(ByVal companyTypeID As Long) As IDataReader
        init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        cmxCompanyTypesSelect5 = connDefault.GetCommand( _
                       "SELECT TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow]" & _
                       " FROM [xCompanyTypes] TM1 WITH (NOLOCK)" & _
                       " WHERE TM1.[CompanyTypeID] = @CompanyTypeID" & _
                       " ORDER BY TM1.[CompanyTypeID] " _
                   , False)
        ' The parameter is added only when the command has none, which avoids adding a second one,
        ' and SetParameter(0) relies on it being first.
        If cmxCompanyTypesSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxCompanyTypesSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
        End If
        cmxCompanyTypesSelect5.SetParameter(0, companyTypeID)
        xCompanyTypesSelect5 = cmxCompanyTypesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xCompanyTypesSelect5
    End Function
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' Only an opened, unclosed reader is closed, and the flag is set first so a
                ' repeated call skips it.
                If Not m_Closed AndAlso Not xCompanyTypesSelect5 Is Nothing Then
                    m_Closed = True
                    xCompanyTypesSelect5.Close()
                End If
            Finally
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
    ''' <summary>
    ''' Runs last in Dispose, after the reader and connection are closed.
    ''' </summary>
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then
            dsDefault.Dispose()
        End If
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""

        ' An explicitly set transaction is kept unless its connection is gone; otherwise the one
        ' stored in the thread's named slot is used, which may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub
End Class
