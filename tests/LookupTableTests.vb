''' <summary>
''' The editable lookup tables whose typed DataSets came with the first commit.
''' </summary>
Public Class LookupTableTests

    <Fact>
    Public Sub xPrivilegesSavesChangesDeletesFillsAndReads()
        TestDatabase.Create()
        Dim adapter As IxPrivilegesDataAdapter = New xPrivilegesDataAdapter()
        Dim saved As New xPrivilegesDataSet()
        For Each level As Integer In {1, 2, 3}
            Dim row As xPrivilegesDataSet.xPrivilegesRow = saved.xPrivileges.NewxPrivilegesRow()
            row.PrivilegeLevel = level
            row.PrivilegeDescription = "Level " & level
            saved.xPrivileges.AddxPrivilegesRow(row)
        Next
        adapter.Update(saved)
        Dim ids As Long() = saved.xPrivileges.Cast(Of xPrivilegesDataSet.xPrivilegesRow)().Select(Function(r) r.PrivilegeID).ToArray()
        saved.xPrivileges.FindByPrivilegeID(ids(0)).PrivilegeDescription = "Administrator"
        saved.xPrivileges.FindByPrivilegeID(ids(2)).Delete()
        adapter.Update(saved)

        Dim all As New xPrivilegesDataSet()
        adapter.Fill(all)
        Assert.Equal({"Administrator", "Level 2"}, all.xPrivileges.Cast(Of xPrivilegesDataSet.xPrivilegesRow)().Select(Function(r) r.PrivilegeDescription))
        Assert.Equal(2, adapter.GetRecordCount())
        Dim one As New xPrivilegesDataSet()
        Assert.True(adapter.FillByPrivilegeID(one, ids(1)))
        Assert.Equal(2, one.xPrivileges(0).PrivilegeLevel)
        Assert.Throws(Of xPrivilegesDataAdapter.xPrivilegesNotFoundException)(Sub() adapter.Fill(New xPrivilegesDataSet(), ids(2)))
        Dim page As New xPrivilegesDataSet()
        adapter.FillPage(page, 1, 5)
        Assert.Equal({ids(1)}, page.xPrivileges.Cast(Of xPrivilegesDataSet.xPrivilegesRow)().Select(Function(r) r.PrivilegeID))

        Dim reader As New xPrivilegesDataReader()
        Assert.Equal({"Administrator", "Level 2"}, TestDatabase.ReadColumn(reader.Open(), "PrivilegeDescription"))
        reader.Close()
        reader = New xPrivilegesDataReader()
        Assert.Equal({"Level 2"}, TestDatabase.ReadColumn(reader.OpenByPrivilegeID(ids(1)), "PrivilegeDescription"))
        reader.Close()

        TestDatabase.Execute("INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'pw', 1, " & ids(1) & ")")
        all.xPrivileges.FindByPrivilegeID(ids(1)).Delete()
        Assert.Throws(Of xPrivilegesDataAdapter.xUsersInvalidDeleteException)(Sub() adapter.Update(all))
        Assert.Equal(2, adapter.GetRecordCount())
    End Sub

    <Fact>
    Public Sub xCompanyTypesSavesChangesDeletesFillsAndReads()
        TestDatabase.Create()
        Dim adapter As IxCompanyTypesDataAdapter = New xCompanyTypesDataAdapter()
        Dim saved As New xCompanyTypesDataSet()
        For Each name As String In {"Hospital", "Clinic", "Supplier"}
            Dim row As xCompanyTypesDataSet.xCompanyTypesRow = saved.xCompanyTypes.NewxCompanyTypesRow()
            row.CompanyTypeName = name
            row.CompanyTypeShow = True
            saved.xCompanyTypes.AddxCompanyTypesRow(row)
        Next
        adapter.Update(saved)
        Dim ids As Long() = saved.xCompanyTypes.Cast(Of xCompanyTypesDataSet.xCompanyTypesRow)().Select(Function(r) r.CompanyTypeID).ToArray()
        saved.xCompanyTypes.FindByCompanyTypeID(ids(0)).CompanyTypeShow = False
        saved.xCompanyTypes.FindByCompanyTypeID(ids(2)).Delete()
        adapter.Update(saved)

        Dim all As New xCompanyTypesDataSet()
        adapter.Fill(all)
        Assert.Equal({False, True}, all.xCompanyTypes.Cast(Of xCompanyTypesDataSet.xCompanyTypesRow)().Select(Function(r) r.CompanyTypeShow))
        Assert.Equal(2, adapter.GetRecordCount())
        Dim one As New xCompanyTypesDataSet()
        Assert.True(adapter.FillByCompanyTypeID(one, ids(1)))
        Assert.Equal("Clinic", one.xCompanyTypes(0).CompanyTypeName)
        Assert.Throws(Of xCompanyTypesDataAdapter.xCompanyTypesNotFoundException)(Sub() adapter.Fill(New xCompanyTypesDataSet(), ids(2)))
        Dim page As New xCompanyTypesDataSet()
        adapter.FillPage(page, 1, 5)
        Assert.Equal({ids(1)}, page.xCompanyTypes.Cast(Of xCompanyTypesDataSet.xCompanyTypesRow)().Select(Function(r) r.CompanyTypeID))

        Dim reader As New xCompanyTypesDataReader()
        Assert.Equal({"Hospital", "Clinic"}, TestDatabase.ReadColumn(reader.Open(), "CompanyTypeName"))
        reader.Close()
        reader = New xCompanyTypesDataReader()
        Assert.Equal({"Clinic"}, TestDatabase.ReadColumn(reader.OpenByCompanyTypeID(ids(1)), "CompanyTypeName"))
        reader.Close()

        TestDatabase.Execute("INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Clinic One', 1, " & ids(1) & ")")
        all.xCompanyTypes.FindByCompanyTypeID(ids(1)).Delete()
        Assert.Throws(Of xCompanyTypesDataAdapter.xCompaniesInvalidDeleteException)(Sub() adapter.Update(all))
    End Sub

    <Fact>
    Public Sub ptHumidifierSavesChangesDeletesFillsAndReads()
        TestDatabase.Create()
        Dim adapter As IptHumidifierDataAdapter = New ptHumidifierDataAdapter()
        Dim saved As New ptHumidifierDataSet()
        For Each name As String In {"H1", "H2", "H3"}
            saved.ptHumidifier.AddptHumidifierRow(name, True)
        Next
        adapter.Update(saved)
        Dim ids As Long() = saved.ptHumidifier.Cast(Of ptHumidifierDataSet.ptHumidifierRow)().Select(Function(r) r.HumidifierID).ToArray()
        saved.ptHumidifier.FindByHumidifierID(ids(0)).HumidifierName = "Heated"
        saved.ptHumidifier.FindByHumidifierID(ids(2)).Delete()
        adapter.Update(saved)

        Dim all As New ptHumidifierDataSet()
        adapter.Fill(all)
        Assert.Equal({"Heated", "H2"}, all.ptHumidifier.Cast(Of ptHumidifierDataSet.ptHumidifierRow)().Select(Function(r) r.HumidifierName))
        Assert.Equal(2, adapter.GetRecordCount())
        Dim one As New ptHumidifierDataSet()
        Assert.True(adapter.FillByHumidifierID(one, ids(1)))
        Assert.Equal("H2", one.ptHumidifier(0).HumidifierName)
        Assert.Throws(Of ptHumidifierDataAdapter.ptHumidifierNotFoundException)(Sub() adapter.Fill(New ptHumidifierDataSet(), ids(2)))
        Dim page As New ptHumidifierDataSet()
        adapter.FillPage(page, 1, 5)
        Assert.Equal({ids(1)}, page.ptHumidifier.Cast(Of ptHumidifierDataSet.ptHumidifierRow)().Select(Function(r) r.HumidifierID))

        Dim reader As New ptHumidifierDataReader()
        Assert.Equal({"Heated", "H2"}, TestDatabase.ReadColumn(reader.Open(), "HumidifierName"))
        reader.Close()
        reader = New ptHumidifierDataReader()
        Assert.Equal({"H2"}, TestDatabase.ReadColumn(reader.OpenByHumidifierID(ids(1)), "HumidifierName"))
        reader.Close()

        TestDatabase.Execute(PatientTherapyInfoSql(ids(1)))
        all.ptHumidifier.FindByHumidifierID(ids(1)).Delete()
        Assert.Throws(Of ptHumidifierDataAdapter.ptPatientTherapyInfoInvalidDeleteException)(Sub() adapter.Update(all))
    End Sub

    ''' <summary>
    ''' A site, a patient, a machine and a therapy record that names the given humidifier.
    ''' </summary>
    Friend Shared Function PatientTherapyInfoSql(ByVal humidifierID As Long) As String
        Return "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
            "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
            "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M1', 1);" &
            "INSERT INTO [ptPatientTherapyInfo] ([PatientTherapyInfoDate], [PatientID], [HumidifierID], [MachineID]) VALUES ('2026-01-05', 1, " & humidifierID & ", 1)"
    End Function

    <Fact>
    Public Sub ptStageSavesChangesDeletesFillsAndReads()
        TestDatabase.Create()
        Dim adapter As IptStageDataAdapter = New ptStageDataAdapter()
        Dim saved As New ptStageDataSet()
        For Each name As String In {"Referral", "Study", "Therapy"}
            saved.ptStage.AddptStageRow(name, True)
        Next
        adapter.Update(saved)
        Dim ids As Long() = saved.ptStage.Cast(Of ptStageDataSet.ptStageRow)().Select(Function(r) r.StageID).ToArray()
        saved.ptStage.FindByStageID(ids(0)).StageDescription = "Referred"
        saved.ptStage.FindByStageID(ids(2)).Delete()
        adapter.Update(saved)

        Dim all As New ptStageDataSet()
        adapter.Fill(all)
        Assert.Equal({"Referred", "Study"}, all.ptStage.Cast(Of ptStageDataSet.ptStageRow)().Select(Function(r) r.StageDescription))
        Assert.Equal(2, adapter.GetRecordCount())
        Dim one As New ptStageDataSet()
        Assert.True(adapter.FillByStageID(one, ids(1)))
        Assert.Equal("Study", one.ptStage(0).StageDescription)
        Assert.Throws(Of ptStageDataAdapter.ptStageNotFoundException)(Sub() adapter.Fill(New ptStageDataSet(), ids(2)))
        Dim page As New ptStageDataSet()
        adapter.FillPage(page, 1, 5)
        Assert.Equal({ids(1)}, page.ptStage.Cast(Of ptStageDataSet.ptStageRow)().Select(Function(r) r.StageID))

        Dim reader As New ptStageDataReader()
        Assert.Equal({"Referred", "Study"}, TestDatabase.ReadColumn(reader.Open(), "StageDescription"))
        reader.Close()
        reader = New ptStageDataReader()
        Assert.Equal({"Study"}, TestDatabase.ReadColumn(reader.OpenByStageID(ids(1)), "StageDescription"))
        reader.Close()

        TestDatabase.Execute("INSERT INTO [ptPatientStage] ([StageID]) VALUES (" & ids(1) & ")")
        all.ptStage.FindByStageID(ids(1)).Delete()
        Assert.Throws(Of ptStageDataAdapter.ptPatientStageInvalidDeleteException)(Sub() adapter.Update(all))
    End Sub

End Class
