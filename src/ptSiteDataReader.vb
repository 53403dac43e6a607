' Opens forward-only readers over ptSite rows (SiteID, SiteDescription, SiteIsActive), either all
' rows or those matching one SiteID, always ordered by SiteID. Each Open call first runs
' init_reader, which disposes any earlier store, connection and reader, then builds a fresh
' DataStore. The transaction comes from the Transaction property, or from the thread's named data
' slot when none usable is set. The returned reader belongs to the caller, but Close or Dispose
' here closes the reader, the connection and the store together.
Imports Deklarit.Data

Public Class ptSiteDataReader
    Implements System.IDisposable

#Region " Variables "
    Private scmdbuf As String

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ' Not thread safe object...
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmptSiteSelect5 As ReadWriteCommand
    Private daCurrentTransaction As System.Data.IDbTransaction
    Private ptSiteSelect5 As System.Data.IDataReader
#End Region

    Private Sub init_reader()
        If Not dsDefault Is Nothing Then
            ' Releasing the previous reader and connection first lets one instance be reopened;
            ' Initialize then clears m_Disposed so the next Dispose runs again.
            Dispose()
        End If
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Marks that no reader is open yet, so a Dispose before ExecuteReader skips closing
        ' ptSiteSelect5.
        m_Closed = True
    End Sub

    ' Used with DeklaritTransaction.
    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get

        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' Methods
    ' Open
    Public Function Open() As System.Data.IDataReader

        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmptSiteSelect5 = connDefault.GetCommand( _
        "SELECT TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite]" & _
        " TM1 WITH (NOLOCK)" & _
        " ORDER BY" & _
        " TM1.[SiteID] ", _
            False)

        ' Configuration.ReaderCommandBehavior applies only outside a transaction; inside one,
        ' CommandBehavior.Default is passed.
        ptSiteSelect5 = cmptSiteSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptSiteSelect5
    End Function

    ' OpenBySiteID
    Public Function OpenBySiteID(ByVal siteID As Int64) As System.Data.IDataReader

        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmptSiteSelect5 = connDefault.GetCommand( _
        "SELECT TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite]" & _
        " TM1 WITH (NOLOCK)" & _
        " WHERE" & _
        " TM1.[SiteID] = @SiteID" & _
        " ORDER BY" & _
        " TM1.[SiteID] ", _
            False)

        ' @SiteID
        If cmptSiteSelect5.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptSiteSelect5.SetParameter(0, siteID)
        ptSiteSelect5 = cmptSiteSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptSiteSelect5
    End Function

#Region " IDisposable "
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Repeated Dispose or Close calls do nothing until the next Open resets the flag.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not (m_Closed Or ptSiteSelect5 Is Nothing) Then
                    m_Closed = True
                    ptSiteSelect5.Close()
                End If
            Finally
                ' The nested Finally blocks still close the connection and dispose the store if
                ' closing the reader throws.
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
        ' OrElse keeps Connection from being read on Nothing; a transaction with no connection is
        ' replaced by the one stored in the thread slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub
#End Region

End Class
