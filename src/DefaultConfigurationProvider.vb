' Finds the connection string in the application configuration file, falling back first to a value
' set in code and then to a built-in default.
Imports Deklarit.Configuration

Public Class DefaultConfigurationProvider
  Implements IConfigurationProvider

  Private m_ConnectionString As String

  ''' <summary>
  ''' This value is used only when the configuration file has neither entry, because both configured
  ''' sources are checked first.
  ''' </summary>
  Public Sub SetConnectionString(ByVal sConnStr As String)
		m_ConnectionString = sConnStr
  End Sub

  Public ReadOnly Property ConnectionString() As String Implements IConfigurationProvider.ConnectionString
		Get
			 Dim sConnStr As String = Nothing
			 ' The lookup runs on every read, with the connection strings section checked before
			 ' app settings. An entry that is present but empty is not Nothing, so it is returned
			 ' and the fallbacks are skipped.
			 If System.Configuration.ConfigurationManager.ConnectionStrings("ConnectionString") Is Nothing = False Then
				  sConnStr = System.Configuration.ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString
			 ElseIf System.Configuration.ConfigurationManager.AppSettings("ConnectionString") Is Nothing = False Then
				  sConnStr = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
			 End If

			 If sConnStr Is Nothing Then
				  ' An empty string set through SetConnectionString counts as unset here, unlike
				  ' an empty configured entry.
				  If m_ConnectionString Is Nothing OrElse m_ConnectionString.Length = 0 Then
						sConnStr = "Data Source=dbserver.example;Initial Catalog=PatientTrackingSystem;Persist Security Info=True;User ID=sa;Password=<password>"
				  Else
						sConnStr = m_ConnectionString
				  End If
			 End If

			 Return sConnStr
		End Get
  End Property

End Class
