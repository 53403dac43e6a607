' Stand-in for SQL Server, which cannot run here: an ADO.NET provider that hands every statement
' on to SQLite (Microsoft.Data.Sqlite), rewriting just the T-SQL forms that the project's
' statements and schema use. It takes a SQL Server connection string; its Data Source names the
' database file. A calling program registers it under the invariant name System.Data.SqlClient:
'   DbProviderFactories.RegisterFactory("System.Data.SqlClient", SqlServerOnSqliteFactory.Instance)
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Namespace SqlServerOnSqlite

    Public NotInheritable Class SqlServerOnSqliteFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New SqlServerOnSqliteFactory()

        Private Sub New()
        End Sub

        Public Overrides Function CreateConnection() As DbConnection
            Return New TSqlConnection()
        End Function

        Public Overrides Function CreateCommand() As DbCommand
            Return New TSqlCommand()
        End Function

        ''' <summary>
        ''' Parameters are SqliteParameter, not SqlParameter, so they carry SqliteType rather than
        ''' SqlDbType, and a cast to SqlParameter fails.
        ''' </summary>
        Public Overrides Function CreateParameter() As DbParameter
            Return New SqliteParameter()
        End Function
    End Class

    ''' <summary>
    ''' Turns the T-SQL forms in use into SQLite's.
    ''' </summary>
    Public Module TSql
        ''' <summary>
        ''' SQL Server's NOLOCK and UPDLOCK hints are simply dropped here, so no update lock is
        ''' taken and nothing is read uncommitted. SQLite locks the whole database file rather than
        ''' single rows.
        ''' </summary>
        Private ReadOnly TableHint As New Regex("\s+WITH\s*\(\s*(NOLOCK|UPDLOCK)\s*\)", RegexOptions.IgnoreCase)
        ''' <summary>
        ''' Only TOP followed by a plain number is rewritten. TOP (n) passes through unchanged, and
        ''' SQLite rejects it.
        ''' </summary>
        Private ReadOnly SelectTop As New Regex("\bSELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        ''' <summary>
        ''' Seed and increment are ignored. IDENTITY(100,5) still numbers rows 1, 2, 3 here, where
        ''' SQL Server would hand out 100, 105, 110.
        ''' </summary>
        Private ReadOnly Identity As New Regex("\b\w+\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", RegexOptions.IgnoreCase)
        ''' <summary>
        ''' Only a + that stands beside a quoted literal becomes ||. A + between two string columns
        ''' stays numeric addition in SQLite, unlike SQL Server's concatenation.
        ''' </summary>
        Private ReadOnly PlusBeforeString As New Regex("\+(?=\s*')")
        Private ReadOnly PlusAfterString As New Regex("(?<='\s*)\+")

        Public Function ToSqlite(ByVal sql As String) As String
            sql = TableHint.Replace(sql, "")
            sql = sql.Replace("SCOPE_IDENTITY()", "last_insert_rowid()")
            ' AUTOINCREMENT: as with IDENTITY, a key once handed out is never handed out again.
            sql = Identity.Replace(sql, "INTEGER PRIMARY KEY AUTOINCREMENT")
            sql = PlusBeforeString.Replace(sql, "||")
            sql = PlusAfterString.Replace(sql, "||")
            Dim top As Match = SelectTop.Match(sql)
            While top.Success
                ' The SELECT ends at the bracket that closes its sub-query, at ";" or at the end.
                Dim bodyStart As Integer = top.Index + top.Length
                Dim bodyEnd As Integer = bodyStart
                Dim depth As Integer = 0
                Dim quoted As Boolean = False
                While bodyEnd < sql.Length
                    Dim c As Char = sql(bodyEnd)
                    If c = "'"c Then
                        quoted = Not quoted
                    ElseIf Not quoted Then
                        If c = "("c Then
                            depth += 1
                        ElseIf c = ")"c Then
                            If depth = 0 Then Exit While
                            depth -= 1
                        ElseIf c = ";"c AndAlso depth = 0 Then
                            Exit While
                        End If
                    End If
                    bodyEnd += 1
                End While
                sql = sql.Substring(0, top.Index) & "SELECT " & sql.Substring(bodyStart, bodyEnd - bodyStart).TrimEnd() &
                      " LIMIT " & top.Groups(1).Value & " " & sql.Substring(bodyEnd)
                top = SelectTop.Match(sql)
            End While
            Return sql
        End Function
    End Module

    Public Class TSqlConnection
        Inherits DbConnection

        Private ReadOnly m_Inner As New SqliteConnection()
        Private m_ConnectionString As String = ""
        Friend CurrentTransaction As TSqlTransaction

        Friend ReadOnly Property Inner() As SqliteConnection
            Get
                Return m_Inner
            End Get
        End Property

        ''' <summary>
        ''' Keeps the SQL Server string as given; SQLite opens the file that Data Source names, with
        ''' foreign keys enforced.
        ''' </summary>
        Public Overrides Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = If(value, "")
                Dim given As New DbConnectionStringBuilder() With {.ConnectionString = m_ConnectionString}
                Dim file As Object = Nothing
                given.TryGetValue("Data Source", file)
                ' Only Data Source is read. Initial Catalog, credentials and timeouts in the SQL
                ' Server string have no effect, and pooling is off whatever the string says.
                Dim builder As New SqliteConnectionStringBuilder() With {.DataSource = CStr(file), .ForeignKeys = True, .Pooling = False}
                m_Inner.ConnectionString = builder.ConnectionString
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return m_Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return m_Inner.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Return m_Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                Return m_Inner.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            m_Inner.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Open()
            m_Inner.Open()
        End Sub

        Public Overrides Sub Close()
            CurrentTransaction = Nothing
            m_Inner.Close()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            CurrentTransaction = New TSqlTransaction(Me, m_Inner.BeginTransaction(isolationLevel))
            Return CurrentTransaction
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New TSqlCommand() With {.Connection = Me}
        End Function
    End Class

    Public Class TSqlTransaction
        Inherits DbTransaction

        Private ReadOnly m_Connection As TSqlConnection
        Friend ReadOnly Inner As SqliteTransaction

        Friend Sub New(ByVal connection As TSqlConnection, ByVal inner As SqliteTransaction)
            m_Connection = connection
            Me.Inner = inner
        End Sub

        ''' <summary>Nothing once Commit or Rollback has ended the transaction.</summary>
        Protected Overrides ReadOnly Property DbConnection() As DbConnection
            Get
                Return If(m_Connection.CurrentTransaction Is Me, m_Connection, Nothing)
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
            Get
                Return Inner.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Inner.Commit()
            m_Connection.CurrentTransaction = Nothing
        End Sub

        Public Overrides Sub Rollback()
            Inner.Rollback()
            m_Connection.CurrentTransaction = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Runs its T-SQL text on SQLite, inside the transaction its connection has open.
    ''' </summary>
    Public Class TSqlCommand
        Inherits DbCommand

        Private ReadOnly m_Inner As New SqliteCommand()
        Private m_Connection As TSqlConnection
        Private m_Transaction As DbTransaction

        Public Overrides Property CommandText() As String

        Public Overrides Property CommandTimeout() As Integer
            Get
                Return m_Inner.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                m_Inner.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType() As CommandType
            Get
                Return m_Inner.CommandType
            End Get
            Set(ByVal value As CommandType)
                m_Inner.CommandType = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible() As Boolean

        Public Overrides Property UpdatedRowSource() As UpdateRowSource

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return m_Connection
            End Get
            Set(ByVal value As DbConnection)
                m_Connection = CType(value, TSqlConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return m_Transaction
            End Get
            Set(ByVal value As DbTransaction)
                m_Transaction = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return m_Inner.Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return m_Inner.CreateParameter()
        End Function

        Private Function Ready() As SqliteCommand
            m_Inner.Connection = m_Connection.Inner
            ' The connection's open transaction is always used, whatever the command's Transaction
            ' holds. SqlClient instead throws when a command on a connection with a pending
            ' transaction has none set, or has a different one.
            m_Inner.Transaction = If(m_Connection.CurrentTransaction Is Nothing, Nothing, m_Connection.CurrentTransaction.Inner)
            m_Inner.CommandText = TSql.ToSqlite(CommandText)
            Return m_Inner
        End Function

        Public Overrides Sub Cancel()
            m_Inner.Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing, whereas SqlCommand.Prepare builds a prepared statement on the server.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Ready().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Ready().ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return New TSqlDataReader(Ready().ExecuteReader(behavior))
        End Function
    End Class

    ''' <summary>
    ''' Gives each column's values in the .NET type that SQL Server gives for its declared type
    ''' (SQLite keeps integers as Int64, dates as text and money as real numbers).
    ''' </summary>
    Public Class TSqlDataReader
        Inherits DbDataReader

        Private ReadOnly m_Inner As DbDataReader

        Friend Sub New(ByVal inner As DbDataReader)
            m_Inner = inner
        End Sub

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Dim declared As String = m_Inner.GetDataTypeName(ordinal).ToUpperInvariant()
            If declared.StartsWith("VARCHAR", StringComparison.Ordinal) Then Return GetType(String)
            Select Case declared
                Case "BIGINT" : Return GetType(Long)
                Case "INT" : Return GetType(Integer)
                Case "SMALLINT" : Return GetType(Short)
                Case "BIT" : Return GetType(Boolean)
                Case "DATETIME" : Return GetType(DateTime)
                Case "MONEY" : Return GetType(Decimal)
                Case "IMAGE" : Return GetType(Byte())
                ' Declared types not listed, such as DECIMAL or TINYINT, keep the type SQLite
                ' reports for the stored value (Int64, Double or String). SqlClient would give
                ' Decimal or Byte.
                Case Else : Return m_Inner.GetFieldType(ordinal)
            End Select
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            If m_Inner.IsDBNull(ordinal) Then Return DBNull.Value
            Dim type As Type = GetFieldType(ordinal)
            If type Is GetType(DateTime) Then Return m_Inner.GetDateTime(ordinal)
            If type Is GetType(Byte()) Then Return m_Inner.GetFieldValue(Of Byte())(ordinal)
            Return Convert.ChangeType(m_Inner.GetValue(ordinal), type, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetValues(ByVal values As Object()) As Integer
            Dim count As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To count - 1
                values(i) = GetValue(i)
            Next
            Return count
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth() As Integer
            Get
                Return m_Inner.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount() As Integer
            Get
                Return m_Inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows() As Boolean
            Get
                Return m_Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed() As Boolean
            Get
                Return m_Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected() As Integer
            Get
                Return m_Inner.RecordsAffected
            End Get
        End Property

        Public Overrides Sub Close()
            m_Inner.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            Return m_Inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return m_Inner.NextResult()
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_Inner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_Inner.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return m_Inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return m_Inner.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return m_Inner.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return m_Inner.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return m_Inner.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return m_Inner.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return m_Inner.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return m_Inner.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return m_Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return m_Inner.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return m_Inner.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return m_Inner.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return m_Inner.GetString(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return New DbEnumerator(Me)
        End Function
    End Class

End Namespace
