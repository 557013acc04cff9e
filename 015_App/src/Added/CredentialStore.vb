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

        ''' <summary>The network credential of the named stored profile.</summary>
        Public Shared Function GetCredentialProfile(ByVal profileName As String) As NetworkCredential
            Return TryCast(Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(profileName), NetworkCredential)
        End Function

        ''' <summary>The names of the stored profiles, sorted unless asked as listed.</summary>
        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        Public Shared Function GetStoredProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        Public Shared Function GetAllCredentials(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ''' <summary>The stored credential of the named profile.</summary>
        Public Shared Function Load(ByVal profileName As String) As NetworkCredential
            Return GetCredentialProfile(profileName)
        End Function

        ''' <summary>Stores a profile of the name with the password.</summary>
        Public Shared Function SaveCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.AddProfile(profileName, password)
        End Function

    End Class

End Namespace
