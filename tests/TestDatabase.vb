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
    ''' A new row of each table that an address or a contact names, key 1 in a new database.
    ''' </summary>
    Private ReadOnly References As New Dictionary(Of String, String) From {
        {"SuburbID", "INSERT INTO [xSuburbs] ([SuburbName]) VALUES ('Kew')"},
        {"StateID", "INSERT INTO [xStates] ([StateName]) VALUES ('VIC')"},
        {"AddressTypeID", "INSERT INTO [xAddressTypes] ([AddressTypeName], [AddressTypeShow]) VALUES ('Home', 1)"},
        {"PostcodeID", "INSERT INTO [xPostcodes] ([PostcodeNumber]) VALUES ('3101')"},
        {"CountryID", "INSERT INTO [xCountries] ([CountryCode], [CountryName]) VALUES ('AU', 'Australia')"},
        {"CompanyID", "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic', 1);" &
                      "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Acme', 1, 1)"},
        {"SalutationID", "INSERT INTO [xSalutation] ([SalutationName]) VALUES ('Dr')"},
        {"DepartmentID", "INSERT INTO [xDepartment] ([DepartmentCode], [DepartmentName], [DepartmentIsActive]) VALUES ('SL', 'Sleep', 1)"}}

    ''' <summary>
    ''' A statement that saves an address (or a contact) naming the row with this key in the given
    ''' column, and a new row of each other table that it names.
    ''' </summary>
    Public Function AddressNaming(ByVal column As String, ByVal key As Object) As String
        Return Naming("xAddresses", "[AddressLine1]", "'1 Main St'", {"SuburbID", "StateID", "AddressTypeID", "PostcodeID", "CountryID", "CompanyID"}, column, key)
    End Function

    Public Function ContactNaming(ByVal column As String, ByVal key As Object) As String
        Return Naming("xContacts", "[ContactFirstName], [ContactIsActive]", "'Ann', 1", {"SalutationID", "CompanyID", "DepartmentID"}, column, key)
    End Function

    Private Function Naming(ByVal table As String, ByVal fields As String, ByVal values As String, ByVal named As String(),
                            ByVal column As String, ByVal key As Object) As String
        Dim sql As String = ""
        For Each reference As String In named
            If reference <> column Then sql &= References(reference) & ";"
        Next
        Return sql & "INSERT INTO [" & table & "] (" & fields & ", [" & String.Join("], [", named) & "]) VALUES (" & values & ", " &
            String.Join(", ", named.Select(Function(reference) If(reference = column, key.ToString(), "1"))) & ")"
    End Function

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
