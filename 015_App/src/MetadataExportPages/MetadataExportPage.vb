' Edits how an export task writes its metadata file. The file can go to the list's own folder or
' to another folder, in CSV, XML, HTML or Excel format, and can be appended to, overwritten or
' time-stamped. Load copies the task's Metadata settings into the controls. Validate checks the
' folder when another location is chosen, and Save writes the controls back. The two location
' radio buttons drive handlers that enable their own format controls and reload them from the
' stored settings. A list view shows each column's custom format, and Load and the edit button
' both rebuild it by merging MetadataCustomFormats with the task's AlternateHeaders by column
' name.
Imports Pelvera.SPListX.Exporting
Imports Pelvera.SPListX.Exporting.Model

Namespace MetadataExportPages
Partial Public Class MetadataExportPage
    Implements IWizardPage

    ''' <summary>
    ''' The task being configured; the alternate-headers dialog edits it directly, and Save writes
    ''' into its Metadata.
    ''' </summary>
    Dim mTaskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Taken from the task's Metadata in the constructor; Load and the location handlers read their
    ''' starting values from it.
    ''' </summary>
    Dim mMetadataSettings As Metadata
    ''' <summary>
    ''' Replaced by LoadFavoriteSettings on every Load, so this initial instance only matters before
    ''' the first Load.
    ''' </summary>
    Dim mfavoriteSettings As Pelvera.SPListX.Exporting.Model.FavoriteSettings = New Pelvera.SPListX.Exporting.Model.FavoriteSettings()

    Public Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        Me.mTaskSettings = taskSettings
        Me.mMetadataSettings = Me.mTaskSettings.Metadata
        InitializeComponent()
        ' The bitmap from ToBitmap lives on after the Using block disposes the 16x16 information
        ' icon.
        Using infoIcon As New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16)
            Me.FieldDefinitionImageBox.Image = infoIcon.ToBitmap
        End Using
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view name.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            ' Back is offered whenever a previous view name exists.
            Return Not (Me.Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Going back skips Validate, so an empty or missing path never blocks moving
            ' backwards.
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            ' If neither location flag is set, neither radio button is checked here and the
            ' controls keep their designer state.
            If Me.mMetadataSettings.UseListPathForMetadata Then
                ' Combo index order is 0 CSV, 1 XML, 2 HTML, 3 Excel, and Save uses the same
                ' mapping, so the combo items must stay in that order.
                Select Case Me.mMetadataSettings.MetadataFileFormat
                    Case MetadataOptions.MetadataFileType.CSV
                        Me.FileFormatOptionComboBox.SelectedIndex = 0
                    Case MetadataOptions.MetadataFileType.XML
                        Me.FileFormatOptionComboBox.SelectedIndex = 1
                    Case MetadataOptions.MetadataFileType.HTML
                        Me.FileFormatOptionComboBox.SelectedIndex = 2
                    Case MetadataOptions.MetadataFileType.EXCEL
                        Me.FileFormatOptionComboBox.SelectedIndex = 3
                End Select

                ' Checking the radio raises ExportListFolderLocationOption_CheckedChanged, which
                ' enables the format combo and sets the same index again.
                Me.ListFolderLocationOption.Checked = True
            ElseIf Me.mMetadataSettings.UseDifferentPathForMetadata Then
                ' Checking this radio first runs ExportLocationOption_CheckedChanged, which
                ' enables Panel2 and fills the combo and path; the lines below then set the same
                ' values.
                Me.DifferentLocationOption.Checked = True
                Select Case Me.mMetadataSettings.MetadataFileFormat
                    Case MetadataOptions.MetadataFileType.CSV
                        Me.FileOptionsComboBox.SelectedIndex = 0
                    Case MetadataOptions.MetadataFileType.XML
                        Me.FileOptionsComboBox.SelectedIndex = 1
                    Case MetadataOptions.MetadataFileType.HTML
                        Me.FileOptionsComboBox.SelectedIndex = 2
                    Case MetadataOptions.MetadataFileType.EXCEL
                        Me.FileOptionsComboBox.SelectedIndex = 3
                End Select
                If String.IsNullOrEmpty(Me.mMetadataSettings.MetadataFileExportPath) Then
                    ' With no stored path, the box shows the all-users folder joined directly to
                    ' BACKUP_TASK_FOLDER.
                    Me.MetadataFileExportPathTextBox.Text = AccountHelper.GetAllUserFolderPath + BACKUP_TASK_FOLDER
                Else
                    Me.MetadataFileExportPathTextBox.Text = Me.mMetadataSettings.MetadataFileExportPath
                End If
            End If

            ' Only the first true flag, in the order append, overwrite, timestamp, is shown.
            If Me.mMetadataSettings.AppendMetadataFile Then
                Me.AppendMetadataFileRadioButton.Checked = True
            ElseIf Me.mMetadataSettings.OverwriteMetadataFile Then
                Me.OverwriteMetadataRadioButton.Checked = True
            ElseIf mMetadataSettings.TagTimeStampMetadataFile Then
                Me.TagTimestampMetadataRadioButton.Checked = True
            End If
            Me.CreateLMFCCheckBox.Checked = Me.mMetadataSettings.LateMetadateFileCreation
            ' Clearing first keeps repeated loads from adding the same rows again.
            Me.lvCustomizeMetadata.Items.Clear()
            For Each mc As Pelvera.SPListX.Exporting.Model.MetadataFormats In Me.mTaskSettings.Metadata.MetadataCustomFormats
                Dim lvmetitem As New ListViewItem(mc.columnName)
                lvmetitem.SubItems.Add(mc.columnType)
                lvmetitem.SubItems.Add(mc.customFormat)
                Me.lvCustomizeMetadata.Items.Add(lvmetitem)
            Next

            ' Merging by exact, case-sensitive column name: with format Title and headers
            ' Title→Name and Author→Writer, the rows are Title|type|format|Name and
            ' Author|||Writer.
            For Each ah As AlternateHeader In Me.mTaskSettings.AlternateHeaders
                'Check at given index of list item the column is available in Metadata custom format
                Dim mc As Pelvera.SPListX.Exporting.Model.MetadataFormats = mTaskSettings.Metadata.MetadataCustomFormats.Find(Function(c) c.columnName.Equals(ah.ColumnName))
                If Not mc Is Nothing Then
                    'Here data is available in metadata format xml ,hence update customizemetadata
                    For Each item As ListViewItem In Me.lvCustomizeMetadata.Items
                        If ah.ColumnName.Equals(item.Text) Then
                            ' The alternate name becomes a fourth column on every row whose text
                            ' matches.
                            item.SubItems.Add(ah.AlternateName)
                        End If
                    Next
                Else
                    'column is not in metadata xml so add new item in customizemetadata
                    Dim lvmetitem As New ListViewItem(ah.ColumnName)
                    ' Two empty sub-items keep the alternate name in the fourth column for a
                    ' column with no custom format.
                    lvmetitem.SubItems.Add(String.Empty)
                    lvmetitem.SubItems.Add(String.Empty)
                    lvmetitem.SubItems.Add(ah.AlternateName)
                    Me.lvCustomizeMetadata.Items.Add(lvmetitem)
                End If
            Next
            Me.LoadFavoriteSettings()
        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "Load()", ex.Message)
        Finally
            ' Runs even after a logged exception, so the base load always happens and the page is
            ' always marked dirty.
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

#Region "ValidateAndSave"
    ''' <summary>
    ''' Validates user input.
    ''' </summary>
    ''' <returns>True if validation is successful; 
    ''' otherwise, False. </returns>
    Public Overrides Function Validate() As Boolean
        ' The list-folder location needs no path, so it passes without checks.
        If Me.ListFolderLocationOption.Checked Then
            Return True
        End If
        If Me.MetadataFileExportPathTextBox.Text.Trim.Length = 0 Then
            ShowMessage(Me.MetadataFileExportPathTextBox, Strings.PATH_MANDATED, MESSAGE_CAPTION, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If
        Try
            ' Passes only when GetExistingFolder returns the trimmed text itself, compared
            ' case-insensitively with invariant culture; any other result is shown as
            ' path-not-found.
            Dim existingPath As String = GetExistingFolder(Me.MetadataFileExportPathTextBox.Text.Trim)
            If String.Compare(Me.MetadataFileExportPathTextBox.Text.Trim, existingPath, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                Return True
            Else
                ShowMessage(Me.MetadataFileExportPathTextBox, Strings.PATH_NOTFOUND, Strings.PATH_NOTFOUND_TITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' Exceptions from the path check are shown to the user and the page fails validation.
            ShowMessage(Me.MetadataFileExportPathTextBox, ex.Message, MESSAGE_CAPTION, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Saves metadata settings.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            Me.mTaskSettings.Metadata.UseListPathForMetadata = Me.ListFolderLocationOption.Checked
            Me.mTaskSettings.Metadata.UseDifferentPathForMetadata = Me.DifferentLocationOption.Checked
            ' The trimmed path is stored whichever location is chosen.
            Me.mTaskSettings.Metadata.MetadataFileExportPath = Me.MetadataFileExportPathTextBox.Text.Trim
            Me.mTaskSettings.Metadata.AppendMetadataFile = Me.AppendMetadataFileRadioButton.Checked
            Me.mTaskSettings.Metadata.OverwriteMetadataFile = Me.OverwriteMetadataRadioButton.Checked
            Me.mTaskSettings.Metadata.TagTimeStampMetadataFile = Me.TagTimestampMetadataRadioButton.Checked
            ' The format is read from the combo that belongs to the checked location; if no
            ' location is checked, or the combo has no selection (index -1), the stored format
            ' stays unchanged.
            If Me.ListFolderLocationOption.Checked Then
                If Me.FileFormatOptionComboBox.SelectedIndex = 0 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.CSV
                ElseIf Me.FileFormatOptionComboBox.SelectedIndex = 1 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.XML
                ElseIf Me.FileFormatOptionComboBox.SelectedIndex = 2 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.HTML
                ElseIf Me.FileFormatOptionComboBox.SelectedIndex = 3 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.EXCEL
                End If

            ElseIf Me.DifferentLocationOption.Checked Then
                If Me.FileOptionsComboBox.SelectedIndex = 0 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.CSV
                ElseIf Me.FileOptionsComboBox.SelectedIndex = 1 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.XML
                ElseIf Me.FileOptionsComboBox.SelectedIndex = 2 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.HTML
                ElseIf Me.FileOptionsComboBox.SelectedIndex = 3 Then
                    Me.mTaskSettings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.EXCEL
                End If

            End If
            Me.mTaskSettings.Metadata.LateMetadateFileCreation = Me.CreateLMFCCheckBox.Checked


        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "save()", ex.Message)


        Finally
            ' The base save runs even when an exception has been logged.
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region "Save Favorites"
    Private Sub ExportMetadataCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each of these change handlers recomputes control states and marks the page dirty.
        Me.EnableDisableControls()
        Me.IsDirty = True
    End Sub

    Private Sub ExportFieldDefinitionXmlFileCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EnableDisableControls()
        Me.IsDirty = True
    End Sub

    Private Sub CreateUnavailableFolderOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ExportDocumentContentRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EnableDisableControls()
        Me.IsDirty = True

    End Sub

    Private Sub ExportAppendToDocumentCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim userFolder As UserFolder = Nothing
    End Sub

    Private Sub DocumentAppendContentTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EnableDisableControls()
        Me.IsDirty = True
    End Sub

    Private Sub CreateLMFCCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EnableDisableControls()
        Me.IsDirty = True
    End Sub
#End Region


#Region "Manipulate FavoriteSettings"

    Private Sub LoadFavoriteSettings()
        Try
            ' Reset first so a missing file or a Nothing result falls through to a fresh instance;
            ' if Deserialize throws, the field stays Nothing after the exception is logged.
            Me.mfavoriteSettings = Nothing
            ' The folder and file name are joined by plain concatenation, so any separator must
            ' come from one of the two values.
            If IO.File.Exists(AccountHelper.GetAllUserFolderPath & MY_FAVORITES_XML_FILE) Then
                Me.mfavoriteSettings = SettingsFile(Of Pelvera.SPListX.Exporting.Model.FavoriteSettings).Deserialize(AccountHelper.GetAllUserFolderPath + MY_FAVORITES_XML_FILE)
            End If
            If Me.mfavoriteSettings Is Nothing Then
                Me.mfavoriteSettings = New Pelvera.SPListX.Exporting.Model.FavoriteSettings()
            End If
        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "LoadFavoriteSettings()", ex.Message)


        End Try
    End Sub

    Private Sub GetPathsFromFavoriteSettings()
        Dim togCheckFilePath As String = String.Empty
        Dim favFSUrl() As String = Me.mfavoriteSettings.FileSystemUrl.ToArray

    End Sub

    Public Function IsExportPathMatch(ByVal url As String) As Boolean
        ' The text box value is trimmed but url is not; " C:\Exports " matches "c:\exports", and
        ' "c:\exports " does not.
        If String.Compare(Me.MetadataFileExportPathTextBox.Text.Trim, url, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return True
        End If
        Return False
    End Function

    Private Sub SaveFavoriteSettings()
        Try
            ' Writes to the same file that LoadFavoriteSettings reads.
            SettingsFile(Of Pelvera.SPListX.Exporting.Model.FavoriteSettings).Serialize(Me.mfavoriteSettings, AccountHelper.GetAllUserFolderPath + MY_FAVORITES_XML_FILE)
        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "SaveFavoriteSettings()", ex.Message)


        End Try
    End Sub

#End Region

    Private Sub UpdateControlStates()

    End Sub

    Private Sub ResetControlStates()

    End Sub

    Private Sub ExportLocationOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DifferentLocationOption.CheckedChanged
        Try
            ' Selecting this location reloads the format and path from the stored settings, so
            ' switching away and back discards unsaved edits in Panel2.
            If Me.DifferentLocationOption.Checked Then
                Me.Panel2.Enabled = True
                Select Case Me.mMetadataSettings.MetadataFileFormat
                    Case MetadataOptions.MetadataFileType.CSV
                        Me.FileOptionsComboBox.SelectedIndex = 0
                    Case MetadataOptions.MetadataFileType.XML
                        Me.FileOptionsComboBox.SelectedIndex = 1
                    Case MetadataOptions.MetadataFileType.HTML
                        Me.FileOptionsComboBox.SelectedIndex = 2
                    Case MetadataOptions.MetadataFileType.EXCEL
                        Me.FileOptionsComboBox.SelectedIndex = 3
                End Select
                If String.IsNullOrEmpty(Me.mMetadataSettings.MetadataFileExportPath) Then
                    Me.MetadataFileExportPathTextBox.Text = AccountHelper.GetAllUserFolderPath + BACKUP_TASK_FOLDER
                Else
                    Me.MetadataFileExportPathTextBox.Text = Me.mMetadataSettings.MetadataFileExportPath
                End If
            Else
                ' Disabling the panel leaves its values in place, and Save still stores the path
                ' text.
                Me.Panel2.Enabled = False
            End If
        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "ExportLocationOption_CheckedChanged()", ex.Message)
        End Try

    End Sub

    Private Sub ExportListFolderLocationOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFolderLocationOption.CheckedChanged
        Try
            ' Fills the list-folder format combo from the stored format; when unchecked, the combo
            ' is only disabled, keeping its selection.
            If Me.ListFolderLocationOption.Checked Then
                Me.FileFormatOptionComboBox.Enabled = True
                Select Case Me.mMetadataSettings.MetadataFileFormat
                    Case Model.MetadataOptions.MetadataFileType.CSV
                        Me.FileFormatOptionComboBox.SelectedIndex = 0
                    Case Model.MetadataOptions.MetadataFileType.XML
                        Me.FileFormatOptionComboBox.SelectedIndex = 1
                    Case Model.MetadataOptions.MetadataFileType.HTML
                        Me.FileFormatOptionComboBox.SelectedIndex = 2
                    Case Model.MetadataOptions.MetadataFileType.EXCEL
                        Me.FileFormatOptionComboBox.SelectedIndex = 3
                End Select

            Else
                Me.FileFormatOptionComboBox.Enabled = False
            End If
        Catch ex As Exception
            AppServices.GetInstance.WriteToLog("MetadataFileSettingsView", "ExportListFolderLocationOption_CheckedChanged()", ex.Message)


        End Try
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        ' The dialog opens at the current path, and only an OK result replaces the text.
        Me.FileSystemFolderBrowserDialog.SelectedPath = Me.MetadataFileExportPathTextBox.Text.Trim
        Dim res As DialogResult = Me.FileSystemFolderBrowserDialog.ShowDialog(Me)
        If res = DialogResult.OK Then
            Me.MetadataFileExportPathTextBox.Text = Me.FileSystemFolderBrowserDialog.SelectedPath.Trim
        End If
    End Sub


    Private Sub btEditMetadataFormat_Click(sender As System.Object, e As System.EventArgs) Handles btEditMetadataFormat.Click
        ' The dialog edits mTaskSettings in place; the Using block disposes it whatever the
        ' result.
        Using formattingSettings As AlternateHeadersDialog = New AlternateHeadersDialog(Me.mTaskSettings)
        If formattingSettings.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' On OK the list is rebuilt from the custom formats only, so an alternate header whose
            ' column has no custom format gets no row here, unlike in Load.
            Me.lvCustomizeMetadata.Items.Clear()
            For Each mc As Pelvera.SPListX.Exporting.Model.MetadataFormats In Me.mTaskSettings.Metadata.MetadataCustomFormats
                Dim lvmetitem As New ListViewItem(mc.columnName)
                lvmetitem.SubItems.Add(mc.columnType)
                lvmetitem.SubItems.Add(mc.customFormat)
                ' The first alternate header with the same case-sensitive column name supplies the
                ' fourth column; columns without one keep three.
                Dim ah As AlternateHeader = Me.mTaskSettings.AlternateHeaders.Find(Function(c) c.ColumnName.Equals(mc.columnName))
                If Not ah Is Nothing Then
                    lvmetitem.SubItems.Add(ah.AlternateName)
                End If
                Me.lvCustomizeMetadata.Items.Add(lvmetitem)
            Next
        End If
        End Using
    End Sub
End Class
End Namespace
