''' <summary>
''' The searches over companies, their addresses, contacts and attachments, and their lookups.
''' </summary>
Public Class AddressBookSearchTests

    ''' <summary>
    ''' The key numbers in later inserts refer to rows of earlier inserts, counted from 1 in insert
    ''' order: CompanyTypeID 2 is Hidden, and ForeignID 5 names the fifth company. Each search meets
    ''' near misses beside its hits: an inactive row, a hidden type, or text that matches only some
    ''' of the filters.
    ''' </summary>
    Private Const Book As String =
        "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic', 1), ('Hidden', 0);" &
        "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Acme', 1, 1), ('C2', 'Acme Two', 1, 1), ('C3', 'Bolt', 1, 1), ('C4', 'Acme Old', 0, 1), ('C5', 'Acme Hid', 1, 2);" &
        "INSERT INTO [xAddressTypes] ([AddressTypeName], [AddressTypeShow]) VALUES ('Home', 1), ('Work', 1), ('Old home', 0), ('Second home', 1);" &
        "INSERT INTO [xSuburbs] ([SuburbName]) VALUES ('Carlton');" &
        "INSERT INTO [xStates] ([StateName]) VALUES ('VIC');" &
        "INSERT INTO [xPostcodes] ([PostcodeNumber]) VALUES ('3053');" &
        "INSERT INTO [xCountries] ([CountryCode], [CountryName]) VALUES ('AU', 'Australia'), ('NZ', 'New Zealand'), ('AT', 'Austria');" &
        "INSERT INTO [xAddresses] ([AddressLine1], [SuburbID], [StateID], [AddressTypeID], [PostcodeID], [CountryID], [CompanyID]) VALUES " &
        "('1 Main St', 1, 1, 1, 1, 1, 1), ('2 High St', 1, 1, 1, 1, 1, 2), ('3 Low St', 1, 1, 2, 1, 1, 1);" &
        "INSERT INTO [xSalutation] ([SalutationName]) VALUES ('Dr'), ('Ms');" &
        "INSERT INTO [xDepartment] ([DepartmentCode], [DepartmentName], [DepartmentIsActive]) VALUES ('SL', 'Sleep', 1), ('SA', 'Sales', 1), ('SO', 'Sleep old', 0), ('SX', 'Sleep lab', 1);" &
        "INSERT INTO [xContacts] ([ContactCode], [ContactFirstName], [ContactLastName], [ContactIsActive], [SalutationID], [CompanyID], [DepartmentID]) VALUES " &
        "('K1', 'Ann', 'Lee', 1, 1, 1, 1), ('K2', 'Bob', 'Lee', 1, 1, 2, 1), ('K12', 'Ann', 'Ng', 0, 1, 1, 1), ('K3', 'Anna', 'Lee', 1, 2, 1, 1);" &
        "INSERT INTO [xAttachmentType] ([AttachmentTypeDescription], [AttachmentTypeIsActive]) VALUES ('Letter', 1), ('Scan', 1), ('Letter old', 0), ('Letterhead', 1);" &
        "INSERT INTO [xAttachment] ([ForeignID], [AttachmentFileName], [AttachmentTypeID]) VALUES (5, 'a.pdf', 1), (6, 'b.pdf', 1), (5, 'c.pdf', 2)"

    <Fact>
    Public Sub vwCompaniesFindsActiveCompaniesOfShownTypesByCodeNameAndType()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Bolt fails the name Acme, Acme Old is inactive, and Acme Hid has the type Hidden, whose
        ' CompanyTypeShow is 0. That leaves Acme and Acme Two, and Cli matches inside Clinic.
        Search(New vwCompaniesDataAdapter(), Function() New vwCompaniesDataSet(), Function() New vwCompaniesDataReader(), "xCompanies", "CompanyName",
               {"", "Acme", "Cli", True, True}, "TM1.[CompanyID] <> 1", "Acme", "Acme Two")
    End Sub

    <Fact>
    Public Sub vwAddressFindsACompanysAddresses()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Company 1 owns 1 Main St and 3 Low St, of two different address types; 2 High St belongs
        ' to company 2.
        Search(New vwAddressDataAdapter(), Function() New vwAddressDataSet(), Function() New vwAddressDataReader(), "xAddresses", "AddressLine1",
               {1}, "TM1.[AddressID] <> 1", "1 Main St", "3 Low St")
        Dim found As New vwAddressDataSet()
        Call New vwAddressDataAdapter().Fill(found, 1)
        ' The expected values are 1L rather than 1 because Assert.Equal on object arrays compares
        ' boxed values, and a boxed Integer 1 does not equal a boxed Long 1.
        Assert.Equal(New Object() {1L, 1L}, EditableJob.Column(found.xAddresses, "CompanyID"))
    End Sub

    <Fact>
    Public Sub vwAddressTypesFindsShownTypesWhoseNameHoldsTheText()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' ome occurs in Home, Old home and Second home. Old home has AddressTypeShow 0 and is left
        ' out, and Work does not match.
        Search(New vwAddressTypesDataAdapter(), Function() New vwAddressTypesDataSet(), Function() New vwAddressTypesDataReader(), "xAddressTypes", "AddressTypeName",
               {"ome", True}, "TM1.[AddressTypeID] <> 1", "Home", "Second home")
    End Sub

    <Fact>
    Public Sub vwAttachmentTypeFindsActiveTypesWhoseDescriptionHoldsTheText()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Letter old matches Let but is inactive, and Scan does not match at all.
        Search(New vwAttachmentTypeDataAdapter(), Function() New vwAttachmentTypeDataSet(), Function() New vwAttachmentTypeDataReader(), "xAttachmentType", "AttachmentTypeDescription",
               {"Let", True}, "TM1.[AttachmentTypeID] <> 1", "Letter", "Letterhead")
    End Sub

    <Fact>
    Public Sub sAttachmentFindsTheAttachmentsOfOneRecord()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' ForeignID 5 has a.pdf and c.pdf, which are of different attachment types, so the type
        ' does not narrow this search.
        Search(New sAttachmentDataAdapter(), Function() New sAttachmentDataSet(), Function() New sAttachmentDataReader(), "xAttachment", "AttachmentFileName",
               {5}, "TM1.[AttachmentID] <> 1", "a.pdf", "c.pdf")
    End Sub

    <Fact>
    Public Sub vwCompanyInfoContactsFindsACompanysContactsByActiveFlag()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Company 1 has the contacts K1, K12 and K3. K12 is inactive, and K2 belongs to company 2.
        Search(New vwCompanyInfoContactsDataAdapter(), Function() New vwCompanyInfoContactsDataSet(), Function() New vwCompanyInfoContactsDataReader(), "xContacts", "ContactCode",
               {1, True}, "TM1.[ContactID] <> 1", "K1", "K3")
    End Sub

    <Fact>
    Public Sub vwcContactsFindsACompanysContacts()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Ng is the inactive K12, so this search keeps inactive contacts, unlike
        ' vwCompanyInfoContacts. The company key is passed as 1L.
        Search(New vwcContactsDataAdapter(), Function() New vwcContactsDataSet(), Function() New vwcContactsDataReader(), "xContacts", "ContactLastName",
               {1L}, "TM1.[ContactID] <> 1", "Lee", "Ng", "Lee")
        Dim found As New vwcContactsDataSet()
        Call New vwcContactsDataAdapter().Fill(found, 1L)
        Assert.Equal(New Object() {1L, 1L, 1L}, EditableJob.Column(found.xContacts, "CompanyID"))
    End Sub

    <Fact>
    Public Sub vwContactsFindsContactsByCodeAndNames()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' K12 is found along with K1, so the code is not matched whole and inactive contacts stay
        ' in. K3, Anna, fails the code K1.
        Search(New vwContactsDataAdapter(), Function() New vwContactsDataSet(), Function() New vwContactsDataReader(), "xContacts", "ContactCode",
               {"K1", "Ann", ""}, "TM1.[ContactID] <> 1", "K1", "K12")
    End Sub

    <Fact>
    Public Sub vwCountriesFindsCountriesByCodeAndName()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' A matches the codes AU and AT, and Aus matches their names; New Zealand fails both.
        Search(New vwCountriesDataAdapter(), Function() New vwCountriesDataSet(), Function() New vwCountriesDataReader(), "xCountries", "CountryCode",
               {"A", "Aus"}, "TM1.[CountryID] <> 1", "AU", "AT")
    End Sub

    <Fact>
    Public Sub vwDepartmentFindsActiveDepartmentsByCodeAndName()
        TestDatabase.Create()
        TestDatabase.Execute(Book)
        ' Sales fails the name text Sle and Sleep old is inactive, which leaves SL and SX.
        Search(New vwDepartmentDataAdapter(), Function() New vwDepartmentDataSet(), Function() New vwDepartmentDataReader(), "xDepartment", "DepartmentCode",
               {"S", "Sle", True}, "TM1.[DepartmentID] <> 1", "SL", "SX")
    End Sub

End Class
