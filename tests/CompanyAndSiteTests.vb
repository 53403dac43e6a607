Imports DeKlaritPatientTracking.Tests.EditableJob

''' <summary>
''' Companies, their addresses and contacts, and the sites, machines and outcomes of the clinic.
''' </summary>
Public Class CompanyAndSiteTests

    ''' <summary>
    ''' Two rows in each table that an address or contact names.
    ''' </summary>
    Private Const Lookups As String =
        "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic', 1), ('Supplier', 1);" &
        "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Acme', 1, 1), ('C2', 'Bolt', 1, 2);" &
        "INSERT INTO [xAddressTypes] ([AddressTypeName], [AddressTypeShow]) VALUES ('Home', 1), ('Work', 1);" &
        "INSERT INTO [xSuburbs] ([SuburbName]) VALUES ('Carlton'), ('Kew');" &
        "INSERT INTO [xStates] ([StateName]) VALUES ('VIC'), ('NSW');" &
        "INSERT INTO [xPostcodes] ([PostcodeNumber]) VALUES ('3053'), ('3101');" &
        "INSERT INTO [xCountries] ([CountryCode], [CountryName]) VALUES ('AU', 'Australia'), ('NZ', 'New Zealand');" &
        "INSERT INTO [xSalutation] ([SalutationName]) VALUES ('Dr'), ('Ms');" &
        "INSERT INTO [xDepartment] ([DepartmentCode], [DepartmentName], [DepartmentIsActive]) VALUES ('SL', 'Sleep', 1), ('AD', 'Admin', 1)"

    ''' <summary>
    ''' Builds an address whose six references all use the same id. A row made with 2 therefore
    ''' matches every index at value 2, which lets one loop check all six indexes against the same
    ''' pair of rows.
    ''' </summary>
    Private Shared Function Address(ByVal line As String, ByVal id As Long) As Dictionary(Of String, Object)
        Return Values("AddressLine1", line, "AddressTypeID", id, "SuburbID", id, "StateID", id, "PostcodeID", id, "CountryID", id, "CompanyID", id)
    End Function

    <Fact>
    Public Sub xAddresses()
        ' Lookups puts two rows in each referenced table. The tests depend on those rows receiving
        ' keys 1 and 2 in the fresh database.
        TestDatabase.Create()
        TestDatabase.Execute(Lookups)
        Dim adapter As IxAddressesDataAdapter = New xAddressesDataAdapter()
        Dim newSet As Func(Of DataSet) = Function() New xAddressesDataSet()
        Dim newReader As Func(Of Object) = Function() New xAddressesDataReader()
        ' Run saves four addresses, changes the first one's AddressLine1, deletes the fourth and
        ' returns the keys. The second and third rows, both built with id 2, are what each index
        ' must find.
        Run(adapter, newSet, newReader, "xAddresses", "AddressID", "AddressLine1", "changed", GetType(xAddressesDataAdapter.xAddressesNotFoundException),
            Address("1 Main St", 1), Address("2 High St", 2), Address("3 Low St", 2), Address("4 Bay Rd", 1))
        For Each index As String In {"AddressTypeID", "SuburbID", "StateID", "PostcodeID", "CountryID", "CompanyID"}
            ByIndex(adapter, newSet, newReader, "xAddresses", index, 2L, "AddressLine1", "2 High St", "3 Low St")
        Next
        Dim orphan As New xAddressesDataSet()
        Dim row As xAddressesDataSet.xAddressesRow = orphan.xAddresses.NewxAddressesRow()
        ' All values are copied from a valid address first and then only SuburbID is broken, so
        ' the suburb foreign key exception is the one expected.
        For Each pair As KeyValuePair(Of String, Object) In Address("5 Nowhere Rd", 1)
            row(pair.Key) = pair.Value
        Next
        row.SuburbID = 99
        orphan.xAddresses.AddxAddressesRow(row)
        Assert.Throws(Of xAddressesDataAdapter.xSuburbsForeignKeyNotFoundException)(Sub() adapter.Update(orphan))
    End Sub

    <Fact>
    Public Sub xCompanies()
        TestDatabase.Create()
        ' Companies name only a company type, so only that table is seeded here.
        TestDatabase.Execute("INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic', 1), ('Supplier', 1)")
        Dim adapter As IxCompaniesDataAdapter = New xCompaniesDataAdapter()
        Dim newSet As Func(Of DataSet) = Function() New xCompaniesDataSet()
        Dim newReader As Func(Of Object) = Function() New xCompaniesDataReader()
        ' The third company is inactive, yet the CompanyTypeID check below still returns it
        ' together with the second. By-index fills therefore do not filter on the active flag.
        Dim keys As Object() = Run(adapter, newSet, newReader, "xCompanies", "CompanyID", "CompanyName", "changed", GetType(xCompaniesDataAdapter.xCompaniesNotFoundException),
            Values("CompanyCode", "C1", "CompanyName", "Acme", "CompanyIsActive", True, "CompanyTypeID", 1L),
            Values("CompanyCode", "C2", "CompanyName", "Bolt", "CompanyIsActive", True, "CompanyTypeID", 2L),
            Values("CompanyCode", "C3", "CompanyName", "Core", "CompanyIsActive", False, "CompanyTypeID", 2L),
            Values("CompanyCode", "C4", "CompanyName", "Dyne", "CompanyIsActive", True, "CompanyTypeID", 1L))
        ByIndex(adapter, newSet, newReader, "xCompanies", "CompanyTypeID", 2L, "CompanyName", "Bolt", "Core")
        ' The second company is loaded first, then ContactNaming's statement makes a contact name
        ' it. Deleting it is then refused with the contacts exception.
        RefusesDeletingANamedRow(adapter, New xCompaniesDataSet(), "xCompanies", keys(1),
            TestDatabase.ContactNaming("CompanyID", keys(1)),
            GetType(xCompaniesDataAdapter.xContactsInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub xContacts()
        TestDatabase.Create()
        TestDatabase.Execute(Lookups)
        Dim adapter As IxContactsDataAdapter = New xContactsDataAdapter()
        Dim newSet As Func(Of DataSet) = Function() New xContactsDataSet()
        Dim newReader As Func(Of Object) = Function() New xContactsDataReader()
        ' The second and third contacts share salutation, company and department 2, so the loop
        ' finds that pair for each index.
        Run(adapter, newSet, newReader, "xContacts", "ContactID", "ContactFirstName", "changed", GetType(xContactsDataAdapter.xContactsNotFoundException),
            Values("ContactFirstName", "Ann", "ContactIsActive", True, "SalutationID", 1L, "CompanyID", 1L, "DepartmentID", 1L),
            Values("ContactFirstName", "Bob", "ContactIsActive", True, "SalutationID", 2L, "CompanyID", 2L, "DepartmentID", 2L),
            Values("ContactFirstName", "Cat", "ContactIsActive", True, "SalutationID", 2L, "CompanyID", 2L, "DepartmentID", 2L),
            Values("ContactFirstName", "Dan", "ContactIsActive", True, "SalutationID", 1L, "CompanyID", 1L, "DepartmentID", 1L))
        For Each index As String In {"SalutationID", "CompanyID", "DepartmentID"}
            ByIndex(adapter, newSet, newReader, "xContacts", index, 2L, "ContactFirstName", "Bob", "Cat")
        Next
        Dim orphan As New xContactsDataSet()
        Dim row As xContactsDataSet.xContactsRow = orphan.xContacts.NewxContactsRow()
        row.ContactFirstName = "Eve"
        row.SalutationID = 1
        row.CompanyID = 1
        ' Every other value on this contact is valid; department 99 alone is missing.
        row.DepartmentID = 99
        row.ContactIsActive = True
        orphan.xContacts.AddxContactsRow(row)
        Assert.Throws(Of xContactsDataAdapter.xDepartmentForeignKeyNotFoundException)(Sub() adapter.Update(orphan))
    End Sub

    <Fact>
    Public Sub ptSite()
        TestDatabase.Create()
        Dim adapter As IptSiteDataAdapter = New ptSiteDataAdapter()
        ' With three sites, Run changes the first, deletes the inactive third and checks that the
        ' second alone lies past the first page.
        Dim keys As Object() = Run(adapter, Function() New ptSiteDataSet(), Function() New ptSiteDataReader(), "ptSite", "SiteID", "SiteDescription", "changed",
            GetType(ptSiteDataAdapter.ptSiteNotFoundException),
            Values("SiteDescription", "North", "SiteIsActive", True), Values("SiteDescription", "South", "SiteIsActive", True), Values("SiteDescription", "East", "SiteIsActive", False))
        ' A patient naming the second site's key blocks that site's deletion; the key is joined
        ' into the SQL text.
        RefusesDeletingANamedRow(adapter, New ptSiteDataSet(), "ptSite", keys(1),
            "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, " & keys(1) & ")",
            GetType(ptSiteDataAdapter.ptPatientInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub ptMachine()
        TestDatabase.Create()
        Dim adapter As IptMachineDataAdapter = New ptMachineDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptMachineDataSet(), Function() New ptMachineDataReader(), "ptMachine", "MachineID", "MachineName", "changed",
            GetType(ptMachineDataAdapter.ptMachineNotFoundException),
            Values("MachineName", "M1", "MachineActive", True), Values("MachineName", "M2", "MachineActive", True), Values("MachineName", "M3", "MachineActive", False))
        ' The therapy row also needs a site, a patient and a humidifier to exist. They are
        ' inserted with keys 1 before the row names the second machine.
        RefusesDeletingANamedRow(adapter, New ptMachineDataSet(), "ptMachine", keys(1),
            "INSERT INTO [ptSite] ([SiteDescription], [SiteIsActive]) VALUES ('North', 1);" &
            "INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientIsActive], [SiteID]) VALUES ('Ann', 'Lee', 1, 1);" &
            "INSERT INTO [ptHumidifier] ([HumidifierName], [HumidifierActive]) VALUES ('H1', 1);" &
            "INSERT INTO [ptPatientTherapyInfo] ([PatientTherapyInfoDate], [PatientID], [HumidifierID], [MachineID]) VALUES ('2026-01-05', 1, 1, " & keys(1) & ")",
            GetType(ptMachineDataAdapter.ptPatientTherapyInfoInvalidDeleteException))
    End Sub

    <Fact>
    Public Sub ptOutcome()
        TestDatabase.Create()
        Dim adapter As IptOutcomeDataAdapter = New ptOutcomeDataAdapter()
        Dim keys As Object() = Run(adapter, Function() New ptOutcomeDataSet(), Function() New ptOutcomeDataReader(), "ptOutcome", "OutcomeID", "OutcomeDescription", "changed",
            GetType(ptOutcomeDataAdapter.ptOutcomeNotFoundException),
            Values("OutcomeDescription", "Done", "OutcomeIsActive", True), Values("OutcomeDescription", "Open", "OutcomeIsActive", True), Values("OutcomeDescription", "Lost", "OutcomeIsActive", False))
        ' A stage row holding only a note and the outcome is enough to block deleting the second
        ' outcome.
        RefusesDeletingANamedRow(adapter, New ptOutcomeDataSet(), "ptOutcome", keys(1),
            "INSERT INTO [ptPatientStage] ([PatientStageNote], [OutcomeID]) VALUES ('first', " & keys(1) & ")",
            GetType(ptOutcomeDataAdapter.ptPatientStageInvalidDeleteException))
    End Sub

End Class
