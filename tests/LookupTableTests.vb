Imports DeKlaritPatientTracking.Tests.EditableJob

''' <summary>
''' The editable lookup tables whose typed DataSets came with the first commit.
''' </summary>
Public Class LookupTableTests

    <Fact>
    Public Sub xPrivileges()
        TestDatabase.Create()
        Dim adapter As IxPrivilegesDataAdapter = New xPrivilegesDataAdapter()
        ' Values pairs each column name with the value after it. Three rows go in, and the
        ' returned keys follow that order, so keys(1) is the key of the second row, the Clinician
        ' privilege.
        Dim keys As Object() = Run(adapter, Function() New xPrivilegesDataSet(), Function() New xPrivilegesDataReader(), "xPrivileges", "PrivilegeID", "PrivilegeDescription", "changed",
            GetType(xPrivilegesDataAdapter.xPrivilegesNotFoundException),
            Values("PrivilegeLevel", 1, "PrivilegeDescription", "User"), Values("PrivilegeLevel", 5, "PrivilegeDescription", "Clinician"), Values("PrivilegeLevel", 9, "PrivilegeDescription", "Administrator"))
        ' A user is inserted that refers to the second privilege, so deleting that privilege must
        ' raise the users exception.
        RefusesDeletingANamedRow(adapter, New xPrivilegesDataSet(), "xPrivileges", keys(1),
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'pw', 1, " & keys(1) & ")",
            GetType(xPrivilegesDataAdapter.xUsersInvalidDeleteException))
        ' Three privileges went in. A count of two means one row is gone by now, while the row the
        ' user refers to is still there.
        Assert.Equal(2, adapter.GetRecordCount())
    End Sub

    <Fact>
    Public Sub xCompanyTypes()
        TestDatabase.Create()
        Dim adapter As IxCompanyTypesDataAdapter = New xCompanyTypesDataAdapter()
        ' The third company type is saved with CompanyTypeShow False, unlike the first two.
        Dim keys As Object() = Run(adapter, Function() New xCompanyTypesDataSet(), Function() New xCompanyTypesDataReader(), "xCompanyTypes", "CompanyTypeID", "CompanyTypeName", "changed",
            GetType(xCompanyTypesDataAdapter.xCompanyTypesNotFoundException),
            Values("CompanyTypeName", "Hospital", "CompanyTypeShow", True), Values("CompanyTypeName", "Clinic", "CompanyTypeShow", True), Values("CompanyTypeName", "Supplier", "CompanyTypeShow", False))
        ' The company row refers to the second type through keys(1), so deleting that type is
        ' refused.
        RefusesDeletingANamedRow(adapter, New xCompanyTypesDataSet(), "xCompanyTypes", keys(1),
            "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Clinic One', 1, " & keys(1) & ")",
            GetType(xCompanyTypesDataAdapter.xCompaniesInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub ptHumidifier()
        TestDatabase.Create()
        Dim adapter As IptHumidifierDataAdapter = New ptHumidifierDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptHumidifierDataSet(), Function() New ptHumidifierDataReader(), "ptHumidifier", "HumidifierID", "HumidifierName", "changed",
            GetType(ptHumidifierDataAdapter.ptHumidifierNotFoundException),
            Values("HumidifierName", "H1", "HumidifierActive", True), Values("HumidifierName", "H2", "HumidifierActive", True), Values("HumidifierName", "H3", "HumidifierActive", False))
        ' A therapy row also needs a patient and a machine, and the patient needs a site, so those
        ' go in first. In the fresh database each of them gets key 1, which the later inserts use
        ' literally.
        RefusesDeletingANamedRow(adapter, New ptHumidifierDataSet(), "ptHumidifier", keys(1),
            "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
            "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
            "INSERT INTO [ptMachine] ([MachineName], [MachineActive]) VALUES ('M1', 1);" &
            "INSERT INTO [ptPatientTherapyInfo] ([PatientTherapyInfoDate], [PatientID], [HumidifierID], [MachineID]) VALUES ('2026-01-05', 1, " & keys(1) & ", 1)",
            GetType(ptHumidifierDataAdapter.ptPatientTherapyInfoInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub ptStage()
        TestDatabase.Create()
        Dim adapter As IptStageDataAdapter = New ptStageDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptStageDataSet(), Function() New ptStageDataReader(), "ptStage", "StageID", "StageDescription", "changed",
            GetType(ptStageDataAdapter.ptStageNotFoundException),
            Values("StageDescription", "Referral", "StageIsActive", True), Values("StageDescription", "Study", "StageIsActive", True), Values("StageDescription", "Therapy", "StageIsActive", True))
        ' Only StageID is given for the patient stage row, and that reference is enough for the
        ' stage to refuse deletion.
        RefusesDeletingANamedRow(adapter, New ptStageDataSet(), "ptStage", keys(1),
            "INSERT INTO [ptPatientStage] ([StageID]) VALUES (" & keys(1) & ")",
            GetType(ptStageDataAdapter.ptPatientStageInvalidDeleteException))
    End Sub

End Class
