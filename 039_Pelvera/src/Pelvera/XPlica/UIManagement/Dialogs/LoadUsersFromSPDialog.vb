' Collects a SharePoint URL, an authentication choice and a credential profile, and hands them to
' the caller through read-only properties once the dialog closes. On load the profile list is
' filled and the first authentication option is selected, which triggers the combo handler that
' enables or disables the profile controls. The OK handler checks the URL, then maps the combo
' index to an authentication mode and an STS provider, and resolves a credential from the chosen
' profile only for the Azure provider. A status updater's ProcessStart event is handled
' separately: it toggles a marquee per process name and, for the connecting step, connects to the
' entered URL.
Imports System.Security.Permissions
Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging
Imports System.Web.HttpUtility
Imports Pelvera.Windows.Application.UI
Imports Microsoft.Win32

Imports Pelvera.XPlica
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Metadata
Imports Pelvera.XPlica.Exporting

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' Represents the dialog box that loads users from SharePoint.
''' </summary>
''' <remarks></remarks>
Public Class LoadUsersFromSPDialog
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Dim _connectProcessError As String
    ''' <summary>
    ''' Starts as the process's default credentials; OK replaces it only when the provider is Azure,
    ''' so choosing index 3 keeps whatever value it already had.
    ''' </summary>
    Private _credential As Net.ICredentials = Net.CredentialCache.DefaultCredentials
    Private _provider As StsProvider = StsProvider.Azure
    Private _authMode As SPAuthenticationMode = SPAuthenticationMode.AutoDetect

    Private _loadSourceUsers As Boolean
    Private _loadSPUsers As Boolean
    Private _loadSourcepermissions As Boolean
    Private _loadSPpermissions As Boolean

    Private _UsersList As New List(Of String)
    Private _sourceUsersList As New List(Of String)
    Private _sourceSecurityGroupList As New List(Of String)
    Private _sourceSharePointGroupList As New List(Of String)
    Private _sourceDistributionList As New List(Of String)

    Private _defaultPermissionsList As New List(Of String)
    Private _customPermissionsList As New List(Of String)

    Private processindex As Integer
    Private processcount As Integer
    Private percentcomplete As Integer

    ''' <summary>
    ''' Both flags default to False when the caller omits them.
    ''' </summary>
    Public Sub New(Optional ByVal loadSPusers As Boolean = False, Optional ByVal loadSPPermissions As Boolean = False)

        InitializeComponent()
        _loadSPUsers = loadSPusers
        _loadSPpermissions = loadSPPermissions
    End Sub

    ''' <summary>
    ''' Returns the text exactly as typed, with no trimming, although the OK handler checks the
    ''' trimmed text.
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return SharePointURLTextBox.Text
        End Get
    End Property

    Public ReadOnly Property Provider() As StsProvider
        Get
            Return _provider
        End Get
    End Property
    Public ReadOnly Property Credentials() As Net.ICredentials
        Get
            Return _credential
        End Get
    End Property

    Public ReadOnly Property AuthenticationMode() As SPAuthenticationMode
        Get
            Return _authMode
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' A URL of spaces only trims to empty and is rejected here; setting DialogResult to
            ' None keeps the form open so the user can correct the entry.
            If (String.IsNullOrEmpty(SharePointURLTextBox.Text.Trim)) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                MessageBox.Show("Please enter the site collection or My site url.", "Load users from SharePoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Defaults are reset on every click, so an Office365 provider chosen on an earlier
            ' attempt does not carry into a later one; an index outside 0 to 3, such as -1, leaves
            ' AutoDetect with Azure.
            _authMode = SPAuthenticationMode.AutoDetect
            _provider = StsProvider.Azure
            Select Case AuthenticationCombo.SelectedIndex
                Case 0
                    _authMode = SPAuthenticationMode.AutoDetect
                Case 1
                    _authMode = SPAuthenticationMode.OnlineSingleSignOn
                Case 2
                    _authMode = SPAuthenticationMode.OnlineMultiFactor
                Case 3
                    _authMode = SPAuthenticationMode.Online
                    _provider = StsProvider.Office365
            End Select

            ' Indexes 0 to 2 keep the Azure provider and take the credential for the profile name
            ' shown in ProfileList, for example "Current user".
            If _provider = StsProvider.Azure Then _credential = ProfileManagerBase.GetNetworkCredential(ProfileList.Text)

        Catch ex As Exception
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            MessageBox.Show(ex.Message, "Load users from SharePoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
        End Try
    End Sub
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' Only these three process names are handled; any other name falls through and does
        ' nothing.
        Select Case e.ProcessName

            Case Labels.ReadingData
                Try
                    processStatusUpdater.MarqueeStyle = True

                Catch ex As RequestManagerException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
                Catch ex As ApplicationException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
                Catch ex As Exception
                    _connectProcessError = ex.Message
                Finally
                    ' The Finally block clears the marquee whether or not the try block threw.
                    processStatusUpdater.MarqueeStyle = False
                End Try

            Case Labels.RetrievingItems

                Try
                    processStatusUpdater.MarqueeStyle = True

                Catch ex As RequestManagerException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
                Catch ex As ApplicationException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
                Catch ex As Exception
                    _connectProcessError = ex.Message
                Finally
                    processStatusUpdater.MarqueeStyle = False

                End Try


            Case Labels.Connecting
                Try
                    processStatusUpdater.MarqueeStyle = True

                    Dim _user As String = ""
                    ' Connects with the trimmed URL and an empty user name.
                    _requestManager.Connect(SharePointURLTextBox.Text.Trim, _user, Nothing)

                Catch ex As Exception
                    ' On a failed connection the dialog stays open, and the error is shown and
                    ' logged.
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    MessageBox.Show(ex.Message, "Document Set", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(General.Settings.PluginName, "Load users from SharePoint", ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try

        End Select

    End Sub
    ''' <summary>
    ''' Profiles are loaded before the combo index is set, so setting index 0 raises
    ''' SelectedIndexChanged while the list is already filled and re-enables the profile controls.
    ''' </summary>
    Private Sub LoadFromSP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadProfiles()
        AuthenticationCombo.SelectedIndex = 0
    End Sub

    Private Sub LoadProfiles()
        ProfileList.Items.Clear()
        ' "Current user" is always entry 0 and is selected after every reload, ahead of the stored
        ' profiles.
        ProfileList.Items.Add("Current user")
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        ProfileList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The list is reloaded after the profile manager closes so that added or removed profiles
    ''' appear; any earlier selection is lost and goes back to "Current user".
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim dlg As New ProfileManagerDialog
        dlg.ShowDialog(Me)
        LoadProfiles()
    End Sub

    Private Sub AuthenticationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationCombo.SelectedIndexChanged
        ' Index 3 maps to the Office365 provider, which never reads a profile, so the profile
        ' controls are disabled for it.
        If AuthenticationCombo.SelectedIndex = 3 Then
            ProfileList.Enabled = False
            cmdBrowse.Enabled = False
            Label1.Enabled = False
        Else
            ProfileList.Enabled = True
            cmdBrowse.Enabled = True
            Label1.Enabled = True
        End If

    End Sub
End Class
End Namespace
