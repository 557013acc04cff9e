' The stored credential profiles and the account-name parser under the names that the credential prompts of
' App.CredentialPrompts call (AppUtilities.CredentialProfiles, AppUtilities.CredentialParser), missing from the
' first commit: the same store as CredentialHelpers.CredentialStore (016's Pelvera.DMS.ProfileManagerBase).
Imports System.Net

Namespace AppUtilities

    Public NotInheritable Class CredentialProfiles

        Private Sub New()
        End Sub

        Public Shared Function Exists(ByVal profileName As String) As Boolean
            Return CredentialHelpers.CredentialStore.UserProfileExistsInToolCache(profileName)
        End Function

        Public Shared Function ProfileExists(ByVal profileName As String) As Boolean
            Return Exists(profileName)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As ICredentials
            Return CredentialHelpers.CredentialStore.GetCredentialForSpecifiedUser(profileName)
        End Function

        Public Shared Function GetStoredCredential(ByVal profileName As String) As ICredentials
            Return GetCredential(profileName)
        End Function

        Public Shared Function AddProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return CredentialHelpers.CredentialStore.AddUserCredential(profileName, password)
        End Function

        Public Shared Function UpdateProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return CredentialHelpers.CredentialStore.UpdateUsernamePassword(profileName, password)
        End Function

        Public Shared Function GetAll(ByVal sortAsListed As Boolean) As String()
            Return CredentialHelpers.CredentialStore.GetAllStoredUserProfileName(sortAsListed)
        End Function

        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetAll(sortAsListed)
        End Function

    End Class

    Partial Public NotInheritable Class CredentialParser

        ''' <summary>Splits DOMAIN\user or user@domain into its user and domain names.</summary>
        Public Shared Function TryParseUserName(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return CredentialHelpers.AppPaths.GetEncodedUserName(account, userName, domainName)
        End Function

        Public Shared Function GetUserNameToCache(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return TryParseUserName(account, userName, domainName)
        End Function

    End Class

End Namespace
