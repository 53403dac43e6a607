Imports System.Data.Common
Imports System.IO
Imports SqlServerOnSqlite

' Configuration.Instance is shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The calling program's part: the provider registered under SQL Server's name, and a new
''' database file made from the schema that the library's configuration points at.
''' </summary>
Public Module TestDatabase

    Public Function Create() As String
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", SqlServerOnSqliteFactory.Instance)
        Dim file As String = Path.Combine(Path.GetTempPath(), "PatientTracking-" & Guid.NewGuid().ToString("N") & ".db")
        Dim connectionString As String = "Data Source=" & file & ";Initial Catalog=PatientTrackingSystem"
        Using connection As DbConnection = DbProviderFactories.GetFactory("System.Data.SqlClient").CreateConnection()
            connection.ConnectionString = connectionString
            connection.Open()
            Using command As DbCommand = connection.CreateCommand()
                command.CommandText = IO.File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "PatientTrackingSystem.sql"))
                command.ExecuteNonQuery()
            End Using
        End Using
        Dim provider As New DefaultConfigurationProvider()
        provider.SetConnectionString(connectionString)
        Configuration.ConfigurationProvider = provider
        Return connectionString
    End Function

    ''' <summary>
    ''' Runs a statement on the database the library points at, for rows of tables whose
    ''' objects a test doesn't go through.
    ''' </summary>
    Public Sub Execute(ByVal sql As String)
        Dim connection As IDbConnection = Configuration.GetConnection()
        Try
            Dim command As IDbCommand = connection.CreateCommand()
            command.CommandText = sql
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Every value of the given column that a reader returns, in its order.
    ''' </summary>
    Public Function ReadColumn(ByVal reader As IDataReader, ByVal column As String) As List(Of Object)
        Dim values As New List(Of Object)
        While reader.Read()
            values.Add(reader(column))
        End While
        Return values
    End Function

End Module
