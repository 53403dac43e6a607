''' <summary>
''' The searches over settings, places, salutations, statuses and users.
''' </summary>
Public Class SettingsSearchTests

    ''' <summary>
    ''' In every table keys follow insert order from 1, and each search below meets two matching
    ''' rows beside a near miss: Mask2 sits on pc2, Stage and LK2 fail on key or value, 3101 and
    ''' 4053 do not begin with 305, bob holds privilege User and ann2 is inactive.
    ''' </summary>
    Private Const Settings As String =
        "INSERT INTO [xConfigurations] ([ConfigurationKey], [ConfigurationValue], [ConfigurationPC]) VALUES ('Mask', 'Full', 'pc1'), ('MaskSize', 'Large', 'pc1'), ('Mask2', 'Full', 'pc2'), ('Site', 'North', 'pc1');" &
        "INSERT INTO [xDefaults] ([DefaultKey], [DefaultValue]) VALUES ('Site', 'North'), ('Stage', 'Referral'), ('SiteMask', 'Full');" &
        "INSERT INTO [xLicenses] ([LicenseKey], [LicenseValue]) VALUES ('LK1', 'alpha'), ('LK2', 'beta'), ('LK12', 'alpha two');" &
        "INSERT INTO [xPostcodes] ([PostcodeNumber]) VALUES ('3053'), ('3101'), ('3054'), ('4053');" &
        "INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (9, 'Administrator'), (1, 'User'), (5, 'Admin assistant');" &
        "INSERT INTO [xSalutation] ([SalutationName]) VALUES ('Drs'), ('Ms'), ('Dr');" &
        "INSERT INTO [xStates] ([StateName]) VALUES ('VICTORIA'), ('NSW'), ('VIC');" &
        "INSERT INTO [xStatus] ([StatusName]) VALUES ('Opened'), ('Closed'), ('Open');" &
        "INSERT INTO [xSuburbs] ([SuburbName]) VALUES ('Carlton North'), ('Kew'), ('Carlton');" &
        "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('anne', 'x', 1, 1), ('bob', 'x', 1, 2), ('ann', 'x', 1, 3), ('ann2', 'x', 0, 1)"

    ''' <summary>
    ''' Search requires the filtered Fill and count to lose exactly the first expected row, so each
    ''' filter string in this class names the key or value of that one row.
    ''' </summary>
    <Fact>
    Public Sub vwConfigurationsFindsSettingsByKeyValueAndPC()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' Mask matches Mask and MaskSize by their start, pc1 leaves out Mask2, and the filter
        ' drops Mask.
        Search(New vwConfigurationsDataAdapter(), Function() New vwConfigurationsDataSet(), Function() New vwConfigurationsDataReader(), "xConfigurations", "ConfigurationKey",
               {"Mask", "", "pc1"}, "TM1.[ConfigurationKey] <> 'Mask'", "Mask", "MaskSize")
    End Sub

    <Fact>
    Public Sub vwDefaultsFindsDefaultsByKey()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' Site matches keys 1 and 3, Site and SiteMask, so their values North and Full are read,
        ' and DefaultID <> 1 removes North.
        Search(New vwDefaultsDataAdapter(), Function() New vwDefaultsDataSet(), Function() New vwDefaultsDataReader(), "xDefaults", "DefaultValue",
               {"Site"}, "TM1.[DefaultID] <> 1", "North", "Full")
    End Sub

    <Fact>
    Public Sub vwLicensesFindsLicensesByKeyAndValue()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' LK1 and LK12 match because their keys begin with LK1 and their values with alpha, while
        ' LK2 fails on both.
        Search(New vwLicensesDataAdapter(), Function() New vwLicensesDataSet(), Function() New vwLicensesDataReader(), "xLicenses", "LicenseKey",
               {"LK1", "alpha"}, "TM1.[LicenseKey] <> 'LK1'", "LK1", "LK12")
    End Sub

    <Fact>
    Public Sub vwPostcodesFindsPostcodesStartingWithTheText()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        Search(New vwPostcodesDataAdapter(), Function() New vwPostcodesDataSet(), Function() New vwPostcodesDataReader(), "xPostcodes", "PostcodeNumber",
               {"305"}, "TM1.[PostcodeID] <> 1", "3053", "3054")
    End Sub

    <Fact>
    Public Sub vwPrivilegesFindsPrivilegesByDescription()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' Administrator, key 1, precedes Admin assistant, key 3, though name order would reverse
        ' them, so this search returns rows in key order.
        Search(New vwPrivilegesDataAdapter(), Function() New vwPrivilegesDataSet(), Function() New vwPrivilegesDataReader(), "xPrivileges", "PrivilegeDescription",
               {"Admin"}, "TM1.[PrivilegeID] <> 1", "Administrator", "Admin assistant")
    End Sub

    <Fact>
    Public Sub vwSaluteFindsSalutationsByNameInNameOrder()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' Dr, key 3, precedes Drs, key 1, in name order, so the filter removes key 3 rather than
        ' key 1; the states, statuses and suburbs below follow the same pattern.
        Search(New vwSaluteDataAdapter(), Function() New vwSaluteDataSet(), Function() New vwSaluteDataReader(), "xSalutation", "SalutationName",
               {"Dr"}, "TM1.[SalutationID] <> 3", "Dr", "Drs")
    End Sub

    <Fact>
    Public Sub vwStatesFindsStatesByNameInNameOrder()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        Search(New vwStatesDataAdapter(), Function() New vwStatesDataSet(), Function() New vwStatesDataReader(), "xStates", "StateName",
               {"VIC"}, "TM1.[StateID] <> 3", "VIC", "VICTORIA")
    End Sub

    <Fact>
    Public Sub vwStatusFindsStatusesByNameInNameOrder()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        Search(New vwStatusDataAdapter(), Function() New vwStatusDataSet(), Function() New vwStatusDataReader(), "xStatus", "StatusName",
               {"Open"}, "TM1.[StatusID] <> 3", "Open", "Opened")
    End Sub

    <Fact>
    Public Sub vwSuburbsFindsSuburbsByNameInNameOrder()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        Search(New vwSuburbsDataAdapter(), Function() New vwSuburbsDataSet(), Function() New vwSuburbsDataReader(), "xSuburbs", "SuburbName",
               {"Carl"}, "TM1.[SuburbID] <> 3", "Carlton", "Carlton North")
    End Sub

    <Fact>
    Public Sub vwcSuburbsFindsTheSuburbsStartingWithTheName()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' The expected values are the Long keys, and Carlton North, key 1, comes before Carlton,
        ' key 3, which is key order rather than name order, so key 1 is the one filtered.
        Search(New vwcSuburbsDataAdapter(), Function() New vwcSuburbsDataSet(), Function() New vwcSuburbsDataReader(), "xSuburbs", "SuburbID",
               {"Carlton"}, "TM1.[SuburbID] <> 1", 1L, 3L)
    End Sub

    <Fact>
    Public Sub vwUsersFindsActiveUsersByNameAndPrivilegeInNameOrder()
        TestDatabase.Create()
        TestDatabase.Execute(Settings)
        ' Admin matches both Administrator, privilege 1 of anne, and Admin assistant, privilege 3
        ' of ann; True excludes ann2, and name order puts ann, key 3, first.
        Search(New vwUsersDataAdapter(), Function() New vwUsersDataSet(), Function() New vwUsersDataReader(), "xUsers", "UserName",
               {"ann", "Admin", True}, "TM1.[UserID] <> 3", "ann", "anne")
    End Sub

End Class
