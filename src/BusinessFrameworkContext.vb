' Gives the framework base class this program's configuration, its Enterprise Library
' configuration source, its data adapter provider and new transactions, all reached through one
' shared instance.
Imports Deklarit.Configuration

Public Class BusinessFrameworkContext
 Inherits BusinessFrameworkContextBase

    ''' <summary>
    ''' Created once when the class is first used, and shared by every caller after that.
    ''' </summary>
    Public Shared Instance As New BusinessFrameworkContext()

    Public Overrides ReadOnly Property DeklaritConfiguration() As Deklarit.Configuration.IDeklaritConfiguration
        Get
            ' Each property reads the shared value when it is accessed, so the framework sees any
            ' later change to Configuration.Instance or DataAdapterFactory.Provider.
            Return Configuration.Instance
        End Get
    End Property

    Public Overrides ReadOnly Property EnterpriseLibraryConfigurationSource() As Object
        Get
            Return EnterpriseLibrary.Instance.ConfigurationContext
        End Get
    End Property

    Public Overrides ReadOnly Property DataAdapterFactory() As Object
        Get
            Return DeKlaritPatientTracking.DataAdapterFactory.Provider
        End Get
    End Property

''' <summary>
''' Builds a new transaction on every call, so two calls never share one.
''' </summary>
Public Overrides Function GetDeklaritTransaction() As Deklarit.Data.IDeklaritTransaction
Return New DeklaritTransaction()
End Function

''' <summary>
''' This overload passes the caller's isolation level into the new transaction.
''' </summary>
Public Overrides Function GetDeklaritTransaction(ByVal isolationLevel As System.Data.IsolationLevel) As Deklarit.Data.IDeklaritTransaction
Return New DeklaritTransaction(isolationLevel)
End Function

End Class
