''' <summary>
''' The searches over humidifiers, machines, outcomes, sites and stages.
''' </summary>
Public Class EquipmentSearchTests

    ''' <summary>
    ''' In each table: two active rows of one name, an inactive one of that name and an active one
    ''' of another name.
    ''' </summary>
    Private Shared Sub FourRows(ByVal table As String, ByVal name As String, ByVal active As String)
        ' The rows go in this order: Main one active, Other active, Main one inactive, Main one
        ' active. The expected keys in the tests below take these rows as keys 1 to 4, so each
        ' test depends on the fresh table that TestDatabase.Create gives it.
        TestDatabase.Execute("INSERT INTO [" & table & "] ([" & name & "], [" & active & "]) VALUES ('Main one', 1), ('Other', 1), ('Main one', 0), ('Main one', 1)")
    End Sub

    <Fact>
    Public Sub vwHumidifierFindsHumidifiersByActiveFlag()
        TestDatabase.Create()
        FourRows("ptHumidifier", "HumidifierName", "HumidifierActive")
        ' With the flag False, only the inactive Main one row (key 3) matches. Here, as in every
        ' Search call in this class, the condition string names one of the expected keys.
        Search(New vwHumidifierDataAdapter(), Function() New vwHumidifierDataSet(), Function() New vwHumidifierDataReader(), "ptHumidifier", "HumidifierID",
               {False}, "TM1.[HumidifierID] <> 3", 3L)
    End Sub

    <Fact>
    Public Sub vwHumidifierByHumidifierNameFindsActiveHumidifiersOfTheName()
        TestDatabase.Create()
        FourRows("ptHumidifier", "HumidifierName", "HumidifierActive")
        ' The name search drops Other (key 2) because of its name and the inactive Main one (key
        ' 3) because of its flag. That leaves keys 1 and 4.
        Search(New vwHumidifierByHumidifierNameDataAdapter(), Function() New vwHumidifierByHumidifierNameDataSet(), Function() New vwHumidifierByHumidifierNameDataReader(), "ptHumidifier", "HumidifierID",
               {"Main one"}, "TM1.[HumidifierID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwMachineFindsMachinesByActiveFlag()
        TestDatabase.Create()
        FourRows("ptMachine", "MachineName", "MachineActive")
        ' With the flag True, the three active rows (keys 1, 2 and 4) match whatever their name.
        Search(New vwMachineDataAdapter(), Function() New vwMachineDataSet(), Function() New vwMachineDataReader(), "ptMachine", "MachineID",
               {True}, "TM1.[MachineID] <> 1", 1L, 2L, 4L)
    End Sub

    <Fact>
    Public Sub vwMachineByMachineNameFindsActiveMachinesOfTheName()
        TestDatabase.Create()
        FourRows("ptMachine", "MachineName", "MachineActive")
        ' The machine rows match the humidifier rows, so the name search gives the same keys, 1
        ' and 4.
        Search(New vwMachineByMachineNameDataAdapter(), Function() New vwMachineByMachineNameDataSet(), Function() New vwMachineByMachineNameDataReader(), "ptMachine", "MachineID",
               {"Main one"}, "TM1.[MachineID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwOutcomeFindsOutcomesByActiveFlag()
        TestDatabase.Create()
        FourRows("ptOutcome", "OutcomeDescription", "OutcomeIsActive")
        ' Outcomes keep their text in OutcomeDescription and their flag in OutcomeIsActive, yet
        ' give the same keys as machines: 1, 2 and 4.
        Search(New vwOutcomeDataAdapter(), Function() New vwOutcomeDataSet(), Function() New vwOutcomeDataReader(), "ptOutcome", "OutcomeID",
               {True}, "TM1.[OutcomeID] <> 1", 1L, 2L, 4L)
    End Sub

    <Fact>
    Public Sub vwOutcomeByOutcomeNameFindsActiveOutcomesOfTheName()
        TestDatabase.Create()
        FourRows("ptOutcome", "OutcomeDescription", "OutcomeIsActive")
        ' The name passed is matched against OutcomeDescription, the column FourRows filled for
        ' this table.
        Search(New vwOutcomeByOutcomeNameDataAdapter(), Function() New vwOutcomeByOutcomeNameDataSet(), Function() New vwOutcomeByOutcomeNameDataReader(), "ptOutcome", "OutcomeID",
               {"Main one"}, "TM1.[OutcomeID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwSiteFindsSitesWhoseDescriptionHoldsTheTextByActiveFlag()
        TestDatabase.Create()
        FourRows("ptSite", "SiteDescription", "SiteIsActive")
        ' The text ain is part of Main one but not of Other. With True, keys 1 and 4 match; key 3
        ' holds the text but fails the flag.
        Search(New vwSiteDataAdapter(), Function() New vwSiteDataSet(), Function() New vwSiteDataReader(), "ptSite", "SiteID",
               {"ain", True}, "TM1.[SiteID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwSiteBySiteDescriptionFindsActiveSitesOfTheDescription()
        TestDatabase.Create()
        FourRows("ptSite", "SiteDescription", "SiteIsActive")
        ' Here the whole description is given with no flag argument, yet the inactive key 3 is
        ' still left out, giving 1 and 4.
        Search(New vwSiteBySiteDescriptionDataAdapter(), Function() New vwSiteBySiteDescriptionDataSet(), Function() New vwSiteBySiteDescriptionDataReader(), "ptSite", "SiteID",
               {"Main one"}, "TM1.[SiteID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwSiteBySiteDescriptionConnectionFetchesTheSitesAPageAndTheirCount()
        TestDatabase.Create()
        FourRows("ptSite", "SiteDescription", "SiteIsActive")
        Dim connection As IvwSiteBySiteDescriptionConnection = New vwSiteBySiteDescriptionConnection()
        ' Fetch gives both active Main one rows, keys 1 and 4.
        Assert.Equal(New Object() {1L, 4L}, EditableJob.Column(connection.Fetch_vwSiteBySiteDescription("Main one").ptSite, "SiteID"))
        ' With 1 and 5, the page drops the first of the two matches and keeps the other. So the
        ' first number counts the rows to skip, starting from zero, and 5 is only an upper bound
        ' here.
        Assert.Equal(New Object() {4L}, EditableJob.Column(connection.FetchPage_vwSiteBySiteDescription("Main one", 1, 5).ptSite, "SiteID"))
        ' The count ignores paging: it gives both matches, not the one row on the page.
        Assert.Equal(2, connection.GetRecordCount_vwSiteBySiteDescription("Main one"))
    End Sub

    <Fact>
    Public Sub vwStageFindsStagesWhoseDescriptionHoldsTheTextByActiveFlag()
        TestDatabase.Create()
        FourRows("ptStage", "StageDescription", "StageIsActive")
        ' This mirrors the site search on stages: the part ain with True gives keys 1 and 4.
        Search(New vwStageDataAdapter(), Function() New vwStageDataSet(), Function() New vwStageDataReader(), "ptStage", "StageID",
               {"ain", True}, "TM1.[StageID] <> 1", 1L, 4L)
    End Sub

    <Fact>
    Public Sub vwStageByStageDescriptionFindsActiveStagesOfTheDescription()
        TestDatabase.Create()
        FourRows("ptStage", "StageDescription", "StageIsActive")
        Search(New vwStageByStageDescriptionDataAdapter(), Function() New vwStageByStageDescriptionDataSet(), Function() New vwStageByStageDescriptionDataReader(), "ptStage", "StageID",
               {"Main one"}, "TM1.[StageID] <> 1", 1L, 4L)
    End Sub

End Class
