' The migrator UI's stored credential profiles (AppHost.CredentialStore), declared nowhere in the first commit and
' written from its callers (MetadataViewer's proxy settings, profile manager, sign-in dialogs and credential prompt): a thin class over
' part 016's profile store, Pelvera.DMS.ProfileManagerBase, as 015's and 022's CredentialStore are.
Imports System.Net
Imports Pelvera.DMS

Namespace AppHost

    Public Class CredentialStore

        ''' <summary>Shared members only; ControlHost.CredentialStore and Contracts.CredentialStore name this store.</summary>
        Protected Sub New()
        End Sub

        ''' <summary>The network credential of the stored profile (the default credentials when there is none).</summary>
        Public Shared Function CreateCredentials(ByVal profileName As String) As NetworkCredential
            Return TryCast(ProfileManagerBase.GetNetworkCredential(profileName), NetworkCredential)
        End Function

        ''' <summary>Stores a new profile with its password (the add profile dialog).</summary>
        Public Shared Function CreateCredentials(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        ''' <summary>Stores a new profile (the credential prompt).</summary>
        Public Shared Function AddCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        ''' <summary>Replaces the stored password of the profile.</summary>
        Public Shared Function UpdateCredentialInternal(ByVal profileName As String, ByVal password As String) As Boolean
            ProfileManagerBase.RemoveProfile(profileName)
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function CredentialExists(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        ' The same list under the names that the profile manager and the sign-in dialog use.
        Public Shared Function GetAll(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        Public Shared Function GetCustomCredentialProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ' The same store under the names the export wizard pages (App\Export\Ui: ControlHost.CredentialStore) and the
        ' export template wizard's pages (Contracts.CredentialStore) call.
        Public Shared Function Exists(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function IsStored(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As ICredentials
            Return ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function GetCredentials(ByVal profileName As String) As ICredentials
            Return ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function GetUserNames() As String()
            Return ProfileManagerBase.GetProfiles()
        End Function

        Public Shared Function GetNames() As String()
            Return ProfileManagerBase.GetProfiles()
        End Function

        Public Shared Function GetNames(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        Public Shared Function GetAliases() As String()
            Return ProfileManagerBase.GetProfiles()
        End Function

    End Class

End Namespace
