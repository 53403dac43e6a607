' Stand-in for Enterprise Library's Policy Injection block and its configuration source contract.
' No policies are configured here, so Create makes a plain new object.
Namespace Microsoft.Practices.EnterpriseLibrary.Common.Configuration

    Public Interface IConfigurationSource
    End Interface

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.PolicyInjection

    Public NotInheritable Class PolicyInjection
        Private Sub New()
        End Sub

        Public Shared Function Create(Of TObject As New, TInterface)() As TInterface
            Return CType(CObj(New TObject()), TInterface)
        End Function
    End Class

End Namespace
