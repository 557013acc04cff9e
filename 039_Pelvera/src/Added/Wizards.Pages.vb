' The task wizard's pages that its navigators create and no file holds, written from their callers (the navigators,
' the pages after them and the task settings they fill): plain Windows Forms pages on the pages' base (FormView).
'  - CrendentialView (default task): the source and destination site addresses and the account of each; Save connects
'    both webs (032's HttpRequestManager) and hands them to the navigator, whose later pages read them.
'  - SourceUrlView, DestinationUrlView (default task, optional steps): one site's address; the navigator resets the
'    destination page when the source changes.
'  - CredentialSettingsView (batch and bulk tasks), BulkCredentialsView (bulk task): the account of the source and of the
'    destination site (the sites themselves come from the batch file); Save hands the navigator the request managers.
'  - BulkWebPartsView (bulk task): whether the web parts are included (BulkWebParts.option).
' The pages' texts are placeholders (each its own name), as the other pages' string tables.
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views

    ''' <summary>The account of one site: the signed-in user, or a user name with its password.</summary>
    Friend Class SiteAccountPanel
        Inherits GroupBox

        Friend ReadOnly UrlTextBox As New TextBox With {.Name = NameOf(UrlTextBox), .Dock = DockStyle.Top}
        Friend ReadOnly CurrentUserCheckBox As New CheckBox With {.Name = NameOf(CurrentUserCheckBox), .Text = NameOf(CurrentUserCheckBox), .Dock = DockStyle.Top, .Checked = True}
        Friend ReadOnly UserNameTextBox As New TextBox With {.Name = NameOf(UserNameTextBox), .Dock = DockStyle.Top, .Enabled = False}
        Friend ReadOnly PasswordTextBox As New TextBox With {.Name = NameOf(PasswordTextBox), .Dock = DockStyle.Top, .UseSystemPasswordChar = True, .Enabled = False}

        Friend Sub New(ByVal caption As String, ByVal showUrl As Boolean)
            Text = caption
            Dock = DockStyle.Top
            Height = If(showUrl, 130, 105)
            Controls.Add(PasswordTextBox)
            Controls.Add(UserNameTextBox)
            Controls.Add(CurrentUserCheckBox)
            If showUrl Then Controls.Add(UrlTextBox)
            AddHandler CurrentUserCheckBox.CheckedChanged, Sub(sender, e)
                                                                UserNameTextBox.Enabled = Not CurrentUserCheckBox.Checked
                                                                PasswordTextBox.Enabled = Not CurrentUserCheckBox.Checked
                                                            End Sub
        End Sub

        ''' <summary>What the password box shows for an account kept as a stored profile (as the batch task page's
        ''' WindowsTaskPassword): left so, the account keeps its stored password.</summary>
        Private Const StoredPassword As String = NameOf(StoredPassword)

        Friend Sub LoadFrom(ByVal site As SiteDetails)
            UrlTextBox.Text = site.URL
            CurrentUserCheckBox.Checked = site.UseCurrentlyLoggedOnUser
            UserNameTextBox.Text = site.UserContextName
            If Not site.UseCurrentlyLoggedOnUser AndAlso Pelvera.DMS.ProfileManagerBase.IsProfileExists(site.UserContextName) Then PasswordTextBox.Text = StoredPassword
        End Sub

        Friend Sub SaveTo(ByVal site As SiteDetails, ByVal withUrl As Boolean)
            If withUrl Then site.URL = UrlTextBox.Text.Trim()
            site.UseCurrentlyLoggedOnUser = CurrentUserCheckBox.Checked
            site.UserContextName = If(CurrentUserCheckBox.Checked, Environment.UserDomainName & "\" & Environment.UserName, UserNameTextBox.Text.Trim())
            ' A typed account is kept as a stored profile with its password (as the task settings pages keep theirs): those
            ' pages list the stored profiles and keep the one the task names, and a scheduled run reads the account from it.
            ' A password box left as loaded keeps the stored password.
            site.SaveCredential = Not CurrentUserCheckBox.Checked AndAlso site.UserContextName.Length > 0
            If site.SaveCredential AndAlso PasswordTextBox.Text <> StoredPassword Then
                Pelvera.DMS.ProfileManagerBase.LazyAddProfile(site.UserContextName, PasswordTextBox.Text)
                Pelvera.DMS.ProfileManagerBase.CommitLazyAdd()
            End If
        End Sub

        ''' <summary>The credentials of the account (the signed-in user's, or the user name's with its password).</summary>
        Friend Function GetCredentials() As ICredentials
            If CurrentUserCheckBox.Checked Then Return CredentialCache.DefaultNetworkCredentials
            Dim userName As String = UserNameTextBox.Text.Trim()
            If PasswordTextBox.Text = StoredPassword Then Return Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(userName)
            Dim domain As String = String.Empty
            Dim separator As Integer = userName.IndexOf("\"c)
            If separator > 0 Then
                domain = userName.Substring(0, separator)
                userName = userName.Substring(separator + 1)
            End If
            Return New NetworkCredential(userName, PasswordTextBox.Text, domain)
        End Function

        ''' <summary>The request manager that reaches the site with the account.</summary>
        Friend Function CreateRequestManager(ByVal site As SiteDetails, ByVal owner As Form) As HttpRequestManager
            Return New HttpRequestManager(GetCredentials(), RequestParityProvider.GetRequestParity(), site.AuthenticationMode, site.Provider, owner)
        End Function

    End Class

    ''' <summary>What the pages of this file share: the navigator's buttons as the other pages offer them.</summary>
    Friend MustInherit Class TaskPageView
        Inherits FormView
        Implements IWizardViewTransition

        Protected ReadOnly _taskSettings As TaskSettings

        Protected Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            _taskSettings = settings
        End Sub

        ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
            End Get
        End Property

        ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>Shows the message beside the control and keeps the page.</summary>
        Protected Function Reject(ByVal targetControl As Control, ByVal message As String) As Boolean
            ShowErrorMessage(targetControl, message, Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Function

    End Class

    Friend Class CrendentialView
        Inherits TaskPageView

        Private ReadOnly _source As New SiteAccountPanel(NameOf(_source), True)
        Private ReadOnly _destination As New SiteAccountPanel(NameOf(_destination), True)

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            Title = NameOf(CrendentialView)
            Controls.Add(_destination)
            Controls.Add(_source)
        End Sub

        Public Overrides Sub Load()
            _source.LoadFrom(_taskSettings.SourceSite)
            _destination.LoadFrom(_taskSettings.DestinationSite)
            MyBase.Load()
        End Sub

        Public Overrides Function Validate() As Boolean
            If _source.UrlTextBox.Text.Trim().Length = 0 Then Return Reject(_source.UrlTextBox, NameOf(_source))
            If _destination.UrlTextBox.Text.Trim().Length = 0 Then Return Reject(_destination.UrlTextBox, NameOf(_destination))
            Return MyBase.Validate()
        End Function

        ''' <summary>Keeps both sites and their accounts and hands the navigator the two webs it connected to (SPWeb).</summary>
        Public Overrides Sub Save()
            _source.SaveTo(_taskSettings.SourceSite, True)
            _destination.SaveTo(_taskSettings.DestinationSite, True)
            With CType(Navigator, Navigators.DefaultTaskNavigator)
                .SourceWeb = _source.CreateRequestManager(_taskSettings.SourceSite, FindForm()).Connect(_taskSettings.SourceSite.URL)
                .DestinationWeb = _destination.CreateRequestManager(_taskSettings.DestinationSite, FindForm()).Connect(_taskSettings.DestinationSite.URL)
            End With
            MyBase.Save()
        End Sub

    End Class

    ''' <summary>One site's address (the source, or the destination).</summary>
    Friend Class SiteUrlView
        Inherits TaskPageView
        Implements ITaskView

        Private ReadOnly _urlTextBox As New TextBox With {.Name = NameOf(_urlTextBox), .Dock = DockStyle.Top}
        Private ReadOnly _site As SiteDetails

        Protected Sub New(ByVal viewName As String, ByVal settings As TaskSettings, ByVal site As SiteDetails)
            MyBase.New(viewName, settings)
            _site = site
            Controls.Add(_urlTextBox)
            AddHandler _urlTextBox.TextChanged, Sub(sender, e) IsDirty = True
        End Sub

        Public Overrides Sub Load()
            _urlTextBox.Text = _site.URL
            MyBase.Load()
        End Sub

        Public Overrides Function Validate() As Boolean
            If _urlTextBox.Text.Trim().Length = 0 Then Return Reject(_urlTextBox, ViewName)
            Return MyBase.Validate()
        End Function

        Public Overrides Sub Save()
            _site.URL = _urlTextBox.Text.Trim()
            MyBase.Save()
        End Sub

        ''' <summary>Clears the address (the source changed, so the destination chosen for it is stale).</summary>
        Public Sub Reset() Implements ITaskView.Reset
            _urlTextBox.Text = String.Empty
            _site.URL = String.Empty
        End Sub

    End Class

    Friend Class SourceUrlView
        Inherits SiteUrlView

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings, settings.SourceSite)
            Title = NameOf(SourceUrlView)
        End Sub
    End Class

    Friend Class DestinationUrlView
        Inherits SiteUrlView

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings, settings.DestinationSite)
            Title = NameOf(DestinationUrlView)
        End Sub
    End Class

    ''' <summary>The accounts of the source and destination sites of a batch or bulk task.</summary>
    Friend Class CredentialSettingsView
        Inherits TaskPageView

        Private ReadOnly _source As New SiteAccountPanel(NameOf(_source), False)
        Private ReadOnly _destination As New SiteAccountPanel(NameOf(_destination), False)

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            Title = NameOf(CredentialSettingsView)
            Controls.Add(_destination)
            Controls.Add(_source)
        End Sub

        Public Overrides Sub Load()
            _source.LoadFrom(_taskSettings.SourceSite)
            _destination.LoadFrom(_taskSettings.DestinationSite)
            MyBase.Load()
        End Sub

        Public Overrides Function Validate() As Boolean
            If Not _source.CurrentUserCheckBox.Checked AndAlso _source.UserNameTextBox.Text.Trim().Length = 0 Then Return Reject(_source.UserNameTextBox, NameOf(_source))
            If Not _destination.CurrentUserCheckBox.Checked AndAlso _destination.UserNameTextBox.Text.Trim().Length = 0 Then Return Reject(_destination.UserNameTextBox, NameOf(_destination))
            Return MyBase.Validate()
        End Function

        ''' <summary>Keeps both accounts and hands the navigator a request manager for each site.</summary>
        Public Overrides Sub Save()
            _source.SaveTo(_taskSettings.SourceSite, False)
            _destination.SaveTo(_taskSettings.DestinationSite, False)
            Dim sourceWeb As New ServiceAccessor(_taskSettings.SourceSite.URL, _source.CreateRequestManager(_taskSettings.SourceSite, FindForm()))
            Dim destinationWeb As New ServiceAccessor(_taskSettings.DestinationSite.URL, _destination.CreateRequestManager(_taskSettings.DestinationSite, FindForm()))
            If TypeOf Navigator Is Navigators.BulkTaskNavigator Then
                CType(Navigator, Navigators.BulkTaskNavigator).SourceWeb = sourceWeb
                CType(Navigator, Navigators.BulkTaskNavigator).DestinationWeb = destinationWeb
            ElseIf TypeOf Navigator Is Navigators.BatchTaskNavigator Then
                CType(Navigator, Navigators.BatchTaskNavigator).SourceWeb = sourceWeb
                CType(Navigator, Navigators.BatchTaskNavigator).DestinationWeb = destinationWeb
            End If
            MyBase.Save()
        End Sub

    End Class

    ''' <summary>The accounts of a bulk task's sites (its first page).</summary>
    Friend Class BulkCredentialsView
        Inherits CredentialSettingsView

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            Title = NameOf(BulkCredentialsView)
        End Sub
    End Class

    ''' <summary>Whether a bulk task takes the web parts along.</summary>
    Friend Class BulkWebPartsView
        Inherits TaskPageView

        Private ReadOnly _includeRadio As New RadioButton With {.Name = NameOf(_includeRadio), .Text = NameOf(_includeRadio), .Dock = DockStyle.Top}
        Private ReadOnly _ignoreRadio As New RadioButton With {.Name = NameOf(_ignoreRadio), .Text = NameOf(_ignoreRadio), .Dock = DockStyle.Top}

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName, settings)
            Title = NameOf(BulkWebPartsView)
            Controls.Add(_ignoreRadio)
            Controls.Add(_includeRadio)
        End Sub

        Public Overrides Sub Load()
            _includeRadio.Checked = _taskSettings.BulkWebParts.option = BulkWebParts.WebPartOption.Include
            _ignoreRadio.Checked = Not _includeRadio.Checked
            MyBase.Load()
        End Sub

        Public Overrides Sub Save()
            _taskSettings.BulkWebParts.option = If(_includeRadio.Checked, BulkWebParts.WebPartOption.Include, BulkWebParts.WebPartOption.Ignore)
            MyBase.Save()
        End Sub

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>A site of a batch or bulk task as the wizard's pages reach it: its address (empty where the batch file
    ''' names the sites) and the request manager (with its credentials) that reaches it.</summary>
    Public Class ServiceAccessor
        Implements Pelvera.SharePoint.Remoting.IServiceAccessor

        Private ReadOnly _url As String
        Private ReadOnly _requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

        Public Sub New(ByVal url As String, ByVal requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager)
            _url = url
            _requestManager = requestManager
        End Sub

        Public ReadOnly Property Url() As String Implements Pelvera.SharePoint.Remoting.IServiceAccessor.Url
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property RequestManager() As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager Implements Pelvera.SharePoint.Remoting.IServiceAccessor.RequestManager
            Get
                Return _requestManager
            End Get
        End Property
    End Class

End Namespace
