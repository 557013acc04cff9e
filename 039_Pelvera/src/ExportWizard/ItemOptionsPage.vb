' Wizard page that edits a task's item, attachment, reference-template and alternate-file-name
' options. Load copies values from the TaskSettings object given to the constructor into radio
' buttons, the template combo and the file-name box, Validate checks the file name only while that
' box is enabled, and Save writes the controls back into the same object. The template combo is
' refilled by the ProgressReporter's update handler for the process name "GetSharePointData",
' which Load and the browse button both start before they pick a selection. The attachment and
' file-name handlers keep control enablement in step and mark the page dirty.
Imports System
Imports Pelvera.Windows.Application
Imports System.Collections.Generic


Namespace ExportWizard
Partial Friend Class ItemOptionsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    Friend Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)

        ' MyBase.New must be the first statement of a derived constructor in Visual Basic.
        MyBase.New(viewName)

        ' Stored before InitializeComponent; Load reads from this object and Save writes to it.
        Me.taskSettings = settings

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Builds a 16x16 bitmap from the system Information icon for the hint next to the
        ' file-name box.
        Me.InfoIconPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        Me.dataSourceHelper = New AppHost.DataSourceHelper()

    End Sub


    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Visual Basic string equality treats Nothing as "", so a missing next view name also
            ' enables Finish; for example, NextViewName = Nothing gives True here.
            Return (CType(Me.Navigator.NextViewName, String) = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' Back is offered only when a previous view name exists; Nothing compares equal to ""
            ' and disables it.
            Return Not (CType(Me.Navigator.PreviousViewName, String) = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not (CType(Me.Navigator.NextViewName, String) = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()

        Try

            ' The busy cursor is cleared in Finally, so an exception part way through still
            ' restores the window.
            AppHost.GridHelper.SetBusyWindow(Me.Handle)

            ' Runs the handler that clears and refills the template combo and preselects "Default
            ' Template"; the lines below then replace that selection with the saved name.
            Me.processStatusUpdater.StartProcess(Me, "GetSharePointData", Nothing)

            Dim referenceTemplateIndex As Integer

            If String.IsNullOrEmpty(Me.taskSettings.ItemOptions.ReferenceTemplateName) Then
                ' An empty or null stored name falls back to the "Default Template" entry.
                referenceTemplateIndex = Me.ReferenceTemplateComboBox.FindStringExact("Default Template")
            Else
                referenceTemplateIndex = Me.ReferenceTemplateComboBox.FindStringExact(Me.taskSettings.ItemOptions.ReferenceTemplateName.Trim())
            End If
            ' FindStringExact returns -1 when nothing matches, which leaves the combo with no
            ' selection; Save then stores "Default Template".
            Me.ReferenceTemplateComboBox.SelectedIndex = referenceTemplateIndex

            ' If the navigator does not implement IExportTaskHost the cast throws, the error is
            ' logged, and every radio and text setting below is skipped.
            Dim taskHost As ActivityLogExport.IExportTaskHost = CType(Me.Navigator, ActivityLogExport.IExportTaskHost)
            Me.sourceWeb = taskHost.SourceWeb
            Me.destinationWeb = taskHost.DestinationWeb

            ' Only these two actions are mapped; any other value leaves the radios in their
            ' designer state.
            Select Case Me.taskSettings.ItemOptions.ItemAction
                Case Pelvera.XPlica.Exporting.Model.ItemActionOptions.CreateAsNew
                    Me.SkipItemsRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.ItemActionOptions.UpdateExisting
                    Me.ExistingItemsRadio.Checked = True
            End Select

            ' Sub-options are restored only for UpdateExisting, because the option Save writes for
            ' CreateAsNew (AllowCreateAsNewItem) has no radio of its own.
            If Me.taskSettings.ItemOptions.ItemAction = Pelvera.XPlica.Exporting.Model.ItemActionOptions.UpdateExisting Then
                Select Case Me.taskSettings.ItemOptions.Option
                    Case Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.UpdateExistingOnly
                        Me.ReplaceExistingRadio.Checked = True
                    Case Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CreateAsNewOnlyIfItemExistsInSource
                        Me.MergeExistingRadio.Checked = True
                    Case Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.DoNotOverrideExistingItem
                        Me.KeepExistingRadio.Checked = True
                End Select
            End If
            Select Case Me.taskSettings.AttachmentSettings.AttachmentOption
                Case Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateAttachmentsAsSeperateItems
                    Me.IncludeAttachmentsRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateAttachmentPropertiesOnly
                    Me.SkipAttachmentsRadio.Checked = True
            End Select

            ' Called after the radios are set so control enablement matches the restored choices.
            Me.UpdateAttachmentControls()

            If String.IsNullOrEmpty(Me.taskSettings.ItemOptions.AlternateFileNameTag) = True Then
                ' An empty stored tag defaults to the item ID macro.
                Me.AlternateFileNameTextBox.Text = "%(ItemID)"
            Else
                Me.AlternateFileNameTextBox.Text = Me.taskSettings.ItemOptions.AlternateFileNameTag
            End If


        Catch ex As System.Exception
            ' The error is only logged; Finally still clears the busy cursor and runs the base
            ' Load.
            Logging.LogManager.GetLogger().WriteToLog("TemplateMapperItems", "Load()", ex.Message)
        Finally
            AppHost.GridHelper.SetBusyWindow(IntPtr.Zero)
            MyBase.Load()
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean

        ' The box is disabled when attachments are skipped, and then any text passes.
        If AlternateFileNameTextBox.Enabled = True Then
            If String.IsNullOrEmpty(Me.AlternateFileNameTextBox.Text.Trim()) Then
                Me.ShowValidationMessage(Me.AlternateFileNameTextBox, "Alternate file name cannot be empty.", "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf Me.AlternateFileNameTextBox.Text.Trim().Length > 50 Then
                Me.ShowValidationMessage(Me.AlternateFileNameTextBox, "Alternate file name cannot be greater than 50 characters.", "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                If Me.IsValidAlternateFileName(Me.AlternateFileNameTextBox.Text.Trim()) = False Then
                    Return False
                End If
            End If

        End If
        Return True

    End Function

    Public Overrides Sub Save()

        Try

            ' The first checked radio wins and sets both Option and ItemAction as a pair, matching
            ' the mapping Load reverses; if none is checked, both settings keep their previous
            ' values.
            If Me.SkipItemsRadio.Checked Then
                Me.taskSettings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.AllowCreateAsNewItem
                Me.taskSettings.ItemOptions.ItemAction = Pelvera.XPlica.Exporting.Model.ItemActionOptions.CreateAsNew
            ElseIf Me.ReplaceExistingRadio.Checked Then
                Me.taskSettings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.UpdateExistingOnly
                Me.taskSettings.ItemOptions.ItemAction = Pelvera.XPlica.Exporting.Model.ItemActionOptions.UpdateExisting
            ElseIf Me.MergeExistingRadio.Checked Then
                Me.taskSettings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CreateAsNewOnlyIfItemExistsInSource
                Me.taskSettings.ItemOptions.ItemAction = Pelvera.XPlica.Exporting.Model.ItemActionOptions.UpdateExisting
            ElseIf Me.KeepExistingRadio.Checked Then
                Me.taskSettings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.DoNotOverrideExistingItem
                Me.taskSettings.ItemOptions.ItemAction = Pelvera.XPlica.Exporting.Model.ItemActionOptions.UpdateExisting
            End If

            ' Any state other than Include stores PropertiesOnly, including neither radio checked.
            If Me.IncludeAttachmentsRadio.Checked = True Then
                Me.taskSettings.AttachmentSettings.AttachmentOption = Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateAttachmentsAsSeperateItems
            Else
                Me.taskSettings.AttachmentSettings.AttachmentOption = Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateAttachmentPropertiesOnly
            End If

            ' Always written as XML whatever the controls show.
            Me.taskSettings.ItemOptions.ReferenceColumnOption = Pelvera.XPlica.Exporting.Model.ReferenceColumnOption.XML

            ' Convert.ToString(Nothing) returns String.Empty, so an unselected combo falls through
            ' to the "Default Template" default.
            Me.taskSettings.ItemOptions.ReferenceTemplateName = Convert.ToString(Me.ReferenceTemplateComboBox.SelectedItem)
            If String.IsNullOrEmpty(Me.taskSettings.ItemOptions.ReferenceTemplateName) Then

                Me.taskSettings.ItemOptions.ReferenceTemplateName = "Default Template"
            End If

            ' Stored trimmed, the same form Validate checked.
            Me.taskSettings.ItemOptions.AlternateFileNameTag = Me.AlternateFileNameTextBox.Text.Trim()


        Catch ex As System.Exception
            Logging.LogManager.GetLogger().WriteToLog("TemplateMapperItems", "Save()", ex.Message)
        Finally
            ' Runs even when the steps above throw, so the base save always happens after any
            ' settings that were already written.
            MyBase.Save()
        End Try

    End Sub

    Private Function IsValidAlternateFileName(ByVal fileName As String) As Boolean

        Dim isValid As Boolean = True

        Try

            ' Strips the three recognised tokens so their % and parenthesis characters are not
            ' judged as file-name characters; for example, "%(Title)-%(ItemID)" leaves "-" to
            ' check, while any other text, including other tokens, is checked as-is.
            fileName = fileName.Replace("%(ItemID)", String.Empty)
            fileName = fileName.Replace("%(Title)", String.Empty)
            fileName = fileName.Replace("%(Name)", String.Empty)

            If AppHost.AccountSettingsStore.IsValidFileName(fileName) = False Then

                ' Shows its own message box rather than ShowValidationMessage, then focuses and
                ' selects the box so the user can retype.
                MessageBox.Show(String.Format(MyBase.StringResources.GetInvalidCharacterFormat(), "String table string : %(AlternateFileNameInvalidCharacterErrorMessage)"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.AlternateFileNameTextBox.Focus()
                Me.AlternateFileNameTextBox.SelectAll()
                isValid = False
            End If
        Catch ex As System.Exception
            ' On an exception isValid stays True, so the name is accepted.
            Logging.LogManager.GetLogger().WriteToLog("TemplateMapperItems", "b4Llo8Key", ex.Message)
        End Try
        Return isValid
    End Function

    Private Sub UpdateAttachmentControls()
        ' The reference-template panel follows the item choice and is disabled only for the
        ' create-as-new option.
        Me.ReferenceTemplatePanel.Enabled = Not Me.SkipItemsRadio.Checked
        Dim enabledCollection As Boolean
        Dim hasMetadataFile As Boolean = Not String.IsNullOrEmpty(Me.taskSettings.Lookup.MetadataFile)
        ' The insert button, file-name box, label and info icon are all enabled only when
        ' attachments are not skipped.
        enabledCollection = Not Me.SkipAttachmentsRadio.Checked
        Me.InsertFieldButton.Enabled = enabledCollection
        Me.AlternateFileNameTextBox.Enabled = enabledCollection
        Me.AlternateFileNameLabel.Enabled = enabledCollection
        Me.InfoIconPictureBox.Visible = enabledCollection

    End Sub

    Private Sub CheckContentColumns()
        Try
            If String.IsNullOrEmpty(Me.taskSettings.Lookup.MetadataFile) = False AndAlso Me.taskSettings.Lookup.ContentTable IsNot Nothing AndAlso Me.taskSettings.Lookup.ContentTable.Columns.Count > 0 Then
                Dim columnTemp As System.Data.DataColumn
                Dim Flag As Boolean
                For Each columnTemp In Me.taskSettings.Lookup.ContentTable.Columns
                    Flag = (Not (columnTemp.ColumnName.ToLower() = "createdby") And Not (columnTemp.ColumnName.ToLower() = "modifiedby") And Not (columnTemp.ColumnName.ToLower() = "contenttypeid"))
                Next
            End If
        Catch ex As System.Exception
            Logging.LogManager.GetLogger().WriteToLog("TemplateMapperItems", "Down2ITem", ex.Message)
        End Try
    End Sub

    Private Sub SelectComboItem(ByVal combo As System.Windows.Forms.ComboBox, ByVal itemText As String)

        Try

            ' A missing text falls back to the first item; the assignment is guarded because index
            ' 0 on an empty combo would throw.
            Dim selIndex As Integer = combo.FindStringExact(itemText)

            If selIndex < 0 Then
                selIndex = 0
            End If

            If combo.Items.Count > 0 Then
                combo.SelectedIndex = selIndex
            End If

        Catch ex As System.Exception
            Logging.LogManager.GetLogger().WriteToLog("TemplateMappingControl", "BindDefaultListCombo", ex.Message)
        End Try

    End Sub

    Private Sub ExistingItemsOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MergeExistingRadio.CheckedChanged, ReplaceExistingRadio.CheckedChanged, SkipItemsRadio.CheckedChanged, KeepExistingRadio.CheckedChanged
        ' Only the template panel is updated here; attachment controls do not depend on the item
        ' choice.
        Me.ReferenceTemplatePanel.Enabled = Not Me.SkipItemsRadio.Checked
    End Sub

    Private Sub AttachmentOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SkipAttachmentsRadio.CheckedChanged, IncludeAttachmentsRadio.CheckedChanged
        Me.UpdateAttachmentControls()
        ' Marks the page dirty after enablement is updated.
        Me.IsDirty = True
    End Sub

    Private Sub AlternateFileNameTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlternateFileNameTextBox.TextChanged
        ' Runs on every text change, then marks the page dirty.
        Me.RefreshState()
        Me.IsDirty = True
    End Sub

    Private Sub InsertFieldButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertFieldButton.Click

        Dim macroValues As Dictionary(Of String, String)
        Dim macroBuilder As WizardViews.MacroBuilderForm = Nothing

        Try

            ' Sample values for the task name, date and counter macros handed to the builder; a
            ' task with an empty name uses the default task name.
            macroValues = New Dictionary(Of String, String)()
            If Not String.IsNullOrEmpty(CType(Me.taskSettings, Pelvera.XPlica.TaskBase).GetTaskName()) Then
                macroValues.Add(Strings2.GetTaskNameMacroKey(), CType(Me.taskSettings, Pelvera.XPlica.TaskBase).GetTaskName())
            Else
                macroValues.Add(Strings2.GetTaskNameMacroKey(), Strings2.GetDefaultTaskName())
            End If
            macroValues.Add(Strings2.GetDateMacroKey(), DateTime.Now.ToString(Strings2.GetDateFormat()))
            ' The counter is given as "1".
            macroValues.Add(Strings2.GetCounterMacroKey(), CStr(1))

            macroBuilder = New WizardViews.MacroBuilderForm("Alternate file name", Me.AlternateFileNameTextBox.Text.Trim(), macroValues)
            macroBuilder.EnableFieldList(True)
            macroBuilder.Text = "Alternate file name field"
            ' Delimiters match the "%(ItemID)" form used by Load and IsValidAlternateFileName.
            macroBuilder.SetMacroDelimiters("%(", ")")
            macroBuilder.SetMacroFieldParenthesis(UI.MacroFieldParenthesis.Single)
            If macroBuilder.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.AlternateFileNameTextBox.Text = macroBuilder.GetMacroText()
            Else
                ' Exit Sub inside Try still runs Finally, so the builder is disposed on cancel as
                ' well.
                Exit Sub
            End If

        Catch ex As System.Exception
            Logging.LogManager.GetLogger().WriteToLog("TemplateMapperItems", "BrowseButtonClick", ex.Message)
        Finally
            macroValues = Nothing
            If Not macroBuilder Is Nothing Then
                macroBuilder.Dispose()
                macroBuilder = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Declared WithEvents so ProcessStatusUpdated receives its OnUpdateProgress events.
    ''' </summary>
    Private WithEvents processStatusUpdater As WizardViews.ProgressReporter = New WizardViews.ProgressReporter(True, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.UsingThread)
    Private Sub ProcessStatusUpdated(ByVal sender As Object, ByVal statusArgs As WizardViews.StatusEventArgs) Handles processStatusUpdater.OnUpdateProgress
        Dim processStatusExecute As String = statusArgs.GetProcessName()
        ' Only the "GetSharePointData" process name does any work; other names are ignored.
        Select Case processStatusExecute
            Case "GetSharePointData"
                Me.ReferenceTemplateComboBox.Items.Clear()

                ' A new helper is created on each refill, replacing the one made in the
                ' constructor.
                Me.dataSourceHelper = New AppHost.DataSourceHelper()
                For Each listTitle As String In Me.dataSourceHelper.GetTemplateNames()
                    Me.ReferenceTemplateComboBox.Items.Add(listTitle)
                Next
                ' Selects "Default Template" or, if it is absent, leaves no selection (-1).
                Me.ReferenceTemplateComboBox.SelectedIndex = Me.ReferenceTemplateComboBox.FindStringExact("Default Template")
                Exit Select
        End Select

    End Sub

    Private Sub BrowseTemplateButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseTemplateButton.Click

        ' Captured before the dialog because the refill below clears the combo's items.
        Dim currentTemplate As String = Me.ReferenceTemplateComboBox.Text
        Using changeTemplateInstanceOption As New ActivityLogExport.MappingSettingsForm(True)
            changeTemplateInstanceOption.ShowDialog(Me)
        End Using
        ' Refills the combo so templates changed in the mapping dialog appear.
        Me.processStatusUpdater.StartProcess(Me, "GetSharePointData", Nothing)
        Me.ReferenceTemplateComboBox.SelectedIndex = Me.ReferenceTemplateComboBox.FindStringExact(currentTemplate)
        ' If the previous template no longer exists, the first item is chosen; an empty list stays
        ' at -1.
        If Me.ReferenceTemplateComboBox.SelectedIndex = -1 AndAlso Me.ReferenceTemplateComboBox.Items.Count > 0 Then
            Me.ReferenceTemplateComboBox.SelectedIndex = 0
        End If

    End Sub

End Class
End Namespace
