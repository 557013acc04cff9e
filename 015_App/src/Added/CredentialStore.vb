Imports System.Net

Namespace ConfigHelpers

    ''' <summary>
    ''' The stored credential profiles under the name that the list exporter's forms call; it hands on
    ''' to Pelvera.DMS.ProfileManagerBase.
    ''' </summary>
    Friend NotInheritable Class CredentialStore

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The network credential of the named stored profile (the default credentials when there is
        ''' no such profile).
        ''' </summary>
        Public Shared Function GetProfileCredential(ByVal profileName As String) As ICredentials
            Return Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

    End Class

End Namespace
