' Shows and edits one task's settings on a wizard page: how items are created or updated, whether
' attachments migrate, the reference template and the alternate file name mask. Load copies values
' from the shared TaskSettings into the controls. Before it looks anything up, it starts the
' template process, whose ProcessStart handler fills the template combo. Validate checks the mask
' only while its text box is enabled, and Save writes the control state back into the same
' TaskSettings object. Event handlers keep dependent controls enabled or disabled and mark the
' page dirty. The IWizardViewTransition properties tell the hosting wizard which navigation
' buttons apply.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class ItemOptionsView
    Inherits FormView
    Implements IWizardViewTransition

#Region "Variables and Properties"

    ''' <summary>
    ''' The settings object handed in by the wizard. Load reads it and Save writes into it, so saved
    ''' choices reach every holder of this reference.
    ''' </summary>
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' The ProcessStart handler replaces this instance each time it runs, and its Profiles list
    ''' becomes the combo's items.
    ''' </summary>
    Private _defaultReferenceMapping As DefaultReferenceMapping
    ''' <summary>
    ''' Declared WithEvents so that its ProcessStart event reaches
    ''' processStatusUpdater_ProccessStart below.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.UseSeparateThread)

#End Region

#Region "Methods"

    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' A 16x16 rendering of the system Information icon is used as the hint image beside the
        ' mask field.
        AlternateFileNameTagPictureBox.Image = (New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)).ToBitmap()

        _defaultReferenceMapping = New DefaultReferenceMapping(False)
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            SupportsCancel = True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get

            ' Finish is offered on the last page (no next view name) or whenever the wizard object
            ' is not new. Or evaluates both sides, so GetWizardObjectIsNewValue is always called.
            Return Me.Navigator.NextViewName = String.Empty Or (Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm))

        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' An empty view name from the navigator means there is no page in that direction.
            SupportsBack = (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            SupportsNext = (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips Validate, so an invalid mask never blocks the Back button.
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            ' Redrawing is locked while controls are filled. The Finally block unlocks with
            ' IntPtr.Zero even when a step throws.
            GridView.LockWindowUpdate(Me.Handle)

            ' Starts the template process, whose ProcessStart handler clears and refills
            ' cmbReferenceTemplates. The lookup below relies on the combo having been filled by
            ' that handler.
            processStatusUpdater.StartProcess(Me, BuildTaskVariableResources.GetTemplates, Nothing)

            Dim index As Integer
            ' An empty saved name falls back to the default mapping name. For example, a saved "
            ' Custom " is trimmed to "Custom". If "Custom" is not in the list, FindStringExact
            ' returns -1, the selection is cleared, and Save later stores the default name.
            If String.IsNullOrEmpty(_taskSettings.ItemOptions.ReferenceTemplateName) Then
                index = cmbReferenceTemplates.FindStringExact(DefaultReferenceMapping.DEFAULT_MAPPING_NAME)
            Else
                index = cmbReferenceTemplates.FindStringExact(_taskSettings.ItemOptions.ReferenceTemplateName.Trim())
            End If

            cmbReferenceTemplates.SelectedIndex = index

            With CType(Me.Navigator, ITaskContext)
                _sourceWeb = .SourceWeb
                _destinationWeb = .DestinationWeb
            End With

            ' Only Create and Update choose a radio button. Any other value leaves the designer's
            ' default checked.
            If _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Create Then
                CreateNewRadioButton.Checked = True
            ElseIf _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update Then
                UpdateRadioButton.Checked = True
            End If

            ' Existing-item choices are restored only for Update. A Create task carries CreateNew,
            ' which no case here matches.
            If _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update Then
                Select Case _taskSettings.ItemOptions.Option
                    Case ItemOptions.ExistingItemSettingsOptions.Overwrite_Change : OverwriteItemRadioButton.Checked = True
                    Case ItemOptions.ExistingItemSettingsOptions.CreateNewVersion : CreateNewVersionRadioButton.Checked = True
                    Case ItemOptions.ExistingItemSettingsOptions.Skip : SkipItemRadioButton.Checked = True
                End Select
            End If

            ' Attachment options
            Select Case _taskSettings.AttachmentSettings.AttachmentOption
                ' Values other than No and Yes leave both attachment radio buttons as the designer
                ' set them.
                Case MigrateAttachmentOptions.No
                    DonotMigrateRadioButton.Checked = True

                Case MigrateAttachmentOptions.Yes
                    MigrateFromSourceRadioButton.Checked = True

            End Select


            ' Runs after the radio buttons are set, so the enabled states follow the loaded values
            ' rather than the designer defaults.
            InvalidateControls()

            ' Assigning Text raises TextChanged when the value differs, and that handler sets
            ' IsDirty.
            If String.IsNullOrEmpty(_taskSettings.ItemOptions.AlternateFileNameTag) Then
                AlternateFileMaskTextBox.Text = SecureSiteMapPageDetailsHyperLink
            Else
                AlternateFileMaskTextBox.Text = _taskSettings.ItemOptions.AlternateFileNameTag
            End If

        Catch ex As Exception
            ' A failure is logged and loading stops at that step, so later controls keep their
            ' designer state.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemOptionsView", LoadErrorText, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            ' The base Load runs in Finally, so it also happens after an error.
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True untouched when the mask box is disabled, which is when attachments are not
    ''' migrated. Otherwise the checks run in order: empty, longer than 50 characters, then invalid
    ''' file name characters. Each failure shows its own message.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Dim result As Boolean = True

        If AlternateFileMaskTextBox.Enabled Then

            If String.IsNullOrEmpty(AlternateFileMaskTextBox.Text.Trim()) Then
                MyBase.ShowErrorMessage(AlternateFileMaskTextBox, AlternateFileNameRequired, PageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                result = False
            ElseIf AlternateFileMaskTextBox.Text.Trim().Length > 50 Then
                MyBase.ShowErrorMessage(AlternateFileMaskTextBox, AlternateFileMaskRequired, PageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                result = False
            ElseIf Not IsValidAlternateFileMask(AlternateFileMaskTextBox.Text.Trim()) Then
                result = False
            Else
                result = True
            End If

        End If

        Return result
    End Function

    Public Overrides Sub Save()

        ' The first checked item radio button decides both Option and ItemAction. If none is
        ' checked, the previous values stay.
        Try

            'Determine the ItemUpdatePolicyOption depending on the option selected
            If CreateNewRadioButton.Checked Then
                _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNew
                _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Create
            ElseIf OverwriteItemRadioButton.Checked Then
                _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Overwrite_Change
                _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update
            ElseIf CreateNewVersionRadioButton.Checked Then
                _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion
                _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update
            ElseIf SkipItemRadioButton.Checked Then
                _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Skip
                _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update
            End If

            ' Save the attachment options.
            If MigrateFromSourceRadioButton.Checked Then
                ' Anything other than MigrateFromSource, including neither button being checked,
                ' is stored as No.
                _taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.Yes
            Else
                _taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.No
            End If

            ' Always set to DatabaseColumnDefaultValue, whatever the controls show.
            _taskSettings.ItemOptions.ReferenceColumnOption = Pelvera.XPlica.Exporting.Model.ReferenceColumnOption.DatabaseColumnDefaultValue
            If cmbReferenceTemplates.SelectedItem IsNot Nothing Then
                _taskSettings.ItemOptions.ReferenceTemplateName = cmbReferenceTemplates.SelectedItem.ToString()
            Else
                _taskSettings.ItemOptions.ReferenceTemplateName = String.Empty
            End If
            ' A missing selection or empty item text is stored as the default mapping name, so a
            ' completed Save never leaves the template name empty.
            If String.IsNullOrEmpty(_taskSettings.ItemOptions.ReferenceTemplateName) Then
                _taskSettings.ItemOptions.ReferenceTemplateName = DefaultReferenceMapping.DEFAULT_MAPPING_NAME
            End If
            ' Stored trimmed even when the mask box is disabled.
            _taskSettings.ItemOptions.AlternateFileNameTag = AlternateFileMaskTextBox.Text.Trim()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemOptionsView", SaveErrorText, ex.Message)
        Finally
            ' The base Save runs in Finally, so it runs even when copying the values fails.
            MyBase.Save()
        End Try

    End Sub

    ''' <summary>
    ''' Removes the SOURCE_SITE, DESTINATION_SITE and SCHEDULE_NAME tags so that only the literal
    ''' text is checked by TaskManagerBase.IsValidFileName. For example, SOURCE_SITE followed by
    ''' "_copy" is checked as "_copy".
    ''' </summary>
    Private Function IsValidAlternateFileMask(ByVal alternateFileNameMask As String) As Boolean

        ' Starts as True, so an exception during the check is logged and the mask counts as valid.
        IsValidAlternateFileMask = True
        Try

            alternateFileNameMask = alternateFileNameMask.Replace(TagValues.SOURCE_SITE, String.Empty)
            alternateFileNameMask = alternateFileNameMask.Replace(TagValues.DESTINATION_SITE, String.Empty)
            alternateFileNameMask = alternateFileNameMask.Replace(TagValues.SCHEDULE_NAME, String.Empty)

            If Not TaskManagerBase.IsValidFileName(alternateFileNameMask) Then
                MessageBox.Show(String.Format(CommonResources.FileNameError, AlternateFileNameResource), PageTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                ' Focus and select all so that the user can retype the mask at once.
                AlternateFileMaskTextBox.Focus()
                AlternateFileMaskTextBox.SelectAll()
                IsValidAlternateFileMask = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemOptionsView", GetType(ItemOptionsView).Name + " - " + "Error occurs while checking for valid alternate file name.", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The unique-column panel is disabled while Create new is chosen. The mask controls are
    ''' enabled unless Do not migrate is checked, so they stay enabled when neither attachment
    ''' button is checked.
    ''' </summary>
    Private Sub InvalidateControls()
        UniqueColumnValuesPanel.Enabled = Not Me.CreateNewRadioButton.Checked

        Dim attachmentsExist As Boolean = Not String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile)

        ' Initiate values for the Attachment Options.
        Dim migrateAttachments As Boolean = Not DonotMigrateRadioButton.Checked

        AlternateFileMaskButton.Enabled = migrateAttachments
        AlternateFileMaskTextBox.Enabled = migrateAttachments
        AlternateFileNameLabel.Enabled = migrateAttachments
        AlternateFileNameTagPictureBox.Visible = migrateAttachments
    End Sub

    ''' <summary>
    ''' Runs only when a metadata file is named and the content table has at least one column.
    ''' Column names are compared case-insensitively against DC_Attachments, DC_Versions and
    ''' DC_VersionNames.
    ''' </summary>
    Private Sub AddMetadataFields()
        Try

            If Not String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) AndAlso _taskSettings.Lookup.ContentTable IsNot Nothing AndAlso _taskSettings.Lookup.ContentTable.Columns.Count > 0 Then

                For Each aDataColumn As DataColumn In _taskSettings.Lookup.ContentTable.Columns

                    If aDataColumn.ColumnName.ToLower <> DC_Attachments.ToLower And aDataColumn.ColumnName.ToLower <> DC_Versions.ToLower And aDataColumn.ColumnName.ToLower <> DC_VersionNames.ToLower Then

                    End If
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemOptionsView", GetType(ItemOptionsView).Name + " - " + "Error occurs while adding metadata columns to the combo box control.", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the exact match, or the first item when there is none. For example, looking up
    ''' "Title" in a three-item combo without it selects index 0. An empty combo keeps its
    ''' selection.
    ''' </summary>
    Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
        Try

            Dim foundIndex As Integer = sender.FindStringExact(find)

            'Select the first item if the entry is not found in the combo box
            If foundIndex < 0 Then
                foundIndex = 0
            End If

            If (sender.Items.Count > 0) Then
                sender.SelectedIndex = foundIndex
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DmsMigrationView.SOURCE_NAME, GetType(ItemOptionsView).Name + " - " + "Error occurs while searching and selecting the metadata field in the combo box control.", ex.Message)
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' One handler serves all four item radio buttons. It refreshes only the panel's enabled state.
    ''' </summary>
    Private Sub CreateNewRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewRadioButton.CheckedChanged, CreateNewVersionRadioButton.CheckedChanged, OverwriteItemRadioButton.CheckedChanged, SkipItemRadioButton.CheckedChanged
        UniqueColumnValuesPanel.Enabled = Not Me.CreateNewRadioButton.Checked
    End Sub

    ''' <summary>
    ''' Switching attachment options raises CheckedChanged on both buttons, so this runs twice per
    ''' change. Both runs give the same result.
    ''' </summary>
    Private Sub AttachmentSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MigrateFromSourceRadioButton.CheckedChanged, DonotMigrateRadioButton.CheckedChanged
        InvalidateControls()
        IsDirty = True
    End Sub

    Private Sub AlternateFileMaskTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlternateFileMaskTextBox.TextChanged
        ' Any edit clears the base view's error state and marks the page dirty.
        ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds sample values for the macro dialog. The schedule name comes from the task name or a
    ''' fallback, the ticks value is the current time formatted with TICKS_VALUE, and the version is
    ''' 1.
    ''' </summary>
    Private Sub AlternateFileMaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlternateFileMaskButton.Click
        Dim dlgView As MacroBuilderDialog = Nothing
        Dim keyValue As Dictionary(Of String, String) = Nothing
        Try
            keyValue = New Dictionary(Of String, String)

            If Not String.IsNullOrEmpty(_taskSettings.TaskName) Then
                keyValue.Add(TagValues.SCHEDULE_NAME, _taskSettings.TaskName)
            Else
                keyValue.Add(TagValues.SCHEDULE_NAME, SecureSiteMapPageParentHyperLink)
            End If

            keyValue.Add(TagValues.TICKS, DateTime.Now.ToString(TagValues.TICKS_VALUE))
            keyValue.Add(TagValues.VERSION, CStr(1))

            dlgView = New MacroBuilderDialog(AlternateFileMaskResource, AlternateFileMaskTextBox.Text.Trim(), keyValue)
            ' The dialog may return empty text, which Validate then rejects while migration is on.
            dlgView.CanResultBeEmpty = True
            dlgView.Text = AlternateFileNameResource
            dlgView.SetMacroHeaderTitle(TagValues.SOURCE_SITE, TagValues.DESTINATION_SITE)
            dlgView.MacroBraceStyle = Windows.Application.UI.MacroFieldParenthesis.DoubleBrace
            If dlgView.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Replaced only when the dialog returns OK. The new text then raises TextChanged
                ' and marks the page dirty.
                AlternateFileMaskTextBox.Text = dlgView.Result
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ItemOptionsView", GetType(ItemOptionsView).Name + " - " + "Error while opening the macro fields dialog window.", ex.Message)
        Finally
            If keyValue IsNot Nothing Then
                keyValue = Nothing
            End If
            If dlgView IsNot Nothing Then
                ' Disposed in Finally, so the dialog is released even if ShowDialog throws.
                CType(dlgView, System.ComponentModel.Component).Dispose()
                dlgView = Nothing
            End If
        End Try
    End Sub

    Private Sub processStatusUpdater_ProccessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        ' Acts only on the template process started in Load. It rebuilds the mapping, lists its
        ' profiles and selects the default, and Load may then replace that selection with the
        ' saved name.
        If processName = BuildTaskVariableResources.GetTemplates Then
            cmbReferenceTemplates.Items.Clear()
            ' Populating task variables
            _defaultReferenceMapping = New DefaultReferenceMapping(False)
            For Each aItem As String In _defaultReferenceMapping.Profiles
                cmbReferenceTemplates.Items.Add(aItem)
            Next aItem
            cmbReferenceTemplates.SelectedIndex = cmbReferenceTemplates.FindStringExact(DefaultReferenceMapping.DEFAULT_MAPPING_NAME)
        End If
    End Sub

#End Region

    Private Sub btnManageTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click

    End Sub
End Class
End Namespace
