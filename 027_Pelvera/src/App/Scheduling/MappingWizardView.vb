' Lets a scheduling wizard step pick the domain, user and permission mapping templates for a task,
' offering the files found under the mapping settings folders. Load starts the "load" process,
' whose ProcessStart handler refills the three lists, each beginning with a blank entry that means
' "no mapping". Load then selects the names stored in the task settings, and Save writes the
' chosen names back. The Yes/No radios enable or disable each list. The permission controls are
' hidden, and skipped on Save, for task-settings actions and for sources whose type starts with
' "SPC".
Imports Pelvera.Windows.Application.UI
Imports System.IO
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.Logging


Namespace App.Scheduling
Friend Class MappingWizardView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Declared WithEvents so that processStatusUpdater_ProcessStart can handle its ProcessStart
    ''' event, which is where the template lists are filled.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private m_MappingSettings As Pelvera.DocKIT.Controls.MappingSettings
    ''' <summary>
    ''' Chooses the Save path: when True, only the domain and user mappings are written, matching
    ''' the permission panels hidden in the constructor.
    ''' </summary>
    Private m_isTaskSettingsAction As Boolean
    ''' <summary>
    ''' Set from the constructor argument, but Load replaces it with the navigator's Tasksettings,
    ''' so Save writes to the navigator's object.
    ''' </summary>
    Private m_Tasksettings As App2.TaskSettings2

    Public Sub New(ByVal name As String, ByVal tsSettings As App2.TaskSettings2, ByVal isTaskSettingsAction As Boolean)
        MyBase.New(name)

        m_Tasksettings = tsSettings
        InitializeComponent()
        m_isTaskSettingsAction = isTaskSettingsAction

        ' Hiding only the panels leaves the stored permission settings untouched; Save also skips
        ' them on this path.
        If isTaskSettingsAction Then
            Me.PermissionHeaderPanel.Visible = False
            Me.PermissionOptionPanel.Visible = False
            Me.PermissionPanel.Visible = False
        End If

        ' The same "SPC" test appears in Save, so a hidden permission panel is never read back
        ' into the settings.
        If CType(tsSettings, Contracts.ITaskSettings).GetSourceType().StartsWith("SPC") Then
            Me.PermissionPanel.Visible = False
            Me.PermissionHeaderPanel.Visible = False
            Me.PermissionOptionPanel.Visible = False
        End If
    End Sub

    Public Overloads ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public Overloads ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public Overloads ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last step, or whenever WizardForm.IsMyFTPView is False for
            ' the parent form. Or does not short-circuit, so IsMyFTPView is called in both cases.
            Return Navigator.NextViewName = String.Empty Or Not WizardForm.IsMyFTPView(Me.ParentForm)
        End Get
    End Property

    Public Overloads ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public Overloads ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            ' The dialog handle is registered only for the duration of Load and reset to
            ' IntPtr.Zero in the Finally block, even if loading fails.
            Contracts.GridHelper.SetCurrentDialogHwnd(Me.Handle)
            m_Tasksettings = CType(Navigator, App2.TaskWizardNavigator).Tasksettings
            Dim characterMapper As New Contracts.CharacterMapper()
            'Domain Mapping
            processStatusUpdater.StartProcess(Me, "load", Nothing)
            Dim index As Integer
            ' An empty stored name keeps the blank entry at index 0 and leaves the Yes radio as
            ' designed. A stored name with no matching file (FindStringExact gives -1) also falls
            ' back to 0. For example, a stored "Corp" with no Domain\Corp file shows a blank
            ' entry, while the Yes radio stays checked.
            If m_Tasksettings.GetMappingSettings().GetDomainMapping() = "" Then
                index = 0
            Else
                Me.YesToDomainOption.Checked = True
                index = Me.cboDomainMapping.FindStringExact(m_Tasksettings.GetMappingSettings().GetDomainMapping())
                If index = -1 Then
                    index = 0
                End If
            End If
            Me.cboDomainMapping.SelectedIndex = index
            'User Mapping
            If m_Tasksettings.GetMappingSettings().GetUserMapping() = "" Then
                index = 0
            Else
                Me.YestoUser.Checked = True
                index = Me.cboUserMapping.FindStringExact(m_Tasksettings.GetMappingSettings().GetUserMapping())
                If index = -1 Then
                    index = 0
                End If
            End If
            Me.cboUserMapping.SelectedIndex = index
            'Permission Mapping
            Me.YesToPermission.Checked = IIf(m_Tasksettings.GetMappingSettings().GetNTFSMappingOption() = NTFSMappingOptions.MapPermissions, True, False)
            If m_Tasksettings.GetMappingSettings().GetPermissionMapping() = "" Then
                index = 0
            Else
                index = Me.cboPermissionMapping.FindStringExact(m_Tasksettings.GetMappingSettings().GetPermissionMapping())
                If index = -1 Then
                    index = 0
                End If
            End If
            Me.cboPermissionMapping.SelectedIndex = index
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Restriction and Mapping", "Error in loading the restriction and mapping settings.", ex.Message)
        Finally
            Contracts.GridHelper.SetCurrentDialogHwnd(IntPtr.Zero)
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate() Then
            Return False
        End If

        Return True
    End Function

    Public Overrides Sub Save()
        ' In every branch below, index 0 is the blank entry added by the load handler and is saved
        ' as an empty name rather than as "".
        Dim itemselectedindex As Integer
        Dim alertMessage As String = ""

        If m_isTaskSettingsAction Then
            ' The domain and user handling is the same in both branches; the task-settings branch
            ' differs only by never touching the permission settings.
            If Me.YesToDomainOption.Checked Then
                itemselectedindex = Me.cboDomainMapping.SelectedIndex()
                If itemselectedindex = 0 Then
                    m_Tasksettings.GetMappingSettings().SetDomainMapping("")
                Else
                    ' Items.Item returns Object; the entry is a file name string added by the load
                    ' handler, passed on to SetDomainMapping.
                    m_Tasksettings.GetMappingSettings().SetDomainMapping(Me.cboDomainMapping.Items.Item(itemselectedindex))
                End If
            Else
                m_Tasksettings.GetMappingSettings().SetDomainMapping("")
            End If
            If Me.YestoUser.Checked Then
                itemselectedindex = Me.cboUserMapping.SelectedIndex()
                If itemselectedindex = 0 Then
                    m_Tasksettings.GetMappingSettings().SetUserMapping("")
                Else
                    m_Tasksettings.GetMappingSettings().SetUserMapping(Me.cboUserMapping.Items.Item(itemselectedindex))
                End If
            Else
                m_Tasksettings.GetMappingSettings().SetUserMapping("")
            End If
        Else
            If Me.YesToDomainOption.Checked Then
                itemselectedindex = Me.cboDomainMapping.SelectedIndex()
                If itemselectedindex = 0 Then
                    m_Tasksettings.GetMappingSettings().SetDomainMapping("")
                Else
                    m_Tasksettings.GetMappingSettings().SetDomainMapping(Me.cboDomainMapping.Items.Item(itemselectedindex))
                End If
            Else
                m_Tasksettings.GetMappingSettings().SetDomainMapping("")
            End If
            If Me.YestoUser.Checked Then
                itemselectedindex = Me.cboUserMapping.SelectedIndex()
                If itemselectedindex = 0 Then
                    m_Tasksettings.GetMappingSettings().SetUserMapping("")
                Else
                    m_Tasksettings.GetMappingSettings().SetUserMapping(Me.cboUserMapping.Items.Item(itemselectedindex))
                End If
            Else
                m_Tasksettings.GetMappingSettings().SetUserMapping("")
            End If
            ' Permission settings are saved only for sources not starting with "SPC", the same
            ' case in which the constructor leaves the permission panels visible.
            If Not CType(m_Tasksettings, Contracts.ITaskSettings).GetSourceType().StartsWith("SPC") Then
                itemselectedindex = Me.cboPermissionMapping.SelectedIndex
                ' The template name is stored before the Yes/No check, so choosing No below
                ' overwrites it with an empty name.
                If itemselectedindex = 0 Then
                    m_Tasksettings.GetMappingSettings().SetPermissionMapping("")
                Else
                    m_Tasksettings.GetMappingSettings().SetPermissionMapping(Me.cboPermissionMapping.Items.Item(itemselectedindex))
                End If
                ' Choosing Yes also forces the assignment option to Default and the share
                ' permissions option to Remain, discarding any earlier values.
                If Me.YesToPermission.Checked Then
                    m_Tasksettings.GetMappingSettings().SetNTFSMappingOption(NTFSMappingOptions.MapPermissions)
                    m_Tasksettings.GetMappingSettings().SetAssignmentOption(AssignmentOption.Default)
                    m_Tasksettings.GetMappingSettings().SetSharePermissionsOption(SharePermissionsOptions.Remain)
                Else
                    ' When No is chosen, the mapping name is cleared and permissions are no longer
                    ' mapped. The assignment and share options keep whatever they held before.
                    m_Tasksettings.GetMappingSettings().SetPermissionMapping("")
                    m_Tasksettings.GetMappingSettings().SetNTFSMappingOption(NTFSMappingOptions.DonotMigrateNTFSSettings)
                End If
            End If

        End If

        ' The base save runs after the mapping settings are updated. The navigator is then marked
        ' dirty so the wizard knows the task settings changed.
        MyBase.Save()
        Navigator.IsDirty = True
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        If e.ProcessName = "load" Then
            Try
                processStatusUpdater.OnProcessStatusUpdate("Fetching Mapping List..")
                processStatusUpdater.MarqueeStyle = True
                ' Every list starts with a blank entry, so index 0 always means "no mapping".
                ' Load, Save and the No radios all rely on this.
                Me.cboDomainMapping.Items.Clear()
                Me.cboDomainMapping.Items.Add("")
                Me.cboUserMapping.Items.Clear()
                Me.cboUserMapping.Items.Add("")
                Me.cboPermissionMapping.Items.Clear()
                Me.cboPermissionMapping.Items.Add("")

                ' Each list shows file names without extension from <mapping settings
                ' path>\Domain, \User or \Permission. A missing folder leaves only the blank
                ' entry. Two files differing only by extension give two equal entries, and
                ' FindStringExact matches the first.
                If System.IO.Directory.Exists(Contracts.AppPaths.GetMappingSettingsPath() + "\Domain") Then
                    Dim domainMappingFiles() As String = System.IO.Directory.GetFiles(Contracts.AppPaths.GetMappingSettingsPath() + "\Domain")
                    If domainMappingFiles.Length > 0 Then
                        For Each file As String In domainMappingFiles
                            Me.cboDomainMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If

                If System.IO.Directory.Exists(Contracts.AppPaths.GetMappingSettingsPath() + "\User") Then
                    Dim userMappingFiles() As String = System.IO.Directory.GetFiles(Contracts.AppPaths.GetMappingSettingsPath() + "\User")
                    If userMappingFiles.Length > 0 Then
                        For Each file As String In userMappingFiles
                            Dim fileInfo As New System.IO.FileInfo(file)
                            Me.cboUserMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If

                If System.IO.Directory.Exists(Contracts.AppPaths.GetMappingSettingsPath() + "\Permission") Then
                    Dim permissionMappingFiles() As String = System.IO.Directory.GetFiles(Contracts.AppPaths.GetMappingSettingsPath() + "\Permission")
                    If permissionMappingFiles.Length > 0 Then
                        For Each file As String In permissionMappingFiles
                            Me.cboPermissionMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Mapping List", "Error in loading the mapping values.", ex.Message)
            Finally
                ' Runs even after an error, so every list ends at the blank entry. Callers must
                ' reselect the saved names afterwards, as Load and btnManageTemplates_Click do.
                Me.cboDomainMapping.SelectedIndex = 0
                Me.cboUserMapping.SelectedIndex = 0
                Me.cboPermissionMapping.SelectedIndex = 0
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If
    End Sub

    Private Sub NoToSaveCopy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clears all error icons on the view and marks it changed.
        ClearAllErrors()
        Me.IsDirty = True
    End Sub

    Private Sub btnManageTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click
        ' The selected texts are captured before the template dialog, because reloading the lists
        ' afterwards resets every selection to the blank entry.
        Dim selectedDomainItem As String = Me.cboDomainMapping.Text
        Dim selectedUserItem As String = Me.cboUserMapping.Text
        Dim selectedPermissionItem As String = Me.cboPermissionMapping.Text
        Dim mapping As New MappingWizard.MappingWizardForm(True)
        mapping.ShowDialog(Me)
        mapping.Dispose()

        ' Rebuilds the lists so templates added, renamed or deleted in the dialog appear.
        processStatusUpdater.StartProcess(Me, "load", Nothing)
        ' Assigning -1 clears the selection when the template no longer exists, and the check
        ' below then falls back to the blank entry.
        Me.cboDomainMapping.SelectedIndex = Me.cboDomainMapping.FindStringExact(selectedDomainItem)
        If Me.cboDomainMapping.SelectedIndex = -1 Then
            Me.cboDomainMapping.SelectedIndex = 0
        End If
        Me.cboUserMapping.SelectedIndex = Me.cboUserMapping.FindStringExact(selectedUserItem)
        If Me.cboUserMapping.SelectedIndex = -1 Then
            Me.cboUserMapping.SelectedIndex = 0
        End If
        Me.cboPermissionMapping.SelectedIndex = Me.cboPermissionMapping.FindStringExact(selectedPermissionItem)
        If Me.cboPermissionMapping.SelectedIndex = -1 Then
            Me.cboPermissionMapping.SelectedIndex = 0
        End If
        Me.IsDirty = True
    End Sub

    Private Sub cboMapping_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDomainMapping.SelectedIndexChanged, cboUserMapping.SelectedIndexChanged, cboPermissionMapping.SelectedIndexChanged
        ' Programmatic changes, such as those made in Load and the load handler, also mark the
        ' view dirty.
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Both radios of a pair raise CheckedChanged, one unchecking and one checking. Each test acts
    ''' only on the sender that has just become checked, so a switch is handled once.
    ''' </summary>
    Private Sub RadioOptionSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YestoUser.CheckedChanged, YesToPermission.CheckedChanged, YesToDomainOption.CheckedChanged, NoToUser.CheckedChanged, NoToPermission.CheckedChanged, NoToDomainOption.CheckedChanged
        Try
            If sender Is YesToDomainOption And YesToDomainOption.Checked Then
                Me.DomainPanel.Enabled = True
            End If
            If sender Is NoToDomainOption And NoToDomainOption.Checked Then
                ' The count check avoids setting index 0 on a list that has not been filled yet.
                ' Resetting to the blank entry means Save stores an empty name even if the radio
                ' is switched back to Yes without a new choice.
                If Me.cboDomainMapping.Items.Count > 0 Then
                    Me.cboDomainMapping.SelectedIndex = 0
                End If
                Me.DomainPanel.Enabled = False
            End If

            If sender Is NoToUser And NoToUser.Checked Then
                If Me.cboUserMapping.Items.Count > 0 Then
                    Me.cboUserMapping.SelectedIndex = 0
                End If
                Me.UserPanel.Enabled = False
            End If
            If sender Is YestoUser And YestoUser.Checked Then
                Me.UserPanel.Enabled = True
            End If

            If sender Is NoToPermission And NoToPermission.Checked Then
                If Me.cboPermissionMapping.Items.Count > 0 Then
                    Me.cboPermissionMapping.SelectedIndex = 0
                End If
                Me.PermissionPanel.Enabled = False
            End If
            If sender Is YesToPermission And YesToPermission.Checked Then
                Me.PermissionPanel.Enabled = True
            End If
            Me.IsDirty = True
        Catch ex As Exception

        End Try
    End Sub

#Region " Show Error "

    Protected Overloads Sub ShowFieldError(ByVal control As System.Windows.Forms.Control, ByVal error_Renamed As String)
        ' Shows the error icon to the right of the control and repeats the message in a box titled
        ' with the control's form caption.
        Me.FormViewError.SetIconAlignment(control, System.Windows.Forms.ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, error_Renamed)
        System.Windows.Forms.MessageBox.Show(error_Renamed, control.FindForm().Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub

    Protected Overloads Sub ClearFieldError(ByVal control As System.Windows.Forms.Control)
        ' Setting an empty error string removes the icon for that control only.
        Me.FormViewError.SetError(control, "")
    End Sub

    Protected Overloads Function GetFieldError(ByVal control As System.Windows.Forms.Control) As String
        Return Me.FormViewError.GetError(control)
    End Function

    Protected Overloads Sub ClearAllErrors()
        ' Removes the error icons from every control on this view's error provider.
        Me.FormViewError.Clear()
    End Sub

#End Region

End Class
End Namespace
