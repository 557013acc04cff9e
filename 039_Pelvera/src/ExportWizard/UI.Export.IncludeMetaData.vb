' Shows and edits the metadata part of an export task in a wizard page: which SharePoint columns
' to export, which column-creation template to use and how fill-in field content is merged. Load
' copies the TaskSettings object into the radio buttons, the text box and the template list.
' Validate blocks leaving the page when custom columns are chosen but none are typed, and Save
' writes the controls back into the same TaskSettings. The template list is rebuilt whenever the
' progress reporter raises the load-templates status, which Load and the browse button both
' request before picking a template by name. The columns text box marks placeholder text with a
' non-empty Tag.
Imports System.IO

Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard
Friend Class SharePointColumnsPage
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Settings object passed in by the caller; Load reads from it and Save writes back into the
    ''' same instance.
    ''' </summary>
    Private ReadOnly exportTaskSettings As TaskSettings
    Private ReadOnly lookupSettings As LookupDataFile
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(False)
    Friend Sub New(ByVal name As String, ByVal settings As TaskSettings)
        MyBase.New(name)
        exportTaskSettings = settings
        lookupSettings = exportTaskSettings.Lookup
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.ColumnsInfoIcon.Image = New System.Drawing.Icon(SystemIcons.Information, 16, 16).ToBitmap()
        Me.TemplateInfoIcon.Image = New System.Drawing.Icon(SystemIcons.Information, 16, 16).ToBitmap()
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator reports no next view
            ' name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            Me.FillInNoteLabel.Enabled = False

            ' Requests the template list rebuild before the saved template name is looked up in
            ' the combo box below; see processStatusUpdater_StatusChanged.
            processStatusUpdater.ReportStatus(Me, Strings2.GetLoadTemplatesStatus(), Nothing)

            Select Case exportTaskSettings.Metadata.ExportSharePointColumns
                Case ExportSharePointColumnsOptions.AssociatedWithList
                    Me.NoColumnsRadio.Checked = True
                Case ExportSharePointColumnsOptions.AvailableOnEveryList
                    Me.AllColumnsRadio.Checked = True
                Case ExportSharePointColumnsOptions.ManuallySpecify
                    Me.CustomColumnsRadio.Checked = True
                    ' The box is emptied first because AppendText adds to what it already holds.
                    ' Each non-blank stored column is trimmed and followed by the column
                    ' delimiter, so columns A and B give A, delimiter, B, delimiter.
                    ColumnsTextBox.Text = ""
                    Dim list As String
                    For Each list In exportTaskSettings.Metadata.Columns
                        list = list.Trim
                        If list <> String.Empty Then
                            ColumnsTextBox.AppendText(list & Strings2.GetColumnDelimiter())
                        End If
                    Next
                    ' Moves the caret back to the start after the appends left it at the end.
                    ColumnsTextBox.SelectionStart = 0
            End Select

            Dim selected As Integer

            ' Index 0 holds the default-template entry that the status handler adds first. An
            ' empty stored name and a name no longer in the list both fall back to it.
            If String.IsNullOrEmpty(exportTaskSettings.Lookup.ColumnCreationOptionTemplateName) Then
                selected = 0
            Else
                selected = Me.TemplateComboBox.FindStringExact(exportTaskSettings.Lookup.ColumnCreationOptionTemplateName)
                If selected = -1 Then
                    selected = 0
                End If
            End If

            Me.TemplateComboBox.SelectedIndex = selected

            ' The prefix radio stands for appending on a new line and the suffix radio for
            ' appending on the same line; Save maps them back the same way.
            Select Case exportTaskSettings.Metadata.FillInFieldAppendType
                Case FillInFieldAppendType.ReplaceContent
                    Me.OverwriteAppendRadio.Checked = True
                    Me.PrefixAppendRadio.Checked = False
                    Me.SuffixAppendRadio.Checked = False
                Case FillInFieldAppendType.AppendContentInNewLine
                    Me.OverwriteAppendRadio.Checked = False
                    Me.PrefixAppendRadio.Checked = True
                    Me.SuffixAppendRadio.Checked = False
                Case FillInFieldAppendType.AppendContentInSameLine
                    Me.OverwriteAppendRadio.Checked = False
                    Me.PrefixAppendRadio.Checked = False
                    Me.SuffixAppendRadio.Checked = True
            End Select

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetLogSource(), ex.Message)
        Finally
            ' Runs even when filling the controls failed, so the base page still loads. The
            ' separator line is drawn once with a temporary Graphics, so it is not redrawn when
            ' the page repaints.
            MyBase.Load()
            Dim myPen As Pen = New Pen(Drawing.Color.Black)
            Dim formGraphics As Graphics = Me.CreateGraphics()
            formGraphics.DrawLine(myPen, 140, 50, 140, 80)
            myPen.Dispose()
            formGraphics.Dispose()
        End Try
    End Sub
    Public Overrides Function Validate() As Boolean
        ' Checked only when the custom columns option has enabled the text box.
        If Me.ColumnsTextBox.Enabled = True Then
            ' A non-empty Tag means the box still shows placeholder text. Clearing it makes the
            ' placeholder fail the empty check below instead of being saved as a column name.
            If ColumnsTextBox.Tag <> String.Empty Then
                Me.ColumnsTextBox.Text = String.Empty
            End If
            If Me.ColumnsTextBox.Text.Trim = String.Empty Then
                ShowMessage(ColumnsTextBox, Strings2.GetColumnsRequiredMessage(), Strings2.GetColumnsRequiredCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ColumnsTextBox.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            ' The inner Try logs any failure while copying controls into the settings, and the
            ' outer Finally still runs MyBase.Save. A failure midway therefore leaves the settings
            ' partly updated.
            Try

                If NoColumnsRadio.Checked = True Then
                    exportTaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.AssociatedWithList
                    exportTaskSettings.Metadata.Columns.Clear()
                ElseIf AllColumnsRadio.Checked = True Then
                    exportTaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.AvailableOnEveryList
                    exportTaskSettings.Metadata.Columns.Clear()
                ElseIf CustomColumnsRadio.Checked = True Then
                    exportTaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.ManuallySpecify
                    exportTaskSettings.Metadata.Columns.Clear()
                    ' The whole text is trimmed, split at carriage returns and each piece trimmed
                    ' again, which also drops the line feed of each CR LF pair. Lines A, blank, B
                    ' give A, an empty entry and B; Load skips such empty entries when refilling
                    ' the box.
                    Dim contents As String = ColumnsTextBox.Text.Trim
                    Dim content As String
                    For Each content In contents.Split(Chr(13))
                        exportTaskSettings.Metadata.Columns.Add(content.Trim)
                    Next
                Else
                    ' A state with no columns option checked is saved the same as the
                    ' associated-with-list option.
                    exportTaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.AssociatedWithList
                    exportTaskSettings.Metadata.Columns.Clear()
                End If

                Dim NewFolder As Boolean = NoColumnsRadio.Checked
                Dim selected As Integer = Me.TemplateComboBox.SelectedIndex
                ' Index 0 is the default-template entry and is stored as an empty name, which Load
                ' maps back to index 0.
                If selected = 0 Then
                    exportTaskSettings.Lookup.ColumnCreationOptionTemplateName = ""
                Else
                    exportTaskSettings.Lookup.ColumnCreationOptionTemplateName = CStr(Me.TemplateComboBox.Items(selected))
                End If

                If OverwriteAppendRadio.Checked Then
                    exportTaskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.ReplaceContent
                ElseIf PrefixAppendRadio.Checked Then
                    exportTaskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.AppendContentInNewLine
                Else
                    ' Anything other than overwrite or prefix, including no radio checked, is
                    ' saved as same-line append.
                    exportTaskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.AppendContentInSameLine
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetSaveLogSource(), ex.Message)
            End Try
        Finally
            MyBase.Save()
        End Try
    End Sub

    Private Sub ColumnsTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnsTextBox.GotFocus
        ' Focusing the box removes the placeholder, so the user types into an empty box.
        ClearPlaceholder()
    End Sub

    Private Sub ColumnsOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NoColumnsRadio.CheckedChanged, CustomColumnsRadio.CheckedChanged, AllColumnsRadio.CheckedChanged
        ' Any change of the columns option marks the page dirty and refreshes navigation before
        ' enabling or disabling the text box.
        IsDirty = True
        UpdateNavigation()
        UpdateColumnsTextBoxState()
    End Sub

    Private Sub ColumnsTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnsTextBox.TextChanged
        ClearPlaceholder()
        IsDirty = True
        UpdateNavigation()
    End Sub

    Private Sub UpdateColumnsTextBoxState()
        ' Placeholder text is shown grey and real input in the window text colour. The box and its
        ' label are usable only with the custom columns option.
        If ColumnsTextBox.Tag = String.Empty Then
            ColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Else
            ColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        ColumnsTextBox.Enabled = CustomColumnsRadio.Checked
        Me.CustomColumnsLabel.Enabled = CustomColumnsRadio.Checked
    End Sub
    Private Sub ClearPlaceholder()
        ' A disabled box keeps its placeholder. When the box is enabled, the Tag is cleared before
        ' the Text, so the TextChanged raised by clearing Text finds an empty Tag and does not
        ' clear again.
        If ColumnsTextBox.Enabled Then
            If ColumnsTextBox.Tag <> String.Empty Then
                ColumnsTextBox.Tag = String.Empty
                ColumnsTextBox.Text = String.Empty
            End If
        End If
        UpdateColumnsTextBoxState()
    End Sub

    Private Sub BrowseTemplateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseTemplateButton.Click
        ' The current template name is kept because reloading the list resets the selection to the
        ' default entry.
        Dim contents As String = TemplateComboBox.Text

        ' The mapping settings dialog may change the template files, so the list is reloaded after
        ' it closes.
        Using dialog As New ActivityLogExport.MappingSettingsForm(True)
            dialog.ShowDialog(Me)
        End Using

        processStatusUpdater.ReportStatus(Me, Strings2.GetLoadTemplatesStatus(), Nothing)

        ' FindStringExact returns -1 when the template is gone, and the selection then falls back
        ' to the default entry.
        TemplateComboBox.SelectedIndex = TemplateComboBox.FindStringExact(contents)

        If TemplateComboBox.SelectedIndex = -1 Then
            TemplateComboBox.SelectedIndex = 0
        End If
    End Sub
    Private Sub processStatusUpdater_StatusChanged(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.StatusChanged
        ' Only the load-templates status is handled; any other status is ignored.
        Select Case e.GetStatus()
            Case Strings2.GetLoadTemplatesStatus()
                Try
                    processStatusUpdater.SetStatusMessage(Strings2.GetLoadingTemplatesMessage())
                    processStatusUpdater.SetShowProgress(True)
                    TemplateComboBox.Items.Clear()
                    ' The default entry is added first so that it sits at index 0, which Load,
                    ' Save and the browse handler rely on.
                    TemplateComboBox.Items.Add(Strings2.GetDefaultTemplateText())
                    ' A missing templates folder leaves only the default entry. Each file in the
                    ' folder is listed by its name without extension, so two files that differ
                    ' only in extension appear twice.
                    If Directory.Exists(AppHost.AccountSettingsStore.GetTemplatesFolder()) Then
                        Dim filesList() As String = Directory.GetFiles(AppHost.AccountSettingsStore.GetTemplatesFolder())
                        If (filesList.Length > 0) Then
                            For Each file As String In filesList
                                Dim f As New FileInfo(file)
                                Dim ItemName As String = System.IO.Path.GetFileNameWithoutExtension(f.Name)
                                TemplateComboBox.Items.Add(ItemName)
                            Next
                        End If
                    End If
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.GetTemplateLogCategory(), Strings2.GetTemplateLogSource(), ex.Message)
                Finally
                    ' The selection is reset to the default entry even after a failure, and the
                    ' progress display is turned off in every case.
                    Me.TemplateComboBox.SelectedIndex = 0
                    processStatusUpdater.SetShowProgress(False)
                End Try
        End Select
    End Sub
End Class
End Namespace
