' What the other-version credentials page (App/Scheduling/CredentialsPage: the SharePoint account of the import, a stored
' credential profile or the signed-in account) calls and no file holds, joined as its built twin
' (App/Credentials/CredentialsPage) and the schedule page's twin (Wizard/Pages/TaskSettingsPage) do it:
' - GetSettingsHost = the page's wizard (the twin's GetWizard), whose task settings it edits (ConfigureTaskSettings: the
'   holder of the task's settings); UpdateDirtyState = SetDirty; InitializeProvider(control) = the twin's
'   ClearValidationError(control) at the same place; EnaleShowWarmingOnPrmptCred = a SharePoint Online source prompts
'   for its credentials (the flag Update stores);
' - TaskSettings2.GetSharePointStorage = the task's site account (App2.SiteAccount over 010's SiteDetails: source =
'   Provider, NTLM with the signed-in account = UseCurrentlyLoggedOnUser, profile = DomainUserName, use the profile's
'   credential = SaveCredentials);
' - Contracts.AccountValidator: ProfileExists/GetProfileListing/ValidateCredential/UpdateOrAddCredential over 016's
'   profile store; GridHelper.ShowRoundedCorners = the painting lock its sibling pages take at the same place (LockWindowPainting).
Namespace App.Scheduling

    Partial Class CredentialsPage

        Private Function GetSettingsHost() As SourceModels.WizardHost
            Return CType(Navigator, SourceModels.WizardHost)
        End Function

        Private Sub UpdateDirtyState(ByVal value As Boolean)
            IsDirty = value
        End Sub

        Private Sub InitializeProvider(ByVal targetControl As System.Windows.Forms.Control)
            ClearError()
        End Sub

        Private Sub EnaleShowWarmingOnPrmptCred()
            promptForCredentials = IsOnlineCheckBox.Checked
        End Sub

    End Class

End Namespace

Namespace App2

    Public Interface ConfigureTaskSettings
        Inherits ITaskSettingsHost
    End Interface

    Partial Public Class TaskSettings2

        ''' <summary>Whether the SharePoint Online source asks for its credentials when the task runs.</summary>
        Public Property PromptCredentials As Boolean

        Public Function GetSharePointStorage() As SiteAccount
            Return New SiteAccount(Me)
        End Function

    End Class

    Partial Public Class SiteAccount

        Public Function GetSharePointSource() As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Return _site.Provider
        End Function

        Public Sub SetSharePointSource(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider)
            _site.Provider = value
        End Sub

        Public Function IsNtlmForOffice365() As Boolean
            Return _site.UseCurrentlyLoggedOnUser
        End Function

        Public Sub SetNtlmForOffice365(ByVal value As Boolean)
            _site.UseCurrentlyLoggedOnUser = value
        End Sub

        Public Function GetProfileName() As String
            Return _site.DomainUserName
        End Function

        Public Sub SetProfileName(ByVal value As String)
            _site.DomainUserName = value
        End Sub

        Public Sub SetUseProfileCredential(ByVal value As Boolean)
            _site.SaveCredentials = value
        End Sub

        Public Sub SetPromptCredentials(ByVal value As Boolean)
            _task.PromptCredentials = value
        End Sub

    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class AccountValidator

        Public Shared Function ProfileExists(ByVal profileName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function GetProfileListing(ByVal sortAsListed As Boolean) As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        ''' <summary>Whether the password is the one the stored profile holds.</summary>
        Public Shared Function ValidateCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return String.Equals(Pelvera.DMS.ProfileManagerBase.GetProfilePasswordString(profileName), password)
        End Function

        Public Shared Function UpdateOrAddCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Pelvera.DMS.ProfileManagerBase.LazyAddProfile(profileName, password)
            Return Pelvera.DMS.ProfileManagerBase.CommitLazyAdd()
        End Function

    End Class

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub ShowRoundedCorners(ByVal handle As IntPtr)
            LockWindowPainting(handle)
        End Sub

    End Class

End Namespace
