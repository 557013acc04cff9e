' Binds a wizard page's permission radio buttons and share-type combo box to the migration
' settings held in a shared wizard context. UpdateView reads those settings into the controls and
' Update writes the controls back, so the two keep matching pairs of enum values. The whole panel
' is enabled only when the migration info has a non-empty web value. Radio-button handlers enable
' the dependent panels and report each change through MigrationPageChanged. The share-type list
' comes from ProfileStore and is rebuilt after the profile dialog closes.
Imports Pelvera.DocKIT
Imports SourceModels
Imports ApplicationHost
Imports LoggerProvider
Imports Dialogs


Namespace App.Credentials
Partial Friend Class PermissionsPage
    Inherits ReportData.WizardPageBase
    ''' <summary>
    ''' Context passed in by the wizard; its migration info is the only state UpdateView reads and
    ''' Update writes.
    ''' </summary>
    Private com As WizardContext

    Public Sub New(ByVal context As WizardContext)
        MyBase.new()
        ' The context is stored before InitializeComponent, so it is already set if
        ' designer-raised events reach the handlers below.
        Me.com = context
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' Called with the window handle here and with IntPtr.Zero in the Finally block, so the
            ' second call still runs after the early Return or an exception.
            GridPaintSuspender.SetThreadExecutionStateEx(Me.Handle)
            If (String.IsNullOrEmpty(com.getMigrationInfo().getWeb())) Then
                Me.MainPanel.Enabled = False
            Else
                Me.MainPanel.Enabled = True
            End If
            If Me.MainPanel.Enabled = True Then
                ' The combo box is rebuilt before any saved share type is selected, because
                ' rebuilding resets the selection to the blank entry.
                PopulateShareperTypesDetails()
                'grant permission
                If (com.getMigrationInfo().getGrantPermissionOption() = GrantPermissionsOption.Document_Folder_Level_Permission) Then
                    GrantDefaultRadio.Checked = True
                Else
                    GrantAlternateRadio.Checked = True
                End If
                'Existing permssions
                If (com.getMigrationInfo().getExistingPermissionsOption() = PermissionsExistingOptions.Merge_only_extra_Permissions) Then
                    ' The mapping is crossed by name: Merge_only_extra_Permissions checks
                    ' ExistingReplaceRadio, and Replace checks ExistingMergeRadio. Update uses the
                    ' same crossing, so settings round-trip unchanged.
                    ExistingReplaceRadio.Checked = True
                ElseIf (com.getMigrationInfo().getExistingPermissionsOption() = PermissionsExistingOptions.Replace) Then
                    ExistingMergeRadio.Checked = True
                Else
                    ExistingSkipRadio.Checked = True
                End If

                'NTFS option
                If (com.getMigrationInfo().getNTFSMappingOption() = NTFSMappingOptions.NO_PERMISSION) Then
                    NtfsNoMappingRadio.Checked = True
                Else

                    ' Assignment and share options are loaded only in this branch; with
                    ' NO_PERMISSION those radios keep whatever state they already had.
                    NtfsCustomOption.Checked = True
                    'Share permission type.
                    If (com.getMigrationInfo().getAssignmentOption() = AssignmentOption.Assigne_PermissionType) Then
                        AssignmentEnabledRadio.Checked = True
                        If (com.getMigrationInfo().getSharePermissionsOption() = SharePermissionsOptions.UseDefaultSharePermission) Then
                            ShareAllRadio.Checked = True
                        Else
                            ShareSpecificRadio.Checked = True

                            ' An empty saved text selects the blank entry at index 0. Otherwise
                            ' the exact text is searched: with items "", "Read", "Edit", saved
                            ' "Edit" gives index 2. A text no longer in the list gives -1, which
                            ' leaves nothing selected.
                            ShareComboBox.SelectedIndex = CInt(IIf(String.IsNullOrEmpty(com.getMigrationInfo().getSharePermissionTypeText()), 0, _
                                                                         ShareComboBox.FindStringExact(com.getMigrationInfo().getSharePermissionTypeText())))


                        End If
                    Else
                        AssignmentDisabledRadio.Checked = True
                    End If
                End If
                Return

            Else
                ' With the panel disabled, the page shows no NTFS mapping, matching what Update
                ' saves in that case.
                NtfsNoMappingRadio.Checked = True


            End If


        Catch re As Exception
            ' Errors are logged with the message only and then swallowed, so the page stays partly
            ' populated.
            LogManager.GetDefaultLogUtility().WriteToLog("", "", re.Message)
            Return
        Finally
            GridPaintSuspender.SetThreadExecutionStateEx(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Adds no checks of its own; validity is whatever the base class decides.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If MyBase.DoesPageContainValidData = False Then
            Return False
        End If

        Return True
    End Function

    Public Overrides Sub Update()
        MyBase.Update()

        ' With the panel disabled, only the NTFS option is written (as NO_PERMISSION) and all
        ' other settings keep their previous values.
        If MainPanel.Enabled Then
            'grant permission 
            If (GrantDefaultRadio.Checked) Then
                com.getMigrationInfo().setGrantPermissionOption(GrantPermissionsOption.Document_Folder_Level_Permission)
            Else
                com.getMigrationInfo().setGrantPermissionOption(GrantPermissionsOption.Existing_Document_Lib_Permission)
            End If

            'Existing permssions
            If (ExistingSkipRadio.Checked) Then
                ' If none of the three existing-permission radios is checked, the stored option is
                ' left unchanged.
                com.getMigrationInfo().setExistingPermissionsOption(PermissionsExistingOptions.Skip_existing_permssions)
            ElseIf (ExistingMergeRadio.Checked) Then
                com.getMigrationInfo().setExistingPermissionsOption(PermissionsExistingOptions.Replace)
            ElseIf (ExistingReplaceRadio.Checked) Then
                com.getMigrationInfo().setExistingPermissionsOption(PermissionsExistingOptions.Merge_only_extra_Permissions)
            End If
            If (NtfsNoMappingRadio.Checked) Then
                com.getMigrationInfo().setNTFSMappingOption(NTFSMappingOptions.NO_PERMISSION)
            Else
                ' Any state other than the no-mapping radio is saved as DEFAULT_PERMISSION.
                com.getMigrationInfo().setNTFSMappingOption(NTFSMappingOptions.DEFAULT_PERMISSION)
            End If

            'Share permission type.
            If (AssignmentEnabledRadio.Checked) Then

                com.getMigrationInfo().setAssignmentOption(AssignmentOption.Assigne_PermissionType)
                If (ShareAllRadio.Checked) Then
                    com.getMigrationInfo().setSharePermissionsOption(SharePermissionsOptions.UseDefaultSharePermission)
                Else
                    com.getMigrationInfo().setSharePermissionsOption(SharePermissionsOptions.UseExistingSharePermission)
                    ' The share type text is saved only when a specific type is chosen; choosing
                    ' all share permissions leaves the old text in place.
                    com.getMigrationInfo().setSharePermissionTypeText(ShareComboBox.Text)
                End If
            Else
                com.getMigrationInfo().setAssignmentOption(AssignmentOption.Assigne_Permission_Level)
            End If
        Else
            com.getMigrationInfo().setNTFSMappingOption(NTFSMappingOptions.NO_PERMISSION)
        End If


    End Sub

    Private Sub btnOpenPerGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        ' The dialog is modal, so the list is rebuilt only after it closes; rebuilding drops the
        ' current selection back to the blank entry.
        Dim permissionTypes As New ManageProfilesDialog()
        permissionTypes.ShowDialog(Me)
        permissionTypes.Dispose()
        PopulateShareperTypesDetails()
    End Sub

    Private Sub PopulateShareperTypesDetails()
        ' Index 0 is always a blank entry, which UpdateView uses for an empty saved type.
        ShareComboBox.Items.Clear()
        ShareComboBox.Items.Add("")
        ShareComboBox.Items.AddRange(ProfileStore.GetSharePermissionData())
        ShareComboBox.SelectedIndex = 0
    End Sub

    Private Sub SharePermSpecificDefault_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShareSpecificRadio.CheckedChanged, ShareAllRadio.CheckedChanged
        ' The combo-box area is usable only while a specific share type is chosen.
        ShareControlsPanel.Enabled = ShareSpecificRadio.Checked
        MigrationPageChanged(True)
    End Sub

    Private Sub rbNTFSPermission_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NtfsCustomOption.CheckedChanged, NtfsNoMappingRadio.CheckedChanged
        ' One checked state drives three panels, so mapping, grant and existing-permission options
        ' are all disabled together under no mapping.
        NtfsOptionsPanel.Enabled = NtfsCustomOption.Checked
        GrantOptionsPanel.Enabled = NtfsCustomOption.Checked
        ExistingOptionsGroup.Enabled = NtfsCustomOption.Checked
        MigrationPageChanged(True)
    End Sub

    Private Sub rbNTFSPermission_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignmentDisabledRadio.CheckedChanged, AssignmentEnabledRadio.CheckedChanged
        ' Share options become usable only when permission-type assignment is chosen.
        SharePanel.Enabled = AssignmentEnabledRadio.Checked
        MigrationPageChanged(True)

    End Sub

    Private Sub rbSharePermssion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShareSpecificRadio.CheckedChanged, ShareAllRadio.CheckedChanged
        ShareControlsPanel.Enabled = ShareSpecificRadio.Checked
        MigrationPageChanged(True)

    End Sub

    Private Sub ExistingPermssions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExistingReplaceRadio.CheckedChanged, ExistingSkipRadio.CheckedChanged, ExistingMergeRadio.CheckedChanged
        ' These radios enable no panels; they only mark the page as changed.
        MigrationPageChanged(True)
    End Sub

End Class
End Namespace
