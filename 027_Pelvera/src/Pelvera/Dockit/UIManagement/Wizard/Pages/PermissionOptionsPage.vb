' Shows and edits the permission-mapping choices stored in a TaskSettings object, as one wizard
' page. UpdateView copies the stored PermissionsMappingOptions into the radio buttons and the
' profile list. Update writes the buttons back. The CheckedChanged handlers enable the dependent
' panels and mark the page dirty. When no permissions template name is set, the whole body is
' disabled and NTFS migration is forced off. The profile list always starts with a default entry
' at index 0, which both directions treat as no profile.
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.Importing.PermissionsMapper.SPListImport
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class PermissionOptionsPage
    Inherits Pelvera.DocKIT.Controls.Page

    ''' <summary>
    ''' Settings object passed to the constructor; UpdateView reads it and Update writes it, so the
    ''' page keeps no copy of the options itself.
    ''' </summary>
    Private m_TaskSettings As TaskSettings

    Public Sub New(ByVal taskSettings As TaskSettings)
        ' This call is required by the Windows Form Designer.
        m_TaskSettings = taskSettings
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        Try
            ' The lock on this page's handle is released in Finally with IntPtr.Zero, so it is
            ' undone even if loading the options throws.
            GridView.LockWindowUpdate(Me.Handle)
            If (String.IsNullOrEmpty(m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName)) Then
                pnlBody.Enabled = False
            Else
                pnlBody.Enabled = True
            End If
            If (pnlBody.Enabled) Then
                ' Rebuilding the list resets the selection to the default entry; only the As
                ' source plus Share path below restores a stored profile.
                LoadProfiles()
                If (m_TaskSettings.PermissionsMappingOptions.GrantUserPermissions = GrantPermissionsOption.GrantPermissionsToSourceUsers) Then
                    optYes.Checked = True
                Else
                    ' Any stored value other than granting to source users shows as No.
                    optNo.Checked = True
                End If
                If (m_TaskSettings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.ReplaceExistingPermissionsWithSource) Then
                    optReplace.Checked = True
                ElseIf (m_TaskSettings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.MergeWithExistingPermissions) Then
                    OptMerge.Checked = True
                Else
                    ' Values other than Replace or Merge fall through to Skip.
                    optSkip.Checked = True
                End If
                ' Setting Checked raises CheckedChanged when the value changes, so the handlers
                ' below also enable or disable the dependent panels to match what is loaded here.
                If (m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.DoNoMigrateNTFSPermission) Then
                    optDonotMigrate.Checked = True
                Else
                    optMigrate.Checked = True
                    If (m_TaskSettings.PermissionsMappingOptions.AssignmentOption = AssignmentOption.AsSource) Then
                        optAsSource.Checked = True
                        If (m_TaskSettings.PermissionsMappingOptions.SharePermissionsOptions = SharePermissionsOptions.Ntfs) Then
                            optAssignNTFS.Checked = True
                        Else
                            optAssignShare.Checked = True
                            ' With profiles A and B the list is default, A, B; a stored "B"
                            ' selects index 2, an empty name selects 0, and a name no longer in
                            ' the list gives -1, leaving nothing selected.
                            ProfileList.SelectedIndex = IIf(String.IsNullOrEmpty(m_TaskSettings.PermissionsMappingOptions.Profile), 0, ProfileList.FindStringExact(m_TaskSettings.PermissionsMappingOptions.Profile))
                        End If
                    Else : optConsolidate.Checked = True
                    End If
                End If
            Else
                optDonotMigrate.Checked = True
            End If
        Catch ex As Exception
            ' Errors are only logged with the exception message, and the controls keep whatever
            ' state they had reached.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(EncodedStrings.LogSourceText(), EncodedStrings.LogContextText(), ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
    ''' <summary>
    ''' Adds no checks of its own, so the result is whatever the base page decides.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If (Not MyBase.DoesPageContainValidData()) Then
            Return False
        End If
        Return True
    End Function
   
    ''' <summary>
    ''' With the body disabled, only the NTFS option is written, set to no migration; choosing
    ''' Consolidated leaves SharePermissionsOptions and Profile at their earlier values.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        If (pnlBody.Enabled) Then
            If (optYes.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.GrantUserPermissions = GrantPermissionsOption.GrantPermissionsToSourceUsers
            Else : m_TaskSettings.PermissionsMappingOptions.GrantUserPermissions = GrantPermissionsOption.DonotGrantPermissions
            End If
            ' If none of the three buttons is checked, the stored option is left unchanged.
            If (optSkip.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.SkipExistingPermissions
            ElseIf (OptMerge.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.MergeWithExistingPermissions
            ElseIf (optReplace.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.ReplaceExistingPermissionsWithSource
            End If
            If (optDonotMigrate.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.DoNoMigrateNTFSPermission
            Else
                m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.MigrateNTFSPermissionFromSourceToDestinationRootFolder
            End If
            If (optAsSource.Checked) Then
                m_TaskSettings.PermissionsMappingOptions.AssignmentOption = AssignmentOption.AsSource
                If (optAssignNTFS.Checked = True) Then
                    m_TaskSettings.PermissionsMappingOptions.SharePermissionsOptions = SharePermissionsOptions.Ntfs ' sharePermissionsOptions is used for NTFS Permissions as well here
                Else : m_TaskSettings.PermissionsMappingOptions.SharePermissionsOptions = SharePermissionsOptions.Share
                    ' Index 0 is the default entry and -1 means no selection; both store an empty
                    ' profile name, which UpdateView maps back to index 0.
                    If (ProfileList.SelectedIndex > 0) Then
                        m_TaskSettings.PermissionsMappingOptions.Profile = ProfileList.SelectedItem.ToString
                    Else : m_TaskSettings.PermissionsMappingOptions.Profile = ""
                    End If
                End If
            Else : m_TaskSettings.PermissionsMappingOptions.AssignmentOption = AssignmentOption.Consolidated
            End If
        Else : m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.DoNoMigrateNTFSPermission
        End If

    End Sub

    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        ' The dialog is modal and disposed before the list is rebuilt, so profile changes made in
        ' it show at once, with the selection reset to the default entry.
        Dim dlg As New ProfileManagerDialog
        dlg.ShowDialog(Me)
        dlg.Dispose()
        LoadProfiles()
    End Sub
    Private Sub LoadProfiles()
        ' The default entry must be added first so that index 0 means no profile for both
        ' UpdateView and Update.
        ProfileList.Items.Clear()
        ProfileList.Items.Add(EncodedStrings.DefaultProfileText())
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
        ProfileList.SelectedIndex = 0
    End Sub

    Private Sub optAssignNTFS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAssignShare.CheckedChanged, optAssignNTFS.CheckedChanged
        ' The credentials panel is usable only while Share is chosen, the same case in which
        ' Update reads the profile list.
        pnlCredentials.Enabled = optAssignShare.Checked
        IsDirty = True
    End Sub

  
    Private Sub optDonotMigrate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMigrate.CheckedChanged, optDonotMigrate.CheckedChanged
        ' The options, add and duplicate-handling groups only apply when NTFS permissions are
        ' being migrated.
        pnlOptions.Enabled = optMigrate.Checked
        pnlAdd.Enabled = optMigrate.Checked()
        GrpduplicateOption.Enabled = optMigrate.Checked()
        IsDirty = True
    End Sub

    Private Sub optAsSource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAsSource.CheckedChanged, optConsolidate.CheckedChanged
        ' The Share and NTFS choice is only available for As source assignment, since Update
        ' ignores it for Consolidated.
        pnlShare.Enabled = optAsSource.Checked
        IsDirty = True
    End Sub

    Private Sub optAssignShare_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAssignShare.CheckedChanged, optAssignNTFS.CheckedChanged
        pnlCredentials.Enabled = optAssignShare.Checked
        IsDirty = True
    End Sub

    Private Sub optSkip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSkip.CheckedChanged, optReplace.CheckedChanged, OptMerge.CheckedChanged
        ' Only marks the page dirty, because these three choices enable no other controls.
        IsDirty = True
    End Sub
End Class
End Namespace
