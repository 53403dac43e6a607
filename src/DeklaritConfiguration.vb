' Implements the framework configuration by taking the connection string from a replaceable
' provider and building SQL Server connections from it.
Imports System.Data

Imports Deklarit.Configuration
Imports Deklarit.Data

Public Class DeklaritConfiguration
	 Implements IDeklaritConfiguration

	 ''' <summary>
	 ''' Starts with DefaultConfigurationProvider, so ConnectionString works without setup;
	 ''' assigning Nothing makes ConnectionString and GetConnection throw.
	 ''' </summary>
	 Private m_ConfigurationProvider As IConfigurationProvider = New DefaultConfigurationProvider()

	 Public Property ConfigurationProvider() As IConfigurationProvider Implements IDeklaritConfiguration.ConfigurationProvider
		 Get
			 Return m_ConfigurationProvider
		 End Get
		 Set(ByVal Value As IConfigurationProvider)
			 m_ConfigurationProvider = Value
		 End Set
	 End Property

	 Public ReadOnly Property ConnectionString() As String Implements IDeklaritConfiguration.ConnectionString
		 Get
			 Return m_ConfigurationProvider.ConnectionString
		 End Get
	 End Property

	 Public ReadOnly Property DatabaseEngineType() As DatabaseEngineType Implements IDeklaritConfiguration.DatabaseEngineType
		 Get
			 ' Returns the zero member of DatabaseEngineType, whatever the provider is.
			 Return 0
		 End Get
	 End Property

 Public Function GetConnection() As IDbConnection Implements IDeklaritConfiguration.GetConnection
		 ' Creates a new handler on each call and reads the connection string from the provider at
		 ' that moment, pairing it with the SqlClient provider name.
		 Dim oDBMSHandler As IDbmsHandler = New SqlServerHandler
		 Return oDBMSHandler.NewConnection(ConnectionString, "System.Data.SqlClient")
 End Function

 End Class
