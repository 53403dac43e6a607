Imports DeKlaritPatientTracking.Tests.EditableJob

''' <summary>
''' The editable lookup tables whose typed DataSets came with the first commit.
''' </summary>
Public Class LookupTableTests

    <Fact>
    Public Sub xPrivileges()
        TestDatabase.Create()
        Dim adapter As IxPrivilegesDataAdapter = New xPrivilegesDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xPrivilegesDataSet(), Function() New xPrivilegesDataReader(), "xPrivileges", "PrivilegeID", "PrivilegeDescription", "changed",
            GetType(xPrivilegesDataAdapter.xPrivilegesNotFoundException),
            Values("PrivilegeLevel", 1, "PrivilegeDescription", "User"), Values("PrivilegeLevel", 5, "PrivilegeDescription", "Clinician"), Values("PrivilegeLevel", 9, "PrivilegeDescription", "Administrator"))
        Dim privileges As New xPrivilegesDataSet()
        adapter.Fill(privileges)
        TestDatabase.Execute("INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'pw', 1, " & keys(1) & ")")
        privileges.xPrivileges.FindByPrivilegeID(keys(1)).Delete()
        Assert.Throws(Of xPrivilegesDataAdapter.xUsersInvalidDeleteException)(Sub() adapter.Update(privileges))
        Assert.Equal(2, adapter.GetRecordCount())
    End Sub

    <Fact>
    Public Sub xCompanyTypes()
        TestDatabase.Create()
        Dim adapter As IxCompanyTypesDataAdapter = New xCompanyTypesDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xCompanyTypesDataSet(), Function() New xCompanyTypesDataReader(), "xCompanyTypes", "CompanyTypeID", "CompanyTypeName", "changed",
            GetType(xCompanyTypesDataAdapter.xCompanyTypesNotFoundException),
            Values("CompanyTypeName", "Hospital", "CompanyTypeShow", True), Values("CompanyTypeName", "Clinic", "CompanyTypeShow", True), Values("CompanyTypeName", "Supplier", "CompanyTypeShow", False))
        Dim types As New xCompanyTypesDataSet()
        adapter.Fill(types)
        TestDatabase.Execute("INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Clinic One', 1, " & keys(1) & ")")
        types.xCompanyTypes.FindByCompanyTypeID(keys(1)).Delete()
        Assert.Throws(Of xCompanyTypesDataAdapter.xCompaniesInvalidDeleteException)(Sub() adapter.Update(types))
    End Sub

    <Fact>
    Public Sub ptHumidifier()
        TestDatabase.Create()
        Dim adapter As IptHumidifierDataAdapter = New ptHumidifierDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptHumidifierDataSet(), Function() New ptHumidifierDataReader(), "ptHumidifier", "HumidifierID", "HumidifierName", "changed",
            GetType(ptHumidifierDataAdapter.ptHumidifierNotFoundException),
            Values("HumidifierName", "H1", "HumidifierActive", True), Values("HumidifierName", "H2", "HumidifierActive", True), Values("HumidifierName", "H3", "HumidifierActive", False))
        Dim humidifiers As New ptHumidifierDataSet()
        adapter.Fill(humidifiers)
        TestDatabase.Execute("INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
            "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
            "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M1', 1);" &
            "INSERT INTO [ptPatientTherapyInfo] ([PatientTherapyInfoDate], [PatientID], [HumidifierID], [MachineID]) VALUES ('2026-01-05', 1, " & keys(1) & ", 1)")
        humidifiers.ptHumidifier.FindByHumidifierID(keys(1)).Delete()
        Assert.Throws(Of ptHumidifierDataAdapter.ptPatientTherapyInfoInvalidDeleteException)(Sub() adapter.Update(humidifiers))
    End Sub

    <Fact>
    Public Sub ptStage()
        TestDatabase.Create()
        Dim adapter As IptStageDataAdapter = New ptStageDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptStageDataSet(), Function() New ptStageDataReader(), "ptStage", "StageID", "StageDescription", "changed",
            GetType(ptStageDataAdapter.ptStageNotFoundException),
            Values("StageDescription", "Referral", "StageIsActive", True), Values("StageDescription", "Study", "StageIsActive", True), Values("StageDescription", "Therapy", "StageIsActive", True))
        Dim stages As New ptStageDataSet()
        adapter.Fill(stages)
        TestDatabase.Execute("INSERT INTO [ptPatientStage] ([StageID]) VALUES (" & keys(1) & ")")
        stages.ptStage.FindByStageID(keys(1)).Delete()
        Assert.Throws(Of ptStageDataAdapter.ptPatientStageInvalidDeleteException)(Sub() adapter.Update(stages))
    End Sub

End Class
