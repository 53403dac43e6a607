''' <summary>
''' Holds one application-wide IDataAdapterFactory and hands out typed data adapters by forwarding
''' each getter to it. Provider must be assigned before any getter is called, and
''' BusinessFrameworkContext reads the same field to give the framework its DataAdapterFactory. No
''' getter caches, wraps or checks what it returns. Whether an adapter is new or shared, and which
''' database it reaches, is therefore decided by the assigned provider. Each getter is paired name
''' for name with a method on IDataAdapterFactory.
''' </summary>
Public Class DataAdapterFactory
''' <summary>
''' Because this field is Shared, one value serves every caller in the application domain. It stays
''' Nothing until Provider is set, and until then each getter below throws a NullReferenceException.
''' </summary>
Private Shared daFactory As IDataAdapterFactory

Public Shared Property Provider() As IDataAdapterFactory
 Get
	Return daFactory
 End Get
 Set(ByVal value As IDataAdapterFactory)
	' A plain assignment with no lock or null check. Assigning Nothing returns the class to its
	' unset state. If providers are swapped while other threads call getters, each call uses
	' whichever reference it reads at that moment.
	daFactory = value
 End Set
End Property

''' <summary>
''' Forwards straight to the provider; every getter that follows has this same one-line shape and
''' differs only in the adapter interface it returns.
''' </summary>
Public Shared Function GetptPatientDataAdapter() As IptPatientDataAdapter
Return daFactory.GetptPatientDataAdapter()
End Function

Public Shared Function GetvwPatientTherapyInfoDataAdapter() As IvwPatientTherapyInfoDataAdapter
Return daFactory.GetvwPatientTherapyInfoDataAdapter()
End Function

''' <summary>
''' GetptPatientTherapyInfoDataAdapter and GetvwPatientTherapyInfoDataAdapter are separate getters
''' returning separate interfaces, so a caller gets exactly the adapter type it names.
''' </summary>
Public Shared Function GetptPatientTherapyInfoDataAdapter() As IptPatientTherapyInfoDataAdapter
Return daFactory.GetptPatientTherapyInfoDataAdapter()
End Function

''' <summary>
''' The x-prefixed getters start here; because this class only delegates, adding an adapter means
''' adding both an IDataAdapterFactory method and a matching getter here.
''' </summary>
Public Shared Function GetxUsersDataAdapter() As IxUsersDataAdapter
Return daFactory.GetxUsersDataAdapter()
End Function

Public Shared Function GetxSuburbsDataAdapter() As IxSuburbsDataAdapter
Return daFactory.GetxSuburbsDataAdapter()
End Function

Public Shared Function GetxStatusDataAdapter() As IxStatusDataAdapter
Return daFactory.GetxStatusDataAdapter()
End Function

Public Shared Function GetxStatesDataAdapter() As IxStatesDataAdapter
Return daFactory.GetxStatesDataAdapter()
End Function

Public Shared Function GetxSalutationDataAdapter() As IxSalutationDataAdapter
Return daFactory.GetxSalutationDataAdapter()
End Function

Public Shared Function GetxPrivilegesDataAdapter() As IxPrivilegesDataAdapter
Return daFactory.GetxPrivilegesDataAdapter()
End Function

Public Shared Function GetxPostcodesDataAdapter() As IxPostcodesDataAdapter
Return daFactory.GetxPostcodesDataAdapter()
End Function

''' <summary>
''' GetxLicenseServerDataAdapter and GetxLicensesDataAdapter are independent getters, and neither
''' calls the other.
''' </summary>
Public Shared Function GetxLicenseServerDataAdapter() As IxLicenseServerDataAdapter
Return daFactory.GetxLicenseServerDataAdapter()
End Function

Public Shared Function GetxLicensesDataAdapter() As IxLicensesDataAdapter
Return daFactory.GetxLicensesDataAdapter()
End Function

''' <summary>
''' The provider's result is returned untouched, so if the provider gives back Nothing for an
''' adapter, the caller receives Nothing too.
''' </summary>
Public Shared Function GetxErrorLoggingDataAdapter() As IxErrorLoggingDataAdapter
Return daFactory.GetxErrorLoggingDataAdapter()
End Function

Public Shared Function GetxDepartmentDataAdapter() As IxDepartmentDataAdapter
Return daFactory.GetxDepartmentDataAdapter()
End Function

Public Shared Function GetxDefaultsDataAdapter() As IxDefaultsDataAdapter
Return daFactory.GetxDefaultsDataAdapter()
End Function

Public Shared Function GetxCountriesDataAdapter() As IxCountriesDataAdapter
Return daFactory.GetxCountriesDataAdapter()
End Function

Public Shared Function GetxContactsDataAdapter() As IxContactsDataAdapter
Return daFactory.GetxContactsDataAdapter()
End Function

Public Shared Function GetxConfigurationsDataAdapter() As IxConfigurationsDataAdapter
Return daFactory.GetxConfigurationsDataAdapter()
End Function

Public Shared Function GetxCompanyTypesDataAdapter() As IxCompanyTypesDataAdapter
Return daFactory.GetxCompanyTypesDataAdapter()
End Function

Public Shared Function GetxCompaniesDataAdapter() As IxCompaniesDataAdapter
Return daFactory.GetxCompaniesDataAdapter()
End Function

Public Shared Function GetxAttachmentTypeDataAdapter() As IxAttachmentTypeDataAdapter
Return daFactory.GetxAttachmentTypeDataAdapter()
End Function

Public Shared Function GetxAttachmentDataAdapter() As IxAttachmentDataAdapter
Return daFactory.GetxAttachmentDataAdapter()
End Function

Public Shared Function GetxAddressTypesDataAdapter() As IxAddressTypesDataAdapter
Return daFactory.GetxAddressTypesDataAdapter()
End Function

Public Shared Function GetxAddressesDataAdapter() As IxAddressesDataAdapter
Return daFactory.GetxAddressesDataAdapter()
End Function

''' <summary>
''' Another run of pt-prefixed getters begins here; member order has no effect, since each getter is
''' independent and keeps no state beyond reading daFactory.
''' </summary>
Public Shared Function GetptStageDataAdapter() As IptStageDataAdapter
Return daFactory.GetptStageDataAdapter()
End Function

Public Shared Function GetptSiteDataAdapter() As IptSiteDataAdapter
Return daFactory.GetptSiteDataAdapter()
End Function

Public Shared Function GetptPatientStageDataAdapter() As IptPatientStageDataAdapter
Return daFactory.GetptPatientStageDataAdapter()
End Function

Public Shared Function GetptPatientESSDataAdapter() As IptPatientESSDataAdapter
Return daFactory.GetptPatientESSDataAdapter()
End Function

Public Shared Function GetptPatientBMIDataAdapter() As IptPatientBMIDataAdapter
Return daFactory.GetptPatientBMIDataAdapter()
End Function

Public Shared Function GetptPatientBerlinPosDataAdapter() As IptPatientBerlinPosDataAdapter
Return daFactory.GetptPatientBerlinPosDataAdapter()
End Function

Public Shared Function GetptPatientAHIDataAdapter() As IptPatientAHIDataAdapter
Return daFactory.GetptPatientAHIDataAdapter()
End Function

Public Shared Function GetptOutcomeDataAdapter() As IptOutcomeDataAdapter
Return daFactory.GetptOutcomeDataAdapter()
End Function

Public Shared Function GetptMachineDataAdapter() As IptMachineDataAdapter
Return daFactory.GetptMachineDataAdapter()
End Function

Public Shared Function GetptHumidifierDataAdapter() As IptHumidifierDataAdapter
Return daFactory.GetptHumidifierDataAdapter()
End Function

''' <summary>
''' The vw-prefixed getters start here and run to GetvwAddressDataAdapter, each still a single
''' forwarding call.
''' </summary>
Public Shared Function GetvwUsersDataAdapter() As IvwUsersDataAdapter
Return daFactory.GetvwUsersDataAdapter()
End Function

Public Shared Function GetvwSuburbsDataAdapter() As IvwSuburbsDataAdapter
Return daFactory.GetvwSuburbsDataAdapter()
End Function

Public Shared Function GetvwStatusDataAdapter() As IvwStatusDataAdapter
Return daFactory.GetvwStatusDataAdapter()
End Function

Public Shared Function GetvwStatesDataAdapter() As IvwStatesDataAdapter
Return daFactory.GetvwStatesDataAdapter()
End Function

''' <summary>
''' The ByStageDescription variant has its own getter and interface beside GetvwStageDataAdapter;
''' this class does no filtering itself, so the caller chooses between the two.
''' </summary>
Public Shared Function GetvwStageByStageDescriptionDataAdapter() As IvwStageByStageDescriptionDataAdapter
Return daFactory.GetvwStageByStageDescriptionDataAdapter()
End Function

Public Shared Function GetvwStageDataAdapter() As IvwStageDataAdapter
Return daFactory.GetvwStageDataAdapter()
End Function

Public Shared Function GetvwSiteBySiteDescriptionDataAdapter() As IvwSiteBySiteDescriptionDataAdapter
Return daFactory.GetvwSiteBySiteDescriptionDataAdapter()
End Function

Public Shared Function GetvwSiteDataAdapter() As IvwSiteDataAdapter
Return daFactory.GetvwSiteDataAdapter()
End Function

Public Shared Function GetvwSaluteDataAdapter() As IvwSaluteDataAdapter
Return daFactory.GetvwSaluteDataAdapter()
End Function

Public Shared Function GetvwPrivilegesDataAdapter() As IvwPrivilegesDataAdapter
Return daFactory.GetvwPrivilegesDataAdapter()
End Function

Public Shared Function GetvwPostcodesDataAdapter() As IvwPostcodesDataAdapter
Return daFactory.GetvwPostcodesDataAdapter()
End Function

''' <summary>
''' The same holds for the ByPatientID variant, which sits beside the plain
''' GetvwPatientStageDataAdapter below it.
''' </summary>
Public Shared Function GetvwPatientStageByPatientIDDataAdapter() As IvwPatientStageByPatientIDDataAdapter
Return daFactory.GetvwPatientStageByPatientIDDataAdapter()
End Function

Public Shared Function GetvwPatientStageDataAdapter() As IvwPatientStageDataAdapter
Return daFactory.GetvwPatientStageDataAdapter()
End Function

Public Shared Function GetvwPatientLostEquipmentDataAdapter() As IvwPatientLostEquipmentDataAdapter
Return daFactory.GetvwPatientLostEquipmentDataAdapter()
End Function

Public Shared Function GetvwPatientESSDataAdapter() As IvwPatientESSDataAdapter
Return daFactory.GetvwPatientESSDataAdapter()
End Function

Public Shared Function GetvwPatientBMIDataAdapter() As IvwPatientBMIDataAdapter
Return daFactory.GetvwPatientBMIDataAdapter()
End Function

Public Shared Function GetvwPatientBerlinPosDataAdapter() As IvwPatientBerlinPosDataAdapter
Return daFactory.GetvwPatientBerlinPosDataAdapter()
End Function

Public Shared Function GetvwPatientAHIDataAdapter() As IvwPatientAHIDataAdapter
Return daFactory.GetvwPatientAHIDataAdapter()
End Function

Public Shared Function GetvwPatientDataAdapter() As IvwPatientDataAdapter
Return daFactory.GetvwPatientDataAdapter()
End Function

Public Shared Function GetvwOutcomeByOutcomeNameDataAdapter() As IvwOutcomeByOutcomeNameDataAdapter
Return daFactory.GetvwOutcomeByOutcomeNameDataAdapter()
End Function

Public Shared Function GetvwOutcomeDataAdapter() As IvwOutcomeDataAdapter
Return daFactory.GetvwOutcomeDataAdapter()
End Function

''' <summary>
''' The ByMachineName, ByOutcomeName and ByHumidifierName getters nearby follow the same pairing
''' with their plain counterparts, each returning its own interface.
''' </summary>
Public Shared Function GetvwMachineByMachineNameDataAdapter() As IvwMachineByMachineNameDataAdapter
Return daFactory.GetvwMachineByMachineNameDataAdapter()
End Function

Public Shared Function GetvwMachineDataAdapter() As IvwMachineDataAdapter
Return daFactory.GetvwMachineDataAdapter()
End Function

Public Shared Function GetvwLicensesDataAdapter() As IvwLicensesDataAdapter
Return daFactory.GetvwLicensesDataAdapter()
End Function

Public Shared Function GetvwHumidifierByHumidifierNameDataAdapter() As IvwHumidifierByHumidifierNameDataAdapter
Return daFactory.GetvwHumidifierByHumidifierNameDataAdapter()
End Function

Public Shared Function GetvwHumidifierDataAdapter() As IvwHumidifierDataAdapter
Return daFactory.GetvwHumidifierDataAdapter()
End Function

Public Shared Function GetvwDepartmentDataAdapter() As IvwDepartmentDataAdapter
Return daFactory.GetvwDepartmentDataAdapter()
End Function

Public Shared Function GetvwDefaultsDataAdapter() As IvwDefaultsDataAdapter
Return daFactory.GetvwDefaultsDataAdapter()
End Function

''' <summary>
''' GetvwcSuburbsDataAdapter is a distinct member from GetvwSuburbsDataAdapter above, with its own
''' return type; the two names differ only by the c and must not be swapped.
''' </summary>
Public Shared Function GetvwcSuburbsDataAdapter() As IvwcSuburbsDataAdapter
Return daFactory.GetvwcSuburbsDataAdapter()
End Function

Public Shared Function GetvwCountriesDataAdapter() As IvwCountriesDataAdapter
Return daFactory.GetvwCountriesDataAdapter()
End Function

Public Shared Function GetvwContactsDataAdapter() As IvwContactsDataAdapter
Return daFactory.GetvwContactsDataAdapter()
End Function

Public Shared Function GetvwConfigurationsDataAdapter() As IvwConfigurationsDataAdapter
Return daFactory.GetvwConfigurationsDataAdapter()
End Function

Public Shared Function GetvwCompanyTypesDataAdapter() As IvwCompanyTypesDataAdapter
Return daFactory.GetvwCompanyTypesDataAdapter()
End Function

Public Shared Function GetvwCompanyInfoContactsDataAdapter() As IvwCompanyInfoContactsDataAdapter
Return daFactory.GetvwCompanyInfoContactsDataAdapter()
End Function

Public Shared Function GetvwCompaniesDataAdapter() As IvwCompaniesDataAdapter
Return daFactory.GetvwCompaniesDataAdapter()
End Function

''' <summary>
''' Likewise, GetvwcContactsDataAdapter is separate from GetvwContactsDataAdapter.
''' </summary>
Public Shared Function GetvwcContactsDataAdapter() As IvwcContactsDataAdapter
Return daFactory.GetvwcContactsDataAdapter()
End Function

Public Shared Function GetvwAttachmentTypeDataAdapter() As IvwAttachmentTypeDataAdapter
Return daFactory.GetvwAttachmentTypeDataAdapter()
End Function

Public Shared Function GetvwAttachmentDataAdapter() As IvwAttachmentDataAdapter
Return daFactory.GetvwAttachmentDataAdapter()
End Function

Public Shared Function GetvwAddressTypesDataAdapter() As IvwAddressTypesDataAdapter
Return daFactory.GetvwAddressTypesDataAdapter()
End Function

Public Shared Function GetvwAddressDataAdapter() As IvwAddressDataAdapter
Return daFactory.GetvwAddressDataAdapter()
End Function

''' <summary>
''' The s-prefixed getters close the list, and like all the others they need Provider to be set
''' first.
''' </summary>
Public Shared Function GetsLogonDataAdapter() As IsLogonDataAdapter
Return daFactory.GetsLogonDataAdapter()
End Function

Public Shared Function GetsCompaniesDataAdapter() As IsCompaniesDataAdapter
Return daFactory.GetsCompaniesDataAdapter()
End Function

''' <summary>
''' If the provider's call throws, there is no fallback here, so its exception reaches the caller
''' unchanged.
''' </summary>
Public Shared Function GetsAttachmentDataAdapter() As IsAttachmentDataAdapter
Return daFactory.GetsAttachmentDataAdapter()
End Function

End Class
