' The destination site and the credential profiles as the other version's destination page (App/Filters/WebProfilePage)
' calls them, missing from the first commit and written from its calls; see Added/App.Filters.WebProfilePage.Members.vb
' for the joins (that file, with the page, waits on TaskWizardForm).
Namespace ImportModel

    ''' <summary>The task's destination site under the page's names (010's SiteDetails).</summary>
    Public Class WebConnectionProperties
        Private ReadOnly _task As ContentSource

        Public Sub New(ByVal task As ContentSource)
            _task = task
        End Sub

        Public ReadOnly Property ConnectingURL As String
            Get
                Return _task.Site.URL
            End Get
        End Property

        ''' <summary>The site's URL as the page verified it; empty (an edited task's URL not checked again) keeps it.</summary>
        Public Property RelativeURL As String
            Get
                Return _task.Site.URL
            End Get
            Set(ByVal value As String)
                If Not String.IsNullOrEmpty(value) Then _task.Site.URL = value
            End Set
        End Property

        Public Property StsProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Get
                Return _task.Site.Provider
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider)
                _task.Site.Provider = value
            End Set
        End Property

        Public Property AuthenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
            Get
                Return _task.Site.Authentication
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
                _task.Site.Authentication = value
            End Set
        End Property

        Public Property UseDefaultNetworkCredential As Boolean
            Get
                Return _task.Site.UseCurrentlyLoggedOnUser
            End Get
            Set(ByVal value As Boolean)
                _task.Site.UseCurrentlyLoggedOnUser = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return _task.Site.DomainUserName
            End Get
            Set(ByVal value As String)
                _task.Site.DomainUserName = value
            End Set
        End Property

        Public Property ImportCredentialsRequired As Boolean
            Get
                Return _task.Site.SaveCredentials
            End Get
            Set(ByVal value As Boolean)
                _task.Site.SaveCredentials = value
            End Set
        End Property

        Public Property ClaimsBasedAuthenticationCreated As Boolean
            Get
                Return _task.ClaimsBasedAuthenticationCreated
            End Get
            Set(ByVal value As Boolean)
                _task.ClaimsBasedAuthenticationCreated = value
            End Set
        End Property
    End Class

    Public Interface UserDefinitionTaskSettings
        ReadOnly Property WebProperties As WebConnectionProperties
    End Interface

    ''' <summary>The navigator holding the task, as the destination page reads it.</summary>
    Public Interface ImportTaskWizard
        Inherits ITaskSettingsReceiver
    End Interface

    Partial Public Interface ITaskSettingsOwner
        Inherits ImportTaskWizard
    End Interface

    Partial Public Class ContentSource
        Implements UserDefinitionTaskSettings

        Friend Property ClaimsBasedAuthenticationCreated As Boolean

        Private ReadOnly Property WebProperties As WebConnectionProperties Implements UserDefinitionTaskSettings.WebProperties
            Get
                Return New WebConnectionProperties(Me)
            End Get
        End Property
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ProfileHelper
        Public Shared Function ProfileExist(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Sub CreateProfile(ByVal profileName As String, ByVal password As String)
            AddProfile(profileName, password)
        End Sub

        Public Shared Function GetCredential(ByVal profileName As String) As System.Net.ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        Public Shared Function Profiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>Stores a new password for a stored profile (the profile stored again under its name).</summary>
        Public Shared Sub SetPassword(ByVal profileName As String, ByVal password As String)
            RemoveProfile(profileName)
            AddProfile(profileName, password)
        End Sub
    End Class

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>Splits DOMAIN\account into the account and the domain.</summary>
        Public Shared Sub ParseUserName(ByVal profileName As String, ByRef accountName As String, ByRef domain As String)
            Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(profileName, accountName, domain)
        End Sub

        ''' <summary>The name the site-activity pipe's address is formed with (as SsoDashboardForm forms it).</summary>
        Public Shared ReadOnly Property PipeName As String
            Get
                Return NameRules.PathRules.sgjZ0Z()
            End Get
        End Property
    End Class

End Namespace

Namespace ActivityExport

    Partial Public NotInheritable Class ClientIdentity
        ''' <summary>The connection's request parity for a negotiated sign-in (hidden: a placeholder, its own name).</summary>
        Public Shared Function GetNegotiateAuthenticationProxy() As String
            Return NameOf(GetNegotiateAuthenticationProxy)
        End Function
    End Class

End Namespace

Namespace My.Resources

    ''' <summary>The destination page's texts and names (not in the first commit): each returns its own name.</summary>
    Partial Friend NotInheritable Class Resource

        Friend Shared ReadOnly Property AuthenticationTypeCombo() As String
            Get
                Return NameOf(AuthenticationTypeCombo)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckingConnection() As String
            Get
                Return NameOf(CheckingConnection)
            End Get
        End Property

        Friend Shared ReadOnly Property ClaimsAuthentication() As String
            Get
                Return NameOf(ClaimsAuthentication)
            End Get
        End Property

        Friend Shared ReadOnly Property CmbURL() As String
            Get
                Return NameOf(CmbURL)
            End Get
        End Property

        Friend Shared ReadOnly Property DefFont() As String
            Get
                Return NameOf(DefFont)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptySPURIIsEmpty() As String
            Get
                Return NameOf(EmptySPURIIsEmpty)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSPUrlDefinition() As String
            Get
                Return NameOf(FrmSPUrlDefinition)
            End Get
        End Property

        Friend Shared ReadOnly Property HelpArgumentsPrefix() As String
            Get
                Return NameOf(HelpArgumentsPrefix)
            End Get
        End Property

        Friend Shared ReadOnly Property HelpArgumentsSuffix() As String
            Get
                Return NameOf(HelpArgumentsSuffix)
            End Get
        End Property

        Friend Shared ReadOnly Property HelpFileName() As String
            Get
                Return NameOf(HelpFileName)
            End Get
        End Property

        Friend Shared ReadOnly Property ImageTitle() As String
            Get
                Return NameOf(ImageTitle)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidUserFriendlydomainname() As String
            Get
                Return NameOf(InvalidUserFriendlydomainname)
            End Get
        End Property

        Friend Shared ReadOnly Property Label2() As String
            Get
                Return NameOf(Label2)
            End Get
        End Property

        Friend Shared ReadOnly Property Label2Text() As String
            Get
                Return NameOf(Label2Text)
            End Get
        End Property

        Friend Shared ReadOnly Property Label3() As String
            Get
                Return NameOf(Label3)
            End Get
        End Property

        Friend Shared ReadOnly Property Label3Text() As String
            Get
                Return NameOf(Label3Text)
            End Get
        End Property

        Friend Shared ReadOnly Property MembershipAuthentication() As String
            Get
                Return NameOf(MembershipAuthentication)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlineAuthentication() As String
            Get
                Return NameOf(OnlineAuthentication)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordLabel() As String
            Get
                Return NameOf(PasswordLabel)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordLabelText() As String
            Get
                Return NameOf(PasswordLabelText)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordTextBox() As String
            Get
                Return NameOf(PasswordTextBox)
            End Get
        End Property

        Friend Shared ReadOnly Property PnlURL() As String
            Get
                Return NameOf(PnlURL)
            End Get
        End Property

        Friend Shared ReadOnly Property ProfileList() As String
            Get
                Return NameOf(ProfileList)
            End Get
        End Property

        Friend Shared ReadOnly Property ProfileNameIsMandatory() As String
            Get
                Return NameOf(ProfileNameIsMandatory)
            End Get
        End Property

        Friend Shared ReadOnly Property SPSearchDescription() As String
            Get
                Return NameOf(SPSearchDescription)
            End Get
        End Property

        Friend Shared ReadOnly Property SPSearchURILbl() As String
            Get
                Return NameOf(SPSearchURILbl)
            End Get
        End Property

        Friend Shared ReadOnly Property SPSearchURILblText() As String
            Get
                Return NameOf(SPSearchURILblText)
            End Get
        End Property

        Friend Shared ReadOnly Property Seeititwouldbecreated() As String
            Get
                Return NameOf(Seeititwouldbecreated)
            End Get
        End Property

        Friend Shared ReadOnly Property VssuiCommonVdk() As String
            Get
                Return NameOf(VssuiCommonVdk) & " {0}"
            End Get
        End Property

        Friend Shared ReadOnly Property WindowsNTAuthentication() As String
            Get
                Return NameOf(WindowsNTAuthentication)
            End Get
        End Property

        Friend Shared ReadOnly Property btnProfileMng() As String
            Get
                Return NameOf(btnProfileMng)
            End Get
        End Property

        Friend Shared ReadOnly Property btnProfileMngText() As String
            Get
                Return NameOf(btnProfileMngText)
            End Get
        End Property

        Friend Shared ReadOnly Property claimsbasedauthapppooldoesnotexists() As String
            Get
                Return NameOf(claimsbasedauthapppooldoesnotexists)
            End Get
        End Property

        Friend Shared ReadOnly Property inthememtorycache() As String
            Get
                Return NameOf(inthememtorycache)
            End Get
        End Property

        Friend Shared ReadOnly Property lblUserName() As String
            Get
                Return NameOf(lblUserName)
            End Get
        End Property

        Friend Shared ReadOnly Property lblUserNameText() As String
            Get
                Return NameOf(lblUserNameText)
            End Get
        End Property

        Friend Shared ReadOnly Property pnlUserContext() As String
            Get
                Return NameOf(pnlUserContext)
            End Get
        End Property
    End Class

End Namespace
