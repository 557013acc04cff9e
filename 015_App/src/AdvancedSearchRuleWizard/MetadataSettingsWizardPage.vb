' Lets the user choose where an export task's metadata file goes, in which format (CSV, TSV or
' XML), how an existing file is handled, and which alternate names replace column headers. Load
' copies the TaskSettings given to the constructor into the radio buttons, combo boxes, path text
' box and list view. Validate checks the typed path, and Save writes every control back into the
' same TaskSettings. Both format combo boxes use one index mapping (0 CSV, 1 TSV, 2 XML), which
' Load, Save and the two location handlers must keep in step. The location handlers reset the
' combo boxes and path from the stored metadataSettings rather than from what is on screen.
Imports System.IO
Imports System.Globalization
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting.Model

Namespace AdvancedSearchRuleWizard
Partial Public Class MetadataSettingsWizardPage
    Implements Global.WizardViews.ISupportCustomization

    ''' <summary>
    ''' The object this page edits; Save writes its Metadata and AlternateHeaders, so changes reach
    ''' whoever passed it in.
    ''' </summary>
    Private currentTaskSettings As TaskSettings    ' Configuration settings of shortcut menu item

    ''' <summary>
    ''' Taken once from currentTaskSettings.Metadata in the constructor; Load and both location
    ''' handlers read the stored format and path from here.
    ''' </summary>
    Private metadataSettings As MetadataSettings
    ''' <summary>
    ''' Replaced on every Load by LoadFavoriteSettings, either with the deserialized file or with a
    ''' fresh instance.
    ''' </summary>
    Private favorites As New FavoriteSettings

    ''' <summary>
    ''' Creates a new instance of the metadata settings page.
    ''' </summary>
    ''' <param name="viewName">Navigator view name.</param>
    ''' <param name="taskSettings">Shortcut menu item for this page.</param>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)

        Me.currentTaskSettings = taskSettings
        ' Assigned before InitializeComponent, so the CheckedChanged handlers, which read this
        ' field, find it set if the designer code changes a radio button's state.
        Me.metadataSettings = Me.currentTaskSettings.Metadata
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The Using block disposes the temporary 16x16 icon; ToBitmap gives the image box its own
        ' Bitmap, which outlives the icon.
        Using infoIcon As New Icon(SystemIcons.Information, 16, 16)
            FieldDefinitionImageBox.Image = infoIcon.ToBitmap()
        End Using

    End Sub

#Region "Properties and Methods of the Page"

    ''' <summary>
    ''' Gets the Cancel control state.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Global.WizardViews.ISupportCustomization.SupportsCancel
        Get
            ' Cancel is offered wherever the page sits in the navigation.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Gets the Finish control state.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Global.WizardViews.ISupportCustomization.SupportsFinish
        Get
            ' Finish is offered only when the navigator reports no next view, so only on the last
            ' page.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Gets the back control state.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Global.WizardViews.ISupportCustomization.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view name.
            Return (Not (Navigator.PreviousViewName = String.Empty))
        End Get
    End Property

    ''' <summary>
    ''' Gets the next control state.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Global.WizardViews.ISupportCustomization.SupportsNext
        Get
            ' Next is offered only when the navigator has a next view name.
            Return (Not (Navigator.NextViewName = String.Empty))
        End Get
    End Property

    ''' <summary>
    ''' Gets the ValidateOnBack property value.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Global.WizardViews.ISupportCustomization.ValidateOnBack
        Get
            ' Returns False, so by the meaning of this property the page is not validated when the
            ' user moves back.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads the page from the shortcut menu item configuration settings.
    ''' </summary>
    Public Overrides Sub Load()
        ' Any exception while filling controls is logged, not rethrown; Finally still runs the
        ' base Load and marks the page dirty, so the page opens even if partly filled.
        Try
            ' Load metadata settings

            If Me.metadataSettings.UseListPathForMetadata Then
                ' A stored format other than the three cases leaves the combo box selection
                ' unchanged.
                Select Case Me.metadataSettings.MetadataFileFormat
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                        FileFormatOptionComboBox.SelectedIndex = 0
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                        FileFormatOptionComboBox.SelectedIndex = 1
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                        FileFormatOptionComboBox.SelectedIndex = 2
                End Select
                ' Checking this raises ListFolderLocationOption_CheckedChanged_3, which enables
                ' the combo box and selects the same index again from the stored format.
                ListFolderLocationOption.Checked = True
            ElseIf Me.metadataSettings.UseDifferentPathForMetadata Then
                ' Checking this raises RoutePathOption_CheckedChanged_3, which enables Panel2 and
                ' sets the same combo index and path as the lines below. If neither flag is set,
                ' neither option is checked and neither handler runs.
                DifferentLocationOption.Checked = True

                Select Case Me.metadataSettings.MetadataFileFormat
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                        FileOptionsComboBox.SelectedIndex = 0
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                        FileOptionsComboBox.SelectedIndex = 1
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                        FileOptionsComboBox.SelectedIndex = 2
                End Select
                ' A null or empty stored path falls back to the application data path joined by
                ' plain concatenation with the default folder resource.
                If String.IsNullOrEmpty(Me.metadataSettings.MetadataFileExportPath) Then
                    MetadataFileExportPathTextBox.Text = Global.AppCore.AppPaths.GetApplicationDataPath() & StringResources.DefaultMetadataFolder
                Else
                    MetadataFileExportPathTextBox.Text = Me.metadataSettings.MetadataFileExportPath
                End If
            End If

            ' Only the first true flag counts: Append wins over Overwrite, which wins over
            ' TagTimeStamp; with none set, no radio button changes.
            If Me.metadataSettings.AppendMetadataFile Then
                AppendMetadataFileRadioButton.Checked = True
            ElseIf Me.metadataSettings.OverwriteMetadataFile Then
                OverwriteMetadataRadioButton.Checked = True
            ElseIf Me.metadataSettings.TagTimeStampMetadataFile Then
                TagTimestampMetadataRadioButton.Checked = True
            End If
            CreateLMFCCheckBox.Checked = Me.metadataSettings.LateMetadateFileCreation

            ' Load AlternateHeaders

            ' This clears the designer's two blank placeholder rows before loading.
            ColumnMappingListView.Items.Clear()

            ' Each header becomes one row, with the column name as the item text and the alternate
            ' name as the second subitem; Save reads them back from those two positions.
            For Each selCol As AlternateHeader In Me.currentTaskSettings.AlternateHeaders
                Dim newListItem As New ListViewItem(selCol.ColumnName)
                newListItem.SubItems.Add(selCol.AlternateName)
                ColumnMappingListView.Items.Add(newListItem)
            Next

            ' Runs last; its own failures are logged inside LoadFavoriteSettings and never reach
            ' this Catch.
            LoadFavoriteSettings()

        Catch ex As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "Load method", ex.Message)
        Finally
            MyBase.Load()
            ' Set after the base Load, so the page counts as changed right after loading, whether
            ' or not the user edits anything.
            MyBase.IsDirty = True
        End Try
    End Sub


    ''' <summary>
    ''' Validates the page settings.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Validate() As Boolean

        Dim strFolderPath As String = Nothing

        ' When the list folder location is chosen, the path text box is not checked at all.
        If ListFolderLocationOption.Checked = True Then
            Return True
        End If

        'validate MetadataFileExportPathTextBox
        If (MetadataFileExportPathTextBox.Text.Trim().Length = 0) Then
            ShowMessageBox(MetadataFileExportPathTextBox, StringResources.Valid_FileSystemExportPath_Empty,
             StringResources.EssentialMessage, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Try
                ' The path passes only if filtering invalid characters leaves the trimmed text
                ' unchanged, compared case-insensitively with the invariant culture; any text the
                ' filter alters beyond letter case is rejected as an invalid folder name.
                strFolderPath = Global.PathUtilities.PathNormalizer.FilterInvalidChars(MetadataFileExportPathTextBox.Text.Trim())
                If String.Compare(MetadataFileExportPathTextBox.Text.Trim(), strFolderPath, True, CultureInfo.InvariantCulture) = 0 Then
                    Return True
                Else
                    ShowMessageBox(MetadataFileExportPathTextBox, StringResources.Valid_FileSystemExportPath_InvalidFolderName,
                                   StringResources.InvalidFolderNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                ' An exception from the filter is shown to the user with its own message, and
                ' validation fails.
                ShowMessageBox(MetadataFileExportPathTextBox, ex.Message,
                               StringResources.EssentialMessage, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
        ' Reached after either error message, so the page reports itself as invalid.
        Return False
    End Function

    ''' <summary>
    ''' Saves the page settings to the task settings.
    ''' </summary>
    Public Overrides Sub Save()
        ' Errors are logged, and the base Save still runs in Finally.
        Try
            Me.currentTaskSettings.Metadata.UseListPathForMetadata = ListFolderLocationOption.Checked
            Me.currentTaskSettings.Metadata.UseDifferentPathForMetadata = DifferentLocationOption.Checked
            ' The path is stored trimmed even when the list folder option is chosen, so the typed
            ' value is kept.
            Me.currentTaskSettings.Metadata.MetadataFileExportPath = MetadataFileExportPathTextBox.Text.Trim()
            Me.currentTaskSettings.Metadata.AppendMetadataFile = AppendMetadataFileRadioButton.Checked
            Me.currentTaskSettings.Metadata.OverwriteMetadataFile = OverwriteMetadataRadioButton.Checked
            Me.currentTaskSettings.Metadata.TagTimeStampMetadataFile = TagTimestampMetadataRadioButton.Checked
            ' The format is read from the combo box that matches the chosen location. With neither
            ' option checked, or with no selection (index -1), MetadataFileFormat keeps its
            ' previous value.
            If ListFolderLocationOption.Checked = True Then
                If Me.FileFormatOptionComboBox.SelectedIndex = 0 Then ' CSV is at index 0
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                ElseIf Me.FileFormatOptionComboBox.SelectedIndex = 1 Then ' TSV is at index 1
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                ElseIf Me.FileFormatOptionComboBox.SelectedIndex = 2 Then ' XML is at index 2
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                End If
            ElseIf DifferentLocationOption.Checked = True Then
                If Me.FileOptionsComboBox.SelectedIndex = 0 Then ' CSV is at index 0
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                ElseIf Me.FileOptionsComboBox.SelectedIndex = 1 Then ' TSV is at index 1
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                ElseIf Me.FileOptionsComboBox.SelectedIndex = 2 Then ' XML is at index 2
                    Me.currentTaskSettings.Metadata.MetadataFileFormat = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                End If
            End If
            Me.currentTaskSettings.Metadata.LateMetadateFileCreation = CreateLMFCCheckBox.Checked

            ' Save AlternateHeaders to share with other tasks 
            Me.currentTaskSettings.AlternateHeaders.Clear()

            ' AlternateHeaders was cleared just above, so rows removed from the list view drop out
            ' of the settings, and the saved order follows the row order.
            For Each Item As ListViewItem In Me.ColumnMappingListView.Items

                Dim newAlternateHeader As New AlternateHeader()

                ' Each row needs a second subitem. Without one, Item(1) throws, the Catch logs it,
                ' and only the headers added before that row are kept.
                newAlternateHeader.ColumnName = Item.SubItems.Item(0).Text
                newAlternateHeader.AlternateName = Item.SubItems.Item(1).Text

                Me.currentTaskSettings.AlternateHeaders.Add(newAlternateHeader)
            Next

        Catch ex As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "Save method", ex.Message)
        Finally

            MyBase.Save()
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Refreshes the dependent controls through UpdateControls, then flags the page as changed.
    ''' </summary>
    Private Sub UseListPathForMetadataOption_CheckedChanged_3(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControls()
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' Same refresh-and-dirty step as the list path handler, for the different path option.
    ''' </summary>
    Private Sub UseDifferentPathForMetadataOption1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControls()
        MyBase.IsDirty = True
    End Sub

    Private Sub UseDifferentPathForMetadataOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub AlternateHeaderTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim alternateHeaderForm As Global.WizardViews.WizardState = Nothing
    
    End Sub
    ''' <summary>
    ''' Same refresh-and-dirty pattern as the location handlers above.
    ''' </summary>
    Private Sub SelectSubsiteTreeWhenColumnSelectionChanges(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControls()
        MyBase.IsDirty = True
    End Sub

    Private Sub SelectRadioButtonWhenColumnSelectionChanges(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControls()
        MyBase.IsDirty = True
    End Sub

    Private Sub SelectRadioButtonWhenColumnSelectionChanges_2(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControls()
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' Loads the favorite settings file, or creates new favorite settings when none are available.
    ''' </summary>
    Private Sub LoadFavoriteSettings()
        Try
            ' Cleared first, so a missing file or a Nothing result is caught by the check below.
            ' If Deserialize throws, the Catch runs before that check, and favorites stays
            ' Nothing.
            favorites = Nothing

            ' The file path is built from the application data path and the file name resource,
            ' the same path that SaveFavoriteSettings writes.
            If File.Exists(Global.AppCore.AppPaths.GetApplicationDataPath() & StringResources.FavoriteSettingsFileName) Then
                favorites = Global.Persistence.FileStore(Of FavoriteSettings).Deserialize(Global.AppCore.AppPaths.GetApplicationDataPath() & StringResources.FavoriteSettingsFileName)
            End If

            ' Covers both a missing file and a deserializer that returns Nothing.
            If Me.favorites Is Nothing Then
                favorites = New FavoriteSettings
            End If

        Catch exValue As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "LoadFavoriteSettings", exValue.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the favorite file system url paths.
    ''' </summary>
    Private Sub LoadPath()
        Dim fileSystemUrlArray As String()
        Dim viewMode As String = String.Empty
        ' Needs favorites to be set; it throws if LoadFavoriteSettings left the field Nothing.
        fileSystemUrlArray = Me.favorites.FileSystemUrl.ToArray()


    End Sub

    ''' <summary>
    ''' Check the used URL from the URL list.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns>return true when included in list.</returns>
    Public Function MatchesExportPath(ByVal path As String) As Boolean
        ' Only the text box value is trimmed, not the argument. For example, with "C:\Data" in the
        ' box, "c:\data" matches but "c:\data " does not.
        If String.Compare(MetadataFileExportPathTextBox.Text.Trim(), path, True, CultureInfo.InvariantCulture) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Save the Favorite settings file while change favorite settings file.
    ''' </summary>
    Private Sub SaveFavoriteSettings()
        Try
            ' Writes to the same file that LoadFavoriteSettings reads; a failure is only logged.
            Global.Persistence.FileStore(Of FavoriteSettings).Serialize(favorites, Global.AppCore.AppPaths.GetApplicationDataPath() & StringResources.FavoriteSettingsFileName)
        Catch exValue As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "SaveFavoriteSettings", exValue.Message)
        End Try
    End Sub

  

    ''' <summary>
    ''' Load the link option link on UI.
    ''' </summary>
    Private Sub LoadLinkOptions()

    End Sub

    ''' <summary>
    ''' Load the browse link option link on UI.
    ''' </summary>
    Private Sub LoadBrowseOptions()

    End Sub



    ''' <summary>
    ''' Checked change of the different path option to provide the selection of the different export path and file for metadata.
    ''' </summary>
    Private Sub RoutePathOption_CheckedChanged_3(ByVal sender As Object, ByVal e As EventArgs) Handles DifferentLocationOption.CheckedChanged
        Try
            ' Reads the format and path from the stored metadataSettings, not from the current
            ' controls, so re-checking this option resets the combo box and text box to the stored
            ' values and drops unsaved edits.
            If DifferentLocationOption.Checked = True Then
                Panel2.Enabled = True ' Enabling the Panel 
                Select Case metadataSettings.MetadataFileFormat
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                        FileOptionsComboBox.SelectedIndex = 0
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                        FileOptionsComboBox.SelectedIndex = 1
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                        FileOptionsComboBox.SelectedIndex = 2
                End Select
                If String.IsNullOrEmpty(metadataSettings.MetadataFileExportPath) Then
                    MetadataFileExportPathTextBox.Text = Global.AppCore.AppPaths.GetApplicationDataPath() & StringResources.DefaultMetadataFolder
                Else
                    MetadataFileExportPathTextBox.Text = metadataSettings.MetadataFileExportPath
                End If
            Else
                ' Disabling Panel2 greys out the controls it contains; the path text is kept, and
                ' Save still stores it.
                Panel2.Enabled = False
            End If
        Catch ex As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "DifferentPathOption_Click", ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Checked change of the list folder option to provide the selection of the list folder location and file for metadata.
    ''' </summary>
    Private Sub ListFolderLocationOption_CheckedChanged_3(ByVal sender As Object, ByVal e As EventArgs) Handles ListFolderLocationOption.CheckedChanged
        Try
            ' The combo box is reset from the stored format in the same way; unchecking disables
            ' only this combo box.
            If ListFolderLocationOption.Checked = True Then
                FileFormatOptionComboBox.Enabled = True
                Select Case metadataSettings.MetadataFileFormat
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV
                        FileFormatOptionComboBox.SelectedIndex = 0
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.TSV
                        FileFormatOptionComboBox.SelectedIndex = 1
                    Case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML
                        FileFormatOptionComboBox.SelectedIndex = 2
                End Select
            Else
                ' The combo box keeps its selection while disabled. Save ignores it unless this
                ' option is checked.
                FileFormatOptionComboBox.Enabled = False
            End If
        Catch ex As Exception
            Global.Logging.LogProvider.GetInstance().WriteToLog("ExportMetadata", "UseListPathForMetadataOption_Click", ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Click event for the browse button open the file browse window
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click

        ' The dialog opens at the current text; on Cancel the text box is left as it was.
        FileSystemFolderBrowserDialog.SelectedPath = MetadataFileExportPathTextBox.Text.Trim
        If FileSystemFolderBrowserDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            MetadataFileExportPathTextBox.Text = FileSystemFolderBrowserDialog.SelectedPath.Trim
        End If
    End Sub 'BrowseButton_Click

#End Region

    ''' <summary>
    ''' Click event of the AlternateHeaderButton.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AlternateHeaderButton_Click_2(ByVal sender As Object, ByVal e As EventArgs) Handles EditHeaderNameButton.Click
        ' The dialog gets the current rows and the task settings; this page's list view is
        ' replaced only when the dialog returns OK.
        Dim alternateHeaderForm As New Global.ActivityExport.AlternateHeaderDialog(Me.ColumnMappingListView.Items, Me.currentTaskSettings)

        ' Using the AlternateHeader form 

        If alternateHeaderForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Try
                ' BeginUpdate stops repainting while rows are rebuilt; EndUpdate sits in Finally,
                ' so the list redraws even if copying fails partway through.
                Me.ColumnMappingListView.BeginUpdate()
                Me.ColumnMappingListView.Items.Clear()
                For Each Item As ListViewItem In alternateHeaderForm.ListViewItems
                    ' New items are built rather than reusing the dialog's items, because a
                    ' ListViewItem can belong to only one ListView at a time.
                    Dim newolumnHeader As New ListViewItem(Item.Text)
                    newolumnHeader.SubItems.Add(Item.SubItems.Item(1).Text)
                    Me.ColumnMappingListView.Items.Add(newolumnHeader)
                Next

            Catch ex As Exception
                Global.Logging.LogProvider.GetInstance().WriteToLog("Common", "ExportTimeJobResponsePage", ex.Message)
            Finally
                Me.ColumnMappingListView.EndUpdate()
            End Try
        End If
    End Sub

End Class
End Namespace
