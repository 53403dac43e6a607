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

        Public Overrides Function CreateParameter() As DbParameter
            Return New SqliteParameter()
        End Function
    End Class

    ''' <summary>
    ''' Turns the T-SQL forms in use into SQLite's.
    ''' </summary>
    Public Module TSql
        Private ReadOnly TableHint As New Regex("\s+WITH\s*\(\s*(NOLOCK|UPDLOCK)\s*\)", RegexOptions.IgnoreCase)
        Private ReadOnly SelectTop As New Regex("\bSELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Private ReadOnly Identity As New Regex("\b\w+\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", RegexOptions.IgnoreCase)
        Private ReadOnly PlusBeforeString As New Regex("\+(?=\s*')")
        Private ReadOnly PlusAfterString As New Regex("(?<='\s*)\+")

        Public Function ToSqlite(ByVal sql As String) As String
            sql = TableHint.Replace(sql, "")
            sql = sql.Replace("SCOPE_IDENTITY()", "last_insert_rowid()")
            sql = Identity.Replace(sql, "INTEGER")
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

        Protected Overrides ReadOnly Property DbConnection() As DbConnection
            Get
                Return m_Connection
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
            m_Inner.Transaction = If(m_Connection.CurrentTransaction Is Nothing, Nothing, m_Connection.CurrentTransaction.Inner)
            m_Inner.CommandText = TSql.ToSqlite(CommandText)
            Return m_Inner
        End Function

        Public Overrides Sub Cancel()
            m_Inner.Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Ready().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Ready().ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return Ready().ExecuteReader(behavior)
        End Function
    End Class

End Namespace
