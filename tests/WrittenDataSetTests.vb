Imports DeKlaritPatientTracking.Tests.EditableJob

''' <summary>
''' The editable lookup tables whose typed DataSets were written from their adapters.
''' </summary>
Public Class WrittenDataSetTests

    ''' <summary>
    ''' Run is handed the adapter, factories for a DataSet and a reader, the table, the column
    ''' identifying each row, a column with a new value for it, the expected not-found exception
    ''' type and the rows to use; the keys it returns follow the order of those rows, as the xUsers
    ''' test shows, so keys(1) belongs to Work.
    ''' </summary>
    <Fact>
    Public Sub xAddressTypes()
        TestDatabase.Create()
        Dim adapter As IxAddressTypesDataAdapter = New xAddressTypesDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xAddressTypesDataSet(), Function() New xAddressTypesDataReader(), "xAddressTypes", "AddressTypeID", "AddressTypeName", "changed",
            GetType(xAddressTypesDataAdapter.xAddressTypesNotFoundException),
            Values("AddressTypeName", "Home", "AddressTypeShow", True), Values("AddressTypeName", "Work", "AddressTypeShow", True), Values("AddressTypeName", "Post", "AddressTypeShow", False))
        ' AddressNaming adds a suburb, state, postcode, country and a company type plus company,
        ' each taking key 1 in this database, then an address whose AddressTypeID is keys(1); no
        ' address type is added because AddressTypeID is the column being named.
        RefusesDeletingANamedRow(adapter, New xAddressTypesDataSet(), "xAddressTypes", keys(1),
            TestDatabase.AddressNaming("AddressTypeID", keys(1)),
            GetType(xAddressTypesDataAdapter.xAddressesInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub xAttachmentType()
        TestDatabase.Create()
        Dim adapter As IxAttachmentTypeDataAdapter = New xAttachmentTypeDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xAttachmentTypeDataSet(), Function() New xAttachmentTypeDataReader(), "xAttachmentType", "AttachmentTypeID", "AttachmentTypeDescription", "changed",
            GetType(xAttachmentTypeDataAdapter.xAttachmentTypeNotFoundException),
            Values("AttachmentTypeDescription", "Letter", "AttachmentTypeIsActive", True), Values("AttachmentTypeDescription", "Scan", "AttachmentTypeIsActive", True), Values("AttachmentTypeDescription", "Photo", "AttachmentTypeIsActive", True))
        ' A single attachment row, inserted by plain SQL, takes keys(1) as its AttachmentTypeID.
        RefusesDeletingANamedRow(adapter, New xAttachmentTypeDataSet(), "xAttachmentType", keys(1),
            "INSERT INTO [xAttachment] ([ForeignID], [AttachmentFileName], [AttachmentTypeID]) VALUES (1, 'a.pdf', " & keys(1) & ")",
            GetType(xAttachmentTypeDataAdapter.xAttachmentInvalidDeleteException))
    End Sub

    ''' <summary>
    ''' Configurations are identified by ConfigurationKey, a text column, rather than by a numeric
    ''' ID, and no delete-refusal check follows.
    ''' </summary>
    <Fact>
    Public Sub xConfigurations()
        TestDatabase.Create()
        Dim adapter As IxConfigurationsDataAdapter = New xConfigurationsDataAdapter()
        Run(adapter, Function() New xConfigurationsDataSet(), Function() New xConfigurationsDataReader(), "xConfigurations", "ConfigurationKey", "ConfigurationValue", "changed",
            GetType(xConfigurationsDataAdapter.xConfigurationsNotFoundException),
            Values("ConfigurationKey", "A", "ConfigurationValue", "1", "ConfigurationPC", "pc1"), Values("ConfigurationKey", "B", "ConfigurationValue", "2", "ConfigurationPC", "pc1"), Values("ConfigurationKey", "C", "ConfigurationValue", "3", "ConfigurationPC", "pc2"))
        ' A new row keyed B is expected to fail on Update with the duplicate-key exception, which
        ' shows that the second row given to Run is still stored once Run returns.
        Dim again As New xConfigurationsDataSet()
        Dim row As xConfigurationsDataSet.xConfigurationsRow = again.xConfigurations.NewxConfigurationsRow()
        row.ConfigurationKey = "B"
        again.xConfigurations.AddxConfigurationsRow(row)
        Assert.Throws(Of xConfigurationsDataAdapter.xConfigurationsDuplicateKeyException)(Sub() adapter.Update(again))
    End Sub

    <Fact>
    Public Sub xCountries()
        TestDatabase.Create()
        Dim adapter As IxCountriesDataAdapter = New xCountriesDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xCountriesDataSet(), Function() New xCountriesDataReader(), "xCountries", "CountryID", "CountryName", "changed",
            GetType(xCountriesDataAdapter.xCountriesNotFoundException),
            Values("CountryCode", "AU", "CountryName", "Australia"), Values("CountryCode", "NZ", "CountryName", "New Zealand"), Values("CountryCode", "FJ", "CountryName", "Fiji"))
        ' With CountryID as the named column, the statement adds a suburb, state, address type,
        ' postcode and company at key 1, and an address pointing at country keys(1).
        RefusesDeletingANamedRow(adapter, New xCountriesDataSet(), "xCountries", keys(1),
            TestDatabase.AddressNaming("CountryID", keys(1)),
            GetType(xCountriesDataAdapter.xAddressesInvalidDeleteException))
    End Sub

    ''' <summary>
    ''' Nothing after Run uses this adapter, so it is passed as a new object without an interface
    ''' variable.
    ''' </summary>
    <Fact>
    Public Sub xDefaults()
        TestDatabase.Create()
        Run(New xDefaultsDataAdapter(), Function() New xDefaultsDataSet(), Function() New xDefaultsDataReader(), "xDefaults", "DefaultID", "DefaultValue", "changed",
            GetType(xDefaultsDataAdapter.xDefaultsNotFoundException),
            Values("DefaultKey", "Site", "DefaultValue", "North"), Values("DefaultKey", "Stage", "DefaultValue", "Referral"), Values("DefaultKey", "Mask", "DefaultValue", "Full"))
    End Sub

    <Fact>
    Public Sub xDepartment()
        TestDatabase.Create()
        Dim adapter As IxDepartmentDataAdapter = New xDepartmentDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xDepartmentDataSet(), Function() New xDepartmentDataReader(), "xDepartment", "DepartmentID", "DepartmentName", "changed",
            GetType(xDepartmentDataAdapter.xDepartmentNotFoundException),
            Values("DepartmentCode", "SL", "DepartmentName", "Sleep", "DepartmentIsActive", True), Values("DepartmentCode", "RE", "DepartmentName", "Respiratory", "DepartmentIsActive", True), Values("DepartmentCode", "AD", "DepartmentName", "Admin", "DepartmentIsActive", False))
        ' ContactNaming adds a salutation, a company type and a company, each at key 1, and a
        ' contact whose DepartmentID is keys(1).
        RefusesDeletingANamedRow(adapter, New xDepartmentDataSet(), "xDepartment", keys(1),
            TestDatabase.ContactNaming("DepartmentID", keys(1)),
            GetType(xDepartmentDataAdapter.xContactsInvalidDeleteException))
    End Sub

    ''' <summary>
    ''' Each log row names a user, so privilege 1 and users 1 and 2 go in first; the stray row at
    ''' the end shows that a missing user is refused.
    ''' </summary>
    <Fact>
    Public Sub xErrorLogging()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (1, 'User');" &
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'pw', 1, 1);" &
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('bob', 'pw', 1, 1)")
        Dim adapter As IxErrorLoggingDataAdapter = New xErrorLoggingDataAdapter()
        ' LogDescription is numeric, so its new value is 15 rather than text, and four rows are
        ' given instead of three.
        Dim keys As Object() = Run(adapter, Function() New xErrorLoggingDataSet(), Function() New xErrorLoggingDataReader(), "xErrorLogging", "LogId", "LogDescription", 15,
            GetType(xErrorLoggingDataAdapter.xErrorLoggingNotFoundException),
            Values("LogDescription", 10, "LogDate", #1/5/2026#, "UserID", 1L), Values("LogDescription", 20, "LogDate", #1/6/2026#, "UserID", 2L),
            Values("LogDescription", 30, "LogDate", #1/7/2026#, "UserID", 2L), Values("LogDescription", 40, "LogDate", #1/8/2026#, "UserID", 2L))
        Dim byUser As New xErrorLoggingDataSet()
        adapter.FillByUserID(byUser, 2)
        ' Rows two, three and four all name user 2, yet only keys(1) and keys(2) are expected, so
        ' the fourth row is no longer in the table when Run returns.
        Assert.Equal({keys(1), keys(2)}, Column(byUser.xErrorLogging, "LogId"))
        Dim page As New xErrorLoggingDataSet()
        ' A start of 1 with size 5 leaves out the first of the two matches and keeps keys(2),
        ' while the count below covers both.
        adapter.FillPageByUserID(page, 2, 1, 5)
        Assert.Equal({keys(2)}, Column(page.xErrorLogging, "LogId"))
        Assert.Equal(2, adapter.GetRecordCountByUserID(2))
        Dim reader As New xErrorLoggingDataReader()
        ' The reader's by-user open yields the same two keys in the same order as FillByUserID.
        Assert.Equal({keys(1), keys(2)}, TestDatabase.ReadColumn(reader.OpenByUserID(2), "LogId"))
        reader.Close()

        Dim stray As New xErrorLoggingDataSet()
        Dim row As xErrorLoggingDataSet.xErrorLoggingRow = stray.xErrorLogging.NewxErrorLoggingRow()
        row.LogDescription = 50
        row.LogDate = #1/9/2026#
        ' No user 99 exists, so Update is expected to raise the foreign-key exception rather than
        ' store the row.
        row.UserID = 99
        stray.xErrorLogging.AddxErrorLoggingRow(row)
        Assert.Throws(Of xErrorLoggingDataAdapter.xUsersForeignKeyNotFoundException)(Sub() adapter.Update(stray))
    End Sub

    <Fact>
    Public Sub xLicenseServer()
        TestDatabase.Create()
        Dim adapter As IxLicenseServerDataAdapter = New xLicenseServerDataAdapter()
        Run(adapter, Function() New xLicenseServerDataSet(), Function() New xLicenseServerDataReader(), "xLicenseServer", "LicenseServerKey", "LicenseServerValue", "changed",
            GetType(xLicenseServerDataAdapter.xLicenseServerNotFoundException),
            Values("LicenseServerKey", "K1", "LicenseServerValue", "V1", "LicenseServerDate", #1/5/2026#), Values("LicenseServerKey", "K2", "LicenseServerValue", "V2", "LicenseServerDate", #1/6/2026#), Values("LicenseServerKey", "K3", "LicenseServerValue", "V3", "LicenseServerDate", #1/7/2026#))
        ' As for configurations, K2 was the second row given to Run, so a new row with that key
        ' must fail on Update.
        Dim again As New xLicenseServerDataSet()
        Dim row As xLicenseServerDataSet.xLicenseServerRow = again.xLicenseServer.NewxLicenseServerRow()
        row.LicenseServerKey = "K2"
        again.xLicenseServer.AddxLicenseServerRow(row)
        Assert.Throws(Of xLicenseServerDataAdapter.xLicenseServerDuplicateKeyException)(Sub() adapter.Update(again))
    End Sub

    <Fact>
    Public Sub xLicenses()
        TestDatabase.Create()
        Dim adapter As IxLicensesDataAdapter = New xLicensesDataAdapter()
        Run(adapter, Function() New xLicensesDataSet(), Function() New xLicensesDataReader(), "xLicenses", "LicenseKey", "LicenseValue", "changed",
            GetType(xLicensesDataAdapter.xLicensesNotFoundException),
            Values("LicenseKey", "L1", "LicenseValue", "V1", "LicenseDate", #1/5/2026#), Values("LicenseKey", "L2", "LicenseValue", "V2", "LicenseDate", #1/6/2026#), Values("LicenseKey", "L3", "LicenseValue", "V3", "LicenseDate", #1/7/2026#))
        ' L2 likewise remains stored after Run, and a new row keyed L2 must raise the
        ' duplicate-key exception.
        Dim again As New xLicensesDataSet()
        Dim row As xLicensesDataSet.xLicensesRow = again.xLicenses.NewxLicensesRow()
        row.LicenseKey = "L2"
        again.xLicenses.AddxLicensesRow(row)
        Assert.Throws(Of xLicensesDataAdapter.xLicensesDuplicateKeyException)(Sub() adapter.Update(again))
    End Sub

    <Fact>
    Public Sub xPostcodes()
        TestDatabase.Create()
        Dim adapter As IxPostcodesDataAdapter = New xPostcodesDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xPostcodesDataSet(), Function() New xPostcodesDataReader(), "xPostcodes", "PostcodeID", "PostcodeNumber", "changed",
            GetType(xPostcodesDataAdapter.xPostcodesNotFoundException),
            Values("PostcodeNumber", "3000"), Values("PostcodeNumber", "4000"), Values("PostcodeNumber", "7000"))
        ' The statement adds the suburb, state, address type, country and company rows at key 1
        ' and an address whose PostcodeID is keys(1).
        RefusesDeletingANamedRow(adapter, New xPostcodesDataSet(), "xPostcodes", keys(1),
            TestDatabase.AddressNaming("PostcodeID", keys(1)),
            GetType(xPostcodesDataAdapter.xAddressesInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub xSalutation()
        TestDatabase.Create()
        Dim adapter As IxSalutationDataAdapter = New xSalutationDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xSalutationDataSet(), Function() New xSalutationDataReader(), "xSalutation", "SalutationID", "SalutationName", "changed",
            GetType(xSalutationDataAdapter.xSalutationNotFoundException),
            Values("SalutationName", "Mr"), Values("SalutationName", "Ms"), Values("SalutationName", "Dr"))
        ' With SalutationID named, ContactNaming adds only the company type, company and
        ' department at key 1, then a contact pointing at salutation keys(1).
        RefusesDeletingANamedRow(adapter, New xSalutationDataSet(), "xSalutation", keys(1),
            TestDatabase.ContactNaming("SalutationID", keys(1)),
            GetType(xSalutationDataAdapter.xContactsInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub xStatus()
        TestDatabase.Create()
        ' Statuses get only Run's checks; no other table is made to name one here.
        Run(New xStatusDataAdapter(), Function() New xStatusDataSet(), Function() New xStatusDataReader(), "xStatus", "StatusID", "StatusName", "changed",
            GetType(xStatusDataAdapter.xStatusNotFoundException),
            Values("StatusName", "Open"), Values("StatusName", "Waiting"), Values("StatusName", "Closed"))
    End Sub

    <Fact>
    Public Sub xSuburbs()
        TestDatabase.Create()
        Dim adapter As IxSuburbsDataAdapter = New xSuburbsDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xSuburbsDataSet(), Function() New xSuburbsDataReader(), "xSuburbs", "SuburbID", "SuburbName", "changed",
            GetType(xSuburbsDataAdapter.xSuburbsNotFoundException),
            Values("SuburbName", "Carlton"), Values("SuburbName", "Fitzroy"), Values("SuburbName", "Kew"))
        ' The address built here names suburb keys(1) and takes key 1 for every other reference,
        ' each of which the statement inserts first.
        RefusesDeletingANamedRow(adapter, New xSuburbsDataSet(), "xSuburbs", keys(1),
            TestDatabase.AddressNaming("SuburbID", keys(1)),
            GetType(xSuburbsDataAdapter.xAddressesInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub xUsers()
        TestDatabase.Create()
        ' Privileges 1 and 2 must exist before Run because the user rows name them as PrivilegeID.
        TestDatabase.Execute("INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (1, 'User');" &
            "INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (9, 'Administrator')")
        Dim adapter As IxUsersDataAdapter = New xUsersDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New xUsersDataSet(), Function() New xUsersDataReader(), "xUsers", "UserID", "UserName", "changed",
            GetType(xUsersDataAdapter.xUsersNotFoundException),
            Values("UserName", "ann", "UserPassword", "pw", "UserIsActive", True, "PrivilegeID", 1L), Values("UserName", "bob", "UserPassword", "pw", "UserIsActive", True, "PrivilegeID", 2L),
            Values("UserName", "cat", "UserPassword", "pw", "UserIsActive", True, "PrivilegeID", 2L), Values("UserName", "dan", "UserPassword", "pw", "UserIsActive", False, "PrivilegeID", 2L))
        Dim byPrivilege As New xUsersDataSet()
        adapter.FillByPrivilegeID(byPrivilege, 2)
        ' bob and cat, keys(1) and keys(2), hold privilege 2; dan names privilege 2 as well but is
        ' not expected among the results.
        Assert.Equal({keys(1), keys(2)}, Column(byPrivilege.xUsers, "UserID"))
        Dim page As New xUsersDataSet()
        ' Skipping the first of the two matches leaves only keys(2) on the page.
        adapter.FillPageByPrivilegeID(page, 2, 1, 5)
        Assert.Equal({keys(2)}, Column(page.xUsers, "UserID"))
        Assert.Equal(2, adapter.GetRecordCountByPrivilegeID(2))
        Dim reader As New xUsersDataReader()
        ' The reader returns names, and matched with the keys above this links keys(1) to bob and
        ' keys(2) to cat, in the order the rows were given to Run.
        Assert.Equal({"bob", "cat"}, TestDatabase.ReadColumn(reader.OpenByPrivilegeID(2), "UserName"))
        reader.Close()

        ' The error-log row takes keys(1) as its UserID, putting a reference to that user in
        ' another table.
        RefusesDeletingANamedRow(adapter, New xUsersDataSet(), "xUsers", keys(1),
            "INSERT INTO [xErrorLogging] ([LogDescription], [UserID]) VALUES (1, " & keys(1) & ")",
            GetType(xUsersDataAdapter.xErrorLoggingInvalidDeleteException))
    End Sub

End Class
