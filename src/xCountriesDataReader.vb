' Reads the CountryID, CountryCode and CountryName columns of the xCountries table, ordered by
' CountryID, either for all rows or for one ID, and returns a live IDataReader. Each Open call
' first resets state through init_reader, which disposes anything left from an earlier open, runs
' Initialize and builds a fresh DataStore from the configured connection string. The caller reads
' from the returned reader and then calls Close or Dispose, which closes the reader, then the
' connection, then the datastore.
Option Explicit On

Imports System.Data
Imports System.Data.SqlTypes
Imports System.Runtime.InteropServices

Imports Deklarit.Data
Imports Deklarit.Logging
Imports Deklarit.Reflection
Imports Deklarit.Conversion

Imports System.Threading

Public Class xCountriesDataReader : Implements IDisposable

    ''' <summary>
    ''' Handed to GetReadWriteConnection; when Nothing, ExecuteReader uses the configured reader
    ''' behavior instead of CommandBehavior.Default.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String

    ''' <summary>
    ''' m_Disposed makes Dispose act once per open; m_Closed is False only between Open and Dispose,
    ''' so Dispose closes the reader only after an Open.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxCountriesSelect5 As ReadWriteCommand
    Dim xCountriesSelect5 As IDataReader

    Public Sub New()
    End Sub

    Private Sub init_reader()
        ' Releases the reader, connection and datastore of a previous Open before this object is
        ' reused; on the first call dsDefault is Nothing and nothing is disposed.
        If Not dsDefault Is Nothing Then Dispose()

        'call initialize function to initialize all members
        Initialize()

        'create datastore(s) from configuration
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", [Configuration].ConnectionString, _
                            DeklaritTransaction.TransactionSlotName)

        'reader is disposed if Dispose is called
        m_Disposed = False
        'reader is closed if reader has not been opened yet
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
        Dim strSelectCmdText As String

        init_reader()

        'open reader
        m_Closed = False

        'switch datastore to temporary datastore or to a default datastore
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        'define select query

        strSelectCmdText = "SELECT TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] " & _
                "FROM [xCountries] TM1 WITH (NOLOCK) " & _
                "ORDER BY TM1.[CountryID] "
        'prepare query for execution
        cmxCountriesSelect5 = connDefault.GetCommand(strSelectCmdText, False)

        ' With no transaction the configured behavior is used; inside a transaction
        ' CommandBehavior.Default is passed.
        xCountriesSelect5 = cmxCountriesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, [Configuration].ReaderCommandBehavior, System.Data.CommandBehavior.Default))

        Return xCountriesSelect5

    End Function

    Public Function OpenByCountryID(ByVal countryID As Int64) As IDataReader
        Dim strSelectCmdText As String

        init_reader()

        'open reader
        m_Closed = False

        'switch datastore to temporary datastore or to a default datastore
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        'define select query
        strSelectCmdText = "SELECT TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] " & _
                "FROM [xCountries] TM1 WITH (NOLOCK) " & _
                "WHERE TM1.[CountryID] = @CountryID " & _
                "ORDER BY TM1.[CountryID] "
        'prepare query for execution
        cmxCountriesSelect5 = connDefault.GetCommand(strSelectCmdText, False)

        ' The parameter is added only when the command has none, so it is never added twice, and
        ' SetParameter(0) then fills that first slot with the ID.
        If cmxCountriesSelect5.IDbCommand.Parameters.Count = 0 Then _
                cmxCountriesSelect5.IDbCommand.Parameters.Add( _
                    dsDefault.GetDbParameter("@CountryID", DbType.Int64))
        cmxCountriesSelect5.SetParameter(0, countryID)

        xCountriesSelect5 = cmxCountriesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, [Configuration].ReaderCommandBehavior, System.Data.CommandBehavior.Default))

        Return xCountriesSelect5

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' Skips the reader when Open never ran or it was already closed.
                If (Not m_Closed) AndAlso (Not xCountriesSelect5 Is Nothing) Then
                    m_Closed = True
                    xCountriesSelect5.Close()
                End If
            Finally
                ' Nested Finally blocks let the connection and datastore still be released if
                ' closing the reader throws.
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    ' Guarded because Dispose can run before init_reader ever created a datastore.
                    If Not dsDefault Is Nothing Then Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()

        Dispose()

    End Sub

    Protected Sub Cleanup()
        'destroy datastore
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        'set default member values
        m_Disposed = False
        ' init_reader sets m_Closed back to True right after this, and it stays True until Open
        ' marks the reader open.
        m_Closed = False

        'empty buffer
        scmdbuf = ""
        'set default transaction object
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then _
            Transaction = _
            CType(Thread.GetData(Thread.GetNamedDataSlot( _
            DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
    End Sub

End Class
