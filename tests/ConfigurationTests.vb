Imports System.Configuration

Public Class ConfigurationTests

    <Fact>
    Public Sub ConnectionStringComesFromConnectionStringsThenAppSettingsThenTheSetValueThenTheBuiltInOne()
        Dim provider As New DefaultConfigurationProvider()
        ' An empty value falls back to the built-in string, checked here by its Initial Catalog.
        provider.SetConnectionString("")
        Assert.Contains("Initial Catalog=PatientTrackingSystem", provider.ConnectionString)
        provider.SetConnectionString("Data Source=set.db")
        ' With no config entries, the value set on the installed provider is returned.
        Configuration.ConfigurationProvider = provider
        Assert.Equal("Data Source=set.db", Configuration.ConnectionString)

        Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Try
            config.AppSettings.Settings.Add("ConnectionString", "Data Source=app.db")
            config.Save()
            ' RefreshSection drops the cached section so the saved appSettings entry is read. That
            ' entry then outranks the set value.
            ConfigurationManager.RefreshSection("appSettings")
            Assert.Equal("Data Source=app.db", Configuration.ConnectionString)

            config.ConnectionStrings.ConnectionStrings.Add(New ConnectionStringSettings("ConnectionString", "Data Source=entry.db"))
            config.Save()
            ' A connectionStrings entry of the same name outranks the appSettings one.
            ConfigurationManager.RefreshSection("connectionStrings")
            Assert.Equal("Data Source=entry.db", Configuration.ConnectionString)
        Finally
            ' Both entries are removed and refreshed, so later code sees only the set or built-in
            ' value.
            config.AppSettings.Settings.Remove("ConnectionString")
            config.ConnectionStrings.ConnectionStrings.Remove("ConnectionString")
            config.Save()
            ConfigurationManager.RefreshSection("appSettings")
            ConfigurationManager.RefreshSection("connectionStrings")
        End Try
    End Sub

    <Fact>
    Public Sub GetConnectionOpensTheDatabaseTheConnectionStringNames()
        TestDatabase.Create()
        Dim states As New xStatesDataSet()
        states.xStates.AddxStatesRow("Victoria")
        Call New xStatesDataAdapter().Update(states)

        ' The connection is used without calling Open, so GetConnection returns it already open on
        ' the database the adapter wrote to.
        Dim connection As IDbConnection = Configuration.GetConnection()
        Try
            Dim command As IDbCommand = connection.CreateCommand()
            command.CommandText = "SELECT [StateName] FROM [xStates]"
            Assert.Equal("Victoria", CStr(command.ExecuteScalar()))
        Finally
            connection.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AdaptersAndReadersJoinTheThreadsTransactionUntilItEnds()
        TestDatabase.Create()
        ' Creating a DeklaritTransaction starts one that the adapter and reader join. The reader
        ' sees the uncommitted row, and Rollback leaves the table empty.
        Dim transaction As New DeklaritTransaction()
        Dim states As New xStatesDataSet()
        states.xStates.AddxStatesRow("Victoria")
        Call New xStatesDataAdapter().Update(states)
        Dim reader As New xStatesDataReader()
        Assert.Equal({"Victoria"}, TestDatabase.ReadColumn(reader.Open(), "StateName"))
        reader.Close()
        transaction.Rollback()
        Assert.Equal(0, New xStatesDataAdapter().GetRecordCount())

        ' The isolation level can be given explicitly, and Commit keeps the row.
        transaction = New DeklaritTransaction(IsolationLevel.Serializable)
        states = New xStatesDataSet()
        states.xStates.AddxStatesRow("Queensland")
        Call New xStatesDataAdapter().Update(states)
        transaction.Commit()
        Assert.Equal(1, New xStatesDataAdapter().GetRecordCount())
    End Sub

End Class
