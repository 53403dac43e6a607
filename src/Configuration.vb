' A static facade over one shared DeklaritConfiguration, exposing its provider, connection string,
' engine type and connections, plus a fixed reader behavior.
Imports System.Data

Imports Deklarit.Configuration
Imports Deklarit.Data

Public Class Configuration

''' <summary>
''' Every member below reads through this field when called, so assigning another
''' IDeklaritConfiguration redirects all of them.
''' </summary>
Public Shared Instance As IDeklaritConfiguration = New DeklaritConfiguration()

Public Shared Property ConfigurationProvider() As IConfigurationProvider
 Get
  Return Instance.ConfigurationProvider
 End Get
 Set(ByVal Value As IConfigurationProvider)
  ' Changes the provider only on the current Instance, so a later reassignment of Instance drops
  ' this setting.
  Instance.ConfigurationProvider = Value
 End Set
End Property

Public Shared ReadOnly Property ConnectionString() As String
 Get
  Return Instance.ConnectionString
 End Get
End Property

Public Shared ReadOnly Property DatabaseEngineType() As DatabaseEngineType
 Get
  Return Instance.DatabaseEngineType
 End Get
End Property

Public Shared ReadOnly Property ReaderCommandBehavior() As CommandBehavior
 Get
	' A constant: closing a data reader opened with CloseConnection also closes its connection.
	Return CommandBehavior.CloseConnection
 End Get
End Property

Public Shared Function GetConnection() As IDbConnection
 Return Instance.GetConnection()
End Function

End Class
