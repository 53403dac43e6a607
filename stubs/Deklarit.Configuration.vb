' Stand-in for the generator runtime's configuration contracts (namespace Deklarit.Configuration).
' Written from the project's calls.
Namespace Deklarit.Configuration

    Public Enum DatabaseEngineType
        SqlServer = 0
    End Enum

    Public Interface IConfigurationProvider
        ReadOnly Property ConnectionString() As String
    End Interface

    Public Interface IDeklaritConfiguration
        Property ConfigurationProvider() As IConfigurationProvider
        ReadOnly Property ConnectionString() As String
        ReadOnly Property DatabaseEngineType() As DatabaseEngineType
        Function GetConnection() As IDbConnection
    End Interface

End Namespace

Namespace Deklarit.Configuration

    ''' <summary>
    ''' What a program's context hands to the runtime: its configuration, its Enterprise Library
    ''' configuration source, its data adapter factory and its transactions.
    ''' </summary>
    Public MustInherit Class BusinessFrameworkContextBase
        Public MustOverride ReadOnly Property DeklaritConfiguration() As IDeklaritConfiguration
        Public MustOverride ReadOnly Property EnterpriseLibraryConfigurationSource() As Object
        Public MustOverride ReadOnly Property DataAdapterFactory() As Object
        Public MustOverride Function GetDeklaritTransaction() As Deklarit.Data.IDeklaritTransaction
        Public MustOverride Function GetDeklaritTransaction(ByVal isolationLevel As IsolationLevel) As Deklarit.Data.IDeklaritTransaction
    End Class

    Public Interface IEnterpriseLibraryObjectConfiguration
        Property EnterpriseLibraryConfigurationContext() As Object
        Property IDeklaritConfiguration() As IDeklaritConfiguration
    End Interface

    Public Interface IConnectedDataAdapterFactory
        Inherits Deklarit.Data.IDataAdapterFactory, IEnterpriseLibraryObjectConfiguration
    End Interface

End Namespace
