' Reads rows of the xLicenseServer table (key, value and date) from SQL Server and returns the
' live IDataReader. Open returns every row ordered by key, and OpenByLicenseServerKey returns only
' the rows matching one key. Each open first releases any earlier store and connection and, when
' no usable transaction is set, takes one from a named thread data slot. It then opens a
' connection and runs the query. The caller reads the result and then calls Close or Dispose,
' which close the reader, the connection and the data store in that order.
Option Explicit On

Imports System
Imports System.Data
Imports System.Threading
Imports Deklarit.Data

Public Class xLicenseServerDataReader
    Implements IDisposable

    Dim daCurrentTransaction As IDbTransaction
    Dim scmdbuf As String
    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    Private cmxLicenseServerSelect5 As ReadWriteCommand
    Private xLicenseServerSelect5 As IDataReader

    Private Sub init_reader()
        ' Releases the previous reader, connection and store before new ones are made, so calling
        ' Open again on the same instance does not leave them open.
        If Not dsDefault Is Nothing Then Dispose()

        Initialize()

            dsDefault = New DataStore(New SqlServerHandler, _
                "System.Data.SqlClient", _
                Configuration.ConnectionString, _
                DeklaritTransaction.TransactionSlotName)

            m_Disposed = False
            m_Closed = True

    End Sub

#Region " Properties "

    Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#End Region

    Public Function Open() As IDataReader

        init_reader()
        m_Closed = False

        ' The connection is tied to daCurrentTransaction when one is set, so the read takes part
        ' in that transaction.
        connDefault = dsDefault.GetReadWriteConnection( _
        daCurrentTransaction)

        ' WITH (NOLOCK) lets the read run without waiting on locks held by writers, so it can
        ' return rows that are not yet committed.
        cmxLicenseServerSelect5 = connDefault.GetCommand( _
         "SELECT " & _
         "TM1.[LicenseServerKey], " & _
         "TM1.[LicenseServerValue], " & _
         "TM1.[LicenseServerDate] " & _
         "FROM [xLicenseServer] TM1 WITH (NOLOCK) " & _
         "ORDER BY " & _
         "TM1.[LicenseServerKey] " & _
         "", _
          False)


        ' With no transaction the configured reader behaviour is used, and inside a transaction
        ' the plain Default behaviour is used.
        xLicenseServerSelect5 = cmxLicenseServerSelect5.ExecuteReader( _
            IIf(daCurrentTransaction Is Nothing, _
            Configuration.ReaderCommandBehavior, _
            CommandBehavior.Default))

        Return (xLicenseServerSelect5)
    End Function

    Public Function OpenByLicenseServerKey(ByVal licenseServerKey As String) As IDataReader

        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection( _
         daCurrentTransaction)

        cmxLicenseServerSelect5 = connDefault.GetCommand( _
                "SELECT " & _
                "TM1.[LicenseServerKey], " & _
                "TM1.[LicenseServerValue], " & _
                "TM1.[LicenseServerDate] " & _
                "FROM [xLicenseServer] TM1 WITH (NOLOCK) " & _
                "WHERE " & _
                "TM1.[LicenseServerKey] = @LicenseServerKey " & _
                "ORDER BY " & _
                "TM1.[LicenseServerKey] " & _
                "", _
                 False)


        ' The parameter is added only when the command has none, so a command that already carries
        ' it does not get a second one. SetParameter(0, …) relies on it being the first parameter.
        If cmxLicenseServerSelect5.IDbCommand.Parameters.Count = 0 Then
            cmxLicenseServerSelect5.IDbCommand.Parameters.Add( _
                dsDefault.GetDbParameter("@LicenseServerKey", DbType.AnsiString, 250))
        End If

        cmxLicenseServerSelect5.SetParameter(0, licenseServerKey)

        xLicenseServerSelect5 = cmxLicenseServerSelect5.ExecuteReader( _
         IIf(daCurrentTransaction Is Nothing, _
         Configuration.ReaderCommandBehavior, _
         CommandBehavior.Default))

        Return (xLicenseServerSelect5)
    End Function

#Region " Dispose Code "

    '------------------------------------------------------------------
    ' Dispose
    '
    '   Implemented to satisfy IDisposable interface requirement
    '
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The m_Disposed flag makes repeated Dispose or Close calls do nothing after the first
        ' one.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not m_Closed AndAlso Not xLicenseServerSelect5 Is Nothing Then
                    m_Closed = True
                    xLicenseServerSelect5.Close()
                End If
            Finally
                ' The nested Finally blocks still close the connection if closing the reader
                ' throws, and still dispose the store if closing the connection throws.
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

    '------------------------------------------------------------------
    ' Cleanup
    '
    '   Perform cleanup for this instance
    '
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then
            dsDefault.Dispose()
        End If
    End Sub
#End Region

#Region "CODE TO BE IMPLEMENTED BY TEMPLATES, WHEN SUPPORTED"
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' When no transaction is set, or the set one has no connection, the transaction stored in
        ' the thread's named data slot is used.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot( _
              DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#End Region

End Class
