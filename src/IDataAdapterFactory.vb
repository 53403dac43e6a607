'''<summary>
''' Factory for instantiating data adapters.
'''</summary>
Public Interface IDataAdapterFactory
	''' <summary>
	''' Every getter returns an interface rather than a class, so callers compile only against
	''' these contracts. Adapters whose names start with pt declare Update. The vw and s
	''' adapters declare none, so records read through them cannot be saved through these
	''' contracts.
	''' </summary>
	Function GetptPatientDataAdapter() As IptPatientDataAdapter
	''' <summary>
	''' Every getter takes no arguments, so any setup an adapter needs comes from the implementing
	''' factory and not from the caller. Patient therapy info is offered both here as a vw adapter
	''' and on the next line as a pt adapter, so a caller chooses between them by whether it needs
	''' Update.
	''' </summary>
	Function GetvwPatientTherapyInfoDataAdapter() As IvwPatientTherapyInfoDataAdapter
	Function GetptPatientTherapyInfoDataAdapter() As IptPatientTherapyInfoDataAdapter
	''' <summary>
	''' The getters from here through GetxAddressesDataAdapter carry the x prefix. Several of them,
	''' such as Users, Suburbs, States and Countries, appear again below with a vw prefix, so one
	''' entity can be reached through two separate contracts.
	''' </summary>
	Function GetxUsersDataAdapter() As IxUsersDataAdapter
	Function GetxSuburbsDataAdapter() As IxSuburbsDataAdapter
	Function GetxStatusDataAdapter() As IxStatusDataAdapter
	Function GetxStatesDataAdapter() As IxStatesDataAdapter
	''' <summary>
	''' This x getter is named Salutation, while the vw getter that looks like its match is named
	''' Salute, so a search on one name will not find the other.
	''' </summary>
	Function GetxSalutationDataAdapter() As IxSalutationDataAdapter
	Function GetxPrivilegesDataAdapter() As IxPrivilegesDataAdapter
	Function GetxPostcodesDataAdapter() As IxPostcodesDataAdapter
	Function GetxLicenseServerDataAdapter() As IxLicenseServerDataAdapter
	Function GetxLicensesDataAdapter() As IxLicensesDataAdapter
	Function GetxErrorLoggingDataAdapter() As IxErrorLoggingDataAdapter
	Function GetxDepartmentDataAdapter() As IxDepartmentDataAdapter
	Function GetxDefaultsDataAdapter() As IxDefaultsDataAdapter
	Function GetxCountriesDataAdapter() As IxCountriesDataAdapter
	Function GetxContactsDataAdapter() As IxContactsDataAdapter
	Function GetxConfigurationsDataAdapter() As IxConfigurationsDataAdapter
	Function GetxCompanyTypesDataAdapter() As IxCompanyTypesDataAdapter
	Function GetxCompaniesDataAdapter() As IxCompaniesDataAdapter
	Function GetxAttachmentTypeDataAdapter() As IxAttachmentTypeDataAdapter
	Function GetxAttachmentDataAdapter() As IxAttachmentDataAdapter
	Function GetxAddressTypesDataAdapter() As IxAddressTypesDataAdapter
	Function GetxAddressesDataAdapter() As IxAddressesDataAdapter
	''' <summary>
	''' Each pt getter from here through GetptHumidifierDataAdapter, from Stage to Humidifier, has a
	''' vw getter with the same entity name further down.
	''' </summary>
	Function GetptStageDataAdapter() As IptStageDataAdapter
	Function GetptSiteDataAdapter() As IptSiteDataAdapter
	Function GetptPatientStageDataAdapter() As IptPatientStageDataAdapter
	Function GetptPatientESSDataAdapter() As IptPatientESSDataAdapter
	Function GetptPatientBMIDataAdapter() As IptPatientBMIDataAdapter
	Function GetptPatientBerlinPosDataAdapter() As IptPatientBerlinPosDataAdapter
	Function GetptPatientAHIDataAdapter() As IptPatientAHIDataAdapter
	Function GetptOutcomeDataAdapter() As IptOutcomeDataAdapter
	Function GetptMachineDataAdapter() As IptMachineDataAdapter
	Function GetptHumidifierDataAdapter() As IptHumidifierDataAdapter
	Function GetvwUsersDataAdapter() As IvwUsersDataAdapter
	Function GetvwSuburbsDataAdapter() As IvwSuburbsDataAdapter
	Function GetvwStatusDataAdapter() As IvwStatusDataAdapter
	Function GetvwStatesDataAdapter() As IvwStatesDataAdapter
	''' <summary>
	''' Stage, Site and PatientStage each come as a pair: one getter named By plus a column, and one
	''' plain getter. Each getter in a pair returns its own interface type.
	''' </summary>
	Function GetvwStageByStageDescriptionDataAdapter() As IvwStageByStageDescriptionDataAdapter
	Function GetvwStageDataAdapter() As IvwStageDataAdapter
	Function GetvwSiteBySiteDescriptionDataAdapter() As IvwSiteBySiteDescriptionDataAdapter
	Function GetvwSiteDataAdapter() As IvwSiteDataAdapter
	Function GetvwSaluteDataAdapter() As IvwSaluteDataAdapter
	Function GetvwPrivilegesDataAdapter() As IvwPrivilegesDataAdapter
	Function GetvwPostcodesDataAdapter() As IvwPostcodesDataAdapter
	Function GetvwPatientStageByPatientIDDataAdapter() As IvwPatientStageByPatientIDDataAdapter
	Function GetvwPatientStageDataAdapter() As IvwPatientStageDataAdapter
	''' <summary>
	''' Lost equipment has only a vw getter, because no pt or x getter in this interface names it.
	''' </summary>
	Function GetvwPatientLostEquipmentDataAdapter() As IvwPatientLostEquipmentDataAdapter
	Function GetvwPatientESSDataAdapter() As IvwPatientESSDataAdapter
	Function GetvwPatientBMIDataAdapter() As IvwPatientBMIDataAdapter
	Function GetvwPatientBerlinPosDataAdapter() As IvwPatientBerlinPosDataAdapter
	Function GetvwPatientAHIDataAdapter() As IvwPatientAHIDataAdapter
	''' <summary>
	''' This patient view getter pairs with GetptPatientDataAdapter at the top of the interface.
	''' </summary>
	Function GetvwPatientDataAdapter() As IvwPatientDataAdapter
	''' <summary>
	''' The Outcome, Machine and Humidifier views each have two getters. The ByName adapter
	''' searches on a name string, and the plain one on an active flag.
	''' </summary>
	Function GetvwOutcomeByOutcomeNameDataAdapter() As IvwOutcomeByOutcomeNameDataAdapter
	Function GetvwOutcomeDataAdapter() As IvwOutcomeDataAdapter
	Function GetvwMachineByMachineNameDataAdapter() As IvwMachineByMachineNameDataAdapter
	Function GetvwMachineDataAdapter() As IvwMachineDataAdapter
	Function GetvwLicensesDataAdapter() As IvwLicensesDataAdapter
	Function GetvwHumidifierByHumidifierNameDataAdapter() As IvwHumidifierByHumidifierNameDataAdapter
	Function GetvwHumidifierDataAdapter() As IvwHumidifierDataAdapter
	Function GetvwDepartmentDataAdapter() As IvwDepartmentDataAdapter
	Function GetvwDefaultsDataAdapter() As IvwDefaultsDataAdapter
	''' <summary>
	''' Suburbs has three getters here: x, vw and this vwc one. Contacts likewise has a vwc getter,
	''' GetvwcContactsDataAdapter, beside its vw and x getters.
	''' </summary>
	Function GetvwcSuburbsDataAdapter() As IvwcSuburbsDataAdapter
	Function GetvwCountriesDataAdapter() As IvwCountriesDataAdapter
	Function GetvwContactsDataAdapter() As IvwContactsDataAdapter
	Function GetvwConfigurationsDataAdapter() As IvwConfigurationsDataAdapter
	Function GetvwCompanyTypesDataAdapter() As IvwCompanyTypesDataAdapter
	''' <summary>
	''' Company info contacts has only this vw getter, apart from the plain Companies and Contacts
	''' getters.
	''' </summary>
	Function GetvwCompanyInfoContactsDataAdapter() As IvwCompanyInfoContactsDataAdapter
	Function GetvwCompaniesDataAdapter() As IvwCompaniesDataAdapter
	Function GetvwcContactsDataAdapter() As IvwcContactsDataAdapter
	Function GetvwAttachmentTypeDataAdapter() As IvwAttachmentTypeDataAdapter
	Function GetvwAttachmentDataAdapter() As IvwAttachmentDataAdapter
	Function GetvwAddressTypesDataAdapter() As IvwAddressTypesDataAdapter
	Function GetvwAddressDataAdapter() As IvwAddressDataAdapter
	''' <summary>
	''' The s adapters also take search criteria and a Filter string, and they declare no
	''' Update.
	''' </summary>
	Function GetsLogonDataAdapter() As IsLogonDataAdapter
	''' <summary>
	''' sCompanies and sAttachment sit beside the x and vw getters for Companies and Attachment,
	''' which gives each of those entities a third contract. sLogon has no x or vw getter with the
	''' same name.
	''' </summary>
	Function GetsCompaniesDataAdapter() As IsCompaniesDataAdapter
	Function GetsAttachmentDataAdapter() As IsAttachmentDataAdapter
End Interface
