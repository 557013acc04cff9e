' The list updater's stored credential profiles (CredentialHelpers.CredentialStore), missing from the first
' commit and written from its callers (the credential dialogs and controls): it hands on to the profile
' store of part 016, Pelvera.DMS.ProfileManagerBase.
Imports System.Net
Imports Pelvera.DMS

Namespace CredentialHelpers

    Public NotInheritable Class CredentialStore

        Private Sub New()
        End Sub

        ''' <summary>The network credential of the stored profile (the default credentials when there is none).</summary>
        Public Shared Function GetCredentialForSpecifiedUser(ByVal profileName As String) As ICredentials
            Return ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function UserProfileExistsInToolCache(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function AddUserCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        ''' <summary>
        ''' The run-as account that the run-as dialog checks before it closes: kept in the profile store, False when
        ''' it can't be (027's twin of the dialog, RunAsDialog, stores the account at that place).
        ''' </summary>
        Public Shared Function ValidateCredential(ByVal userName As String, ByVal password As String) As Boolean
            Return AddUserCredential(userName, password)
        End Function

        ''' <summary>Replaces the stored password of the profile.</summary>
        Public Shared Function UpdateUsernamePassword(ByVal profileName As String, ByVal password As String) As Boolean
            ProfileManagerBase.RemoveProfile(profileName)
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function GetAllStoredUserProfileName(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        ' The same three calls under the names that the credential profile control uses.
        Public Shared Function ProfileName(ByVal profile As String) As Boolean
            Return UserProfileExistsInToolCache(profile)
        End Function

        Public Shared Function GetProfileNetworkCredentials(ByVal profile As String) As ICredentials
            Return GetCredentialForSpecifiedUser(profile)
        End Function

        Public Shared Function GetListOfCredentials(ByVal sortAsListed As Boolean) As String()
            Return GetAllStoredUserProfileName(sortAsListed)
        End Function

        ' The same calls under the names that AllListUpdatingWizard/ExportTaskSettingsView uses; Save keeps its result,
        ' which the page reads afterwards with LastSaveSucceeded.
        Private Shared _lastSaveSucceeded As Boolean = True

        Public Shared Function Exists(ByVal profile As String) As Boolean
            Return UserProfileExistsInToolCache(profile)
        End Function

        Public Shared Sub Save(ByVal profile As String, ByVal password As String)
            _lastSaveSucceeded = AddUserCredential(profile, password)
        End Sub

        Public Shared Function LastSaveSucceeded() As Boolean
            Return _lastSaveSucceeded
        End Function

        Public Shared Sub Update(ByVal profile As String, ByVal password As String)
            _lastSaveSucceeded = UpdateUsernamePassword(profile, password)
        End Sub

        Public Shared Function GetCredentials(ByVal sortAsListed As Boolean) As String()
            Return GetAllStoredUserProfileName(sortAsListed)
        End Function

        ' The same calls under the names that SiteWizard/SiteConnectionView uses.
        Public Shared Function GetCredentials(ByVal profile As String) As ICredentials
            Return GetCredentialForSpecifiedUser(profile)
        End Function

        Public Shared Sub Add(ByVal profile As String, ByVal password As String)
            Save(profile, password)
        End Sub

        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetAllStoredUserProfileName(sortAsListed)
        End Function

        ''' <summary>The account that runs the program (DOMAIN\user), which the page offers as the default context.</summary>
        Public Shared Function GlobalCredentialName() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

    End Class

End Namespace
