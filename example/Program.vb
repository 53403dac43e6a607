Imports System.Data.Common
Imports System.IO
Imports DeKlaritPatientTracking
Imports SqlServerOnSqlite

''' <summary>
''' A calling program's part: registers the SQL Server stand-in, makes a new database from the
''' schema, points the library at it, saves a company with an address and a contact and the rows
''' they name, a site and a patient with a stage in one transaction through the factory's
''' adapters, and prints what the searches give back.
''' </summary>
Module Program

    ''' <summary>
    ''' Runs the whole round trip in a fixed order: register the provider factory, rebuild the
    ''' database file, run the schema script, configure the library, save every row inside one
    ''' transaction, commit, then read back through the view adapters. Each step relies on the ones
    ''' before it, so moving a step earlier breaks the run. For example, the transaction's
    ''' constructor calls Configuration.GetConnection, which needs the connection string to be set
    ''' first.
    ''' </summary>
    Sub Main(ByVal args As String())
        ' With no arguments the database goes to the temp folder under a fixed name, so every run
        ' reuses and replaces that one file. A first argument supplies the whole path instead.
        Dim file As String = If(args.Length > 0, args(0), Path.Combine(Path.GetTempPath(), "PatientTracking-example.db"))
        ' The same string is used for the schema connection here and for the library configuration
        ' below, so both work on the same file.
        Dim connectionString As String = "Data Source=" & file & ";Initial Catalog=PatientTrackingSystem"
        ' Registration has to come before the GetFactory call below, which looks the factory up by
        ' this invariant name and throws if nothing is registered under it.
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", SqlServerOnSqliteFactory.Instance)
        ' File.Delete does not throw when the file is absent, so a first run also works. Starting
        ' from an empty file means the schema script never meets tables that already exist.
        IO.File.Delete(file)
        ' This connection is opened directly, outside the library, only to run the schema. The
        ' Using blocks close it before the library opens its own connection.
        Using connection As DbConnection = DbProviderFactories.GetFactory("System.Data.SqlClient").CreateConnection()
            connection.ConnectionString = connectionString
            connection.Open()
            Using command As DbCommand = connection.CreateCommand()
                ' The whole script goes in as one command text. It is read from the program's base
                ' directory, so the .sql file must sit next to the built program.
                command.CommandText = IO.File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "PatientTrackingSystem.sql"))
                command.ExecuteNonQuery()
            End Using
        End Using
        Dim provider As New DefaultConfigurationProvider()
        provider.SetConnectionString(connectionString)
        ' This must be set before the transaction is created, because the transaction gets its
        ' connection through Configuration.GetConnection.
        Configuration.ConfigurationProvider = provider
        ' Every DataAdapterFactory.Get...DataAdapter call below goes through this provider.
        DataAdapterFactory.Provider = New SimpleDataAdapterFactory()

        ' Creating the transaction puts its ADO.NET transaction into this thread's named slot.
        ' Every adapter Update below runs on this same thread before Commit.
        Dim transaction As New DeklaritTransaction()
        Dim types As New xCompanyTypesDataSet()
        Dim companyType As xCompanyTypesDataSet.xCompanyTypesRow = types.xCompanyTypes.NewxCompanyTypesRow()
        companyType.CompanyTypeName = "Clinic"
        companyType.CompanyTypeShow = True
        types.xCompanyTypes.AddxCompanyTypesRow(companyType)
        ' Parent rows are saved before the rows that copy their keys. The ID read from companyType
        ' below is whatever the row holds after this Update.
        DataAdapterFactory.GetxCompanyTypesDataAdapter().Update(types)

        Dim companies As New xCompaniesDataSet()
        Dim company As xCompaniesDataSet.xCompaniesRow = companies.xCompanies.NewxCompaniesRow()
        company.CompanyCode = "SLC"
        company.CompanyName = "Sleep Clinic"
        company.CompanyIsActive = True
        ' The key is copied from a row that has already been passed to Update, not from a literal,
        ' so the company refers to the type saved just above.
        company.CompanyTypeID = companyType.CompanyTypeID
        companies.xCompanies.AddxCompaniesRow(company)
        DataAdapterFactory.GetxCompaniesDataAdapter().Update(companies)

        Dim addressTypes As New xAddressTypesDataSet()
        Dim addressType As xAddressTypesDataSet.xAddressTypesRow = addressTypes.xAddressTypes.NewxAddressTypesRow()
        addressType.AddressTypeName = "Work"
        addressType.AddressTypeShow = True
        addressTypes.xAddressTypes.AddxAddressTypesRow(addressType)
        DataAdapterFactory.GetxAddressTypesDataAdapter().Update(addressTypes)
        Dim suburbs As New xSuburbsDataSet()
        Dim suburb As xSuburbsDataSet.xSuburbsRow = suburbs.xSuburbs.NewxSuburbsRow()
        suburb.SuburbName = "Carlton"
        suburbs.xSuburbs.AddxSuburbsRow(suburb)
        DataAdapterFactory.GetxSuburbsDataAdapter().Update(suburbs)
        Dim states As New xStatesDataSet()
        ' This overload builds, adds and returns the row from its column value in one call. The
        ' other tables here use NewRow, set the properties, then Add.
        Dim state As xStatesDataSet.xStatesRow = states.xStates.AddxStatesRow("VIC")
        DataAdapterFactory.GetxStatesDataAdapter().Update(states)
        Dim postcodes As New xPostcodesDataSet()
        Dim postcode As xPostcodesDataSet.xPostcodesRow = postcodes.xPostcodes.NewxPostcodesRow()
        postcode.PostcodeNumber = "3053"
        postcodes.xPostcodes.AddxPostcodesRow(postcode)
        DataAdapterFactory.GetxPostcodesDataAdapter().Update(postcodes)
        Dim countries As New xCountriesDataSet()
        Dim country As xCountriesDataSet.xCountriesRow = countries.xCountries.NewxCountriesRow()
        country.CountryCode = "AU"
        country.CountryName = "Australia"
        countries.xCountries.AddxCountriesRow(country)
        DataAdapterFactory.GetxCountriesDataAdapter().Update(countries)

        ' The address needs six rows saved above: its type, suburb, state, postcode, country and
        ' company. Each of those Updates must run before this one.
        Dim addresses As New xAddressesDataSet()
        Dim address As xAddressesDataSet.xAddressesRow = addresses.xAddresses.NewxAddressesRow()
        address.AddressLine1 = "1 Main Street"
        address.AddressTypeID = addressType.AddressTypeID
        address.SuburbID = suburb.SuburbID
        address.StateID = state.StateID
        address.PostcodeID = postcode.PostcodeID
        address.CountryID = country.CountryID
        address.CompanyID = company.CompanyID
        addresses.xAddresses.AddxAddressesRow(address)
        DataAdapterFactory.GetxAddressesDataAdapter().Update(addresses)

        Dim salutations As New xSalutationDataSet()
        Dim salutation As xSalutationDataSet.xSalutationRow = salutations.xSalutation.NewxSalutationRow()
        salutation.SalutationName = "Dr"
        salutations.xSalutation.AddxSalutationRow(salutation)
        DataAdapterFactory.GetxSalutationDataAdapter().Update(salutations)
        Dim departments As New xDepartmentDataSet()
        Dim department As xDepartmentDataSet.xDepartmentRow = departments.xDepartment.NewxDepartmentRow()
        department.DepartmentCode = "SL"
        department.DepartmentName = "Sleep"
        department.DepartmentIsActive = True
        departments.xDepartment.AddxDepartmentRow(department)
        DataAdapterFactory.GetxDepartmentDataAdapter().Update(departments)

        ' The contact refers to the salutation, the company and the department, so all three are
        ' saved first.
        Dim contacts As New xContactsDataSet()
        Dim contact As xContactsDataSet.xContactsRow = contacts.xContacts.NewxContactsRow()
        contact.ContactFirstName = "Ann"
        contact.ContactLastName = "Lee"
        contact.ContactIsActive = True
        contact.SalutationID = salutation.SalutationID
        contact.CompanyID = company.CompanyID
        contact.DepartmentID = department.DepartmentID
        contacts.xContacts.AddxContactsRow(contact)
        DataAdapterFactory.GetxContactsDataAdapter().Update(contacts)

        Dim sites As New ptSiteDataSet()
        Dim site As ptSiteDataSet.ptSiteRow = sites.ptSite.NewptSiteRow()
        site.SiteDescription = "North"
        site.SiteIsActive = True
        sites.ptSite.AddptSiteRow(site)
        DataAdapterFactory.GetptSiteDataAdapter().Update(sites)

        Dim patients As New ptPatientDataSet()
        Dim patient As ptPatientDataSet.ptPatientRow = patients.ptPatient.NewptPatientRow()
        patient.PatientFirstName = "Bob"
        patient.PatientLastName = "Ng"
        ' Stage and outcome are plain text columns on the patient, given the same words as the
        ' ptStage and ptOutcome rows saved below. Nothing in this code links them by key.
        patient.PatientCurrentStage = "Referral"
        patient.PatientCurrentStageOutcome = "Booked"
        patient.PatientIsActive = True
        patient.SiteID = site.SiteID
        patients.ptPatient.AddptPatientRow(patient)
        DataAdapterFactory.GetptPatientDataAdapter().Update(patients)

        Dim stages As New ptStageDataSet()
        Dim stage As ptStageDataSet.ptStageRow = stages.ptStage.NewptStageRow()
        stage.StageDescription = "Referral"
        stage.StageIsActive = True
        stages.ptStage.AddptStageRow(stage)
        DataAdapterFactory.GetptStageDataAdapter().Update(stages)

        Dim outcomes As New ptOutcomeDataSet()
        Dim outcome As ptOutcomeDataSet.ptOutcomeRow = outcomes.ptOutcome.NewptOutcomeRow()
        outcome.OutcomeDescription = "Booked"
        outcome.OutcomeIsActive = True
        outcomes.ptOutcome.AddptOutcomeRow(outcome)
        DataAdapterFactory.GetptOutcomeDataAdapter().Update(outcomes)

        ' This row is the only one that ties patient, stage and outcome together by ID, so it is
        ' saved after all three.
        Dim patientStages As New ptPatientStageDataSet()
        Dim patientStage As ptPatientStageDataSet.ptPatientStageRow = patientStages.ptPatientStage.NewptPatientStageRow()
        patientStage.PatientID = patient.PatientID
        patientStage.StageID = stage.StageID
        patientStage.OutcomeID = outcome.OutcomeID
        patientStage.PatientStageDate = #12/15/2026#
        patientStage.PatientStageDueDate = #1/15/2027#
        patientStage.PatientStageNote = "first visit"
        patientStages.ptPatientStage.AddptPatientStageRow(patientStage)
        DataAdapterFactory.GetptPatientStageDataAdapter().Update(patientStages)
        ' Commit clears the thread slot and closes the transaction's connection, so the searches
        ' below run outside the transaction.
        transaction.Commit()

        Dim foundCompanies As New vwCompaniesDataSet()
        ' The arguments are passed by position. Only the second is non-empty, and the last two are
        ' True. The rows come back in an xCompanies table whose rows also carry CompanyTypeName.
        DataAdapterFactory.GetvwCompaniesDataAdapter().Fill(foundCompanies, "", "Sleep", "", True, True)
        For Each found As vwCompaniesDataSet.xCompaniesRow In foundCompanies.xCompanies
            Console.WriteLine("Company {0}: {1} ({2})", found.CompanyCode, found.CompanyName, found.CompanyTypeName)
        Next
        Dim companyAddresses As New vwAddressDataSet()
        ' CInt narrows the key and throws OverflowException if the ID lies outside the Integer
        ' range.
        DataAdapterFactory.GetvwAddressDataAdapter().Fill(companyAddresses, CInt(company.CompanyID))
        For Each found As vwAddressDataSet.xAddressesRow In companyAddresses.xAddresses
            Console.WriteLine("  Address ({0}): {1}, {2} {3} {4}, {5}", found.AddressTypeName, found.AddressLine1, found.SuburbName, found.StateName, found.PostcodeNumber, found.CountryName)
        Next
        Dim companyContacts As New vwCompanyInfoContactsDataSet()
        DataAdapterFactory.GetvwCompanyInfoContactsDataAdapter().Fill(companyContacts, CInt(company.CompanyID), True)
        For Each found As vwCompanyInfoContactsDataSet.xContactsRow In companyContacts.xContacts
            Console.WriteLine("  Contact: {0} {1} {2}", found.SalutationName, found.ContactFirstName, found.ContactLastName)
        Next
        Dim foundSites As New vwSiteDataSet()
        DataAdapterFactory.GetvwSiteDataAdapter().Fill(foundSites, "", True)
        For Each found As vwSiteDataSet.ptSiteRow In foundSites.ptSite
            Console.WriteLine("Site {0}: {1}", found.SiteID, found.SiteDescription)
        Next
        Dim foundPatients As New vwPatientDataSet()
        ' One Fill fetches the patient list, then one more Fill per patient fetches its stages, so
        ' the number of queries grows with the number of patients.
        DataAdapterFactory.GetvwPatientDataAdapter().Fill(foundPatients, "", "", "", "", "", True)
        For Each found As vwPatientDataSet.ptPatientRow In foundPatients.ptPatient
            Console.WriteLine("Patient {0}: {1} {2} at {3}", found.PatientID, found.PatientFirstName, found.PatientLastName, found.SiteDescription)
            Dim foundStages As New vwPatientStageByPatientIDDataSet()
            ' A new DataSet on each pass keeps one patient's stages from mixing with the previous
            ' patient's.
            DataAdapterFactory.GetvwPatientStageByPatientIDDataAdapter().Fill(foundStages, CInt(found.PatientID))
            For Each foundStage As vwPatientStageByPatientIDDataSet.ptPatientStageRow In foundStages.ptPatientStage
                ' The yyyy-MM-dd pattern prints the stage date as a four-digit year, month and
                ' day, with no time part.
                Console.WriteLine("  Stage: {0}, {1} on {2:yyyy-MM-dd}: {3}", foundStage.StageDescription, foundStage.OutcomeDescription, foundStage.PatientStageDate, foundStage.PatientStageNote)
            Next
        Next
    End Sub

End Module
