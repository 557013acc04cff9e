' The stored credential profiles of the list updater and the migrator UI (AppHost.CredentialStore), declared nowhere in
' the first commit and written from its callers: 022's account page (App/MetadataPages/CredentialsWizardPage) and 039's
' MetadataViewer proxy settings, profile manager, sign-in dialogs, credential prompt, publish and template wizard pages
' (039 sees it through 022's reference). A thin class over part 016's profile store, Pelvera.DMS.ProfileManagerBase, as
' 015's and 022's CredentialHelpers.CredentialStore are.
Imports System.Net
Imports Pelvera.DMS

Namespace AppHost

    Public Class CredentialStore

        ''' <summary>Shared members only; 039's ControlHost.CredentialStore and Contracts.CredentialStore name this store.</summary>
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

        ' The account page (022 App/MetadataPages/CredentialsWizardPage): the stored profiles it lists.
        Public Shared Function CachedUserCredentialNames() As String()
            Return ProfileManagerBase.GetProfiles(False)
        End Function

        ' Under the names that the publish wizard's accounts page calls.
        ''' <summary>True when an account name was given.</summary>
        Public Shared Function HasUserName(ByVal userName As String) As Boolean
            Return Not String.IsNullOrEmpty(userName)
        End Function

        ''' <summary>True when the name is the signed-on account (domain\user), which needs no stored profile.</summary>
        Public Shared Function IsCurrentUser(ByVal userName As String) As Boolean
            Return String.Equals(userName, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.OrdinalIgnoreCase)
        End Function

        ' Under the names that the publish wizard's content page calls.
        Public Shared Function HasCredentials(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        ' Under the names that the export wizard's credential pages (hashed names) calls.
        Public Shared Function ProfileExists(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function UpdateProfilePassword(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateCredentialInternal(profileName, password)
        End Function

        Public Shared Function StoreProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function AddStoredProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function GetStoredProfileNames(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        ' Under the names that the credentials control of another version calls.
        ''' <summary>The stored profiles' names, as the credentials control lists them.</summary>
        Public Shared Function GetCredentialNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ' Under the names that the publish wizard's site pages calls.
        Public Shared Function IsCredentialExist(ByVal profileName As String) As Boolean
            Return CredentialExists(profileName)
        End Function

        Public Shared Function UpdateCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateCredentialInternal(profileName, password)
        End Function

        Public Shared Function GetUserNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ' Under the names that the site sign-in dialog calls.
        Public Shared Function GetCredentialProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ' Under the names that the export template wizard's content page calls.
        ''' <summary>True when a profile of this name is stored (the content page's sign-in to the task's sites).</summary>
        Public Shared Function HasCredential(ByVal profileName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

        ' Under the names that the publish wizard's destination site page calls.
        Public Shared Function Contains(ByVal profileName As String) As Boolean
            Return CredentialExists(profileName)
        End Function

        Public Shared Function Update(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateCredentialInternal(profileName, password)
        End Function

        Public Shared Function Add(ByVal profileName As String, ByVal password As String) As Boolean
            Return AddCredential(profileName, password)
        End Function

        ' Under the names that the web-service check calls.
        Public Shared Function IsProfileIdExists(ByVal profileName As String) As Boolean
            Return CredentialExists(profileName)
        End Function

        Public Shared Function GetProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

    End Class

End Namespace
