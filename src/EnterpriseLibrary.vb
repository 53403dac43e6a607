Imports Microsoft.Practices.EnterpriseLibrary.Common.Configuration

''' <summary>
''' The Enterprise Library configuration source that the data adapter factory sets and the
''' business framework context reads; one shared instance.
''' </summary>
Public Class EnterpriseLibrary

    Public Shared ReadOnly Instance As New EnterpriseLibrary()

    Private m_ConfigurationContext As IConfigurationSource

    Public Property ConfigurationContext() As IConfigurationSource
        Get
            Return m_ConfigurationContext
        End Get
        Set(ByVal value As IConfigurationSource)
            m_ConfigurationContext = value
        End Set
    End Property

End Class
