' Lets the user choose how exported items are created or updated, how existing items are treated
' and how attachments are migrated, and writes those choices into the TaskSettings passed to the
' constructor. Load copies the settings into the radio buttons and combo boxes. It then calls
' EnableDisableFolderName, which gates controls on the chosen attachment mode and on whether a
' metadata file is set, and PopulateMatchAgainstField, which fills the attachment column list from
' the lookup table. Validate checks the alternate file name only while its box is enabled, and
' Save maps the controls back into TaskSettings. Event handlers keep enablement in step and mark
' the page dirty.
Imports Pelvera.Office.SharePoint.Remoting
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Utilities
Imports Pelvera.XPlica
Imports Pelvera.XPlica.LogFile
Imports Pelvera.XPlica.Utilities.SysUtilities
Imports Pelvera.Office.SharePoint.Browsing
Imports Pelvera.XPlica.Exporting.Model.AttachmentSettings
Imports Pelvera.Office.Application.UI

Namespace App.Export.Ui
Partial Friend Class MigrationItemPage
    Implements WizardFramework.IWizardPage

    ''' <summary>
    ''' Settings handed in by the constructor: Load reads from them, Save writes into them, and both
    ''' dialogs opened from this page receive them too.
    ''' </summary>
    Dim taskSettings As TaskSettings
    ''' <summary>
    ''' Filled in Load from the wizard's ExportWizardContext, together with selectedNode.
    ''' </summary>
    Dim isMultipleLists As Boolean
    Dim selectedNode As WSSTreeNode

#Region "Constructors"

    Friend Sub New(ByVal pageName As String, ByVal ExportSettings As TaskSettings)

        MyBase.New(pageName)
        taskSettings = ExportSettings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        SkipWarningIcon.Image = CType(New Icon(SystemIcons.Information, 16, 16).ToBitmap(), Image)

        ' Both warning icons get a 16x16 bitmap of the system information icon; their visibility
        ' is set later by EnableDisableFolderName.
        LinkWarningIcon.Image = CType(New Icon(SystemIcons.Information, 16, 16).ToBitmap(), Image)

    End Sub

#End Region

#Region "Assistant Properties"

    Public Shadows ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsFinish() As Boolean
        Get
            ' Finish is offered only when the navigator has no next view, that is, on the last
            ' page of the wizard.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsBack() As Boolean
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsNext() As Boolean
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public Shadows ReadOnly Property ValidateOnBack() As Boolean
        Get
            Dim canCancel As Boolean = False
            Return canCancel
        End Get
    End Property

#End Region

#Region "Assistant Methods"

    Public Overrides Sub Load()
        Try
            ' The window text is set to this handle here and reset with IntPtr.Zero in Finally, so
            ' the reset happens even when loading throws.
            ControlHost.WindowText.SetWindowText(Me.Handle)

            ' If Navigator is not an ExportWizardContext, this cast throws, the Catch logs it, and
            ' every control keeps its designer default.
            Dim navigatorObject As ReferenceSelection.ExportWizardContext = CType(Navigator, ReferenceSelection.ExportWizardContext)
            isMultipleLists = navigatorObject.IsMultipleLists 'Is Multiple Lists
            selectedNode = navigatorObject.SelectedNode

            ' Enum values not listed in these Select blocks leave the radios as they were.
            Select Case taskSettings.ItemOptions.ItemAction
                Case ItemActionOptions.Create : CreateItemRadio.Checked = True
                Case ItemActionOptions.UpdateInDifferentLocation : UpdateItemRadio.Checked = True
            End Select

            Select Case taskSettings.ItemOptions.Option
                Case ItemOptions.ExistingItemSettingsOptions.OverrideEverything : ReplaceExistingRadio.Checked = True
                Case ItemOptions.ExistingItemSettingsOptions.DontOverwriteReadOnlyField : KeepExistingRadio.Checked = True
            End Select

            Select Case taskSettings.AttachmentSettings.AttachmentOption
                Case MigrateAttachmentOptions.NoAttachments : SkipAttachmentsRadio.Checked = True
                Case MigrateAttachmentOptions.NewFile : ReferenceAttachmentsRadio.Checked = True
                Case MigrateAttachmentOptions.LatestVersion : EmbedAttachmentsRadio.Checked = True
                Case MigrateAttachmentOptions.CreateNewVersion : LinkAttachmentsRadio.Checked = True
            End Select

            ' Index 0 means OldestFile and index 1 means LatestFile; Save uses the same mapping,
            ' and any index other than 0 is saved as LatestFile.
            Select Case taskSettings.AttachmentSettings.MigrationOrder
                Case AttachmentsMigrationOrder.OldestFile : MigrationOrderComboBox.SelectedIndex = 0
                Case AttachmentsMigrationOrder.LatestFile : MigrationOrderComboBox.SelectedIndex = 1
            End Select

            ' These calls run after the radios are set because they read the radios' Checked
            ' state. Setting Checked above raises the CheckedChanged handlers whenever the value
            ' changes, so those handlers also run during Load.
            EnableDisableFolderName()
            PopulateMatchAgainstField()

            ' A null or empty tag falls back to the gFolderName placeholder text.
            If String.IsNullOrEmpty(taskSettings.ItemOptions.AlternateFileNameTag) Then
                AlternateFileNameTextBox.Text = ReportMessages.gFolderName
            Else
                AlternateFileNameTextBox.Text = taskSettings.ItemOptions.AlternateFileNameTag
            End If

        Catch ex As Exception
            ' Errors are only logged; the Finally block still restores the window text and runs
            ' the base Load.
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, _
                                     ReportMessages.msgDefaultColumnError, _
                                     ex.Message)
        Finally
            ControlHost.WindowText.SetWindowText(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean

        ' When Skip attachments is chosen, this box is disabled and any text passes.
        If AlternateFileNameTextBox.Enabled Then
            If String.IsNullOrEmpty(AlternateFileNameTextBox.Text.Trim) Then
                DisplayMessage(AlternateFileNameTextBox, ErrorMessages.msgNoDefaultFolderName, GlobalInstances.GetMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' The limit applies to the trimmed text, so "  Docs  " counts as 4 characters. Only
            ' text within the limit goes on to the stricter check on the name with its tags
            ' removed.
            If AlternateFileNameTextBox.Text.Trim.Length > 50 Then
                DisplayMessage(AlternateFileNameTextBox, ErrorMessages.msgDefaultFolderNameLengthExceeded, GlobalInstances.GetMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else
                If Not IsValidFilenameLength(AlternateFileNameTextBox.Text.Trim) Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Public Overrides Sub Save()
        Try

            ' Any state other than Create checked is saved as UpdateInDifferentLocation.
            If CreateItemRadio.Checked Then
                taskSettings.ItemOptions.ItemAction = ItemActionOptions.Create
            Else
                taskSettings.ItemOptions.ItemAction = ItemActionOptions.UpdateInDifferentLocation
            End If

            If ReplaceExistingRadio.Checked Then
                taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.OverrideEverything
            Else
                taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.DontOverwriteReadOnlyField
            End If

            ' The radios are checked in the order Embed, Reference, Link; if none of them is
            ' checked, NoAttachments is saved.
            If EmbedAttachmentsRadio.Checked Then
                taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.LatestVersion
            ElseIf ReferenceAttachmentsRadio.Checked Then
                taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.NewFile
            ElseIf LinkAttachmentsRadio.Checked Then
                taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.CreateNewVersion
            Else
                taskSettings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.NoAttachments
            End If

            ' Index 0 is the msgNone entry that PopulateMatchAgainstField always adds first, and
            ' it is stored as an empty string. Every other entry stores the column name as shown.
            If AttachmentColumnComboBox.SelectedIndex = 0 Then
                taskSettings.AttachmentSettings.AttachmentColumn = String.Empty
            Else
                taskSettings.AttachmentSettings.AttachmentColumn = AttachmentColumnComboBox.Text
            End If

            If MigrationOrderComboBox.SelectedIndex = 0 Then
                taskSettings.AttachmentSettings.MigrationOrder = AttachmentsMigrationOrder.OldestFile
            Else
                taskSettings.AttachmentSettings.MigrationOrder = AttachmentsMigrationOrder.LatestFile
            End If

            ' msgGlobal is filled in only when the template name is empty, so a name already set,
            ' for example through the Edit dialog, is kept.
            If String.IsNullOrEmpty(taskSettings.ItemOptions.ReferenceTemplateName) Then
                taskSettings.ItemOptions.ReferenceTemplateName = ReportMessages.msgGlobal
            End If

            ' Stored trimmed, the same form that Validate checked.
            taskSettings.ItemOptions.AlternateFileNameTag = AlternateFileNameTextBox.Text.Trim

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, _
                ReportMessages.msgSaveError, _
                ex.Message)
        Finally
            ' The base Save runs even if the mapping threw partway through, in which case only the
            ' earlier settings have been updated.
            MyBase.Save()

        End Try


    End Sub

#End Region

#Region "User defined methods"
    ''' <summary>
    ''' Removes the gListName, gListItem and gGlobal tag text, so only the remaining literal text is
    ''' measured by CheckFileNameLength. On failure it warns the user, focuses and selects the box,
    ''' and returns False. An exception is logged, and the result stays True.
    ''' </summary>
    Private Function IsValidFilenameLength(ByVal folderName As String) As Boolean
        Dim lengthValid As Boolean = True
        Try
            folderName = folderName.Replace(CStr(ReportMessages.gListName), String.Empty)
            folderName = folderName.Replace(CStr(ReportMessages.gListItem), String.Empty)

            folderName = folderName.Replace(CStr(ReportMessages.gGlobal), String.Empty)

            If Not ControlHost.CredentialParser.CheckFileNameLength(folderName) Then
                MessageBox.Show(String.Format(ErrorMessages.msgInvalidFileNameFormat, CStr(ReportMessages.gFolderName)), GlobalInstances.GetMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                AlternateFileNameTextBox.Focus()
                AlternateFileNameTextBox.SelectAll()
                lengthValid = False
            End If

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, ReportMessages.msgValidationError, ex.Message)
        End Try
        Return lengthValid
    End Function

    ''' <summary>
    ''' Recomputes the enabled and visible state of the dependent controls from the current radios
    ''' and from whether a metadata file path is set. Reference and Link attachments need that file.
    ''' </summary>
    Private Sub EnableDisableFolderName()
        Me.ItemOptionsPanel.Enabled = UpdateItemRadio.Checked

        Me.LinkWarningIcon.Visible = LinkAttachmentsRadio.Checked

        Dim fileExists As Boolean = Not String.IsNullOrEmpty(taskSettings.Lookup.MetadataFile)

        ReferenceAttachmentsRadio.Enabled = fileExists
        LinkAttachmentsRadio.Enabled = fileExists

        ' The attachment column applies only to Reference or Link and needs the metadata file; the
        ' migration order below applies only to Link.
        Dim radiochecked As Boolean = LinkAttachmentsRadio.Checked Or ReferenceAttachmentsRadio.Checked
        AttachmentColumnComboBox.Enabled = fileExists And radiochecked
        AttachmentColumnLabel.Enabled = fileExists And radiochecked

        MigrationOrderLabel.Enabled = fileExists And LinkAttachmentsRadio.Checked
        MigrationOrderComboBox.Enabled = fileExists And LinkAttachmentsRadio.Checked

        ' The file name controls, and the skip warning icon, are active whenever attachments are
        ' not skipped.
        Dim enableControls As Boolean = Not SkipAttachmentsRadio.Checked
        InsertFieldButton.Enabled = enableControls
        AlternateFileNameTextBox.Enabled = enableControls
        AlternateFileNameLabel.Enabled = enableControls

        Me.SkipWarningIcon.Visible = enableControls
    End Sub

    ''' <summary>
    ''' Rebuilds the list on every call, with msgNone always at index 0. Columns are added only when
    ''' a metadata file is set and the content table has columns, and the saved column is then
    ''' reselected.
    ''' </summary>
    Private Sub PopulateMatchAgainstField()

        AttachmentColumnComboBox.Items.Clear()
        AttachmentColumnComboBox.Items.Add(ReportMessages.msgNone)
        Try
            If Not String.IsNullOrEmpty(taskSettings.Lookup.MetadataFile) Then
                If taskSettings.Lookup.ContentTable IsNot Nothing AndAlso taskSettings.Lookup.ContentTable.Columns.Count > 0 Then

                    'PopulateColumnWithFiles
                    Dim itmColumn As DataColumn
                    For Each itmColumn In taskSettings.Lookup.ContentTable.Columns
                        ' Only the column name is lowercased, so a column is excluded only when
                        ' its lowercased name equals tagFileName, tagFileList or tagFileDateTime
                        ' exactly as written.
                        If itmColumn.ColumnName.ToLower <> tagFileName And itmColumn.ColumnName.ToLower <> tagFileList And itmColumn.ColumnName.ToLower <> tagFileDateTime Then
                            AttachmentColumnComboBox.Items.Add(itmColumn.ColumnName)
                        End If
                    Next
                End If
            End If
            ' This runs even when no columns were added, in which case the selection falls back to
            ' index 0 (None).
            ComboFindItem(AttachmentColumnComboBox, taskSettings.AttachmentSettings.AttachmentColumn)

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, _
                ReportMessages.msgLibRadioLoadFail, _
                ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when no item matches, and that is mapped to index 0. For example,
    ''' a saved "Path" with the items [None, Title] gives -1, then 0, so None is selected. An empty
    ''' combo gets no selection.
    ''' </summary>
    Private Sub ComboFindItem(ByVal combo As ComboBox, ByVal itemText As String)
        Try
            Dim index As Integer = combo.FindStringExact(itemText)
            If index < 0 Then
                index = 0
            End If
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog("", "", ex.Message)
        End Try
    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Applies the same panel rule as EnableDisableFolderName: item options are editable only while
    ''' Update is chosen.
    ''' </summary>
    Private Sub ItemAction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceExistingRadio.CheckedChanged, _
        CreateItemRadio.CheckedChanged


        ItemOptionsPanel.Enabled = UpdateItemRadio.Checked


    End Sub
    ''' <summary>
    ''' Opens the reference settings dialog over the shared taskSettings. Errors are shown and
    ''' logged, and the dialog is disposed in Finally whether or not it opened.
    ''' </summary>
    Private Sub EditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click

        Dim objFrmUpdateItem As ReferenceSelection.ReferenceSettingsDialog = Nothing

        Try
            objFrmUpdateItem = New ReferenceSelection.ReferenceSettingsDialog(taskSettings)
            ' The dialog's version takes the site it reads a list's fields from here, which its load opens anew
            ' each time (ReferenceSettingsDialog.LoadListFields); the page's version handed its list mode
            ' (isMultipleLists), which the dialog does not read.
            objFrmUpdateItem.ResultSource = Nothing
            objFrmUpdateItem.ShowDialog()

        Catch ex As Exception

            MessageBox.Show(ex.Message, ApplicationServices.AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, ErrorMessages.msgFrmOptionsLoadFail, ex.Message)

        Finally
            If objFrmUpdateItem IsNot Nothing Then
                objFrmUpdateItem.Dispose()
            End If
        End Try

    End Sub

    Private Sub AttachmentOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReferenceAttachmentsRadio.CheckedChanged, _
        LinkAttachmentsRadio.CheckedChanged, SkipAttachmentsRadio.CheckedChanged, _
        EmbedAttachmentsRadio.CheckedChanged
        ' Enablement is recomputed first, then the page is marked as changed.
        EnableDisableFolderName()
        IsDirty = True
    End Sub

    Private Sub AlternateFileNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlternateFileNameTextBox.TextChanged

        Me.ValidateControls()
        ' Any edit, including text set by Load or by the field editor, marks the page as changed.
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds preset macro values: the library name, or a placeholder when it is empty, today's
    ''' date formatted with gshortDate, and version 1. It then opens the field editor on the current
    ''' trimmed text, using parentheses around fields.
    ''' </summary>
    Private Sub InsertFieldButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertFieldButton.Click
        Dim frm As WizardFramework.FieldEditorDialog = Nothing
        Dim presetValues As Dictionary(Of String, String)
        Try
            presetValues = New Dictionary(Of String, String)

            If Not String.IsNullOrEmpty(taskSettings.GetLibraryName()) Then
                presetValues.Add(ReportMessages.tagLibraryName, taskSettings.GetLibraryName())
            Else
                presetValues.Add(ReportMessages.tagLibraryName, ReportMessages.msgSelectedLibrary)
            End If

            presetValues.Add(ReportMessages.tagdate, System.DateTime.Now.ToString(ReportMessages.gshortDate))
            presetValues.Add(ReportMessages.tagVersion, 1)

            frm = New WizardFramework.FieldEditorDialog(ReportMessages.msgFolderName, AlternateFileNameTextBox.Text.Trim, presetValues)

            frm.EnablePresets(True)
            frm.Text = ReportMessages.msgDefaultFolderName
            frm.SetPresetText(ReportMessages.msgNewItemPresets, ReportMessages.msgNewItemExamplePresets)
            frm.SetFieldParenthesis(MacroFieldParenthesis.Parentheses)
            ' Only OK writes the result back, which raises TextChanged; a cancel leaves the text
            ' unchanged.
            If frm.ShowDialog = DialogResult.OK Then

                AlternateFileNameTextBox.Text = frm.GetFormattedText()
            End If

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(PageNameConstants.PAGE_NAME_ExportExportMigrationOptionsPage, _
                ReportMessages.msgMigrationOptionsForMetadataFailure, _
                ex.Message)
        Finally
            presetValues = Nothing

            If frm IsNot Nothing Then
                frm.Dispose()
                frm = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
End Namespace
