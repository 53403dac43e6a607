Option Strict On
Option Explicit On

Imports Deklarit.Configuration
Imports Deklarit.Library
Imports Deklarit.Data
Imports Deklarit.EnterpriseLibrary.Security
Imports Deklarit.Security
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

''' <summary>
''' This factory hands out data adapters that are wrapped in whatever Policy Injection policies are
''' configured, and it opens Deklarit transactions. It keeps no state of its own. The two
''' configuration properties read and write shared singletons, so any number of instances of this
''' class behave the same way. The adapter getters are Overridable so that a derived factory can
''' supply other adapter types behind the same interfaces.
''' </summary>
Public Class SimpleDataAdapterFactory
    Implements IDataAdapterFactory
    Implements Deklarit.Configuration.IConnectedDataAdapterFactory

#Region "IDataAdapterFactory Members"
    ''' <summary>
    ''' Every adapter getter follows the same rule. PolicyInjection.Create builds a new instance
    ''' through the parameterless constructor on each call, so nothing is cached or shared between
    ''' callers. If a configured policy matches, the result is an interception proxy that implements
    ''' only the interface. Callers must therefore hold the result as the interface type, because
    ''' casting it to the concrete adapter class fails once a proxy is returned. Only members
    ''' declared on the interface go through the policy handlers.
    ''' </summary>
    Public Overridable Function GetptPatientDataAdapter() As IptPatientDataAdapter Implements IDataAdapterFactory.GetptPatientDataAdapter
        ' The concrete type must implement the interface named as the second type argument and
        ' must keep a public parameterless constructor. Without these, the object cannot be
        ' created and returned this way.
        Return PolicyInjection.Create(Of ptPatientDataAdapter, IptPatientDataAdapter)()
    End Function
    ''' <summary>
    ''' Because the function's return type is the interface, Option Strict accepts this line with no
    ''' conversion, since Create already hands back a value typed as its second type argument,
    ''' IvwPatientTherapyInfoDataAdapter.
    ''' </summary>
    Public Overridable Function GetvwPatientTherapyInfoDataAdapter() As IvwPatientTherapyInfoDataAdapter Implements IDataAdapterFactory.GetvwPatientTherapyInfoDataAdapter
        Return PolicyInjection.Create(Of vwPatientTherapyInfoDataAdapter, IvwPatientTherapyInfoDataAdapter)()
    End Function
    ''' <summary>
    ''' The Implements clause binds this function to GetptPatientTherapyInfoDataAdapter on
    ''' IDataAdapterFactory explicitly. Renaming the VB function would not break the mapping, but
    ''' the clause, the return type and the two type arguments must stay in step.
    ''' </summary>
    Public Overridable Function GetptPatientTherapyInfoDataAdapter() As IptPatientTherapyInfoDataAdapter Implements IDataAdapterFactory.GetptPatientTherapyInfoDataAdapter
        Return PolicyInjection.Create(Of ptPatientTherapyInfoDataAdapter, IptPatientTherapyInfoDataAdapter)()
    End Function
    ''' <summary>
    ''' Two calls give two separate objects. For example, ReferenceEquals(f.GetxUsersDataAdapter(),
    ''' f.GetxUsersDataAdapter()) is False, so state one caller sets on its adapter is never seen by
    ''' another caller.
    ''' </summary>
    Public Overridable Function GetxUsersDataAdapter() As IxUsersDataAdapter Implements IDataAdapterFactory.GetxUsersDataAdapter
        Return PolicyInjection.Create(Of xUsersDataAdapter, IxUsersDataAdapter)()
    End Function
    ''' <summary>
    ''' Because this function is Overridable and also implements the interface member, a derived
    ''' class that Overrides it is the one called even when code reaches the factory through an
    ''' IDataAdapterFactory reference.
    ''' </summary>
    Public Overridable Function GetxSuburbsDataAdapter() As IxSuburbsDataAdapter Implements IDataAdapterFactory.GetxSuburbsDataAdapter
        Return PolicyInjection.Create(Of xSuburbsDataAdapter, IxSuburbsDataAdapter)()
    End Function
    ''' <summary>
    ''' There is no Try block here, so a failure in the xStatusDataAdapter constructor or in
    ''' building its proxy propagates straight to whoever asked for the adapter.
    ''' </summary>
    Public Overridable Function GetxStatusDataAdapter() As IxStatusDataAdapter Implements IDataAdapterFactory.GetxStatusDataAdapter
        Return PolicyInjection.Create(Of xStatusDataAdapter, IxStatusDataAdapter)()
    End Function
    ''' <summary>
    ''' A policy whose matching rule names xStatesDataAdapter or IxStatesDataAdapter affects only
    ''' this getter. It does not affect xStatusDataAdapter one getter up, despite the near-identical
    ''' name.
    ''' </summary>
    Public Overridable Function GetxStatesDataAdapter() As IxStatesDataAdapter Implements IDataAdapterFactory.GetxStatesDataAdapter
        Return PolicyInjection.Create(Of xStatesDataAdapter, IxStatesDataAdapter)()
    End Function
    ''' <summary>
    ''' Overriding this getter in a derived factory replaces only the xSalutation adapter. Every
    ''' other getter keeps creating its adapter through PolicyInjection as before.
    ''' </summary>
    Public Overridable Function GetxSalutationDataAdapter() As IxSalutationDataAdapter Implements IDataAdapterFactory.GetxSalutationDataAdapter
        Return PolicyInjection.Create(Of xSalutationDataAdapter, IxSalutationDataAdapter)()
    End Function
    ''' <summary>
    ''' When no configured policy matches, Create returns the plain xPrivilegesDataAdapter instance.
    ''' Callers still see it only through IxPrivilegesDataAdapter, so their code is the same either
    ''' way.
    ''' </summary>
    Public Overridable Function GetxPrivilegesDataAdapter() As IxPrivilegesDataAdapter Implements IDataAdapterFactory.GetxPrivilegesDataAdapter
        Return PolicyInjection.Create(Of xPrivilegesDataAdapter, IxPrivilegesDataAdapter)()
    End Function
    ''' <summary>
    ''' Nothing is passed to the adapter's constructor. Any further setup the xPostcodes adapter
    ''' needs has to be applied after this call, through members of IxPostcodesDataAdapter.
    ''' </summary>
    Public Overridable Function GetxPostcodesDataAdapter() As IxPostcodesDataAdapter Implements IDataAdapterFactory.GetxPostcodesDataAdapter
        Return PolicyInjection.Create(Of xPostcodesDataAdapter, IxPostcodesDataAdapter)()
    End Function
    ''' <summary>
    ''' xLicenseServerDataAdapter and the xLicensesDataAdapter on the next getter are distinct types
    ''' behind separate interfaces, so one cannot stand in for the other.
    ''' </summary>
    Public Overridable Function GetxLicenseServerDataAdapter() As IxLicenseServerDataAdapter Implements IDataAdapterFactory.GetxLicenseServerDataAdapter
        Return PolicyInjection.Create(Of xLicenseServerDataAdapter, IxLicenseServerDataAdapter)()
    End Function
    ''' <summary>
    ''' The factory keeps no reference to the adapter after returning it, so the adapter's lifetime
    ''' and any cleanup it needs are entirely up to the caller.
    ''' </summary>
    Public Overridable Function GetxLicensesDataAdapter() As IxLicensesDataAdapter Implements IDataAdapterFactory.GetxLicensesDataAdapter
        Return PolicyInjection.Create(Of xLicensesDataAdapter, IxLicensesDataAdapter)()
    End Function
    ''' <summary>
    ''' A new object, and possibly a new proxy, is built on every call. A caller that uses this
    ''' adapter repeatedly, for instance inside a loop, can keep the one it received instead of
    ''' asking again.
    ''' </summary>
    Public Overridable Function GetxErrorLoggingDataAdapter() As IxErrorLoggingDataAdapter Implements IDataAdapterFactory.GetxErrorLoggingDataAdapter
        Return PolicyInjection.Create(Of xErrorLoggingDataAdapter, IxErrorLoggingDataAdapter)()
    End Function
    ''' <summary>
    ''' This getter and GetvwDepartmentDataAdapter further down return unrelated interfaces. Code
    ''' written against IxDepartmentDataAdapter cannot switch to the other getter without changing
    ''' its variable type.
    ''' </summary>
    Public Overridable Function GetxDepartmentDataAdapter() As IxDepartmentDataAdapter Implements IDataAdapterFactory.GetxDepartmentDataAdapter
        Return PolicyInjection.Create(Of xDepartmentDataAdapter, IxDepartmentDataAdapter)()
    End Function
    ''' <summary>
    ''' The method reads no fields, so two different factory instances return equivalent but
    ''' independent xDefaults adapters.
    ''' </summary>
    Public Overridable Function GetxDefaultsDataAdapter() As IxDefaultsDataAdapter Implements IDataAdapterFactory.GetxDefaultsDataAdapter
        Return PolicyInjection.Create(Of xDefaultsDataAdapter, IxDefaultsDataAdapter)()
    End Function
    ''' <summary>
    ''' Under Option Strict, assigning this result to a variable of type xCountriesDataAdapter needs
    ''' an explicit CType. That explicit conversion is exactly what fails at run time when a proxy
    ''' comes back.
    ''' </summary>
    Public Overridable Function GetxCountriesDataAdapter() As IxCountriesDataAdapter Implements IDataAdapterFactory.GetxCountriesDataAdapter
        Return PolicyInjection.Create(Of xCountriesDataAdapter, IxCountriesDataAdapter)()
    End Function
    ''' <summary>
    ''' A derived factory can return a test double here as long as it implements
    ''' IxContactsDataAdapter. Callers that depend only on the interface need no change.
    ''' </summary>
    Public Overridable Function GetxContactsDataAdapter() As IxContactsDataAdapter Implements IDataAdapterFactory.GetxContactsDataAdapter
        Return PolicyInjection.Create(Of xContactsDataAdapter, IxContactsDataAdapter)()
    End Function
    ''' <summary>
    ''' The type arguments are ordered concrete class first, interface second. Swapping them would
    ''' ask Create to instantiate an interface, which has no constructor.
    ''' </summary>
    Public Overridable Function GetxConfigurationsDataAdapter() As IxConfigurationsDataAdapter Implements IDataAdapterFactory.GetxConfigurationsDataAdapter
        Return PolicyInjection.Create(Of xConfigurationsDataAdapter, IxConfigurationsDataAdapter)()
    End Function
    ''' <summary>
    ''' Neither configuration property of this class is passed into Create, so creating an adapter
    ''' here does not read or change the values those properties expose.
    ''' </summary>
    Public Overridable Function GetxCompanyTypesDataAdapter() As IxCompanyTypesDataAdapter Implements IDataAdapterFactory.GetxCompanyTypesDataAdapter
        Return PolicyInjection.Create(Of xCompanyTypesDataAdapter, IxCompanyTypesDataAdapter)()
    End Function
    ''' <summary>
    ''' xCompaniesDataAdapter here and sCompaniesDataAdapter in GetsCompaniesDataAdapter are
    ''' separate types with separate interfaces, even though they share a stem.
    ''' </summary>
    Public Overridable Function GetxCompaniesDataAdapter() As IxCompaniesDataAdapter Implements IDataAdapterFactory.GetxCompaniesDataAdapter
        Return PolicyInjection.Create(Of xCompaniesDataAdapter, IxCompaniesDataAdapter)()
    End Function
    ''' <summary>
    ''' Under Option Strict, assigning this IxAttachmentTypeDataAdapter result to an
    ''' IxAttachmentDataAdapter variable is a narrowing conversion that will not compile, so mixing
    ''' up this getter and the next one is caught at build time.
    ''' </summary>
    Public Overridable Function GetxAttachmentTypeDataAdapter() As IxAttachmentTypeDataAdapter Implements IDataAdapterFactory.GetxAttachmentTypeDataAdapter
        Return PolicyInjection.Create(Of xAttachmentTypeDataAdapter, IxAttachmentTypeDataAdapter)()
    End Function
    ''' <summary>
    ''' Three adapters share the Attachment stem: this one, vwAttachmentDataAdapter and
    ''' sAttachmentDataAdapter. Each getter builds only its own type.
    ''' </summary>
    Public Overridable Function GetxAttachmentDataAdapter() As IxAttachmentDataAdapter Implements IDataAdapterFactory.GetxAttachmentDataAdapter
        Return PolicyInjection.Create(Of xAttachmentDataAdapter, IxAttachmentDataAdapter)()
    End Function
    ''' <summary>
    ''' The getters depend on one another in no way and can be called in any order. Adding an
    ''' adapter means adding one function of this shape plus the matching member on
    ''' IDataAdapterFactory, because the Implements clause requires that member to exist.
    ''' </summary>
    Public Overridable Function GetxAddressTypesDataAdapter() As IxAddressTypesDataAdapter Implements IDataAdapterFactory.GetxAddressTypesDataAdapter
        Return PolicyInjection.Create(Of xAddressTypesDataAdapter, IxAddressTypesDataAdapter)()
    End Function
    ''' <summary>
    ''' This getter uses the plural xAddressesDataAdapter, while the related getter further down
    ''' uses the singular vwAddressDataAdapter. Both names must be written exactly as they stand.
    ''' </summary>
    Public Overridable Function GetxAddressesDataAdapter() As IxAddressesDataAdapter Implements IDataAdapterFactory.GetxAddressesDataAdapter
        Return PolicyInjection.Create(Of xAddressesDataAdapter, IxAddressesDataAdapter)()
    End Function
    ''' <summary>
    ''' The pt-prefixed getters that follow differ from the x-prefixed ones above only in the types
    ''' they name, not in how the adapters are created.
    ''' </summary>
    Public Overridable Function GetptStageDataAdapter() As IptStageDataAdapter Implements IDataAdapterFactory.GetptStageDataAdapter
        Return PolicyInjection.Create(Of ptStageDataAdapter, IptStageDataAdapter)()
    End Function
    ''' <summary>
    ''' An Overrides in a derived class must keep the IptSiteDataAdapter return type, because VB
    ''' requires an override's signature to match the one it replaces.
    ''' </summary>
    Public Overridable Function GetptSiteDataAdapter() As IptSiteDataAdapter Implements IDataAdapterFactory.GetptSiteDataAdapter
        Return PolicyInjection.Create(Of ptSiteDataAdapter, IptSiteDataAdapter)()
    End Function
    ''' <summary>
    ''' ptPatientStageDataAdapter is separate from ptStageDataAdapter two getters up and from the
    ''' vw-prefixed patient stage adapters further down. Each getter returns only its own type.
    ''' </summary>
    Public Overridable Function GetptPatientStageDataAdapter() As IptPatientStageDataAdapter Implements IDataAdapterFactory.GetptPatientStageDataAdapter
        Return PolicyInjection.Create(Of ptPatientStageDataAdapter, IptPatientStageDataAdapter)()
    End Function
    Public Overridable Function GetptPatientESSDataAdapter() As IptPatientESSDataAdapter Implements IDataAdapterFactory.GetptPatientESSDataAdapter
        Return PolicyInjection.Create(Of ptPatientESSDataAdapter, IptPatientESSDataAdapter)()
    End Function
    ''' <summary>
    ''' If the Policy Injection settings cannot be read or a configured handler cannot be built, the
    ''' error comes out of this call, before the caller holds any IptPatientBMIDataAdapter.
    ''' </summary>
    Public Overridable Function GetptPatientBMIDataAdapter() As IptPatientBMIDataAdapter Implements IDataAdapterFactory.GetptPatientBMIDataAdapter
        Return PolicyInjection.Create(Of ptPatientBMIDataAdapter, IptPatientBMIDataAdapter)()
    End Function
    Public Overridable Function GetptPatientBerlinPosDataAdapter() As IptPatientBerlinPosDataAdapter Implements IDataAdapterFactory.GetptPatientBerlinPosDataAdapter
        Return PolicyInjection.Create(Of ptPatientBerlinPosDataAdapter, IptPatientBerlinPosDataAdapter)()
    End Function
    ''' <summary>
    ''' ptPatientAHIDataAdapter and vwPatientAHIDataAdapter further down are built by separate
    ''' getters and share no instance, so work done on one is not reflected in the other object.
    ''' </summary>
    Public Overridable Function GetptPatientAHIDataAdapter() As IptPatientAHIDataAdapter Implements IDataAdapterFactory.GetptPatientAHIDataAdapter
        Return PolicyInjection.Create(Of ptPatientAHIDataAdapter, IptPatientAHIDataAdapter)()
    End Function
    Public Overridable Function GetptOutcomeDataAdapter() As IptOutcomeDataAdapter Implements IDataAdapterFactory.GetptOutcomeDataAdapter
        Return PolicyInjection.Create(Of ptOutcomeDataAdapter, IptOutcomeDataAdapter)()
    End Function
    ''' <summary>
    ''' ptMachineDataAdapter here and the vwMachine adapters below sit behind unrelated interfaces,
    ''' and a variable typed as one cannot hold the other.
    ''' </summary>
    Public Overridable Function GetptMachineDataAdapter() As IptMachineDataAdapter Implements IDataAdapterFactory.GetptMachineDataAdapter
        Return PolicyInjection.Create(Of ptMachineDataAdapter, IptMachineDataAdapter)()
    End Function
    Public Overridable Function GetptHumidifierDataAdapter() As IptHumidifierDataAdapter Implements IDataAdapterFactory.GetptHumidifierDataAdapter
        Return PolicyInjection.Create(Of ptHumidifierDataAdapter, IptHumidifierDataAdapter)()
    End Function
    ''' <summary>
    ''' The vw-prefixed getters that follow are created the same way. Only the type pair named in
    ''' each Create call changes.
    ''' </summary>
    Public Overridable Function GetvwUsersDataAdapter() As IvwUsersDataAdapter Implements IDataAdapterFactory.GetvwUsersDataAdapter
        Return PolicyInjection.Create(Of vwUsersDataAdapter, IvwUsersDataAdapter)()
    End Function
    Public Overridable Function GetvwSuburbsDataAdapter() As IvwSuburbsDataAdapter Implements IDataAdapterFactory.GetvwSuburbsDataAdapter
        Return PolicyInjection.Create(Of vwSuburbsDataAdapter, IvwSuburbsDataAdapter)()
    End Function
    Public Overridable Function GetvwStatusDataAdapter() As IvwStatusDataAdapter Implements IDataAdapterFactory.GetvwStatusDataAdapter
        Return PolicyInjection.Create(Of vwStatusDataAdapter, IvwStatusDataAdapter)()
    End Function
    Public Overridable Function GetvwStatesDataAdapter() As IvwStatesDataAdapter Implements IDataAdapterFactory.GetvwStatesDataAdapter
        Return PolicyInjection.Create(Of vwStatesDataAdapter, IvwStatesDataAdapter)()
    End Function
    ''' <summary>
    ''' vwStageByStageDescriptionDataAdapter and vwStageDataAdapter on the next getter are two
    ''' distinct adapters with their own interfaces. Choosing between them is the caller's decision,
    ''' not this factory's.
    ''' </summary>
    Public Overridable Function GetvwStageByStageDescriptionDataAdapter() As IvwStageByStageDescriptionDataAdapter Implements IDataAdapterFactory.GetvwStageByStageDescriptionDataAdapter
        Return PolicyInjection.Create(Of vwStageByStageDescriptionDataAdapter, IvwStageByStageDescriptionDataAdapter)()
    End Function
    Public Overridable Function GetvwStageDataAdapter() As IvwStageDataAdapter Implements IDataAdapterFactory.GetvwStageDataAdapter
        Return PolicyInjection.Create(Of vwStageDataAdapter, IvwStageDataAdapter)()
    End Function
    ''' <summary>
    ''' vwSiteBySiteDescriptionDataAdapter and vwSiteDataAdapter on the next getter are different
    ''' types, so overriding one of them in a derived factory leaves the other unchanged.
    ''' </summary>
    Public Overridable Function GetvwSiteBySiteDescriptionDataAdapter() As IvwSiteBySiteDescriptionDataAdapter Implements IDataAdapterFactory.GetvwSiteBySiteDescriptionDataAdapter
        Return PolicyInjection.Create(Of vwSiteBySiteDescriptionDataAdapter, IvwSiteBySiteDescriptionDataAdapter)()
    End Function
    Public Overridable Function GetvwSiteDataAdapter() As IvwSiteDataAdapter Implements IDataAdapterFactory.GetvwSiteDataAdapter
        Return PolicyInjection.Create(Of vwSiteDataAdapter, IvwSiteDataAdapter)()
    End Function
    ''' <summary>
    ''' The concrete type is vwSaluteDataAdapter, not a name built from xSalutationDataAdapter
    ''' above. Names here are copied as they stand rather than derived from each other.
    ''' </summary>
    Public Overridable Function GetvwSaluteDataAdapter() As IvwSaluteDataAdapter Implements IDataAdapterFactory.GetvwSaluteDataAdapter
        Return PolicyInjection.Create(Of vwSaluteDataAdapter, IvwSaluteDataAdapter)()
    End Function
    Public Overridable Function GetvwPrivilegesDataAdapter() As IvwPrivilegesDataAdapter Implements IDataAdapterFactory.GetvwPrivilegesDataAdapter
        Return PolicyInjection.Create(Of vwPrivilegesDataAdapter, IvwPrivilegesDataAdapter)()
    End Function
    Public Overridable Function GetvwPostcodesDataAdapter() As IvwPostcodesDataAdapter Implements IDataAdapterFactory.GetvwPostcodesDataAdapter
        Return PolicyInjection.Create(Of vwPostcodesDataAdapter, IvwPostcodesDataAdapter)()
    End Function
    ''' <summary>
    ''' vwPatientStageByPatientIDDataAdapter and vwPatientStageDataAdapter on the next getter are
    ''' independent adapters. Each call to either getter yields a fresh object of only that type.
    ''' </summary>
    Public Overridable Function GetvwPatientStageByPatientIDDataAdapter() As IvwPatientStageByPatientIDDataAdapter Implements IDataAdapterFactory.GetvwPatientStageByPatientIDDataAdapter
        Return PolicyInjection.Create(Of vwPatientStageByPatientIDDataAdapter, IvwPatientStageByPatientIDDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientStageDataAdapter() As IvwPatientStageDataAdapter Implements IDataAdapterFactory.GetvwPatientStageDataAdapter
        Return PolicyInjection.Create(Of vwPatientStageDataAdapter, IvwPatientStageDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientLostEquipmentDataAdapter() As IvwPatientLostEquipmentDataAdapter Implements IDataAdapterFactory.GetvwPatientLostEquipmentDataAdapter
        Return PolicyInjection.Create(Of vwPatientLostEquipmentDataAdapter, IvwPatientLostEquipmentDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientESSDataAdapter() As IvwPatientESSDataAdapter Implements IDataAdapterFactory.GetvwPatientESSDataAdapter
        Return PolicyInjection.Create(Of vwPatientESSDataAdapter, IvwPatientESSDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientBMIDataAdapter() As IvwPatientBMIDataAdapter Implements IDataAdapterFactory.GetvwPatientBMIDataAdapter
        Return PolicyInjection.Create(Of vwPatientBMIDataAdapter, IvwPatientBMIDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientBerlinPosDataAdapter() As IvwPatientBerlinPosDataAdapter Implements IDataAdapterFactory.GetvwPatientBerlinPosDataAdapter
        Return PolicyInjection.Create(Of vwPatientBerlinPosDataAdapter, IvwPatientBerlinPosDataAdapter)()
    End Function
    Public Overridable Function GetvwPatientAHIDataAdapter() As IvwPatientAHIDataAdapter Implements IDataAdapterFactory.GetvwPatientAHIDataAdapter
        Return PolicyInjection.Create(Of vwPatientAHIDataAdapter, IvwPatientAHIDataAdapter)()
    End Function
    ''' <summary>
    ''' This getter returns IvwPatientDataAdapter, which is unrelated to the IptPatientDataAdapter
    ''' returned by the first getter in the class.
    ''' </summary>
    Public Overridable Function GetvwPatientDataAdapter() As IvwPatientDataAdapter Implements IDataAdapterFactory.GetvwPatientDataAdapter
        Return PolicyInjection.Create(Of vwPatientDataAdapter, IvwPatientDataAdapter)()
    End Function
    ''' <summary>
    ''' The ByName and plain getters for Outcome, Machine and Humidifier follow one pattern: two
    ''' separate type pairs, each created independently on every call.
    ''' </summary>
    Public Overridable Function GetvwOutcomeByOutcomeNameDataAdapter() As IvwOutcomeByOutcomeNameDataAdapter Implements IDataAdapterFactory.GetvwOutcomeByOutcomeNameDataAdapter
        Return PolicyInjection.Create(Of vwOutcomeByOutcomeNameDataAdapter, IvwOutcomeByOutcomeNameDataAdapter)()
    End Function
    Public Overridable Function GetvwOutcomeDataAdapter() As IvwOutcomeDataAdapter Implements IDataAdapterFactory.GetvwOutcomeDataAdapter
        Return PolicyInjection.Create(Of vwOutcomeDataAdapter, IvwOutcomeDataAdapter)()
    End Function
    Public Overridable Function GetvwMachineByMachineNameDataAdapter() As IvwMachineByMachineNameDataAdapter Implements IDataAdapterFactory.GetvwMachineByMachineNameDataAdapter
        Return PolicyInjection.Create(Of vwMachineByMachineNameDataAdapter, IvwMachineByMachineNameDataAdapter)()
    End Function
    Public Overridable Function GetvwMachineDataAdapter() As IvwMachineDataAdapter Implements IDataAdapterFactory.GetvwMachineDataAdapter
        Return PolicyInjection.Create(Of vwMachineDataAdapter, IvwMachineDataAdapter)()
    End Function
    Public Overridable Function GetvwLicensesDataAdapter() As IvwLicensesDataAdapter Implements IDataAdapterFactory.GetvwLicensesDataAdapter
        Return PolicyInjection.Create(Of vwLicensesDataAdapter, IvwLicensesDataAdapter)()
    End Function
    Public Overridable Function GetvwHumidifierByHumidifierNameDataAdapter() As IvwHumidifierByHumidifierNameDataAdapter Implements IDataAdapterFactory.GetvwHumidifierByHumidifierNameDataAdapter
        Return PolicyInjection.Create(Of vwHumidifierByHumidifierNameDataAdapter, IvwHumidifierByHumidifierNameDataAdapter)()
    End Function
    Public Overridable Function GetvwHumidifierDataAdapter() As IvwHumidifierDataAdapter Implements IDataAdapterFactory.GetvwHumidifierDataAdapter
        Return PolicyInjection.Create(Of vwHumidifierDataAdapter, IvwHumidifierDataAdapter)()
    End Function
    Public Overridable Function GetvwDepartmentDataAdapter() As IvwDepartmentDataAdapter Implements IDataAdapterFactory.GetvwDepartmentDataAdapter
        Return PolicyInjection.Create(Of vwDepartmentDataAdapter, IvwDepartmentDataAdapter)()
    End Function
    Public Overridable Function GetvwDefaultsDataAdapter() As IvwDefaultsDataAdapter Implements IDataAdapterFactory.GetvwDefaultsDataAdapter
        Return PolicyInjection.Create(Of vwDefaultsDataAdapter, IvwDefaultsDataAdapter)()
    End Function
    ''' <summary>
    ''' The type is vwcSuburbsDataAdapter with a c after vw, which is distinct from
    ''' vwSuburbsDataAdapter higher up. Both getters must keep their exact names.
    ''' </summary>
    Public Overridable Function GetvwcSuburbsDataAdapter() As IvwcSuburbsDataAdapter Implements IDataAdapterFactory.GetvwcSuburbsDataAdapter
        Return PolicyInjection.Create(Of vwcSuburbsDataAdapter, IvwcSuburbsDataAdapter)()
    End Function
    Public Overridable Function GetvwCountriesDataAdapter() As IvwCountriesDataAdapter Implements IDataAdapterFactory.GetvwCountriesDataAdapter
        Return PolicyInjection.Create(Of vwCountriesDataAdapter, IvwCountriesDataAdapter)()
    End Function
    Public Overridable Function GetvwContactsDataAdapter() As IvwContactsDataAdapter Implements IDataAdapterFactory.GetvwContactsDataAdapter
        Return PolicyInjection.Create(Of vwContactsDataAdapter, IvwContactsDataAdapter)()
    End Function
    Public Overridable Function GetvwConfigurationsDataAdapter() As IvwConfigurationsDataAdapter Implements IDataAdapterFactory.GetvwConfigurationsDataAdapter
        Return PolicyInjection.Create(Of vwConfigurationsDataAdapter, IvwConfigurationsDataAdapter)()
    End Function
    Public Overridable Function GetvwCompanyTypesDataAdapter() As IvwCompanyTypesDataAdapter Implements IDataAdapterFactory.GetvwCompanyTypesDataAdapter
        Return PolicyInjection.Create(Of vwCompanyTypesDataAdapter, IvwCompanyTypesDataAdapter)()
    End Function
    ''' <summary>
    ''' vwCompanyInfoContactsDataAdapter has its own interface and is not interchangeable with
    ''' vwContactsDataAdapter or vwcContactsDataAdapter.
    ''' </summary>
    Public Overridable Function GetvwCompanyInfoContactsDataAdapter() As IvwCompanyInfoContactsDataAdapter Implements IDataAdapterFactory.GetvwCompanyInfoContactsDataAdapter
        Return PolicyInjection.Create(Of vwCompanyInfoContactsDataAdapter, IvwCompanyInfoContactsDataAdapter)()
    End Function
    Public Overridable Function GetvwCompaniesDataAdapter() As IvwCompaniesDataAdapter Implements IDataAdapterFactory.GetvwCompaniesDataAdapter
        Return PolicyInjection.Create(Of vwCompaniesDataAdapter, IvwCompaniesDataAdapter)()
    End Function
    ''' <summary>
    ''' vwcContactsDataAdapter, with the extra c, is a different type from vwContactsDataAdapter
    ''' returned a few getters up.
    ''' </summary>
    Public Overridable Function GetvwcContactsDataAdapter() As IvwcContactsDataAdapter Implements IDataAdapterFactory.GetvwcContactsDataAdapter
        Return PolicyInjection.Create(Of vwcContactsDataAdapter, IvwcContactsDataAdapter)()
    End Function
    Public Overridable Function GetvwAttachmentTypeDataAdapter() As IvwAttachmentTypeDataAdapter Implements IDataAdapterFactory.GetvwAttachmentTypeDataAdapter
        Return PolicyInjection.Create(Of vwAttachmentTypeDataAdapter, IvwAttachmentTypeDataAdapter)()
    End Function
    Public Overridable Function GetvwAttachmentDataAdapter() As IvwAttachmentDataAdapter Implements IDataAdapterFactory.GetvwAttachmentDataAdapter
        Return PolicyInjection.Create(Of vwAttachmentDataAdapter, IvwAttachmentDataAdapter)()
    End Function
    Public Overridable Function GetvwAddressTypesDataAdapter() As IvwAddressTypesDataAdapter Implements IDataAdapterFactory.GetvwAddressTypesDataAdapter
        Return PolicyInjection.Create(Of vwAddressTypesDataAdapter, IvwAddressTypesDataAdapter)()
    End Function
    ''' <summary>
    ''' This is the last of the vw-prefixed getters. The s-prefixed getters after it are documented
    ''' together in the summary below.
    ''' </summary>
    Public Overridable Function GetvwAddressDataAdapter() As IvwAddressDataAdapter Implements IDataAdapterFactory.GetvwAddressDataAdapter
        Return PolicyInjection.Create(Of vwAddressDataAdapter, IvwAddressDataAdapter)()
    End Function
    ''' <summary>
    ''' The s-prefixed adapters are created exactly like the others, so the same proxy and interface
    ''' rules apply to them.
    ''' </summary>
    Public Overridable Function GetsLogonDataAdapter() As IsLogonDataAdapter Implements IDataAdapterFactory.GetsLogonDataAdapter
        ' sLogonDataAdapter goes through the same policy matching as every other adapter, so it is
        ' wrapped only if a configured policy matches sLogonDataAdapter or IsLogonDataAdapter.
        Return PolicyInjection.Create(Of sLogonDataAdapter, IsLogonDataAdapter)()
    End Function
    Public Overridable Function GetsCompaniesDataAdapter() As IsCompaniesDataAdapter Implements IDataAdapterFactory.GetsCompaniesDataAdapter
        ' sCompaniesDataAdapter is distinct from both xCompaniesDataAdapter and
        ' vwCompaniesDataAdapter, and each of the three has its own getter.
        Return PolicyInjection.Create(Of sCompaniesDataAdapter, IsCompaniesDataAdapter)()
    End Function
    Public Overridable Function GetsAttachmentDataAdapter() As IsAttachmentDataAdapter Implements IDataAdapterFactory.GetsAttachmentDataAdapter
        ' This is the last adapter getter. Adding another one means writing a function with the
        ' same Create pattern and an Implements clause pointing at its IDataAdapterFactory member.
        Return PolicyInjection.Create(Of sAttachmentDataAdapter, IsAttachmentDataAdapter)()
    End Function
#End Region

    ''' <summary>
    ''' Each call opens a new transaction with the requested isolation level. Nothing is reused, so
    ''' the caller owns the returned transaction and is responsible for finishing it.
    ''' </summary>
    Public Function GetDeklaritTransaction(ByVal level As System.Data.IsolationLevel) As Deklarit.Data.IDeklaritTransaction Implements Deklarit.Data.IDataAdapterFactory.GetDeklaritTransaction
        ' The level is forwarded unchanged, so IsolationLevel.Serializable here yields a
        ' transaction constructed with Serializable. No check is made on the value. Unlike the
        ' adapter getters, this method is not Overridable and does not go through Policy
        ' Injection, so no policy handlers wrap the transaction.
        Return New DeklaritTransaction(level)
    End Function

    ''' <summary>
    ''' This overload leaves the isolation level to the DeklaritTransaction default constructor. Use
    ''' the overload that takes a level when a specific one is required. As with that overload, a
    ''' new transaction is created on every call.
    ''' </summary>
    Public Function GetDeklaritTransaction() As Deklarit.Data.IDeklaritTransaction Implements Deklarit.Data.IDataAdapterFactory.GetDeklaritTransaction
        ' This overload is not Overridable either. A derived class could only hide it with
        ' Shadows, and calls made through IDataAdapterFactory would still reach this
        ' implementation, because the interface mapping stays with the class that declares it.
        Return New DeklaritTransaction
    End Function

#Region "EnterpriseLibraryConfigurationContext implementation"
    ''' <summary>
    ''' This property is a pass-through to the shared EnterpriseLibrary instance. The getter returns
    ''' whatever configuration source is current at the time of the call, including one set through
    ''' another object.
    ''' </summary>
    Public Property EnterpriseLibraryConfigurationContext() As Object Implements Deklarit.Configuration.IEnterpriseLibraryObjectConfiguration.EnterpriseLibraryConfigurationContext
        Get
            ' The getter is typed Object, so under Option Strict a caller has to convert the
            ' result explicitly, for example with CType to IConfigurationSource, before using it
            ' as a configuration source.
            Return EnterpriseLibrary.Instance.ConfigurationContext
        End Get
        Set(ByVal value As Object)
            ' The value must implement IConfigurationSource. CType throws InvalidCastException for
            ' any other type, so a wrongly typed value fails here rather than later. Nothing
            ' passes through unchanged. The setter writes to the shared
            ' EnterpriseLibrary.Instance, so the new source applies to every component in the
            ' process that reads it, not just to this factory.
            EnterpriseLibrary.Instance.ConfigurationContext = CType(value, Microsoft.Practices.EnterpriseLibrary.Common.Configuration.IConfigurationSource)
        End Set
    End Property
#End Region 'EnterpriseLibraryConfigurationContext implementation

#Region "IDeklaritConfiguration implementation"
    ''' <summary>
    ''' This property is a pass-through to the shared Deklarit configuration singleton. Reads always
    ''' reflect the current global value, and this class holds no copy of it.
    ''' </summary>
    Public Property IDeklaritConfiguration() As Deklarit.Configuration.IDeklaritConfiguration Implements Deklarit.Configuration.IEnterpriseLibraryObjectConfiguration.IDeklaritConfiguration
        Get
            ' The getter hands back the singleton reference itself rather than a copy. Changes
            ' made through its members are therefore visible to every other reader of
            ' Configuration.Instance. If the setter below last stored Nothing, Nothing is what
            ' comes back here.
            Return DeKlaritPatientTracking.Configuration.Instance
        End Get
        Set(ByVal value As Deklarit.Configuration.IDeklaritConfiguration)
            ' This replaces the process-wide Configuration.Instance singleton, not state held by
            ' this factory. Other factory instances and any other code reading
            ' Configuration.Instance see the new value from this point on.
            DeKlaritPatientTracking.Configuration.Instance = value
        End Set
    End Property
#End Region 'IDeklaritConfiguration implementation
End Class
