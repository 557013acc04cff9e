' The source site page's (MetadataExportPages.SourceSitePage, another version of the site page) names that no file holds:
' its site connector (032 HttpRequestManager with the page's constructor; GetWeb = Connect), the status dialog's names,
' the stored profiles and folders under its names, the online session and address check (the site page's
' SiteAccess), its settings store, and its page members.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataExportPages

    ''' <summary>032's request manager as the source site page makes it (credential, request parity, provider, owner window).</summary>
    Public Class SharePointServer
        Inherits HttpRequestManager

        Public Sub New(ByVal credentials As System.Net.ICredentials, ByVal requestParity As String, ByVal provider As StsProvider, ByVal owner As Form)
            MyBase.New(credentials, requestParity, SPAuthenticationMode.Default, provider, owner)
        End Sub

        ''' <summary>The web at the address (HttpRequestManager.Connect).</summary>
        Public Function GetWeb(ByVal url As String, ByVal fileUrl As String) As SPWeb
            Return Connect(url, fileUrl)
        End Function

    End Class

    ''' <summary>What the page hands to its site connector as the request parity (the program's name, as the other site connectors).</summary>
    Friend NotInheritable Class ApplicationSettings

        Private Sub New()
        End Sub

        Public Shared Function DomainUserNameProfileStore() As String
            Return AppConfiguration.GetApplicationName()
        End Function

    End Class

    ''' <summary>Settings kept as an XML file, under the page's names (SettingsStorage.SettingsFileStore).</summary>
    Friend NotInheritable Class SettingsFile(Of T As Class)

        Private Sub New()
        End Sub

        Public Shared Function LoadFromXml(ByVal filePath As String) As T
            Return SettingsStorage.SettingsFileStore(Of T).LoadFromXml(filePath)
        End Function

        Public Shared Sub SaveAsXml(ByVal settings As T, ByVal filePath As String)
            SettingsStorage.SettingsFileStore(Of T).SaveToXml(settings, filePath)
        End Sub

    End Class

    Partial Public Class SourceSitePage

        Private Sub SetViewTitle(ByVal title As String)
            SetHeading(title)
        End Sub

        Private Sub SetViewDescription(ByVal description As String)
            SetDescription(description)
        End Sub

        ''' <summary>Each edit of the page clears its error icons (as the other site pages' edits do).</summary>
        Private Sub updateAuthBasicFormView()
            ClearError()
        End Sub

    End Class

    ''' <summary>The work the source site page runs behind the status dialog.</summary>
    Public Class StatusWorkEventArgs
        Inherits EventArgs

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String

    End Class

End Namespace

Namespace SharePointSearch

    ''' <summary>The online sign-in session: a new one starts without the cached sign-ins (SiteAccess.SessionState.Clear).</summary>
    Friend NotInheritable Class OnlineSession

        Private Sub New()
        End Sub

        Public Shared Sub Initialize()
            SiteAccess.SessionState.Clear()
        End Sub

    End Class

    ''' <summary>Whether a text is a site address (the site page's check, SiteAccess.FavoriteValidator).</summary>
    Friend NotInheritable Class Auth

        Private Sub New()
        End Sub

        Public Shared Function TargetWebURLValidation(ByVal url As String) As Boolean
            Return SiteAccess.FavoriteValidator.IsValidURL(url)
        End Function

    End Class

End Namespace

Namespace AppEnvironment

    ''' <summary>The stored profiles, the account split and the folders under the source site page's names.</summary>
    Partial Public Class CredentialHelper

        Public Shared Function Exists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function UpdatePassword(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetProfileArray(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        Public Shared Sub SetFormatedUserInfo(ByVal account As String, ByRef userName As String, ByRef domainName As String)
            SplitUserAndDomain(account, userName, domainName)
        End Sub

        Public Shared Function GetApplicationPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        ''' <summary>The folder of the favorites (as the favorites form keeps them), with a trailing separator.</summary>
        Public Shared Function GetDataDirectoryPath() As String
            Return ConfigHelpers.AppDataPaths.GetLocalStoragePath()
        End Function

        Public Shared Function GetPipeName() As String
            Return AppPaths.GetPipeName()
        End Function

    End Class

End Namespace

Namespace usynL

    Partial Public Class StatusUpdater

        Public Sub RunProcess(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        ''' <summary>While the page's work runs its cancel button is off (True disables it).</summary>
        Public Sub DisabledControls(ByVal disabled As Boolean)
            CancelEnabled = Not disabled
        End Sub

        ''' <summary>The work event under the source site page's name.</summary>
        Public Event DoWork(ByVal sender As Object, ByVal e As MetadataExportPages.StatusWorkEventArgs)

        Private Sub OnDoWork(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent DoWork(sender, New MetadataExportPages.StatusWorkEventArgs(e.Key))
        End Sub

    End Class

End Namespace
