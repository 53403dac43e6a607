' Stand-in for the generator runtime's data layer (namespace Deklarit.Data): the DataStore that
' the adapters and readers open their connections and commands through, its reader helpers, the
' DBMS handler and the transaction and factory contracts. Written from the project's calls; it
' works through ADO.NET on whatever provider is registered under the given invariant name.
Imports System.Threading

Namespace Deklarit.Data

    ''' <summary>
    ''' How a command treats the errors it meets; combined with Or. The generated code names each
    ''' kind in several ways; names of one kind share its value (16 for duplicates, as callers
    ''' also write it).
    ''' </summary>
    <Flags()>
    Public Enum ErrorMask
        None = 0
        ''' <summary>A duplicate key does not throw; DupKey tells of it.</summary>
        AcceptDuplicates = 16
        DupKeyError = AcceptDuplicates
        DupKeyInsert = AcceptDuplicates
        Duplicate = AcceptDuplicates
        CheckUnique = AcceptDuplicates
        DupKey = AcceptDuplicates
        DupKeyMask = AcceptDuplicates
        DuplicateKey = AcceptDuplicates
        DuplicateKeyError = AcceptDuplicates
        Duplicates = AcceptDuplicates
        DuplicatedKey = AcceptDuplicates
        UniqueIndexError = AcceptDuplicates
        NoDupRetrieve = AcceptDuplicates
        IgnoreNullError = AcceptDuplicates
        ErrDupKey = AcceptDuplicates
        IgnoreDupKeys = AcceptDuplicates
        IgnoreRowAlreadyExists = AcceptDuplicates
        ''' <summary>A statement that finds no row is not an error.</summary>
        IgnoreMissing = 1
        AcceptOneEmptyRow = IgnoreMissing
        NoDataFound = IgnoreMissing
        NoRecordError = IgnoreMissing
        ForceNoCheckRowCount = IgnoreMissing
        NotFound = IgnoreMissing
        DoesNotExistOk = IgnoreMissing
        NoDataOkMask = IgnoreMissing
        NoRecords = IgnoreMissing
        NoRecord = IgnoreMissing
        RecordNotFound = IgnoreMissing
        NO_DATA_FOUND_ON_FETCH = IgnoreMissing
        IgnoreNotFound = IgnoreMissing
        NoRowFound = IgnoreMissing
        NorowFetched = IgnoreMissing
        NO_RECORD = IgnoreMissing
        NotFoundWarning = IgnoreMissing
        SqlNotFound = IgnoreMissing
        NoRecordsOK = IgnoreMissing
        NotFoundIgnore = IgnoreMissing
        NotFoundOnDelete = IgnoreMissing
        ''' <summary>A foreign key that stops a statement is told by ForeignKeyError.</summary>
        ForeignKey = 2
        DeleteProtectError = ForeignKey
        Deletes = ForeignKey
        ErrFkNoKey = ForeignKey
        ForeignKeyError = ForeignKey
        ForeignKeyInsert = ForeignKey
        ForeignKeyMask = ForeignKey
        ForeignKeyViolation = ForeignKey
        FkNotFound = ForeignKey
        ForceIntegrityCheck = ForeignKey
        NoFKRetrieve = ForeignKey
        IgnoreArithmeticError = ForeignKey
        Violation = ForeignKey
        HasForeignKey = ForeignKey
        HasForeignKeyCheck = ForeignKey
        InvalidDelete = ForeignKey
        InvalidInsert = ForeignKey
        ON_DELETE_RESTRICT_ERROR = ForeignKey
        REQUIRED_DEPENDENCY_CHECK_ERROR = ForeignKey
        ReturnNullOnConstraintError = ForeignKey
        ReturnOnForeignKeyError = ForeignKey
        ''' <summary>The statement reads back the key it generated; carried, not acted on.</summary>
        ReadsIdentity = 4
        AutoIncrementError = ReadsIdentity
        CheckAutoNumber = ReadsIdentity
        GetAutoincrementValue = ReadsIdentity
        HasReadResult = ReadsIdentity
        HasReadback = ReadsIdentity
        ''' <summary>A null parameter is an error; carried, not acted on.</summary>
        ErrorOnNullParameters = 8
        ''' <summary>Other options of the searches' read statements; carried, not acted on.</summary>
        ReadOptions = 32
        allowPartialKey = ReadOptions
        Command = ReadOptions
        DataAccess = ReadOptions
        DatabaseNotFound = ReadOptions
        EOFExpected = ReadOptions
        Ignore232 = ReadOptions
        IgnoreConstraints = ReadOptions
        IgnoreError_TooManyRows = ReadOptions
        IgnoreNoRowsChanged = ReadOptions
        IgnoreNullKey = ReadOptions
        IgnoreTypeCoercionErrors = ReadOptions
        Lock = ReadOptions
        MaskReadonlyErrors = ReadOptions
        NoDataModified = ReadOptions
        NoError = ReadOptions
        ReturnNullIfError = ReadOptions
        ReturnWarnings = ReadOptions
        SqlError = ReadOptions
        SqlReturnCode = ReadOptions
        SuppressException = ReadOptions
        [Throw] = ReadOptions
        ThrowException = ReadOptions
    End Enum

    Public Interface IDbmsHandler
        Function NewConnection(ByVal connectionString As String, ByVal providerName As String) As IDbConnection
    End Interface

    ''' <summary>
    ''' Opens connections through the ADO.NET provider registered under the invariant name.
    ''' </summary>
    Public Class SqlServerHandler
        Implements IDbmsHandler

        Public Function NewConnection(ByVal connectionString As String, ByVal providerName As String) As IDbConnection Implements IDbmsHandler.NewConnection
            Dim connection As DbConnection = DbProviderFactories.GetFactory(providerName).CreateConnection()
            connection.ConnectionString = connectionString
            connection.Open()
            Return connection
        End Function
    End Class

    Public Interface IDeklaritTransaction
        Sub Commit()
        Sub Rollback()
    End Interface

    Public Interface IDataAdapterFactory
        Function GetDeklaritTransaction() As IDeklaritTransaction
        Function GetDeklaritTransaction(ByVal level As IsolationLevel) As IDeklaritTransaction
    End Interface

    Public NotInheritable Class QueryHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The caller's filter as a condition that goes before the query's own: "(filter) AND ",
        ''' or nothing when there is no filter.
        ''' </summary>
        Public Shared Function AddFilterString(ByVal filter As String) As String
            If String.IsNullOrWhiteSpace(filter) Then Return String.Empty
            Return "(" & filter & ") AND "
        End Function
    End Class

    Public NotInheritable Class Helpers
        Private Sub New()
        End Sub

        Public Shared Function IsRowChanged(ByVal row As DataRow) As Boolean
            Return row.RowState = DataRowState.Added OrElse row.RowState = DataRowState.Modified OrElse row.RowState = DataRowState.Deleted
        End Function
    End Class

    ''' <summary>
    ''' Typed reads of a record's fields; a null field reads as the type's empty value.
    ''' </summary>
    Public Class DbReader
        Public Function GetInt16(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As Short
            isNull = record.IsDBNull(index)
            Return GetInt16(record, index)
        End Function

        Public Function GetInt32(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As Integer
            isNull = record.IsDBNull(index)
            Return GetInt32(record, index)
        End Function

        Public Function GetInt64(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As Long
            isNull = record.IsDBNull(index)
            Return GetInt64(record, index)
        End Function

        Public Function GetString(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As String
            isNull = record.IsDBNull(index)
            Return GetString(record, index)
        End Function

        Public Function GetBoolean(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As Boolean
            isNull = record.IsDBNull(index)
            Return GetBoolean(record, index)
        End Function

        Public Function GetDecimal(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As Decimal
            isNull = record.IsDBNull(index)
            Return GetDecimal(record, index)
        End Function

        Public Function GetDateTime(ByVal record As IDataRecord, ByVal index As Integer, ByRef isNull As Boolean) As DateTime
            isNull = record.IsDBNull(index)
            Return GetDateTime(record, index)
        End Function

        Public Function GetInt16(ByVal record As IDataRecord, ByVal index As Integer) As Short
            Return If(record.IsDBNull(index), 0S, Convert.ToInt16(record.GetValue(index)))
        End Function

        Public Function GetInt32(ByVal record As IDataRecord, ByVal index As Integer) As Integer
            Return If(record.IsDBNull(index), 0, Convert.ToInt32(record.GetValue(index)))
        End Function

        Public Function GetInt64(ByVal record As IDataRecord, ByVal index As Integer) As Long
            Return If(record.IsDBNull(index), 0L, Convert.ToInt64(record.GetValue(index)))
        End Function

        Public Function GetString(ByVal record As IDataRecord, ByVal index As Integer) As String
            Return If(record.IsDBNull(index), String.Empty, Convert.ToString(record.GetValue(index), Globalization.CultureInfo.InvariantCulture))
        End Function

        Public Function GetBoolean(ByVal record As IDataRecord, ByVal index As Integer) As Boolean
            Return Not record.IsDBNull(index) AndAlso Convert.ToBoolean(record.GetValue(index))
        End Function

        Public Function GetDecimal(ByVal record As IDataRecord, ByVal index As Integer) As Decimal
            Return If(record.IsDBNull(index), 0D, Convert.ToDecimal(record.GetValue(index), Globalization.CultureInfo.InvariantCulture))
        End Function

        Public Function GetDateTime(ByVal record As IDataRecord, ByVal index As Integer) As DateTime
            Return If(record.IsDBNull(index), DateTime.MinValue, record.GetDateTime(index))
        End Function

        Public Function GetBinary(ByVal record As IDataRecord, ByVal index As Integer) As Byte()
            Return If(record.IsDBNull(index), New Byte() {}, CType(record.GetValue(index), Byte()))
        End Function
    End Class

    ''' <summary>
    ''' One unit of data access. Connections that it opens itself it also closes; when it is handed
    ''' a transaction, or finds one in the named thread slot, it works on that transaction's
    ''' connection and leaves committing and closing to its owner.
    ''' </summary>
    Public Class DataStore
        Implements IDisposable

        ''' <summary>The mask of a read that may find no rows.</summary>
        Public Const ErrorMaskNoFetchRows As ErrorMask = ErrorMask.IgnoreMissing

        Private ReadOnly m_Handler As IDbmsHandler
        Private ReadOnly m_ProviderName As String
        Private ReadOnly m_ConnectionString As String
        Private ReadOnly m_SlotName As String
        Private ReadOnly m_Opened As New List(Of IDbConnection)
        Private m_ReadWrite As ReadWriteConnection
        Private ReadOnly m_Db As New DbReader()

        Public Sub New(ByVal handler As IDbmsHandler, ByVal providerName As String, ByVal connectionString As String, ByVal transactionSlotName As String)
            m_Handler = handler
            m_ProviderName = providerName
            m_ConnectionString = connectionString
            m_SlotName = transactionSlotName
        End Sub

        Public ReadOnly Property Db() As DbReader
            Get
                Return m_Db
            End Get
        End Property

        Private Function SlotTransaction() As IDbTransaction
            Return TryCast(Thread.GetData(Thread.GetNamedDataSlot(m_SlotName)), IDbTransaction)
        End Function

        Private Function OpenOwn() As IDbConnection
            Dim connection As IDbConnection = m_Handler.NewConnection(m_ConnectionString, m_ProviderName)
            If connection.State <> ConnectionState.Open Then connection.Open()
            m_Opened.Add(connection)
            Return connection
        End Function

        Public Function GetReadWriteConnection(ByVal transaction As IDbTransaction) As ReadWriteConnection
            If transaction Is Nothing Then transaction = SlotTransaction()
            If transaction Is Nothing Then
                m_ReadWrite = New ReadWriteConnection(OpenOwn(), Nothing, True)
            Else
                m_ReadWrite = New ReadWriteConnection(transaction.Connection, transaction, False)
            End If
            Return m_ReadWrite
        End Function

        ''' <summary>
        ''' Reads join the transaction in force, the thread's or this store's own, so that they
        ''' see what it has written; otherwise they get a connection of their own.
        ''' </summary>
        Public Function GetReadOnlyConnection() As ReadOnlyConnection
            Dim transaction As IDbTransaction = SlotTransaction()
            If transaction Is Nothing AndAlso m_ReadWrite IsNot Nothing Then transaction = m_ReadWrite.Transaction
            If transaction Is Nothing Then Return New ReadOnlyConnection(OpenOwn(), Nothing, True)
            Return New ReadOnlyConnection(transaction.Connection, transaction, False)
        End Function

        ''' <summary>
        ''' Reads on a connection and transaction that the caller owns.
        ''' </summary>
        Public Function GetReadOnlyExternalConnection(ByVal connection As IDbConnection, ByVal transaction As IDbTransaction) As ReadOnlyConnection
            Return New ReadOnlyConnection(connection, transaction, False)
        End Function

        Public Sub CloseConnection(ByVal connection As ReadOnlyConnection)
            connection.Close()
        End Sub

        Public Function GetDbParameter(ByVal name As String, ByVal type As DbType) As IDbDataParameter
            Dim parameter As DbParameter = DbProviderFactories.GetFactory(m_ProviderName).CreateParameter()
            parameter.ParameterName = name
            parameter.DbType = type
            Return parameter
        End Function

        Public Function GetDbParameter(ByVal name As String, ByVal type As DbType, ByVal size As Integer) As IDbDataParameter
            Dim parameter As IDbDataParameter = GetDbParameter(name, type)
            parameter.Size = size
            Return parameter
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each connection As IDbConnection In m_Opened
                connection.Close()
            Next
            m_Opened.Clear()
            m_ReadWrite = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The base of the connections a DataStore hands out; a reader closes its connection through it.
    ''' </summary>
    Public MustInherit Class Connection
        Public MustOverride Sub Close()
    End Class

    ''' <summary>
    ''' A connection handed out by a DataStore, with the transaction its commands run in.
    ''' </summary>
    Public Class ReadOnlyConnection
        Inherits Deklarit.Data.Connection

        Private ReadOnly m_Connection As IDbConnection
        Protected m_Transaction As IDbTransaction
        Protected ReadOnly m_Owned As Boolean

        Friend Sub New(ByVal connection As IDbConnection, ByVal transaction As IDbTransaction, ByVal owned As Boolean)
            m_Connection = connection
            m_Transaction = transaction
            m_Owned = owned
        End Sub

        Public ReadOnly Property Connection() As IDbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public ReadOnly Property Transaction() As IDbTransaction
            Get
                Return m_Transaction
            End Get
        End Property

        Protected Function NewCommand(ByVal sql As String) As IDbCommand
            Dim command As IDbCommand = m_Connection.CreateCommand()
            command.CommandText = sql
            command.Transaction = m_Transaction
            Return command
        End Function

        ''' <summary>
        ''' The flag is accepted for the generated code's sake; every call makes a new command.
        ''' </summary>
        Public Function GetCommand(ByVal sql As String, ByVal cached As Boolean) As ReadOnlyCommand
            Return New ReadOnlyCommand(NewCommand(sql))
        End Function

        ''' <summary>
        ''' Closes the connection only when it was opened for this one.
        ''' </summary>
        Public Overrides Sub Close()
            If m_Owned Then m_Connection.Close()
        End Sub
    End Class

    Public Class ReadWriteConnection
        Inherits ReadOnlyConnection

        Private m_Began As Boolean

        Friend Sub New(ByVal connection As IDbConnection, ByVal transaction As IDbTransaction, ByVal owned As Boolean)
            MyBase.New(connection, transaction, owned)
        End Sub

        Public Shadows Function GetCommand(ByVal sql As String, ByVal cached As Boolean) As ReadWriteCommand
            Return New ReadWriteCommand(NewCommand(sql))
        End Function

        ''' <summary>
        ''' Begins a transaction unless this connection already works inside one.
        ''' </summary>
        Public Sub BeginTransaction()
            If m_Transaction Is Nothing Then
                m_Transaction = Connection.BeginTransaction()
                m_Began = True
            End If
        End Sub

        Public Sub Commit()
            If m_Began Then
                m_Transaction.Commit()
                EndTransaction()
            End If
        End Sub

        Public Sub Rollback()
            If m_Began Then
                m_Transaction.Rollback()
                EndTransaction()
            End If
        End Sub

        Private Sub EndTransaction()
            m_Transaction.Dispose()
            m_Transaction = Nothing
            m_Began = False
        End Sub
    End Class

    ''' <summary>
    ''' A command of a DataStore: runs its statement and keeps what the adapters ask of the run.
    ''' </summary>
    Public Class ReadOnlyCommand
        Private ReadOnly m_Command As IDbCommand
        Private m_HasMoreRows As Boolean
        Private m_Locked As Boolean
        Private m_ForeignKeyError As Boolean
        Private m_DupKey As Boolean
        Private m_ErrorMask As ErrorMask

        Friend Sub New(ByVal command As IDbCommand)
            m_Command = command
        End Sub

        Public ReadOnly Property IDbCommand() As IDbCommand
            Get
                Return m_Command
            End Get
        End Property

        Public Property ErrorMask() As ErrorMask
            Get
                Return m_ErrorMask
            End Get
            Set(ByVal value As ErrorMask)
                m_ErrorMask = value
            End Set
        End Property

        Public Property HasMoreRows() As Boolean
            Get
                Return m_HasMoreRows
            End Get
            Set(ByVal value As Boolean)
                m_HasMoreRows = value
            End Set
        End Property

        Public ReadOnly Property Locked() As Boolean
            Get
                Return m_Locked
            End Get
        End Property

        Public ReadOnly Property ForeignKeyError() As Boolean
            Get
                Return m_ForeignKeyError
            End Get
        End Property

        Public ReadOnly Property DupKey() As Boolean
            Get
                Return m_DupKey
            End Get
        End Property

        Public Sub SetParameter(ByVal index As Integer, ByVal value As Object)
            CType(m_Command.Parameters(index), IDataParameter).Value = If(value, DBNull.Value)
        End Sub

        ''' <summary>
        ''' Sets a date parameter; no date (Nothing, DBNull or the empty date) is sent as null.
        ''' </summary>
        Public Sub SetParameterDateObject(ByVal index As Integer, ByVal value As Object)
            If TypeOf value Is DateTime AndAlso CDate(value) = DateTime.MinValue Then value = Nothing
            SetParameter(index, value)
        End Sub

        ''' <summary>
        ''' Runs the statement and moves to its first row; HasMoreRows tells whether there is one.
        ''' A row locked by another writer sets Locked and gives an empty reader.
        ''' </summary>
        Public Function FetchData() As IDataReader
            Dim reader As IDataReader
            Try
                reader = m_Command.ExecuteReader()
            Catch ex As DbException When IsLockError(ex)
                m_Locked = True
                Return NoRows()
            Catch ex As DbException When IsForeignKeyError(ex)
                m_ForeignKeyError = True
                Return NoRows()
            Catch ex As DbException When IsDuplicateError(ex) AndAlso (m_ErrorMask And ErrorMask.AcceptDuplicates) <> 0
                m_DupKey = True
                Return NoRows()
            End Try
            m_HasMoreRows = reader.Read()
            Return reader
        End Function

        Private Function NoRows() As IDataReader
            m_HasMoreRows = False
            Return New DataTable().CreateDataReader()
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader
            Return m_Command.ExecuteReader(behavior)
        End Function

        ''' <summary>
        ''' Runs a statement that returns no rows and gives the count of rows it touched. A foreign key that stops it sets ForeignKeyError;
        ''' a duplicate key sets DupKey where the mask accepts duplicates, and throws otherwise.
        ''' </summary>
        Public Function ExecuteStmt() As Integer
            Try
                Return m_Command.ExecuteNonQuery()
            Catch ex As DbException When IsForeignKeyError(ex)
                m_ForeignKeyError = True
            Catch ex As DbException When IsDuplicateError(ex) AndAlso (m_ErrorMask And ErrorMask.AcceptDuplicates) <> 0
                m_DupKey = True
            Catch ex As DbException When IsLockError(ex)
                m_Locked = True
            End Try
            Return 0
        End Function

        Private Shared Function IsForeignKeyError(ByVal ex As DbException) As Boolean
            Return ex.Message.IndexOf("FOREIGN KEY", StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        Private Shared Function IsDuplicateError(ByVal ex As DbException) As Boolean
            Return ex.Message.IndexOf("UNIQUE", StringComparison.OrdinalIgnoreCase) >= 0 OrElse ex.Message.IndexOf("duplicate key", StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        Private Shared Function IsLockError(ByVal ex As DbException) As Boolean
            Return ex.Message.IndexOf("locked", StringComparison.OrdinalIgnoreCase) >= 0
        End Function
    End Class

    Public Class ReadWriteCommand
        Inherits ReadOnlyCommand

        Friend Sub New(ByVal command As IDbCommand)
            MyBase.New(command)
        End Sub
    End Class

End Namespace
