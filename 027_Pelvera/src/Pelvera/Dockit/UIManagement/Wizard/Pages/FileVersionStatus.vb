' Wizard page where the user picks whether updated files get a new version and what happens to
' files the current user has checked out, mapping those choices to and from the task's
' FileOptions. Load takes the task settings from the navigator, which must implement
' IFilesystemImporttoLibrary, and sets the radio buttons from them. Save writes the buttons back
' before the base Save runs. Any radio button change marks the page dirty. Reimport tasks lock
' both option groups.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages


    Friend Class FileVersionStatus
        Implements Windows.Application.UI.IWizardViewTransition

        Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                ' Back is offered only when the navigator reports a previous view name.
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                ' Finish is offered on the last page, or on any page when the wizard's object is
                ' not new, so an existing object can be saved without stepping through the
                ' remaining pages.
                Return Navigator.NextViewName = String.Empty Or (Not WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm))
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        Dim _taskSettings As TaskSettings

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            ' Load replaces this constructor value with the settings held by the navigator.
            _taskSettings = settings
            InitializeComponent()
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()
            ' Redrawing of this page is suspended while the controls are set; the Finally block
            ' releases it by passing IntPtr.Zero.
            GridView.LockWindowUpdate(Me.Handle)
            Try
                _taskSettings = CType(Navigator, IFilesystemImporttoLibrary).Tasksettings
                ' Tasks whose type equals the localized Windows_Task text get the existing-file
                ' option forced to OverwriteFile on every load.
                If _taskSettings.TaskType = Localization.Resources.Windows_Task Then _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.OverwriteFile

                ' VersionSuppressRequired True maps to "update without version"; Save applies the
                ' inverse mapping.
                If _taskSettings.FileOptions.VersionSuppressRequired Then
                    UpdateWithoutVersionOption.Checked = True
                Else
                    UpdateWithVersionOption.Checked = True
                End If

                ' Unspecified maps to the check-in button; any other value leaves all three
                ' buttons unchecked.
                Select Case _taskSettings.FileOptions.UserCheckedOutAction
                    Case FileOptions.CheckedOutUserOptions.LeaveAsIs
                        CULeaveAsIsOption.Checked = True
                    Case FileOptions.CheckedOutUserOptions.Overwrite
                        CUOverwriteOption.Checked = True
                    Case FileOptions.CheckedOutUserOptions.Unspecified
                        CUCheckinOption.Checked = True
                End Select

                ''Checked out file Disabled [EXP-5793]
                Dim migrateWithErrorsorWarnings = _taskSettings.FileOptions.DoNotImportWithErrors

                Dim IsPreUpdate = _taskSettings.TaskName <> String.Empty
                ' Only the groups are disabled; their values are still shown, and Save still
                ' writes them back.
                If _taskSettings.IsTaskReimport Then
                    VersioningGroupBox.Enabled = False
                    CurrentUserCheckedOutGroupBox.Enabled = False
                End If
                Me.IsDirty = True
            Catch ex As Exception
            Finally
                GridView.LockWindowUpdate(IntPtr.Zero)
                ' Setting the buttons above fires CheckedChanged, which marks the page dirty, so
                ' the flag is cleared here to make a fresh load count as unedited.
                Me.IsDirty = False
            End Try
        End Sub
        Public Overrides Sub Save()
            Try
                ' With no button checked, the action falls to Unspecified, the same value the
                ' check-in button gives.
                If CULeaveAsIsOption.Checked Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.LeaveAsIs
                ElseIf CUOverwriteOption.Checked Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Overwrite
                ElseIf (CUCheckinOption.Checked) Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Unspecified
                Else
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Unspecified
                End If

                ' Every state except UpdateWithVersionOption being checked, including neither
                ' button checked, sets suppression to True.
                If UpdateWithVersionOption.Checked Then
                    _taskSettings.FileOptions.VersionSuppressRequired = False
                Else
                    _taskSettings.FileOptions.VersionSuppressRequired = True
                End If
                ''Checked out file Disabled [EXP-5793]
                Dim MigrateWithErrorsorWarnings = MigrateWithErrorsOrWaningsCheckbox.Checked

            Catch ex As Exception
            Finally
                ' The base Save runs in Finally, so it happens even if writing the options throws.
                MyBase.Save()
            End Try
        End Sub


        ''' <summary>
        ''' A single handler covers all five radio buttons, because any change of choice counts as
        ''' an edit.
        ''' </summary>
        Private Sub CheckedOutOptions_CheckedChanged(sender As Object, e As EventArgs) Handles UpdateWithVersionOption.CheckedChanged,
                                                                                               UpdateWithoutVersionOption.CheckedChanged,
                                                                                               CULeaveAsIsOption.CheckedChanged,
                                                                                               CUOverwriteOption.CheckedChanged,
                                                                                               CUCheckinOption.CheckedChanged
            IsDirty = True
        End Sub


        Private Sub txtCheckInComments_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            IsDirty = True
        End Sub

        Private Sub ShowMacroBuilderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End Sub

    End Class


End Namespace
