''' <summary>
''' The searches whose typed DataSets came with the first commit: filtered, ordered, paged reads.
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' Of the four companies inserted below, only keys 1 and 3 carry both code C1 and name Acme;
    ''' key 2 differs in code and key 4 in name, so both search arguments are needed to reach the
    ''' expected two rows.
    ''' </summary>
    <Fact>
    Public Sub sCompaniesFindsCompaniesByCodeAndName()
        ' Each test gets a new database file, so identity keys start at 1 and follow insert order,
        ' and every key asserted below depends on that.
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic', 1);" &
            "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Acme', 1, 1);" &
            "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C2', 'Acme', 1, 1);" &
            "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Acme', 1, 1);" &
            "INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyIsActive], [CompanyTypeID]) VALUES ('C1', 'Bolt', 1, 1)")
        Dim search As New sCompaniesDataAdapter()
        ' Fill is expected to return key 3 before key 1, so this order entry, with False as its
        ' second argument, sorts CompanyID from high to low.
        search.Order.Add(New sCompaniesDataAdapter.OrderAttribute(sCompaniesDataAdapter.Attribute.CompanyID, False))
        Dim adapter As IsCompaniesDataAdapter = search
        Dim found As New sCompaniesDataSet()
        adapter.Fill(found, "C1", "Acme")
        Assert.Equal(New Object() {3L, 1L}, Column(found.xCompanies, "CompanyID"))
        Dim page As New sCompaniesDataSet()
        ' With 1 and 5 as its last two arguments, the page leaves out the first of the two ordered
        ' rows and keeps only key 1, while the count below still reports both.
        adapter.FillPage(page, "C1", "Acme", 1, 5)
        Assert.Equal(New Object() {1L}, Column(page.xCompanies, "CompanyID"))
        Assert.Equal(2, adapter.GetRecordCount("C1", "Acme"))

        ' This reader gets no order entry, and its rows are expected as key 1 then key 3, the
        ' reverse of the adapter's sorted Fill.
        Dim reader As New sCompaniesDataReader()
        Assert.Equal(New Object() {1L, 3L}, TestDatabase.ReadColumn(reader.Open("C1", "Acme"), "CompanyID").ToArray())
        reader.Close()
    End Sub

    ''' <summary>
    ''' Key 1 is the active ann, key 2 is bob and key 3 is an inactive ann with the same password,
    ''' so only the third argument tells the two anns apart.
    ''' </summary>
    <Fact>
    Public Sub sLogonFindsTheActiveUserWithNameAndPassword()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [xPrivileges] ([PrivilegeLevel], [PrivilegeDescription]) VALUES (9, 'Administrator');" &
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'secret', 1, 1);" &
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('bob', 'secret', 1, 1);" &
            "INSERT INTO [xUsers] ([UserName], [UserPassword], [UserIsActive], [PrivilegeID]) VALUES ('ann', 'secret', 0, 1)")
        Dim adapter As IsLogonDataAdapter = New sLogonDataAdapter()
        Dim found As New sLogonDataSet()
        adapter.Fill(found, "ann", "secret", True)
        Assert.Equal(New Object() {1L}, Column(found.xUsers, "UserID"))
        ' PrivilegeDescription belongs to xPrivileges, yet the search's xUsers table carries it,
        ' taken from the privilege row that the user names.
        Assert.Equal(New Object() {"Administrator"}, Column(found.xUsers, "PrivilegeDescription"))
        Dim none As New sLogonDataSet()
        adapter.Fill(none, "ann", "wrong", True)
        Assert.Empty(none.xUsers.Rows)
        Dim page As New sLogonDataSet()
        ' False picks the inactive ann, key 3, and a start of 0 skips nothing, so the single match
        ' stays on the page.
        adapter.FillPage(page, "ann", "secret", False, 0, 5)
        Assert.Equal(New Object() {3L}, Column(page.xUsers, "UserID"))
        Assert.Equal(1, adapter.GetRecordCount("ann", "secret", True))

        Dim reader As New sLogonDataReader()
        ' The joined PrivilegeLevel comes back as an Integer 9 rather than a Long like the keys,
        ' so the expected array holds an Integer.
        Assert.Equal(New Object() {9}, TestDatabase.ReadColumn(reader.Open("ann", "secret", True), "PrivilegeLevel").ToArray())
        reader.Close()
    End Sub

    ''' <summary>
    ''' The argument is the attachment key, not ForeignID: both rows share ForeignID 5, yet key 2
    ''' returns only b.pdf.
    ''' </summary>
    <Fact>
    Public Sub vwAttachmentFindsOneAttachmentByID()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [xAttachmentType] ([AttachmentTypeDescription], [AttachmentTypeIsActive]) VALUES ('Letter', 1);" &
            "INSERT INTO [xAttachment] ([ForeignID], [AttachmentFileName], [AttachmentTypeID]) VALUES (5, 'a.pdf', 1);" &
            "INSERT INTO [xAttachment] ([ForeignID], [AttachmentFileName], [AttachmentTypeID]) VALUES (5, 'b.pdf', 1)")
        Dim adapter As IvwAttachmentDataAdapter = New vwAttachmentDataAdapter()
        Dim found As New vwAttachmentDataSet()
        adapter.Fill(found, 2)
        Assert.Equal(New Object() {"b.pdf"}, Column(found.xAttachment, "AttachmentFileName"))
        Dim page As New vwAttachmentDataSet()
        adapter.FillPage(page, 2, 1, 5)
        Assert.Empty(page.xAttachment.Rows)
        Assert.Equal(1, adapter.GetRecordCount(2))
        Assert.Equal(0, adapter.GetRecordCount(3))

        Dim reader As New vwAttachmentDataReader()
        Assert.Equal(New Object() {"a.pdf"}, TestDatabase.ReadColumn(reader.Open(1), "AttachmentFileName").ToArray())
        reader.Close()
    End Sub

    ''' <summary>
    ''' Matching ignores case and looks anywhere in the name: Sleep clinic and Clinic supplies match
    ''' clinic, Hospital does not, and Old clinic has CompanyTypeShow 0.
    ''' </summary>
    <Fact>
    Public Sub vwCompanyTypesFindsShownTypesWhoseNameHoldsTheText()
        TestDatabase.Create()
        TestDatabase.Execute("INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Sleep clinic', 1);" &
            "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Hospital', 1);" &
            "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Clinic supplies', 1);" &
            "INSERT INTO [xCompanyTypes] ([CompanyTypeName], [CompanyTypeShow]) VALUES ('Old clinic', 0)")
        Dim search As New vwCompanyTypesDataAdapter()
        ' Name order puts Clinic supplies, key 3, ahead of Sleep clinic, key 1.
        search.Order.Add(New vwCompanyTypesDataAdapter.OrderAttribute(vwCompanyTypesDataAdapter.Attribute.CompanyTypeName))
        Dim adapter As IvwCompanyTypesDataAdapter = search
        Dim found As New vwCompanyTypesDataSet()
        adapter.Fill(found, "clinic", True)
        Assert.Equal(New Object() {"Clinic supplies", "Sleep clinic"}, Column(found.xCompanyTypes, "CompanyTypeName"))
        Dim page As New vwCompanyTypesDataSet()
        adapter.FillPage(page, "clinic", True, 1, 5)
        Assert.Equal(New Object() {"Sleep clinic"}, Column(page.xCompanyTypes, "CompanyTypeName"))
        Assert.Equal(2, adapter.GetRecordCount("clinic", True))

        Dim reader As New vwCompanyTypesDataReader()
        ' False turns the search to hidden types, so only Old clinic comes back.
        Assert.Equal(New Object() {"Old clinic"}, TestDatabase.ReadColumn(reader.Open("clinic", False), "CompanyTypeName").ToArray())
        reader.Close()
    End Sub

End Class
