' Reads rows of the xPrivileges table (ID, level, description, ordered by ID), either all of them
' or those matching one ID, and hands back a live IDataReader. Each Open call first tears down any
' earlier store through init_reader, then builds a fresh DataStore, gets a connection tied to the
' current transaction and runs its query. The transaction comes from the Transaction property, or
' from the thread's named data slot when that is unset. Callers must Close or Dispose the object
' to release the reader, connection and store.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Data

Public Class xPrivilegesDataReader
    Implements IDisposable

    Private daCurrentTransaction As System.Data.IDbTransaction
    Private scmdbuf As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private cmxPrivilegesSelect5 As Deklarit.Data.ReadWriteCommand
    Private xPrivilegesSelect5 As IDataReader

    Public Sub New()
    End Sub
    Private Sub init_reader()
        ' A second Open on the same instance disposes the previous store, closing any reader it
        ' returned earlier.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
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

    Public Function Open() As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxPrivilegesSelect5 = connDefault.GetCommand("SELECT TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1 WITH (NOLOCK) ORDER BY TM1.[PrivilegeID] ", False)
        ' IIf evaluates both arms and returns Object, so this relies on Option Strict Off to
        ' convert the result to CommandBehavior.
        xPrivilegesSelect5 = cmxPrivilegesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xPrivilegesSelect5
    End Function

    Public Function OpenByPrivilegeID(ByVal privilegeID As Long) As IDataReader
        init_reader()
        m_Closed = False
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        cmxPrivilegesSelect5 = connDefault.GetCommand("SELECT TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1 WITH (NOLOCK) WHERE TM1.[PrivilegeID] = @PrivilegeID ORDER BY TM1.[PrivilegeID] ", False)
        ' The parameter is added only when the command has none, so it is never added twice;
        ' SetParameter then fills slot 0 with the ID.
        If cmxPrivilegesSelect5.IDbCommand.Parameters.Count = 0 Then cmxPrivilegesSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PrivilegeID", DbType.Int64))
        cmxPrivilegesSelect5.SetParameter(0, privilegeID)
        xPrivilegesSelect5 = cmxPrivilegesSelect5.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xPrivilegesSelect5
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The m_Disposed flag makes repeated calls do nothing, and the nested Finally blocks still
        ' close the connection and dispose the store if closing the reader throws.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not (m_Closed OrElse xPrivilegesSelect5 Is Nothing) Then
                    m_Closed = True
                    xPrivilegesSelect5.Close()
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
        Dispose()
    End Sub
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub


    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        ' A transaction whose Connection is Nothing is treated like no transaction and is replaced
        ' by the value in the thread's data slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub
End Class
