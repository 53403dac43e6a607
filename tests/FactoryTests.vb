Imports System.Threading
Imports Microsoft.Practices.EnterpriseLibrary.Common.Configuration

''' <summary>
''' Adapters through the factory, one transaction across adapters, and the business framework
''' context, as a calling program joins them.
''' </summary>
Public Class FactoryTests

    ''' <summary>
    ''' It has no members of its own; an instance is only compared by reference with what the
    ''' context hands back.
    ''' </summary>
    Private Class ConfigurationSource
        Implements IConfigurationSource
    End Class

    <Fact>
    Public Sub FactoryAdaptersSaveAndFindRowsAndEveryGetterGivesItsAdapter()
        TestDatabase.Create()
        ' The factory getters below are used only after a provider is set. Provider is shared
        ' state on the type, so each test sets a new one.
        DataAdapterFactory.Provider = New SimpleDataAdapterFactory()
        ' This picks each static method whose name starts with Get and calls it with no target and
        ' no arguments. The result must fit the method's declared return type.
        For Each getter As Reflection.MethodInfo In GetType(DataAdapterFactory).GetMethods().Where(Function(m) m.IsStatic AndAlso m.Name.StartsWith("Get"))
            Assert.IsAssignableFrom(getter.ReturnType, getter.Invoke(Nothing, Nothing))
        Next
        Dim sites As New ptSiteDataSet()
        ' Three sites go in, and two of them contain the text North.
        For Each description As String In {"North", "South", "Northwest"}
            Dim site As ptSiteDataSet.ptSiteRow = sites.ptSite.NewptSiteRow()
            site.SiteDescription = description
            site.SiteIsActive = True
            sites.ptSite.AddptSiteRow(site)
        Next
        DataAdapterFactory.GetptSiteDataAdapter().Update(sites)
        Dim found As New vwSiteDataSet()
        ' Searching for North with the flag True matches North and Northwest and leaves South out.
        DataAdapterFactory.GetvwSiteDataAdapter().Fill(found, "North", True)
        Assert.Equal(New Object() {"North", "Northwest"}, EditableJob.Column(found.ptSite, "SiteDescription"))
    End Sub

    ''' <summary>
    ''' Saves a site and a machine through the factory's adapters and reads the site back inside
    ''' the transaction, then ends it.
    ''' </summary>
    Private Shared Sub SaveInOneTransaction(ByVal begin As Func(Of Deklarit.Data.IDeklaritTransaction), ByVal keep As Boolean)
        TestDatabase.Create()
        DataAdapterFactory.Provider = New SimpleDataAdapterFactory()
        ' The transaction is begun before any adapter is fetched. The adapters and the reader
        ' below are handed no transaction, yet a rollback must undo their saves, so they must join
        ' this one.
        Dim transaction As Deklarit.Data.IDeklaritTransaction = begin()
        Dim sites As New ptSiteDataSet()
        Dim site As ptSiteDataSet.ptSiteRow = sites.ptSite.NewptSiteRow()
        site.SiteDescription = "North"
        site.SiteIsActive = True
        sites.ptSite.AddptSiteRow(site)
        DataAdapterFactory.GetptSiteDataAdapter().Update(sites)
        Dim machines As New ptMachineDataSet()
        Dim machine As ptMachineDataSet.ptMachineRow = machines.ptMachine.NewptMachineRow()
        machine.MachineName = "M1"
        machine.MachineActive = True
        machines.ptMachine.AddptMachineRow(machine)
        DataAdapterFactory.GetptMachineDataAdapter().Update(machines)
        Dim reader As New ptSiteDataReader()
        ' Read inside the transaction, the uncommitted site is already visible.
        Assert.Equal(New Object() {"North"}, TestDatabase.ReadColumn(reader.Open(), "SiteDescription"))
        ' The reader is closed before the transaction ends and opened again afterwards to read
        ' what remains.
        reader.Close()

        If keep Then transaction.Commit() Else transaction.Rollback()
        ' Once the transaction has ended, the thread's named data slot for it must be empty, so
        ' later work on this thread runs outside it.
        Assert.Null(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)))
        ' After a commit, one site and one machine remain; after a rollback, none do. Each run
        ' starts from a database it has just created.
        Dim saved As Integer = If(keep, 1, 0)
        Assert.Equal(saved, DataAdapterFactory.GetptSiteDataAdapter().GetRecordCount())
        Assert.Equal(saved, DataAdapterFactory.GetptMachineDataAdapter().GetRecordCount())
        Assert.Equal(saved, TestDatabase.ReadColumn(reader.Open(), "SiteDescription").Count)
        reader.Close()
    End Sub

    <Fact>
    Public Sub OneTransactionSpansTwoAdaptersAndAReaderCommitKeepsRollbackUndoes()
        ' Provider is read when the lambda runs, which is after SaveInOneTransaction has set a new
        ' provider. So each run begins its transaction on that run's own factory.
        Dim factory As Func(Of SimpleDataAdapterFactory) = Function() DirectCast(DataAdapterFactory.Provider, SimpleDataAdapterFactory)
        ' The four runs cover both ways of beginning (factory and context), with and without an
        ' isolation level, and both endings.
        SaveInOneTransaction(Function() factory().GetDeklaritTransaction(), True)
        SaveInOneTransaction(Function() factory().GetDeklaritTransaction(IsolationLevel.ReadCommitted), False)
        SaveInOneTransaction(Function() BusinessFrameworkContext.Instance.GetDeklaritTransaction(), False)
        SaveInOneTransaction(Function() BusinessFrameworkContext.Instance.GetDeklaritTransaction(IsolationLevel.Serializable), True)
    End Sub

    <Fact>
    Public Sub TheContextGivesTheLibrarysConfigurationSourceAndFactoryAndTheFactorysConfigurationIsTheOneAdaptersOpen()
        ' Create returns the connection string of the database it makes. The second call makes the
        ' database the adapters use by default, and the first is kept for the pointed
        ' configuration.
        Dim first As String = TestDatabase.Create()
        TestDatabase.Create()
        Dim factory As New SimpleDataAdapterFactory()
        DataAdapterFactory.Provider = factory
        Dim source As New ConfigurationSource()
        factory.EnterpriseLibraryConfigurationContext = source
        ' The context hands back the very objects set on the factory.
        Assert.Same(source, BusinessFrameworkContext.Instance.EnterpriseLibraryConfigurationSource)
        Assert.Same(factory, BusinessFrameworkContext.Instance.DataAdapterFactory)
        Assert.Same(Configuration.Instance, BusinessFrameworkContext.Instance.DeklaritConfiguration)

        Dim original As Deklarit.Configuration.IDeklaritConfiguration = factory.IDeklaritConfiguration
        Dim provider As New DefaultConfigurationProvider()
        provider.SetConnectionString(first)
        Dim pointed As New DeklaritConfiguration()
        pointed.ConfigurationProvider = provider
        Try
            ' From here on, the factory's adapters open the first database.
            factory.IDeklaritConfiguration = pointed
            Assert.Same(pointed, BusinessFrameworkContext.Instance.DeklaritConfiguration)
            ' The expected counts need this row to land in the first database: 1 while the
            ' adapters open it, and 0 once they are pointed back.
            TestDatabase.Execute("INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1)")
            Assert.Equal(1, DataAdapterFactory.GetptSiteDataAdapter().GetRecordCount())
        Finally
            ' The original configuration is restored in Finally, so a failed assertion still
            ' leaves the factory on it before the last count is taken.
            factory.IDeklaritConfiguration = original
        End Try
        Assert.Equal(0, DataAdapterFactory.GetptSiteDataAdapter().GetRecordCount())
    End Sub

    <Fact>
    Public Sub ASearchGivenATransactionCountsAndPagesTheRowsSavedInIt()
        TestDatabase.Create()
        ' BeginTransaction is called straight away without Open, so the connection given back is
        ' expected to be open already.
        Dim connection As IDbConnection = Configuration.GetConnection()
        Dim transaction As IDbTransaction = connection.BeginTransaction()
        Dim sites As New ptSiteDataSet()
        For Each description As String In {"North", "Northwest"}
            Dim site As ptSiteDataSet.ptSiteRow = sites.ptSite.NewptSiteRow()
            site.SiteDescription = description
            site.SiteIsActive = True
            sites.ptSite.AddptSiteRow(site)
        Next
        Dim save As New ptSiteDataAdapter()
        ' Both adapters share this explicit transaction, so the search sees the uncommitted saves.
        save.Transaction = transaction
        save.Update(sites)
        Dim search As New vwSiteDataAdapter()
        search.Transaction = transaction
        ' North with True matches both saved sites.
        Assert.Equal(2, search.GetRecordCount("North", True))
        Dim page As New vwSiteDataSet()
        ' With 1 and 5, the page skips North and keeps Northwest.
        search.FillPage(page, "North", True, 1, 5)
        Assert.Equal(New Object() {"Northwest"}, EditableJob.Column(page.ptSite, "SiteDescription"))
        ' The rollback undoes both saves before the connection is closed.
        transaction.Rollback()
        connection.Close()
    End Sub

End Class
