' Shows and edits a content source's permission settings: share or NTFS permission assignment, the
' level that share permissions apply at, whether permissions are added, and which credential
' profile is used. The Load handler copies each setting into radio buttons and the profile list,
' and the OK handler writes the controls back into the same settings object. The profile list is
' rebuilt from stored credential profiles on load and after the credential manager closes, so it
' must be filled before the saved profile name can be selected.
Imports System.Net
Imports Pelvera.DocKIT
Namespace SharePointConnection
Partial Public Class PermissionsForm

    Private m_Mapper As ImportModel.ContentSource
    Private m_Credentials As System.Net.ICredentials

    Private Sub cmbOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAssignShare.CheckedChanged, optAssignNTFS.CheckedChanged
        ' The level options only matter for share permissions, so the panel is enabled only while
        ' optAssignShare is checked; handling both buttons keeps it in step whichever one changes.
        pnlOption.Enabled = optAssignShare.Checked
    End Sub

    Public Sub New(ByVal oMapper As ImportModel.ContentSource)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Mapper = oMapper

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmQuotaThreshold_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load default value
        If (m_Mapper.GetSettings().GetSharePermissionsOption() = SharePermissionsOptions.AssignNTFSPermissions) Then
            optAssignNTFS.Checked = True
        Else
            optAssignShare.Checked = True
            ' The level is read only under share permissions, so under NTFS neither level button
            ' is set here.
            If (m_Mapper.GetSettings().GetShareAssignmentLevel() = SharePermissionAssignmentLevels.LibraryFolderLevel) Then
                optFolder.Checked = True
            Else
                optList.Checked = True
            End If
        End If

        If (m_Mapper.GetSettings().GetGrantPermissionsOption() = GrantPermissionsOption.AddPermissions) Then
            optAdd.Checked = True
        Else
            optDonotAdd.Checked = True
        End If

        LoadCredent()
        ' LoadCredent must run first so the saved name can be found; a name no longer in the list
        ' leaves nothing selected.
        If ProfileList.Items.Contains(m_Mapper.GetSettings().GetProfileName()) Then
            ProfileList.SelectedIndex = ProfileList.FindStringExact(m_Mapper.GetSettings().GetProfileName())
        Else
            ProfileList.SelectedIndex = -1
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Store Permissions Defintion            
        If (optAssignNTFS.Checked) Then
            m_Mapper.GetSettings().SetSharePermissionsOption(SharePermissionsOptions.AssignNTFSPermissions)
        Else
            m_Mapper.GetSettings().SetSharePermissionsOption(SharePermissionsOptions.AssignSharePermissions)

            ' The level is written only when share permissions are chosen, so under NTFS the
            ' stored level stays as it was.
            If optFolder.Checked Then
                m_Mapper.GetSettings().SetShareAssignmentLevel(SharePermissionAssignmentLevels.LibraryFolderLevel)
            Else
                m_Mapper.GetSettings().SetShareAssignmentLevel(SharePermissionAssignmentLevels.ListLevel)
            End If
        End If

        If optAdd.Checked Then
            m_Mapper.GetSettings().SetGrantPermissionsOption(GrantPermissionsOption.AddPermissions)
        Else
            m_Mapper.GetSettings().SetGrantPermissionsOption(GrantPermissionsOption.DoNotAddPermissions)
        End If

        ' The trimmed text is stored as typed or selected, so picking "(None)" saves that literal
        ' text.
        m_Mapper.GetSettings().SetProfileName(ProfileList.Text.Trim())
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Using fd As New CredentialManagerForm
            fd.ShowDialog(Me)
        End Using
        ' Rebuilding picks up profiles added or removed in the dialog, but clearing the list means
        ' the earlier selection is not restored here.
        Me.LoadCredent()
    End Sub

    Private Sub LoadCredent()
        ProfileList.Items.Clear()
        ' "(None)" always comes first, ahead of the stored profiles.
        ProfileList.Items.Add("(None)")
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetCredentialProfiles(False))
    End Sub
End Class
End Namespace
