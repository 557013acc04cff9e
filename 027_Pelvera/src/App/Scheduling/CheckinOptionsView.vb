' Shows the versioning and checked-out-user choices of a task's file settings as radio buttons in
' a wizard page, and writes them back. Load takes the settings from the navigator, which must be
' an ImportWizardNavigator, fills the buttons, and records in m_LoadFailed whether that worked.
' Save checks that flag before writing anything. Changing any radio button between the two calls
' marks the page dirty. The navigation properties decide which wizard buttons are offered from the
' navigator's previous and next view names.
Namespace App.Scheduling
    Friend Class CheckinOptionsView
        Implements Pelvera.Windows.Application.UI.IWizardViewTransition

        Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                ' An empty previous view name means this is the first page, so Back is hidden.
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                ' Finish is offered on the last page (no next view) or whenever the parent form is
                ' not in wizard mode. The non-short-circuit Or evaluates both sides every time.
                Return Navigator.NextViewName = String.Empty Or Not Pelvera.Windows.Application.UI.WizardForm.IsWizardMode(Me.ParentForm)
            End Get
        End Property
        Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property
        Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Cleared at the start of every Load and set only in its Catch. While it is True, Save
        ''' writes nothing, so buttons left at their defaults cannot overwrite the stored options.
        ''' </summary>
        Private m_LoadFailed As Boolean = False

        Public Sub New(ByVal viewName As String, ByVal exportTaskSettings As App2.TaskSettings2)
            MyBase.New(viewName)
            ' Load replaces this value with the navigator's settings, so the constructor argument
            ' matters only until the first Load.
            m_TaskSettings = exportTaskSettings
            InitializeComponent()
        End Sub

        Public Overrides Sub Load()
            MyBase.Load()

            ' The handle is cleared to IntPtr.Zero in the Finally, so it is reset even when
            ' loading throws.
            Contracts.GridHelper.SetActiveHandle(Me.Handle)

            m_LoadFailed = False
            Try
                ' If the navigator is not an ImportWizardNavigator, DirectCast throws, and the
                ' Catch marks the load as failed.
                m_TaskSettings = DirectCast(Navigator, App2.ImportWizardNavigator).Tasksettings
                Dim objTaskSettings As Contracts.ITaskSettings = m_TaskSettings

                ' Rename tasks have their existing-file option forced to RenameImportFile on every
                ' Load.
                If objTaskSettings.TaskType() = TaskWizard.ResourceStrings.RenameTaskType() Then
                    m_TaskSettings.FileSettings.SetExistingFileOption(App2.FileSettingsTypes.ExistingFileSettingsOptions.RenameImportFile)
                End If

                '-----------------------------------------
                ' Versioning [Update with version, update without version]
                '-----------------------------------------

                If m_TaskSettings.FileSettings.RetainVersion Then
                    ' RetainVersion True is shown as "update without version"; Save maps it back
                    ' through UpdateWithVersionOption.
                    Me.UpdateWithoutVersionOption.Checked = True
                Else
                    Me.UpdateWithVersionOption.Checked = True
                End If

                '-----------------------------------------------
                ' Current User Checked-out [Check-in, leave as-is, overwrite]
                '----------------------------------------------
                Select Case m_TaskSettings.FileSettings.CheckedOutUserOption
                    ' A stored value matching none of these cases leaves all three buttons
                    ' unchecked, and Save then writes CheckinItem.
                    Case App2.FileSettingsTypes.CheckedOutUserOptions.LeaveItemAsIs
                        Me.CULeaveAsIsOption.Checked = True

                    Case App2.FileSettingsTypes.CheckedOutUserOptions.OverWriteItem
                        Me.CUOverwriteOption.Checked = True

                    Case App2.FileSettingsTypes.CheckedOutUserOptions.CheckinItem
                        Me.CUCheckinOption.Checked = True
                End Select

                If m_TaskSettings.FileSettings.MigrateWithErrorsOrWarnings Then
                End If
                '-----------------------------------------------


                If objTaskSettings.ExistingTaskName <> String.Empty Then
                End If


                ' Locked settings only disable the groups. Save still writes the states of the
                ' disabled buttons.
                If m_TaskSettings.IsSettingsLocked() Then
                    VersioningGroupBox.Enabled = False
                    CurrentUserCheckedOutGroupBox.Enabled = False
                End If

                Me.IsDirty = True

            Catch ex As Exception
                ' The options shown were not read from the settings, so Save must not write them.
                m_LoadFailed = True

            Finally
                Contracts.GridHelper.SetActiveHandle(IntPtr.Zero)
                ' Always reset to False. Setting the buttons above raises CheckedChanged, which
                ' makes ItemSelected set IsDirty to True, so this reset keeps a freshly loaded
                ' page clean.
                Me.IsDirty = False
            End Try
        End Sub
        Public Overrides Sub Save()
            Try
                ' The early return still passes through the Finally, so the base Save runs.
                If m_LoadFailed Then
                    Return
                End If
                If CULeaveAsIsOption.Checked = True Then
                    m_TaskSettings.FileSettings.SetCheckedOutUserOption(App2.FileSettingsTypes.CheckedOutUserOptions.LeaveItemAsIs)
                ElseIf CUOverwriteOption.Checked = True Then
                    m_TaskSettings.FileSettings.SetCheckedOutUserOption(App2.FileSettingsTypes.CheckedOutUserOptions.OverWriteItem)
                ElseIf CUCheckinOption.Checked = True Then
                    m_TaskSettings.FileSettings.SetCheckedOutUserOption(App2.FileSettingsTypes.CheckedOutUserOptions.CheckinItem)
                Else
                    ' When no button is checked, CheckinItem is stored.
                    m_TaskSettings.FileSettings.SetCheckedOutUserOption(App2.FileSettingsTypes.CheckedOutUserOptions.CheckinItem)
                End If

                ' When neither version button is checked, the Else runs and RetainVersion becomes
                ' True.
                If Me.UpdateWithVersionOption.Checked Then
                    m_TaskSettings.FileSettings.SetRetainVersion(False)
                Else
                    m_TaskSettings.FileSettings.SetRetainVersion(True)
                End If

                If MigrateWithErrorsOrWaningsCheckbox.Checked Then
                Else
                End If
            Catch ex As Exception
            Finally
                ' Runs on every path, including the early return and exceptions swallowed by the
                ' empty Catch.
                MyBase.Save()
            End Try
        End Sub

        Private Sub ItemSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateWithoutVersionOption.CheckedChanged, UpdateWithVersionOption.CheckedChanged, CULeaveAsIsOption.CheckedChanged, CUOverwriteOption.CheckedChanged, CUCheckinOption.CheckedChanged
            ' Bound to all five radio buttons, so any change of choice marks the page dirty.
            IsDirty = True
        End Sub

        Private Sub LibraryBrowse(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim LibraryBrowseDialog As Pelvera.Windows.Application.UI.MacroBuilderDialog = Nothing
        End Sub

        Private Sub ChangeDirty(ByVal sender As System.Object, ByVal e As System.EventArgs)
            IsDirty = True
        End Sub
    End Class
End Namespace
