' Reads rows of the xContacts table on SQL Server, either all rows or those matching one ID
' column, and deletes rows by company, salutation or department. Every Open and Delete method
' first calls init_reader, which disposes the previous store, resets the flags, takes the thread's
' transaction if none was set, and builds a new DataStore. Each method then gets a connection
' bound to daCurrentTransaction, prepares one command and runs it. Open methods hand back the live
' IDataReader, so the caller must finish reading before calling Dispose or Close, which close the
' reader, then the connection, then the store.
Option Explicit On

Imports Deklarit.Data
Imports System.Threading

Public Class xContactsDataReader
    Implements IDisposable

    ' Create a Reader managed Database transaction
    ' Transactie aanmaken per reader
    Private daCurrentTransaction As IDbTransaction
    Private scmdbuf As String

    Private m_Disposed As Boolean
    ''' <summary>
    ''' True while no reader from an Open call is waiting to be closed. Dispose checks it before
    ''' closing xContactsSelect8.
    ''' </summary>
    Private m_Closed As Boolean

    ' DataStores Objects
    ' Create objects to connect to databases
    Private dsDefault As DataStore
    ''' <summary>
    ''' Replaced on each Open or Delete call, so Dispose only closes the connection from the latest
    ''' call.
    ''' </summary>
    Private connDefault As ReadWriteConnection

    ' SqlCommands
    ' Definieer per command een object
    Private cmxContactsSelect8 As ReadWriteCommand
    ''' <summary>
    ''' The same object the Open methods return, so closing it in Dispose also ends the caller's
    ''' reader.
    ''' </summary>
    Private xContactsSelect8 As IDataReader
    Private cmxContactsDelete2 As ReadWriteCommand
    Private cmxContactsDelete3 As ReadWriteCommand
    Private cmxContactsDelete4 As ReadWriteCommand

    ' Create a new Reader
    Public Sub New()
    End Sub

    ' Initialize new reader data store object
    Private Sub init_reader()
        ' A second call on the same instance first disposes the earlier reader, connection and
        ' store, so a reader returned by an earlier Open is closed at that point. Dispose leaves
        ' m_Disposed True, and Initialize sets it back to False so the next Dispose does its work
        ' again.
        If Not dsDefault Is Nothing Then Dispose()

        ' Initialize Reader variables
        Me.Initialize()

        ' Create DataStores Objects
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Object has no been disposed yet
        m_Disposed = False

        ' The Object is closed
        m_Closed = True

    End Sub

    ' Manage transaction parameter
    Public Property Transaction() As IDbTransaction
        Get
            ' Nothing until set or until Initialize fills it from the thread slot. After that it
            ' stays for every later call on this instance.
            Return daCurrentTransaction
        End Get

        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set

    End Property

    Public Function Open() As IDataReader
        init_reader()

        Me.m_Closed = False
        ' The connection takes part in daCurrentTransaction when one is set.
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        ' Rows come back ordered by ContactID. NOLOCK makes SQL Server read without shared locks,
        ' so rows not yet committed by other transactions can appear.
        Me.cmxContactsSelect8 = Me.connDefault.GetCommand("SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID], TM1.[DepartmentID], TM1.[ContactPicture] FROM [xContacts] TM1 WITH (NOLOCK) ORDER BY TM1.[ContactID] ", False)
        ' Without a transaction the behaviour comes from Configuration.ReaderCommandBehavior.
        ' Inside a transaction it is CommandBehavior.Default. IIf evaluates both branches and
        ' returns an Object that is passed on as the behaviour.
        Me.xContactsSelect8 = Me.cmxContactsSelect8.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xContactsSelect8
    End Function
    Public Function OpenByContactID(ByVal contactID As Long) As IDataReader
        init_reader()

        Me.m_Closed = False
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsSelect8 = Me.connDefault.GetCommand("SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID], TM1.[DepartmentID], TM1.[ContactPicture] FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] = @ContactID ORDER BY TM1.[ContactID] ", False)
        ' The parameter is added only when the command has none, so a command that already has one
        ' isn't given a duplicate. SetParameter then fills position 0. For example,
        ' OpenByContactID(42) returns at most the rows whose ContactID is 42.
        If Me.cmxContactsSelect8.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
        Me.cmxContactsSelect8.SetParameter(0, contactID)
        Me.xContactsSelect8 = Me.cmxContactsSelect8.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xContactsSelect8
    End Function
    ''' <summary>
    ''' Same steps as OpenByContactID, filtering on DepartmentID. Several rows can match, and they
    ''' are returned in ContactID order.
    ''' </summary>
    Public Function OpenByDepartmentID(ByVal departmentID As Long) As IDataReader
        init_reader()

        Me.m_Closed = False
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsSelect8 = Me.connDefault.GetCommand("SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID], TM1.[DepartmentID], TM1.[ContactPicture] FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[DepartmentID] = @DepartmentID ORDER BY TM1.[ContactID] ", False)
        If Me.cmxContactsSelect8.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
        Me.cmxContactsSelect8.SetParameter(0, departmentID)
        Me.xContactsSelect8 = Me.cmxContactsSelect8.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xContactsSelect8
    End Function
    ''' <summary>
    ''' Same steps as OpenByContactID, filtering on SalutationID, with matches ordered by ContactID.
    ''' </summary>
    Public Function OpenBySalutationID(ByVal salutationID As Long) As IDataReader
        init_reader()

        Me.m_Closed = False
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsSelect8 = Me.connDefault.GetCommand("SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID], TM1.[DepartmentID], TM1.[ContactPicture] FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[SalutationID] = @SalutationID ORDER BY TM1.[ContactID] ", False)
        If Me.cmxContactsSelect8.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
        Me.cmxContactsSelect8.SetParameter(0, salutationID)
        Me.xContactsSelect8 = Me.cmxContactsSelect8.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xContactsSelect8
    End Function
    ''' <summary>
    ''' Same steps as OpenByContactID, filtering on CompanyID, with matches ordered by ContactID.
    ''' </summary>
    Public Function OpenByCompanyID(ByVal companyID As Long) As IDataReader
        init_reader()

        Me.m_Closed = False
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsSelect8 = Me.connDefault.GetCommand("SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID], TM1.[DepartmentID], TM1.[ContactPicture] FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] = @CompanyID ORDER BY TM1.[ContactID] ", False)
        If Me.cmxContactsSelect8.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsSelect8.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        Me.cmxContactsSelect8.SetParameter(0, companyID)
        Me.xContactsSelect8 = Me.cmxContactsSelect8.ExecuteReader(IIf(Me.daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return xContactsSelect8
    End Function

    ''' <summary>
    ''' Deletes every contact of the company and returns the row count reported by ExecuteStmt,
    ''' which is 0 when nothing matched. The connection stays open until Dispose, Close or the next
    ''' call on this instance.
    ''' </summary>
    Public Function DeleteByCompanyID(ByVal companyID As Long) As Integer
        init_reader()

        Dim deleteByCondition As Integer = 0
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsDelete2 = connDefault.GetCommand("DELETE FROM [xContacts]  WHERE [CompanyID] = @CompanyID", False)
        ' Same guard as in the Open methods: the parameter is added only when the command has
        ' none, and position 0 then takes the value.
        If Me.cmxContactsDelete2.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsDelete2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        Me.cmxContactsDelete2.SetParameter(0, companyID)
        deleteByCondition = Me.cmxContactsDelete2.ExecuteStmt
        ' Assigning to the function name sets the return value.
        DeleteByCompanyID = deleteByCondition
    End Function
    ''' <summary>
    ''' Same steps as DeleteByCompanyID, removing rows with the given SalutationID.
    ''' </summary>
    Public Function DeleteBySalutationID(ByVal salutationID As Long) As Integer
        init_reader()

        Dim deleteByCondition As Integer = 0
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsDelete3 = connDefault.GetCommand("DELETE FROM [xContacts]  WHERE [SalutationID] = @SalutationID", False)
        If Me.cmxContactsDelete3.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsDelete3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
        Me.cmxContactsDelete3.SetParameter(0, salutationID)
        deleteByCondition = Me.cmxContactsDelete3.ExecuteStmt
        DeleteBySalutationID = deleteByCondition
    End Function
    ''' <summary>
    ''' Same steps as DeleteByCompanyID, removing rows with the given DepartmentID.
    ''' </summary>
    Public Function DeleteByDepartmentID(ByVal departmentID As Long) As Integer
        init_reader()

        Dim deleteByCondition As Integer = 0
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
        Me.cmxContactsDelete4 = connDefault.GetCommand("DELETE FROM [xContacts]  WHERE [DepartmentID] = @DepartmentID", False)
        If Me.cmxContactsDelete4.IDbCommand.Parameters.Count = 0 Then Me.cmxContactsDelete4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
        Me.cmxContactsDelete4.SetParameter(0, departmentID)
        deleteByCondition = Me.cmxContactsDelete4.ExecuteStmt
        DeleteByDepartmentID = deleteByCondition
    End Function

    ' Close and release resources
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Makes repeated calls do nothing until init_reader runs again.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' Close the reader
                If Not m_Closed AndAlso Not xContactsSelect8 Is Nothing Then
                    m_Closed = True
                    xContactsSelect8.Close()
                End If
            Finally
                ' The nested Finally blocks still close the connection and dispose the store when
                ' closing the reader throws, and still dispose the store when closing the
                ' connection throws.
                Try
                    ' Close the AppBlocks connection
                    ' to the database
                    If Not Me.connDefault Is Nothing Then Me.connDefault.Close()
                Finally
                    ' Cleanup my own resources
                    Me.Cleanup()
                End Try
            End Try
        End If
    End Sub

    ' Close and release resources onyl if need to be called explicitly
    Public Sub Close()
        ' Same effect as Dispose. After it, the instance can be reused, because the next Open or
        ' Delete call runs init_reader again.
        Me.Dispose()
    End Sub

    ' Get rid of all those managed objects 
    Protected Sub Cleanup()
        ' dispose AppBlocks resources
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    ' Initialize Reader variables
    Private Sub Initialize()

        ' Object has no been disposed yet
        Me.m_Disposed = False

        ' Recorset not yet open
        Me.m_Closed = False

        ' Zet sql buffer in begintoestand
        scmdbuf = ""

        ' Manage Transaction associated to the Thread
        ' OpenByXXX() should take part in a business transaction
        ' Take the current transaction of your thread, managed by DeklaritTransaction
        If Me.Transaction Is Nothing Then
            ' Reads the transaction that DeklaritTransaction keeps in the thread's named data
            ' slot. If the slot is empty the property stays Nothing and the commands run outside
            ' any transaction.
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
