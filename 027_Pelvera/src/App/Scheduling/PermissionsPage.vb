' Shows and edits the permission options of a migration task, all read from and written to the
' settings object's GetOptions(). UpdateView copies the stored options into radio buttons and the
' profile list, and Update writes the controls back, so the two methods must stay mirror images.
' If no destination path is set, the body panel is disabled and only the "do not migrate NTFS"
' choice is kept. The profile list always starts with a default entry at index 0, which stands for
' an empty profile name. The CheckedChanged handlers enable dependent panels and mark the page as
' dirty.
Imports System.ComponentModel
Imports Pelvera.DocKIT

Namespace App.Scheduling
Friend Class PermissionsPage
    ''' <summary>
    ''' Settings passed to the constructor; every read and write on this page goes through its
    ''' GetOptions().
    ''' </summary>
    Private taskSettings As App2.TaskSettings2

    Public Sub New(ByVal settings As App2.TaskSettings2)
        MyBase.new()
        taskSettings = settings

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        Try

            ' Redraw is suspended while many controls change; the Finally block releases it with
            ' IntPtr.Zero even when an exception is caught.
            Contracts.GridHelper.LockWindowUpdate(Me.Handle)

            ' A null or empty destination path disables the whole body, and only optDonotMigrate
            ' is set further down.
            If (String.IsNullOrEmpty(taskSettings.GetOptions().GetDestinationPath())) Then
                Me.pnlBody.Enabled = False
            Else
                Me.pnlBody.Enabled = True
            End If
            If (Me.pnlBody.Enabled) Then

                ' Profiles are reloaded before a saved name is looked up, and LoadProfiles resets
                ' the selection to the default item at index 0.
                LoadProfiles()

                If (taskSettings.GetOptions().GetGrantPermissionsOption() = GrantPermissionsOption.Yes_GrantsDestinationuserloggedInivefullrightstotheDocumentLibrariesrootanditscontent) Then
                    Me.optYes.Checked = True
                Else
                    Me.optNo.Checked = True
                End If

                ' Any value other than Replace or Merge, Skip included, selects optSkip.
                If (taskSettings.GetOptions().GetPermissionsExistingOption() = PermissionsExistingOptions.Replace_ReplaceSourcePermissionsOnExistingDocuments) Then
                    optReplace.Checked = True
                ElseIf (taskSettings.GetOptions().GetPermissionsExistingOption() = PermissionsExistingOptions.Merge_MergeSourceAndDestinationPermissions) Then
                    OptMerge.Checked = True
                Else
                    optSkip.Checked = True
                End If

                If (taskSettings.GetOptions().GetNTFSMappingOption() = NTFSMappingOptions.DonotMigrateNTFSSettings) Then
                    Me.optDonotMigrate.Checked = True
                Else
                    Me.optMigrate.Checked = True
                    ' Assignment, share and profile options are only read when NTFS migration is
                    ' on; otherwise those controls keep their previous state.
                    If (taskSettings.GetOptions().GetAssignmentOption() = AssignmentOption.AsSource__sWith_sourcefolderstructureandpermissions) Then
                        optAsSource.Checked = True
                        If (taskSettings.GetOptions().GetSharePermissionsOption() = SharePermissionsOptions.NTFS) Then
                            optAssignNTFS.Checked = True
                        Else
                            optAssignShare.Checked = True
                            ' An empty saved name selects the default item at 0. A name that is no
                            ' longer listed makes FindStringExact return -1, which clears the
                            ' selection; Update then sees an index of 0 or less and stores an
                            ' empty name.
                            ProfileList.SelectedIndex = CInt(IIf(String.IsNullOrEmpty(taskSettings.GetOptions().GetProfileName()), 0, ProfileList.FindStringExact(taskSettings.GetOptions().GetProfileName())))
                        End If
                    Else
                        optConsolidate.Checked = True
                    End If

                End If

            Else
                optDonotMigrate.Checked = True
            End If

        Catch ex As Exception
            ' Only the message is logged and nothing is rethrown, so the controls may be left
            ' partly updated.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ErrorLogSource(), TaskWizard.ResourceStrings.ErrorLogContext(), ex.Message)
        Finally
            Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
        End Try

    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If (Not MyBase.DoesPageContainValidData()) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Writes the controls back into the options in the reverse order of UpdateView.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()

        If (pnlBody.Enabled) Then

            If (Me.optYes.Checked) Then
                taskSettings.GetOptions().SetGrantPermissionsOption(GrantPermissionsOption.Yes_GrantsDestinationuserloggedInivefullrightstotheDocumentLibrariesrootanditscontent)
            Else
                taskSettings.GetOptions().SetGrantPermissionsOption(GrantPermissionsOption.No_PermissionsToTheDocumentLibraryRoothasToBeGrantedOrTakenaway)
            End If

            ' If none of the three buttons is checked, the stored existing-permissions option is
            ' left as it was.
            If (optSkip.Checked) Then
                taskSettings.GetOptions().SetPermissionsExistingOption(PermissionsExistingOptions.Skip_LeaveExistingPermissions)
            ElseIf (OptMerge.Checked) Then
                taskSettings.GetOptions().SetPermissionsExistingOption(PermissionsExistingOptions.Merge_MergeSourceAndDestinationPermissions)
            ElseIf (optReplace.Checked) Then
                taskSettings.GetOptions().SetPermissionsExistingOption(PermissionsExistingOptions.Replace_ReplaceSourcePermissionsOnExistingDocuments)
            End If

            If (optDonotMigrate.Checked) Then
                taskSettings.GetOptions().SetNTFSMappingOption(NTFSMappingOptions.DonotMigrateNTFSSettings)
            Else
                taskSettings.GetOptions().SetNTFSMappingOption(NTFSMappingOptions.Migrate_MigrateNTFSPermissionsoftheusernames)
            End If

            If (optAsSource.Checked) Then
                taskSettings.GetOptions().SetAssignmentOption(AssignmentOption.AsSource__sWith_sourcefolderstructureandpermissions)
                If (optAssignNTFS.Checked) Then
                    taskSettings.GetOptions().SetSharePermissionsOption(SharePermissionsOptions.NTFS)
                Else
                    taskSettings.GetOptions().SetSharePermissionsOption(SharePermissionsOptions.Share)
                    ' Index 0 is the default item, so both it and no selection (-1) save an empty
                    ' name, which UpdateView reads back as index 0.
                    If (ProfileList.SelectedIndex > 0) Then
                        taskSettings.GetOptions().SetProfileName(ProfileList.SelectedItem.ToString)
                    Else
                        taskSettings.GetOptions().SetProfileName("")
                    End If
                End If
            Else
                taskSettings.GetOptions().SetAssignmentOption(AssignmentOption.Consolidate_FlattenDirectoriesandconsolidatealldocumentsintoonelargedirectory)
            End If
        Else
            ' A disabled body forces only the NTFS mapping off; the other stored options are left
            ' unchanged.
            taskSettings.GetOptions().SetNTFSMappingOption(NTFSMappingOptions.DonotMigrateNTFSSettings)
        End If
    End Sub

    Private Sub BtnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        ' The dialog is disposed on exit, and the list is reloaded whatever the dialog result, so
        ' the selection returns to the default item.
        Using dialog As New ActivityDialogs.ProfileDialog
            dialog.ShowDialog(Me)
        End Using
        LoadProfiles()
    End Sub

    Private Sub LoadProfiles()
        ProfileList.Items.Clear()
        ProfileList.Items.Add(TaskWizard.ResourceStrings.DefaultProfileItem())
        ProfileList.Items.AddRange(Contracts.AccountValidator.GetProfileNames(False))
        ProfileList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The same two events are also handled by CredentialsOption_CheckedChanged, which does the
    ''' same work, so each change runs this logic twice.
    ''' </summary>
    Private Sub AssignOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAssignShare.CheckedChanged, optAssignNTFS.CheckedChanged
        pnlCredentials.Enabled = optAssignShare.Checked
        SetDirtyData(True)
    End Sub

    ''' <summary>
    ''' Turning migration off disables the options, add and duplicate panels, so their values can't
    ''' be edited while they don't apply.
    ''' </summary>
    Private Sub MigrateOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMigrate.CheckedChanged, optDonotMigrate.CheckedChanged
        pnlOptions.Enabled = optMigrate.Checked
        pnlAdd.Enabled = optMigrate.Checked
        GrpduplicateOption.Enabled = optMigrate.Checked
        SetDirtyData(True)
    End Sub

    Private Sub LayoutOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConsolidate.CheckedChanged, optAsSource.CheckedChanged
        ' The share settings only apply when the source folder layout is kept.
        pnlShare.Enabled = optAsSource.Checked
        SetDirtyData(True)
    End Sub

    Private Sub CredentialsOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAssignNTFS.CheckedChanged, optAssignShare.CheckedChanged
        pnlCredentials.Enabled = optAssignShare.Checked
        SetDirtyData(True)
    End Sub

    ''' <summary>
    ''' Only marks the page dirty; the chosen value is read later in Update.
    ''' </summary>
    Private Sub DuplicateOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptMerge.CheckedChanged, _
                    optReplace.CheckedChanged, optSkip.CheckedChanged
        SetDirtyData(True)
    End Sub

End Class
End Namespace
