' Collects a SharePoint site URL, an authentication mode and credentials, and exposes them through
' read-only properties once the user confirms. The constructor picks the window and banner wording
' for a file import or a metadata import. On load, the profile list is filled from the stored
' profile names. Clicking OK validates the URL and turns the chosen mode and profile into the
' provider and credential values the caller reads afterwards; on any failure the dialog stays
' open.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard

Namespace SharePointConnection
Public Class SharePointConnectDialog

    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)

    Private m_aclHelper As AppEnvironmentHost.AclHelper = New AppEnvironmentHost.AclHelper()

    Private m_sourcePath As String

    Private m_url As String

    ''' <summary>
    ''' Stays at the current user's default credentials unless OK is clicked with a non-LiveId mode,
    ''' which replaces it with the selected profile's credentials.
    ''' </summary>
    Private m_credentials As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials

    Private m_provider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None

    Private m_SPAuthenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Windows

    Public Sub New(Optional ByVal blnImportFile As Boolean = False, Optional ByVal blnImportContent As Boolean = False)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If blnImportFile Then
            Me.Text = UiText.SharePointAuthenticationTextForImportFile()
            Me.BannerLabel.Text = UiText.SharePointAuthenticationBannerForImportFile()
        Else
            Me.Text = UiText.SharePointAuthenticationTextForImportMetadata()
            Me.BannerLabel.Text = UiText.SharePointAuthenticationBannerForImportMetadata()
        End If

        ' Starts the dialog on the first authentication entry, which also runs the
        ' SelectedIndexChanged handler and enables the profile controls.
        Me.AuthenticationComboBox.SelectedIndex = 0
    End Sub

    Public ReadOnly Property Provider() As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
        Get
            Return Me.m_provider
        End Get
    End Property

    Public ReadOnly Property Credentials() As System.Net.ICredentials
        Get
            Return Me.m_credentials
        End Get
    End Property

    Public ReadOnly Property AuthenticationMode() As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
        Get
            Return Me.m_SPAuthenticationMode
        End Get
    End Property

    Public ReadOnly Property URL() As String
        Get
            Return Me.m_url
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            ' A URL made only of spaces counts as missing, and the trimmed form is the one stored.
            If String.IsNullOrEmpty(Me.SharePointURLTextBox.Text.Trim()) Then
                ' Clearing DialogResult stops the form from closing, so the user can correct the
                ' URL.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                MessageBox.Show(UiText.SharePointURLRequired(), UiText.ErrorTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Me.m_url = Me.SharePointURLTextBox.Text.Trim()
                ' The combo index is stored directly as the enum value, so the combo items must
                ' stay in the same order as the SPAuthenticationMode values.
                Me.m_SPAuthenticationMode = Me.AuthenticationComboBox.SelectedIndex
                If Me.m_SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.LiveId Then
                    Me.m_provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.LiveId
                Else
                    Me.m_provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None
                End If
                ' For LiveId the credentials are left unchanged, so the caller gets the default
                ' credentials or whatever an earlier OK click stored.
                If Me.m_provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None Then
                    Me.m_credentials = AppEnvironmentHost.ProfileHelper.GetProfileCredentials(Me.ProfileList.Text)
                End If
            End If

        Catch ex As Exception
            ' Keeps the dialog open after any error and logs the message along with showing it.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            MessageBox.Show(ex.Message, UiText.ErrorTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ValidatingUserInput(), UiText.ValidationErrorCode(), ex.Message)
        End Try
    End Sub

    Private Sub frmSharePointAuthentication_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadUserProfiles()
    End Sub

    Private Sub LoadUserProfiles()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.Add(UiText.NoneProfile())
        Me.ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetProfileNames(False))
        ' Selects the leading "none" entry, so a profile only takes effect when the user picks
        ' one.
        Me.ProfileList.SelectedIndex = 0
    End Sub

    Private Sub OnBrowseClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Using profileManager As CredentialManagerForm = New CredentialManagerForm()
            profileManager.ShowDialog(Me)
        End Using
        ' Rebuilds the list so changes made in the credential manager show up; this also resets
        ' the selection to the first entry.
        LoadUserProfiles()
    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ' Selecting the fourth authentication entry disables profile selection and the credential
        ' manager button; any other entry enables them again.
        If (Me.AuthenticationComboBox.SelectedIndex = 3) Then
            Me.ProfileList.Enabled = False
            Me.cmdBrowse.Enabled = False
        Else
            Me.ProfileList.Enabled = True
            Me.cmdBrowse.Enabled = True
        End If
    End Sub
End Class
End Namespace
