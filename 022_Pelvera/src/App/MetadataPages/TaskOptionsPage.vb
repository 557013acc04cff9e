' Shows and edits one task's run options: how existing file versions are handled, whether problems
' count as errors or warnings, whether to stop on warnings, and what to do with files checked out
' by users. Load copies values from the TaskSettings held in mSettings into radio buttons, a combo
' box and a checkbox. Validate rejects a non-default version action while those options are
' disabled, and Save writes the control state back into the same settings. Every option change
' marks the page dirty and refreshes wizard navigation.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model


Namespace App.MetadataPages
Friend Class TaskOptionsPage
    Inherits WizardPageBase
    Implements IWizardPage


    ''' <summary>
    ''' Stores the settings before InitializeComponent, then turns the system information and
    ''' exclamation icons into 16x16 bitmaps for the two icon controls.
    ''' </summary>
    Friend Sub New(ByVal title As String, ByVal taskSettings As TaskSettings)
        MyBase.New(title)
        Me.mSettings = taskSettings
        InitializeComponent()

        Me.ReferenceInfoIcon.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()
        Me.ErrorIcon.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Exclamation, 16, 16).ToBitmap()

    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            AppHost.WindowRedrawLock.Attach(Me.Handle)

            Me.mLookup = Me.mSettings.Lookup
            Dim contentTable As DataTable = Me.mLookup.ContentTable

            ' The header panel is shown only for Update tasks.
            Me.HeaderPanel.Visible = CType(Me.mSettings, TaskBase).GetActionType() = BaseActionType.Update
            ' With no reference column configured, the label falls back to "Name" and the
            ' information icon is shown.
            If String.IsNullOrEmpty(Me.mSettings.Metadata.ReferenceColumn) Then
                Me.ReferenceColumnLabel.Text = "Name"
                Me.ReferenceInfoIcon.Visible = True
            Else
                Me.ReferenceColumnLabel.Text = Me.mSettings.Metadata.ReferenceColumn
                Me.ReferenceInfoIcon.Visible = False
            End If

            ' In VB, Nothing compares equal to String.Empty, so this agrees with the IsNullOrEmpty
            ' test above. For example, an Update task with an empty reference column gives False,
            ' which leaves only the default action selectable. Any other action type, or a set
            ' column, enables all four options.
            Me.SetActionOptionsEnabled(Not (CType(Me.mSettings, TaskBase).GetActionType() = BaseActionType.Update AndAlso Me.mSettings.Metadata.ReferenceColumn = String.Empty))

        Catch ex As Exception
            ' A failure here is logged and Load carries on with the remaining steps, so the
            ' controls below are still filled.
            Logging.LogHost.GetInstance().WriteToLog("TaskOptionsPage", MessageText.LoadSettingsError(), ex.Message)
        End Try

        ' Sets an initial version choice from the suppress flag. When StandardActionOption is set,
        ' the ItemAction mapping below overrides it.
        If Me.mSettings.FileOptions.VersionSuppressRequired Then
            Me.RadioSuppressVersion.Checked = True
        Else
            Me.RadioKeepVersion.Checked = True
        End If

        If Me.mSettings.Metadata.StandardActionOption Then
            Me.ErrorHintPanel.Visible = False
            ' UpdateActionColumn and AddVersion both map to the keep-version option. Unknown
            ' values fall back to the default action. The error hint was hidden just above and is
            ' then recomputed from the date and user options.
            Select Case Me.mSettings.Metadata.ItemAction
                Case ItemActionOptions.None
                    Me.RadioDefaultAction.Checked = True
                Case ItemActionOptions.UpdateActionColumn, ItemActionOptions.AddVersion
                    Me.RadioKeepVersion.Checked = True
                Case ItemActionOptions.Overwrite
                    Me.RadioOverwriteAction.Checked = True
                Case ItemActionOptions.Replace
                    Me.RadioSuppressVersion.Checked = True
                Case Else
                    Me.RadioDefaultAction.Checked = True
            End Select

            UpdateErrorHint()
        End If


        If Me.mSettings.Metadata.CountAsError Then
            ' If the combo does not contain the chosen text, SelectedIndex stays at -1, which the
            ' check below resets to the first item.
            Me.ResultComboBox.SelectedItem = "Error"
        Else
            Me.ResultComboBox.SelectedItem = "Warning"
        End If

        ' The checkbox is stored inverted: it is checked when DoesContinueWithWarnings is False.
        ' Save applies the same inversion back.
        If Me.mSettings.Metadata.DoesContinueWithWarnings Then
            Me.ContinueWarningsCheckBox.Checked = False
        Else
            Me.ContinueWarningsCheckBox.Checked = True
        End If


        If Me.ResultComboBox.SelectedIndex < 0 Then
            Me.ResultComboBox.SelectedIndex = 0
        End If

        ' Update, Upload and Delete show the count panel, and Delete also hides the continue
        ' checkbox. Any other action type leaves both at their designer state.
        If CType(Me.mSettings, TaskBase).GetActionType() = BaseActionType.Update Or CType(Me.mSettings, TaskBase).GetActionType() = BaseActionType.Upload Then
            Me.CountPanel.Visible = True
        ElseIf CType(Me.mSettings, TaskBase).GetActionType() = BaseActionType.Delete Then
            Me.CountPanel.Visible = True
            Me.ContinueWarningsCheckBox.Visible = False
        End If


        ' A value without a case here leaves all three checked-out radios as designed.
        Select Case Me.mSettings.FileOptions.UserCheckedOutAction
            Case FileOptions.CheckedOutUserOptions.LeaveAsIs
                Me.RadioCheckedOutKeep.Checked = True
            Case FileOptions.CheckedOutUserOptions.CheckIn
                Me.RadioCheckedOutCheckIn.Checked = True
            Case FileOptions.CheckedOutUserOptions.Overwrite
                Me.RadioCheckedOutDiscard.Checked = True
        End Select


        ' Checking radios above already fires the change handlers, but the page is marked dirty
        ' here in every case, even if nothing changed.
        Me.IsDirty = True
    End Sub

    Public Overrides Function Validate() As Boolean
        Try

            ' Uses non-short-circuit And. The keep-version radio is disabled only by
            ' SetActionOptionsEnabled(False). For example, if Load checked the suppress radio from
            ' VersionSuppressRequired on an Update task with no reference column, this fails and
            ' the user must pick the default action.
            If Not Me.RadioKeepVersion.Enabled And Not Me.RadioDefaultAction.Checked Then
                Me.ShowMessage(Me.RadioDefaultAction, "Existing version applied to all files is not allowed for selected action. Please select another option for existing version action", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            ' An exception is logged and validation falls through to the base check instead of
            ' failing.
            Logging.LogHost.GetInstance().WriteToLog("TaskOptionsPage", MessageText.ValidateSettingsError(), ex.Message)
        End Try

        Return MyBase.Validate()
    End Function

    Public Overrides Sub Save()
        MyBase.Save()


        ' Each non-default choice clears ActionColumn and sets VersionSuppressRequired to match.
        ' The default choice leaves that flag unchanged. Without StandardActionOption, ItemAction
        ' is always reset to None.
        If Me.mSettings.Metadata.StandardActionOption Then
            If Me.RadioDefaultAction.Checked Then
                Me.mSettings.Metadata.ItemAction = ItemActionOptions.None
                Me.mSettings.Metadata.ActionColumn = ""
            ElseIf Me.RadioKeepVersion.Checked Then
                Me.mSettings.Metadata.ItemAction = ItemActionOptions.AddVersion
                Me.mSettings.Metadata.ActionColumn = ""
                Me.mSettings.FileOptions.VersionSuppressRequired = False
            ElseIf Me.RadioOverwriteAction.Checked Then
                Me.mSettings.Metadata.ItemAction = ItemActionOptions.Overwrite
                Me.mSettings.Metadata.ActionColumn = ""
                Me.mSettings.FileOptions.VersionSuppressRequired = False
            ElseIf Me.RadioSuppressVersion.Checked Then
                Me.mSettings.Metadata.ItemAction = ItemActionOptions.Replace
                Me.mSettings.Metadata.ActionColumn = ""
                Me.mSettings.FileOptions.VersionSuppressRequired = True
            End If
        Else
            Me.mSettings.Metadata.ItemAction = ItemActionOptions.None
        End If

        ' Any selection other than "Error", including none, stores False.
        If Me.ResultComboBox.SelectedItem = "Error" Then
            Me.mSettings.Metadata.CountAsError = True
        Else
            Me.mSettings.Metadata.CountAsError = False
        End If

        If Me.ContinueWarningsCheckBox.Checked Then
            Me.mSettings.Metadata.DoesContinueWithWarnings = False
        Else
            Me.mSettings.Metadata.DoesContinueWithWarnings = True
        End If
        If Me.mSettings.Metadata.StandardActionOption Then


        Else
            Me.mSettings.Metadata.ItemAction = ItemActionOptions.None
        End If


        ' If no radio is checked, the fallback is Overwrite, the same value as the discard option.
        If Me.RadioCheckedOutKeep.Checked Then
            Me.mSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.LeaveAsIs
        ElseIf Me.RadioCheckedOutCheckIn.Checked Then
            Me.mSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.CheckIn
        ElseIf Me.RadioCheckedOutDiscard.Checked Then
            Me.mSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Overwrite
        Else
            Me.mSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Overwrite
        End If

        ' Marks the wizard navigator dirty, not just this page.
        Navigator.IsDirty = True
    End Sub

#Region " Private Methods "


    Private Sub UpdateErrorHint()
        Try
            ' The hint shows when at least one of the eight file and folder created/modified date
            ' or user options is not DoNotUpdate, and only while the suppress-version option is
            ' enabled. If all eight are DoNotUpdate, or suppress is disabled, it stays hidden. Any
            ' exception hides it.
            Me.ErrorHintPanel.Visible = Not (Me.mSettings.Metadata.FileCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FileModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FileCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FileModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FolderCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FolderModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FolderCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotUpdate AndAlso Me.mSettings.Metadata.FolderModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotUpdate) And Me.RadioSuppressVersion.Enabled

        Catch ex As Exception
            Me.ErrorHintPanel.Visible = False
        End Try
    End Sub


    ''' <summary>
    ''' A checked-out option change marks the page dirty and asks the wizard to refresh its buttons.
    ''' </summary>
    Private Sub CheckedOutOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioCheckedOutDiscard.CheckedChanged, RadioCheckedOutKeep.CheckedChanged, RadioCheckedOutCheckIn.CheckedChanged
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub


    ''' <summary>
    ''' Fires for both the radio being checked and the one being unchecked, so each switch runs this
    ''' twice.
    ''' </summary>
    Private Sub ActionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioKeepVersion.CheckedChanged, RadioSuppressVersion.CheckedChanged, RadioDefaultAction.CheckedChanged, RadioOverwriteAction.CheckedChanged
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub

    Private Sub Option_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub


    Private Sub Setting_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        Me.UpdateNavigation()
    End Sub

#End Region

    ''' <summary>
    ''' Back is offered only when the navigator has a previous view name.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish and Next are exclusive: an empty next view name offers Finish, and any other name
    ''' offers Next.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return True
        End Get
    End Property


#Region " Form Controls "


    ''' <summary>
    ''' The default action is always enabled, so a valid choice always remains. Only the other three
    ''' follow the flag.
    ''' </summary>
    Private Sub SetActionOptionsEnabled(ByVal enabled As Boolean)
        Me.RadioDefaultAction.Enabled = True
        Me.RadioKeepVersion.Enabled = enabled
        Me.RadioOverwriteAction.Enabled = enabled
        Me.RadioSuppressVersion.Enabled = enabled

    End Sub

    Private Sub SelectComboItem(ByVal combo As ComboBox, ByVal header As String)
        Try
            ' If the exact text is not found, FindStringExact returns -1 and the first item is
            ' used. An empty combo is left untouched.
            Dim index As Integer = combo.FindStringExact(header)
            If index < 0 Then index = 0
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            Logging.LogHost.GetInstance().WriteToLog(MessageText.ComboSelectionSource(), MessageText.ComboSelectionError(), ex.Message)
        End Try
    End Sub


    Private Sub ShowVersioningSettingsHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        ' Builds the help location by joining the help prefix, the application's startup folder
        ' and the versioning-settings topic, then passes it to the shell.
        Process.Start(MessageText.HelpUrlPrefix() & Application.StartupPath & MessageText.VersioningSettingsHelpTopic())

    End Sub

    Private Sub ShowVersioningHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        ' Same as the handler above, but with the general versioning topic.
        Process.Start(MessageText.HelpUrlPrefix() & Application.StartupPath & MessageText.VersioningHelpTopic())
    End Sub


#End Region

End Class
End Namespace
