' The list exporter's site page (App.Export.Forms.SiteConnectionPage) connects through these, written from that page:
' the site connector CredentialResolver (credential, time-out, authentication mode, provider, owner window) connects
' to the web (SiteWebContext, the navigators' SourceSiteContext: 032's SPWeb) over 032's HttpRequestManager; the page runs the
' check behind the status dialog (StatusUpdater: 017's status dialog controller under the names the page calls).
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace WizardViews

    ''' <summary>Runs the page's work behind the status dialog (ProcessStopAction) and shows its progress.</summary>
    Public Class StatusUpdater
        Inherits ProcessStatusReporter

        Public Event ProcessStopAction(ByVal sender As Object, ByVal e As ActionEventArgs)
        ''' <summary>The same work under the source site page's name, with its key and argument (027's WizardViews.ProgressEventArgs).</summary>
        Public Event DoWork(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        ''' <summary>Shows the status dialog over the owner and raises ProcessStopAction on its worker.</summary>
        Public Sub StartProcess(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub RunProcess(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        ''' <summary>Disables the status dialog's controls while the work runs (True) and enables them again (False).</summary>
        Public Sub DisabledControls(ByVal disabled As Boolean)
            Dim statusForm As Form = Dialog
            If statusForm Is Nothing OrElse statusForm.IsDisposed Then Return
            If statusForm.InvokeRequired Then
                statusForm.BeginInvoke(New Action(Sub() statusForm.Enabled = Not disabled))
            Else
                statusForm.Enabled = Not disabled
            End If
        End Sub

        Public Sub SetMarqueeProgress(ByVal marquee As Boolean)
            ProgressMarquee = marquee
        End Sub

        Public Sub ResetProgress(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        Public Sub SetMessage(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Private Sub OnStatusProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent ProcessStopAction(sender, New ActionEventArgs(e.Key))
            RaiseEvent DoWork(sender, New ProgressEventArgs(e.Key, e.Argument))
        End Sub

    End Class

End Namespace

''' <summary>Connects to a SharePoint web with a credential, authentication mode and provider.</summary>
Public Class CredentialResolver

    Private ReadOnly credential As ICredentials
    Private ReadOnly timeout As Integer
    Private ReadOnly authenticationMode As SPAuthenticationMode
    Private ReadOnly provider As StsProvider
    Private ReadOnly owner As Form

    Public Sub New(ByVal credential As ICredentials, ByVal timeout As Integer, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal owner As Form)
        Me.credential = credential
        Me.timeout = timeout
        Me.authenticationMode = authenticationMode
        Me.provider = provider
        Me.owner = owner
    End Sub

    ''' <summary>
    ''' The web at the address (032 SPWeb, what HttpRequestManager.Connect returns), reached through a new request
    ''' manager (whose construction checks the request parity: the 015 files name no parity value, so the empty one
    ''' goes in and a refusal reaches the page as its error).
    ''' </summary>
    Public Function CreateSharePointWeb(ByVal url As String, ByVal requestParity As String, ByVal updater As WizardViews.StatusUpdater) As SiteWebContext
        If updater IsNot Nothing Then updater.SetMessage(url)
        Dim manager As New HttpRequestManager(credential, requestParity, authenticationMode, provider, owner)
        Return manager.Connect(url)
    End Function

End Class

Namespace SiteAccess

    ''' <summary>The online sign-ins kept for this session.</summary>
    Public NotInheritable Class SessionState

        Private Sub New()
        End Sub

        Public Shared Sub Clear()
            Global.Pelvera.SharePoint.Core.SPClaimsContext.ClearSessions()
        End Sub

    End Class

    ''' <summary>Whether a text is a site address that can go into the favorites.</summary>
    Public NotInheritable Class FavoriteValidator

        Private Sub New()
        End Sub

        Public Shared Function IsValidURL(ByVal url As String) As Boolean
            Dim address As Uri = Nothing
            Return Uri.TryCreate(url, UriKind.Absolute, address) AndAlso (address.Scheme = Uri.UriSchemeHttp OrElse address.Scheme = Uri.UriSchemeHttps)
        End Function

    End Class

    ''' <summary>The program's remote session service, asked whether a browser sign-in to a site is active.</summary>
    <System.ServiceModel.ServiceContract()>
    Public Interface IRemoteService
        <System.ServiceModel.OperationContract()>
        Function IsActive(ByVal url As String) As Boolean
    End Interface

End Namespace

Namespace AppEnvironment

    ''' <summary>The stored logon profiles under the names the site pages call (016's ProfileManagerBase):
    ''' SiteConnectionPage's IsUserExists/GetUserProfileCredentials/UpdateProfile, SiteCredentialsPage's *CredentialProfile*.</summary>
    Public Class CredentialHelper
        Inherits Global.Pelvera.DMS.ProfileManagerBase

        Public Shared Function IsUserExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function GetUserProfileCredentials(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        ''' <summary>Stores the profile again with the new password.</summary>
        Public Shared Function UpdateProfile(ByVal profileName As String, ByVal password As String) As Boolean
            RemoveProfile(profileName)
            Return AddProfile(profileName, password)
        End Function

        Public Shared Function IsCredentialProfileExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function GetCredentialProfile(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        Public Shared Function AddCredentialProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return AddProfile(profileName, password)
        End Function

        Public Shared Function UpdateCredentialProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetCredentialProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ' The single sign-on credentials page's names (MetadataExportPages/SingleSignOnCredentialsPage, ProfileStore).
        Public Shared Function CredentialExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function AddCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return AddProfile(profileName, password)
        End Function

        Public Shared Function AddCredentialPassword(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As NetworkCredential
            Return TryCast(GetNetworkCredential(profileName), NetworkCredential)
        End Function

        Public Shared Function GetCredentialUserNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ' The source site page's names (MetadataExportPages/SourceSitePage).
        Public Shared Function Exists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function UpdatePassword(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetProfileArray(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ' The schedule page's names (ProfileExists, ReadProfileList, the default profile).
        Public Shared Function ProfileExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function ReadProfileList(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>The default profile: the signed-in Windows account (domain\user), the page's default Run As.</summary>
        Public Shared Function GetDefaultProfileName() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        ''' <summary>Whether the default profile is stored.</summary>
        Public Shared Function IsDefaultProfileConfigured() As Boolean
            Return IsProfileExists(GetDefaultProfileName())
        End Function

    End Class

End Namespace

Namespace SettingsStorage

    ''' <summary>Settings kept as an XML file, under the names the site page calls (ConfigHelpers.SettingsFileStore).</summary>
    Public NotInheritable Class SettingsFileStore(Of T As Class)

        Private Sub New()
        End Sub

        Public Shared Function LoadFromXml(ByVal filePath As String) As T
            Return ConfigHelpers.SettingsFileStore(Of T).Load(filePath)
        End Function

        Public Shared Sub SaveToXml(ByVal settings As T, ByVal filePath As String)
            ConfigHelpers.SettingsFileStore(Of T).Save(settings, filePath)
        End Sub

    End Class

End Namespace

Namespace ActivityReports

    ''' <summary>The connection settings the site page hands to the site connector.</summary>
    Public NotInheritable Class AppContext

        Private Sub New()
        End Sub

        ''' <summary>The request time-out in milliseconds (the files set none: the framework's default of 100 seconds).</summary>
        Public Shared Function GetTimeout() As Integer
            Return 100000
        End Function

        ''' <summary>The program's name, which the export-items page hands to its site connector (as the items editor does).</summary>
        Public Shared ReadOnly Property ApplicationName As String
            Get
                Return AppConfiguration.GetApplicationName()
            End Get
        End Property

    End Class

End Namespace
