' What App/Credentials/DatabaseSettingsPage (the second page of the page set PageSets/DocumentSourceWizard's
' ContactPageSet; its twin in the task wizard's MainTaskPage is App/Filters/WebProfilePage: a location, the default
' account or a stored profile with its password) calls under hashed names and no file holds, joined to what the twin
' reads and writes at the same places. Hashed names are kept as written (nothing decoded).
' - settings (ActivityExport.ProjectSettings: the page set, which holds the opened connection as MainTaskPage holds the
'   opened web) and its GetSite() = the site of the set's task (010 SiteDetails), whose four setters are the twin's
'   writes: location = URL, default account = UseCurrentlyLoggedOnUser, profile = DomainUserName, protected (password
'   kept in the profile store) = SaveCredentials; the page's half that sets settings (UpdateView) is in no file:
'   written here, with the profile list and the site's values shown;
' - GetWizardHost() = GetWizard(); the base's MarkChanged = SetDirty (as
'   App/Scheduling/CheckInOptionsPanel's); ClearValidationMark = the validation mark cleared; ChosenCredentials = the chosen account's
'   credentials (the default account's, or the profile's name and password), handed to the form as the twin hands
'   TaskWizardForm.Credential (App.Wizard.WizardForm.ChosenCredential = TaskWizardForm's Credential); LastConnectionMessage = the last connection
'   run's message (its error, else its warning);
' - ProfileStore: ProfileExists = ContainsUser, UpdateProfilePassword = UpdatePassword, StoreProfile =
'   AddUser, GetStoredProfileNames = GetUserNames (016's profile store);
' - DataConnections.DatabaseConnection: Create(source, credentials) creates it,
'   Open opens it: a source location that is no folder or file is refused (ApplicationException,
'   the page's warning); Pelvera.DocKIT.Importing.SourceLocation = the source (its location). The page never sets its
'   source (its half that would is in no file), so a run is refused with that warning.
Imports System.Runtime.CompilerServices

Namespace DataConnections

    Partial Public Class DatabaseConnection
        Implements IDisposable

        Private _source As Pelvera.DocKIT.Importing.SourceLocation
        Private _credentials As Net.ICredentials

        Public Shared Function Create(ByVal source As Pelvera.DocKIT.Importing.SourceLocation, ByVal credentials As Net.ICredentials) As DatabaseConnection
            Return New DatabaseConnection With {._source = source, ._credentials = credentials}
        End Function

        ''' <summary>Opens the connection: its source must be a folder or file that is there.</summary>
        Public Sub Open()
            Dim location As String = If(_source Is Nothing, String.Empty, _source.Location)
            If Not (System.IO.Directory.Exists(location) OrElse System.IO.File.Exists(location)) Then
                Throw New ApplicationException(location)
            End If
        End Sub

        Public ReadOnly Property Credentials As Net.ICredentials
            Get
                Return _credentials
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _source = Nothing
            _credentials = Nothing
        End Sub
    End Class

End Namespace

Namespace Pelvera.Dockit.Importing

    ''' <summary>An import's source location.</summary>
    Public Class SourceLocation
        Public Property Location As String = String.Empty
    End Class

End Namespace

Namespace App.Wizard

    ''' <summary>The wizard form a page hands the chosen account's credentials to.</summary>
    Public Interface WizardForm
        Property ChosenCredential As Net.ICredentials
    End Interface

End Namespace

Namespace TaskWizard

    Partial Friend Class TaskWizardForm
        Implements Global.App.Wizard.WizardForm

        Private Property ChosenCredential As Net.ICredentials Implements Global.App.Wizard.WizardForm.ChosenCredential
            Get
                Return Credential
            End Get
            Set(ByVal value As Net.ICredentials)
                Credential = value
            End Set
        End Property
    End Class

End Namespace

Namespace ReportData

    Partial Public Class WizardPageBase

        ''' <summary>Marks the page changed or unchanged (SetDirty).</summary>
        Protected Sub MarkChanged(ByVal value As Boolean)
            SetDirty(value)
        End Sub

    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class ProfileStore

        Public Shared Function ProfileExists(ByVal userName As String) As Boolean
            Return ContainsUser(userName)
        End Function

        Public Shared Function UpdateProfilePassword(ByVal userName As String, ByVal password As String) As Boolean
            Return UpdatePassword(userName, password)
        End Function

        Public Shared Function StoreProfile(ByVal userName As String, ByVal password As String) As Boolean
            Return AddUser(userName, password)
        End Function

        Public Shared Function GetStoredProfileNames() As String()
            Return GetUserNames()
        End Function

    End Class

End Namespace

Namespace App.Credentials

    Friend Module DatabaseSettingsSite

        ''' <summary>The site of the page set's task.</summary>
        <Extension()>
        Friend Function GetSite(ByVal settings As ActivityExport.ProjectSettings) As Pelvera.Dockit.Importing.Model.SiteDetails
            Return DirectCast(settings, SourceModels.WizardHost).GetContext().Task.Site
        End Function

        <Extension()>
        Friend Sub SetUrl(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails, ByVal location As String)
            site.URL = location
        End Sub

        <Extension()>
        Friend Sub SetUseDefaultAccount(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails, ByVal useDefault As Boolean)
            site.UseCurrentlyLoggedOnUser = useDefault
        End Sub

        <Extension()>
        Friend Sub SetDomainUserName(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails, ByVal profileName As String)
            site.DomainUserName = profileName
        End Sub

        <Extension()>
        Friend Sub SetSaveCredentials(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails, ByVal isProtected As Boolean)
            site.SaveCredentials = isProtected
        End Sub

    End Module

    Partial Friend Class DatabaseSettingsPage

        ''' <summary>The page set's site values: the default account or a profile, and the location.</summary>
        Public Overrides Sub UpdateView()
            MyBase.UpdateView()
            settings = CType(GetWizardHost(), ActivityExport.ProjectSettings)
            LoadProfiles()
            Dim site As Pelvera.Dockit.Importing.Model.SiteDetails = settings.GetSite()
            useDefaultRadioButton.Checked = site.UseCurrentlyLoggedOnUser
            useProfileRadioButton.Checked = Not site.UseCurrentlyLoggedOnUser
            SelectItem(ProfileComboBox, site.DomainUserName)
            ProtectCheckBox.Checked = site.SaveCredentials
            locationTextBox.Text = site.URL
        End Sub

        Private Function GetWizardHost() As SourceModels.WizardHost
            Return GetWizard()
        End Function

        ''' <summary>Clears the page's validation mark (a changed choice is checked again).</summary>
        Private Sub ClearValidationMark()
            ClearValidationError()
        End Sub

        ''' <summary>The chosen account's credentials: the default account's, or the profile's name and password.</summary>
        Private ReadOnly Property ChosenCredentials As Net.ICredentials
            Get
                If useDefaultRadioButton.Checked Then Return Net.CredentialCache.DefaultCredentials
                Return New Net.NetworkCredential(Trim(ProfileComboBox.Text), passwordTextBox.Text)
            End Get
        End Property

        ''' <summary>The last connection run's message: its error, else its warning.</summary>
        Private ReadOnly Property LastConnectionMessage As String
            Get
                If errorMessage <> String.Empty Then Return errorMessage
                Return warningMessage
            End Get
        End Property

    End Class

End Namespace
