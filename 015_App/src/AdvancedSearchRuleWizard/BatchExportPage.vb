' Drives a wizard page where the user picks the source of a search-and-export task. The source is
' either a batch file read sheet by sheet, or a list of live source objects gathered in a grid
' bound to the task's content table. Load takes the task settings from the navigator, restores
' favorites and the destination path, and selects the saved option. Validate and Save then check
' the choices and write them back into those settings. Long operations go through
' StartTaskExecution, whose status updater raises StatusUpdate into UpdateStatus, where the task
' name selects clearing, removing, adding or reading the batch file.
#Region "Imports"
Imports System.IO
Imports System.Net
Imports CoreObjects = Pelvera.SPListX.Exporting
Imports ActivityExport
Imports AppCore
Imports Logging
Imports Persistence
Imports SearchRuleEditor
Imports WizardFramework
#End Region

Namespace AdvancedSearchRuleWizard
Friend Class BatchExportPage
    Inherits WizardPageBase
    Implements WizardPage

#Region "Properties"
    ''' <summary>
    ''' Task model shared with the rest of the wizard. The constructor stores the settings it is
    ''' given, but Load replaces them with the navigator's TaskSettings, so after Load this page
    ''' works on the object the navigator exposes.
    ''' </summary>
    Dim taskSettings As CoreObjects.Model.TaskSettings
    ''' <summary>
    ''' Destination entered when sources were last added. Once it is non-empty, LoadDestinationPath
    ''' prefers it over the favorite or default path, so reloading the page keeps the user's last
    ''' choice.
    ''' </summary>
    Dim lastDestinationPath As String = String.Empty
    ''' <summary>
    ''' Absolute destination produced by ValidateDestinationPathOnlyForParentSite. It holds the
    ''' default SearchData.csv path in the application directory when no physical file is exported.
    ''' </summary>
    Dim resolvedDestinationPath As String
    ''' <summary>
    ''' Outcome of the most recent batch read. UpdateStatus resets it to False at the start of every
    ''' task, and only its batch-reading branch can set it True. ExtractMetaData and the sheet combo
    ''' handler read it right after their task returns.
    ''' </summary>
    Dim exportSucceeded As Boolean = False
    ''' <summary>
    ''' Row count handed to ReadBatchPayload. It is shown in the status label after a successful
    ''' extraction and passed to the paged viewer.
    ''' </summary>
    Dim recordCount As Long = 0
    Dim isBrowsingBatchFile As Boolean = False
    ''' <summary>
    ''' Replaced in InitializeFavoriteSettings, and left as Nothing if reading the favorites file
    ''' throws. That is why LoadFavorites and LoadDestinationPath test it before use.
    ''' </summary>
    Dim favoriteSettings As CoreObjects.Model.FavoriteSettings = New CoreObjects.Model.FavoriteSettings()
#End Region

#Region "WizardPage"
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when the navigator has no next view, that is, when this page is last
    ''' in the sequence.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardPage.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Moving back skips Validate, so a user can leave the page with an unread batch file or an
    ''' empty grid.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The settings passed here are only a starting value; Load overwrites taskSettings from the
    ''' navigator before any control is filled.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal settings As CoreObjects.Model.TaskSettings)
        MyBase.New(text)
        taskSettings = settings
        InitializeComponent()
    End Sub

#Region "SiteDataImportSettings"
    ''' <summary>
    ''' Restores the page from the task settings each time it is shown. Favorites must be read
    ''' before LoadFavorites and LoadDestinationPath use them. The destination path is written after
    ''' the favorites, so a remembered or default path wins over the favorite's path. Any failure is
    ''' logged, and the base Load still runs in Finally.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            AddButton.Enabled = False
            ' Search requests use the default network credentials of the current security context.
            SearchResultsUI.SearchResultForm.Credentials = CredentialCache.DefaultCredentials
            ' The cast throws if the navigator is not an ExportNavigator; the outer Catch logs
            ' that, and Finally still runs the base Load.
            taskSettings = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
            ' Without a physical export the box is read-only and LoadDestinationPath fills it with
            ' the do-not-export marker; the destination column is hidden for the same reason.
            DestinationPathTextBox.ReadOnly = Not taskSettings.FileOptions.ExportPhysicalFile
            ItemsToImportGrid.Columns("DisplayDestination").Visible = taskSettings.FileOptions.ExportPhysicalFile

            ItemsToImportGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            'Load Favorites
            InitializeFavoriteSettings()
            LoadFavorites()
            LoadDestinationPath()

            'Select the option saved in the task settings
            If taskSettings.SearchOptions.SearchBy = CoreObjects.Model.SearchOptions.SearchOptionsType.Live Then
                ' Save copies this Tag into the source site URL when the live option is saved.
                URLTextBox.Tag = ""
                URLTextBox.Focus()
                ' Checking the option raises URLOption_CheckedChanged, which enables the live
                ' controls through SwitchSearchOptions.
                URLOption.Checked = True
                ' The grid is bound directly to the task's content table, so rows added or deleted
                ' in that table show in the grid.
                ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
            Else
                ' If this changes the option, BatchOption_CheckedChanged runs now, before the file
                ' name below is restored, so its read happens only if the box already held a name.
                BatchOption.Checked = True
                Try
                    ' Setting the name raises FileNameTextBox_TextChanged. For a name with one of
                    ' the two accepted extensions, that handler fills SheetNameCombo and selects
                    ' the first sheet. The saved sheet name below is then matched against that
                    ' list.
                    FileNameTextBox.Text = taskSettings.BatchOptions.BatchFileName
                    'Set the sheet name
                    If taskSettings.BatchOptions.BatchSheetName <> "" Then
                        ' A combo that stayed empty, because of another file type or a failed
                        ' sheet read, is left without a selection.
                        If Not SheetNameCombo.Items.Count <= 0 Then
                            ' No whole-name match (-1) falls into the Else branch, which selects
                            ' index 0. SheetNameCombo is a DropDownList, so setting Text only takes
                            ' effect for a name already in the list.
                            If SheetNameCombo.FindStringExact(taskSettings.BatchOptions.BatchSheetName) >= 0 Then
                                SheetNameCombo.Text = taskSettings.BatchOptions.BatchSheetName
                            Else
                                SheetNameCombo.SelectedIndex = 0
                            End If
                        End If
                    End If

                    ' Reads the batch file once more, so recordCount, the status label and the
                    ' view button reflect the restored sheet.
                    If FileNameTextBox.Text.Trim() <> String.Empty Then
                        ExtractMetaData()
                    End If
                Catch ex As Exception
                    LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to load List. Error :", ex.Message)
                End Try
            End If
            ' Sets the remove buttons from the rows now bound to the grid.
            SwitchView()
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to Load objects. Error :", ex.Message)
        Finally
            ' Runs even when loading failed, and the page is then always marked dirty.
            MyBase.Load()
            IsDirty = True
        End Try

    End Sub

    ''' <summary>
    ''' Chooses the destination for a physical export in this order: the remembered
    ''' lastDestinationPath, else the default file-system favorite, else SearchData.csv in the
    ''' application directory. Example: with no favorite and nothing remembered, the default path is
    ''' stored in lastDestinationPath and shown in both path controls and the folder dialog.
    ''' </summary>
    Private Sub LoadDestinationPath()
        ' Browsing for a destination folder is offered only when a file is written.
        BrowseButton.Enabled = taskSettings.FileOptions.ExportPhysicalFile
        If taskSettings.FileOptions.ExportPhysicalFile Then
            Dim destinationPath As String = Path.Combine(AppPaths.GetApplicationDirectory(), "SearchData.csv")
            If favoriteSettings IsNot Nothing Then
                Dim defaultFavorite As String = favoriteSettings.DefaultFileSystemFavorite
                If Not String.IsNullOrEmpty(defaultFavorite) Then
                    destinationPath = defaultFavorite
                End If
            End If

            If String.IsNullOrEmpty(lastDestinationPath) Then
                lastDestinationPath = destinationPath
            Else
                destinationPath = lastDestinationPath
            End If

            PathComboBox.Text = destinationPath
            DestinationPathTextBox.Text = destinationPath
            ' Preselects the same path in the folder dialog that BrowseButton opens.
            DestinationPathSelectorDialog.SelectedPath = destinationPath
        Else
            PathComboBox.Text = Constants.DoNotExportPath
            DestinationPathTextBox.Text = Constants.DoNotExportPath
        End If
    End Sub

    ''' <summary>
    ''' Checks only the selected source. For a batch file, the name must be non-empty (a command
    ''' task may leave it empty), and ClearButton and ViewExtractedMetadataButton must both be on.
    ''' ExtractMetaData turns the view button off after a failed read, so a file that could not be
    ''' read blocks the page. For the live option, at least one grid row is required.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If BatchOption.Checked Then
            'An empty file name is accepted only for a command task
            If Trim(FileNameTextBox.Text.Trim()) = "" Then
                ' The cast assumes the task settings object is also a TaskBase; only a command
                ' task accepts an empty batch file.
                If CType(taskSettings, Pelvera.SPListX.TaskBase).TaskType = Pelvera.SPListX.TaskBase.TaskCommand Then
                    Return True
                Else
                    ShowMessage(FileNameTextBox, CommonLanguageConstants.ErrorBatchFileNotSelected, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            ElseIf ClearButton.Enabled = False Then
                'File name is not empty. Check if clear is Enabled.
                ShowMessage(FileNameTextBox, CommonLanguageConstants.ErrorBatchFileNotSelected, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf ViewExtractedMetadataButton.Enabled = False Then
                ShowMessage(FileNameTextBox, CommonLanguageConstants.ErrorBatchFileNotSelected, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        ElseIf URLOption.Checked Then 'If Live Option is Selected
            If ItemsToImportGrid.Rows.Count = 0 Then
                ShowMessage(ItemsToImportGrid, CommonLanguageConstants.ErrorListNotSelected, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the chosen source back into taskSettings. A batch save stores the file name, stores
    ''' the sheet name only while the sheet panel is enabled (an accepted extension), then reads the
    ''' file again. A live save stores the URL from URLTextBox.Tag and commits pending row changes
    ''' in the content table. Navigation state is refreshed and the base Save runs whatever happens.
    ''' </summary>
    Public Overrides Sub Save()

        Try
            If BatchOption.Checked Then
                taskSettings.SearchOptions.SearchBy = CoreObjects.Model.SearchOptions.SearchOptionsType.Batch '0=Batch
                taskSettings.BatchOptions.BatchFileName = FileNameTextBox.Text
                If SheetNamePanel.Enabled Then
                    taskSettings.BatchOptions.BatchSheetName = SheetNameCombo.Text
                Else
                    taskSettings.BatchOptions.BatchSheetName = ""
                End If
                If FileNameTextBox.Text.Trim() <> String.Empty Then
                    ExtractMetaData()
                End If
            Else
                taskSettings.SourceSite.URL = CType(URLTextBox.Tag, String)
                taskSettings.SearchOptions.SearchBy = CoreObjects.Model.SearchOptions.SearchOptionsType.Live '1=Live
                taskSettings.BatchItems.ContentTable.AcceptChanges()
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to Save objects. Error :", ex.Message)
        Finally
            ' Marks the whole wizard changed even when saving failed and the failure was only
            ' logged.
            Navigator.IsDirty = True
            RefreshNavigation()
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Remove stays off when there are no rows; with rows it follows whether any row is checked,
    ''' while Remove All only needs one row.
    ''' </summary>
    Private Sub SwitchView()
        If ItemsToImportGrid.RowCount = 0 Then
            RemoveButton.Enabled = False
            RemoveAllButton.Enabled = False
        Else
            RemoveButton.Enabled = IsDeleteRowsEnabled()
            RemoveAllButton.Enabled = True
        End If
    End Sub

    'Extract the content
    Private Sub ExtractMetaData()
        ' Runs the view-content task through UpdateStatus, whose batch-reading branch sets
        ' exportSucceeded and recordCount, then reflects the result in the controls. The view
        ' button follows the result, ClearButton is turned on either way, and the label shows the
        ' count on success. Example: a successful read with recordCount 250 shows "250 records
        ' extracted".
        Dim dataExtractedSuccessfully As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        ' Releases any window frozen by LockWindowUpdate and repaints, so the wait cursor is
        ' visible before the read starts.
        NativeMethods.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

        StartTaskExecution(Nothing, CommonLanguageConstants.ViewContentTask)
        dataExtractedSuccessfully = exportSucceeded
        Me.Refresh()
        ' Freezes drawing of this page while the buttons and label change; the lock is released at
        ' the end and the page repaints once.
        NativeMethods.LockWindowUpdate(Me.Handle)
        ViewExtractedMetadataButton.Enabled = dataExtractedSuccessfully
        ClearButton.Enabled = True
        If dataExtractedSuccessfully = True Then
            StatusLabel.Text = recordCount.ToString() & " records extracted"
        Else
            StatusLabel.Text = ""
        End If
        Me.Cursor = Cursors.Default
        NativeMethods.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Fills the combo with the page names the sheet reader returns for the current file. On
    ''' failure the reader's message is shown and the combo stays empty, which
    ''' FileNameTextBox_TextChanged turns into a disabled combo.
    ''' </summary>
    Private Sub LoadSheetsToCombo()
        SheetNameCombo.Items.Clear()
        Try
            SheetNameCombo.Items.AddRange(SheetReader.FileToPagewiseReader(FileNameTextBox.Text).ToArray())
        Catch ex As Exception
            ShowMessage(FileNameTextBox, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    'This function is to enable/disable URL fields based on the radio button selection(batch/Live)
    Private Sub SwitchSearchOptions()

        'To enable/Disable the SiteURL Controls
        URLValuePanel.Enabled = URLOption.Checked
        URLTextBox.Enabled = URLOption.Checked
        ' The destination browse button needs both a physical export and the live option, matching
        ' LoadDestinationPath, which also ties it to the export flag.
        BrowseButton.Enabled = taskSettings.FileOptions.ExportPhysicalFile And URLOption.Checked
        PathLabel.Enabled = URLOption.Checked
        PathValuePanel.Enabled = URLOption.Checked
        DestinationPathTextBox.Enabled = URLOption.Checked
        ItemsToImportGrid.Enabled = URLOption.Checked
        ItemsToSearchPanel.Enabled = URLOption.Checked
        If URLOption.Checked Then
            ItemsToImportGrid.BorderStyle = BorderStyle.FixedSingle
            ' Assigning Nothing gives Color.Empty, so the box falls back to its default back
            ' colour.
            FileNameTextBox.BackColor = Nothing
        Else
            ItemsToImportGrid.BorderStyle = BorderStyle.None
            FileNameTextBox.BackColor = Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window)
        End If
        AddButton.Enabled = URLOption.Checked
        BrowseForSelectItemsDialogButton.Enabled = URLOption.Checked
        SelectAllCheckBox.Enabled = URLOption.Checked
        EditButton.Enabled = URLOption.Checked
        ShowHelpFilePictureBox.Enabled = URLOption.Checked

        'To enable/Disable the batch file Controls
        ClearButton.Enabled = (BatchOption.Checked And FileNameTextBox.Text <> "")
        ' Clear and view are offered only in batch mode with a file name present; ExtractMetaData
        ' later limits the view button to reads that succeeded.
        ViewExtractedMetadataButton.Enabled = (BatchOption.Checked And FileNameTextBox.Text <> "")
        FileNameTextBox.Enabled = BatchOption.Checked
        BrowseForBatchFileButton.Enabled = BatchOption.Checked
        ShowBatchFileButton.Enabled = BatchOption.Checked
        SheetNameLabel.Enabled = BatchOption.Checked
        SheetNameCombo.Enabled = BatchOption.Checked
        showHiddenSheetButton.Enabled = BatchOption.Checked
    End Sub
#End Region

#Region "Browse List Data"

    ''' <summary>
    ''' Gate for adding live sources. The site URL and destination must both be filled in, the URL
    ''' must pass ValidateSiteURL, and the destination must pass
    ''' ValidateDestinationPathOnlyForParentSite. Each failure shows a message at the offending
    ''' control and returns False; a caught exception is logged and also gives False.
    ''' </summary>
    Private Function CheckDestinationPath() As Boolean
        Dim _PathValidated As Boolean = False
        Try
            If (String.IsNullOrEmpty(URLTextBox.Text.Trim()) And String.IsNullOrEmpty(DestinationPathTextBox.Text.Trim())) Then
                ShowMessage(URLTextBox, CommonLanguageConstants.ErrorSiteURLBlank, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf (String.IsNullOrEmpty(URLTextBox.Text.Trim())) Then  'The path is resolved locally. Need SharePoint Site URL to query SharePoint
                ShowMessage(URLTextBox, CommonLanguageConstants.ErrorSiteURLBlank, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf (String.IsNullOrEmpty(DestinationPathTextBox.Text.Trim())) Then
                ShowMessage(DestinationPathTextBox, CommonLanguageConstants.ErrorDestinationPath, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf (ValidateSiteURL()) Then
                _PathValidated = ValidateDestinationPathOnlyForParentSite()
            Else
                ' An invalid URL is selected and focused so the user can retype it.
                URLTextBox.SelectAll()
                URLTextBox.Focus()
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to Check the destination path. Error :", ex.Message)
        End Try
        Return _PathValidated
    End Function

    ''' <summary>
    ''' Relies on the Uri constructor: a relative or malformed string throws, and its message is
    ''' shown. An absolute local path such as C:\Data parses as a file URI, which IsFile rejects.
    ''' Any other absolute URI returns True.
    ''' </summary>
    Private Function ValidateSiteURL()
        Dim _isURLValidated As Boolean = False
        Try
            Dim uriSharePointRoot As Uri = New Uri(URLTextBox.Text.Trim)
            If uriSharePointRoot.IsFile Then
                ShowMessage(URLTextBox, ResourceView.ErrorInvalidSharePointURL, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            _isURLValidated = True
        Catch ex As Exception
            ShowMessage(URLTextBox, ex.Message, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return _isURLValidated
    End Function

    ''' <summary>
    ''' With a physical export, the destination is accepted only if Path.GetFullPath leaves it
    ''' unchanged apart from letter case, meaning it is already complete and normalised. Example:
    ''' C:\Exports\data.csv passes; data.csv gains the current directory and C:\Exports\..\data.csv
    ''' becomes C:\data.csv, so both are refused. Without a physical export, the default
    ''' SearchData.csv path is used and accepted.
    ''' </summary>
    Private Function ValidateDestinationPathOnlyForParentSite()
        Dim _isDestinationPathValidated As Boolean = False
        Try
            If taskSettings.FileOptions.ExportPhysicalFile Then
                ' GetFullPath resolves relative input against Environment.CurrentDirectory, which
                ' BrowseForBatchFileButton_Click resets to the application directory.
                resolvedDestinationPath = Path.GetFullPath(DestinationPathTextBox.Text.Trim())
                If String.Compare(resolvedDestinationPath, DestinationPathTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    _isDestinationPathValidated = True
                Else
                    MessageBox.Show(CommonLanguageConstants.ErrorDestinationPathSharePointFormat, CommonLanguageConstants.ExportIterTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    DestinationPathTextBox.SelectAll()
                    DestinationPathTextBox.Focus()
                End If
            Else
                resolvedDestinationPath = Path.Combine(AppPaths.GetApplicationDirectory(), "SearchData.csv")
                _isDestinationPathValidated = True
            End If
        Catch ex As Exception
            ShowMessage(DestinationPathTextBox, ex.Message, LogProvider.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return _isDestinationPathValidated
    End Function

    ''' <summary>
    ''' Clears the grid by deleting every row of the task's content table and committing the
    ''' deletions. It uses statusUpdater, so it must run inside a task started by
    ''' StartTaskExecution, the only time that field is set.
    ''' </summary>
    Private Sub LoadListFromSharepoint()
        Dim dataRows As DataRowCollection = Nothing
        Dim contentTable As DataTable = Nothing
        Dim totalRowCount As Integer = 0

        Try
            statusUpdater.SetStatusHeading(CommonLanguageConstants.ClearTask)
            statusUpdater.SetBusyStatus(True)
            contentTable = taskSettings.BatchItems.ContentTable
            dataRows = contentTable.Rows
            totalRowCount = dataRows.Count

            'Turn off the redraw flag so as to reduce the flickering while clearing the data
            NativeMethods.LockWindowUpdate(ItemsToImportGrid.Handle)
            Dim rowNumber As Integer
            ' Walks backwards because deleting a row added since the last AcceptChanges removes it
            ' from the collection at once, which would shift the indexes still to be visited in a
            ' forward loop.
            For rowNumber = totalRowCount - 1 To 0 Step -1
                Dim currentDataRow As DataRow
                currentDataRow = dataRows(rowNumber)
                ' Rows already marked deleted are skipped, since calling Delete on them again
                ' throws.
                If currentDataRow.RowState <> DataRowState.Deleted Then
                    currentDataRow.Delete()
                End If
            Next
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to Load List From SharePoint. Error :", ex.Message)
        Finally
            'Turn on the redraw
            NativeMethods.LockWindowUpdate(IntPtr.Zero)
            statusUpdater.SetBusyStatus(False)
            contentTable = Nothing
            ' Rebinding and AcceptChanges run even after a failure, so the grid shows the
            ' committed table.
            ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
            taskSettings.BatchItems.ContentTable.AcceptChanges()
        End Try
    End Sub

    ''' <summary>
    ''' Scans the check column (index 4) and stops at the first checked row; an empty grid gives
    ''' False.
    ''' </summary>
    Private Function IsDeleteRowsEnabled() As Boolean
        Dim _rowFoundToDelete As Boolean = False
        For Each selectRow As DataGridViewRow In ItemsToImportGrid.Rows
            If selectRow.Cells(4).Value = True Then
                _rowFoundToDelete = True
                Exit For
            End If
        Next
        Return _rowFoundToDelete
    End Function

    ''' <summary>
    ''' Seeds the result with the inverse of the select-all box and ANDs in every row's check value.
    ''' Example: select-all unchecked with three checked rows gives True, so the box becomes
    ''' checked; one unchecked row gives False. With no rows the box is left as it is.
    ''' </summary>
    Private Sub CheckSelectAllCheckBox()
        Dim selectAllCheckVar As Boolean
        Dim selectRow As DataGridViewRow
        If ItemsToImportGrid.Rows.Count() > 0 Then
            selectAllCheckVar = Not SelectAllCheckBox.Checked
            For Each selectRow In ItemsToImportGrid.Rows
                selectAllCheckVar = selectAllCheckVar And selectRow.Cells(4).Value
            Next
            SelectAllCheckBox.Checked = selectAllCheckVar
        End If
    End Sub

    ''' <summary>
    ''' Collects the checked rows first and removes them afterwards through RemoveQueryResultset,
    ''' keyed by the first two cell values, so the row collection is not changed while it is being
    ''' enumerated. It uses statusUpdater, so it runs only inside a task started by
    ''' StartTaskExecution.
    ''' </summary>
    Private Sub RemoveSelectedItems()
        Dim selectedRows As New List(Of DataGridViewRow)
        Try
            statusUpdater.SetStatusHeading(CommonLanguageConstants.DeleteTask)
            statusUpdater.SetBusyStatus(True)
            NativeMethods.LockWindowUpdate(ItemsToImportGrid.Handle)

            For Each SavedRow As DataGridViewRow In ItemsToImportGrid.Rows
                If SavedRow.Cells(4).Value = True Then
                    selectedRows.Add(SavedRow)
                End If
            Next

            For Each row As DataGridViewRow In selectedRows
                taskSettings.BatchItems.RemoveQueryResultset(CType(row.Cells(0).Value, String), CType(row.Cells(1).Value, String))
            Next
            RemoveButton.Enabled = False
            RemoveAllButton.Enabled = (ItemsToImportGrid.Rows.Count() > 0)
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to Remove items. Error :", ex.Message)
        Finally
            NativeMethods.LockWindowUpdate(IntPtr.Zero)
            statusUpdater.SetBusyStatus(False)
            selectedRows = Nothing
            ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
            taskSettings.BatchItems.ContentTable.AcceptChanges()
        End Try
    End Sub

#End Region

#Region "Favorites"
    ''' <summary>
    ''' Fills the URL and destination from the favorites and picks each combo's autocomplete source.
    ''' The stored favorite list is used when suggestions are on and that list is non-empty;
    ''' otherwise URLs use the history list and paths use the file system. LoadComboVisibility, run
    ''' in Finally, then shows each combo only when it uses its own list.
    ''' </summary>
    Private Sub LoadFavorites()
        Try
            If (Not favoriteSettings Is Nothing) Then
                Dim favoriteUrl As String = favoriteSettings.DefaultSharePointFavorite
                Dim favoritePath As String = favoriteSettings.DefaultFileSystemFavorite
                ' The default path is copied only together with a default URL; a favorite path on
                ' its own is applied later by LoadDestinationPath.
                If Not String.IsNullOrEmpty(favoriteUrl) Then
                    URLComboBox.Text = favoriteUrl
                    URLTextBox.Text = favoriteUrl
                    PathComboBox.Text = favoritePath
                    DestinationPathTextBox.Text = favoritePath
                End If
                If favoriteSettings.UseFavoritesAsSuggestions Then
                    If Not favoriteSettings.SharePointUrl Is Nothing AndAlso favoriteSettings.SharePointUrl.Count > 0 Then
                        URLComboBox.Items.Clear()
                        URLComboBox.Items.AddRange(favoriteSettings.SharePointUrl.ToArray())
                        URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        URLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                    Else
                        URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList

                        PathComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        PathComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                    End If

                    If Not favoriteSettings.FileSystemUrl Is Nothing AndAlso favoriteSettings.FileSystemUrl.Count > 0 Then
                        PathComboBox.Items.Clear()
                        PathComboBox.Items.AddRange(favoriteSettings.FileSystemUrl.ToArray())
                        PathComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        PathComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                    Else
                        PathComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        PathComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                    End If
                Else
                    URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList

                    PathComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    PathComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
                End If

            Else
                URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList
                PathComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                PathComboBox.AutoCompleteSource = AutoCompleteSource.FileSystem
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to load Favorites. Error :", ex.Message)
        Finally
            LoadComboVisibility()
        End Try
    End Sub

    ''' <summary>
    ''' For each value exactly one of the combo and the text box is visible. The path combo also
    ''' needs a physical export, so without one the read-only text box holding the do-not-export
    ''' marker is shown.
    ''' </summary>
    Private Sub LoadComboVisibility()
        Try
            URLComboBox.Visible = URLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
            URLTextBox.Visible = Not URLComboBox.Visible
            PathComboBox.Visible = taskSettings.FileOptions.ExportPhysicalFile And PathComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
            DestinationPathTextBox.Visible = Not PathComboBox.Visible
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to load Favorites. Error :", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads favorites from the config file in the application directory, falling back to a new
    ''' empty settings object when the file is missing or yields Nothing. If reading throws, the
    ''' error is logged and favoriteSettings stays Nothing. The directory and the file-name constant
    ''' are joined with no separator added.
    ''' </summary>
    Private Sub InitializeFavoriteSettings()
        Try
            'First use the settings at the application directory
            favoriteSettings = Nothing
            If File.Exists(AppPaths.GetApplicationDirectory() & FavoritesManagerView.FavoriteFileNameWithConfigExtension) Then
                favoriteSettings = FileStore(Of CoreObjects.Model.FavoriteSettings).Deserialize(AppPaths.GetApplicationDirectory() & FavoritesManagerView.FavoriteFileNameWithConfigExtension)
            End If
            If (favoriteSettings Is Nothing) Then
                favoriteSettings = New CoreObjects.Model.FavoriteSettings()
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to initialize Favorites. Error :", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes favoriteSettings back to the same config file InitializeFavoriteSettings reads;
    ''' failures are only logged.
    ''' </summary>
    Private Sub SaveFavoriteSettings()
        Try
            FileStore(Of CoreObjects.Model.FavoriteSettings).Serialize(favoriteSettings, AppPaths.GetApplicationDirectory() & FavoritesManagerView.FavoriteFileNameWithConfigExtension)
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to save favorites. Error :", ex.Message)
        End Try
    End Sub

#End Region

#Region "EventHandlers"
    ''' <summary>
    ''' Runs on every change to the batch file name. It disables the sheet panel and returns early
    ''' for an empty name, and it empties the sheet list for a name ending in neither accepted
    ''' extension. Otherwise it reads the sheet names, enables the combo only if any were found, and
    ''' selects the first sheet. That selection raises SheetNameCombo_SelectedIndexChanged, which
    ''' reads the file. Every non-empty change marks the page dirty.
    ''' </summary>
    Private Sub FileNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles FileNameTextBox.TextChanged
        SheetNamePanel.Enabled = False
        RefreshNavigation()
        If Trim(FileNameTextBox.Text) = "" Then
            Exit Sub
        End If
        If Not FileNameTextBox.Text.ToLower().EndsWith(MiscUtil.XlsxPostFormatStr) AndAlso Not FileNameTextBox.Text.ToLower().EndsWith(MiscUtil.CSVExtension) Then
            'logic to clear the sheet names combo. if file selected is not excel
            SheetNameCombo.Items.Clear()
            IsDirty = True
            Return
        End If
        ' Repaints the form before the sheet read, which may be slow.
        ParentForm.Refresh()
        SheetNamePanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetsToCombo()
        Cursor.Current = Cursors.Default
        SheetNameCombo.Enabled = SheetNameCombo.Items.Count > 0
        IsDirty = True
        If SheetNameCombo.Enabled Then
            SheetNameCombo.SelectedIndex = 0
            RefreshNavigation()
        End If
    End Sub

    'Handles the Batch Radio Button click and extracts the content
    Private Sub BatchOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BatchOption.CheckedChanged
        RefreshNavigation()
        SwitchSearchOptions()
        If (BatchOption.Checked = True AndAlso FileNameTextBox.Text.Trim() <> String.Empty) Then
            ExtractMetaData()
        End If
    End Sub

    'Handles the Live Radio Button click
    Private Sub URLOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles URLOption.CheckedChanged
        ' Only toggles which controls are enabled; the grid content is kept.
        RefreshNavigation()
        SwitchSearchOptions()
    End Sub

    ''' <summary>
    ''' Resets the current directory to the application directory after the dialog in both outcomes,
    ''' because relative paths such as those given to Path.GetFullPath resolve against it. Setting
    ''' the name raises FileNameTextBox_TextChanged. The explicit read afterwards runs only when
    ''' GetControlError returns an empty string for the box.
    ''' </summary>
    Private Sub BrowseForBatchFileButton_Click(sender As System.Object, e As System.EventArgs) Handles BrowseForBatchFileButton.Click
        Try
            isBrowsingBatchFile = True
            If ExternalMetadataFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                Environment.CurrentDirectory = AppPaths.GetApplicationDirectory()
                Exit Sub
            End If
            Environment.CurrentDirectory = AppPaths.GetApplicationDirectory()
            RefreshNavigation()
            Me.Refresh()
            FileNameTextBox.Text = ExternalMetadataFileSelectorDialog.FileName
            If GetControlError(FileNameTextBox) = "" Then
                ExtractMetaData()
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BrowseForBatchFile", "Failed to browse the batch file. Error :", ex.Message)
        Finally
            isBrowsingBatchFile = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds live sources only after CheckDestinationPath succeeds. The destination is remembered
    ''' for the next Load when a physical file is exported and blanked otherwise. The add task then
    ''' runs through UpdateStatus, and the URL fields are emptied for the next entry.
    ''' </summary>
    Private Sub AddButton_Click(sender As System.Object, e As System.EventArgs) Handles AddButton.Click
        If CheckDestinationPath() Then
            taskSettings.SearchOptions.SearchBy = CoreObjects.Model.SearchOptions.SearchOptionsType.Live
            lastDestinationPath = IIf(taskSettings.FileOptions.ExportPhysicalFile, DestinationPathTextBox.Text.Trim(), String.Empty)
            StartTaskExecution(Nothing, "Add Source Objects")
            URLTextBox.Text = ""
            URLComboBox.Text = ""
            SwitchView()
        End If
    End Sub

    ''' <summary>
    ''' Setting the combo text raises ComboBox_TextChanged, which copies the folder into
    ''' DestinationPathTextBox, where validation reads it.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        If DestinationPathSelectorDialog.ShowDialog() = DialogResult.OK Then
            PathComboBox.Text = DestinationPathSelectorDialog.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name the reader did not list. InputBox returns an empty string on
    ''' cancel, so nothing happens then, and a name already in the list is ignored. Adding and
    ''' selecting the name raises SheetNameCombo_SelectedIndexChanged, which reads it, and
    ''' ExtractMetaData reads it again to refresh the label.
    ''' </summary>
    Private Sub showHiddenSheetButton_Click(sender As System.Object, e As System.EventArgs) Handles showHiddenSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(CommonLanguageConstants.ErrorInformationHiddenSheet, CommonLanguageConstants.NewSheetNameTitle, "", -1, -1)
        If (Not String.IsNullOrEmpty(sheetName) And Not SheetNameCombo.Items.Contains(sheetName)) Then
            Dim indexSheet As Integer = SheetNameCombo.Items.Add(sheetName)
            SheetNameCombo.SelectedIndex = indexSheet
            ExtractMetaData()
        End If
    End Sub

    ''' <summary>
    ''' Copies the current file and sheet into the batch options before opening the paged viewer,
    ''' which receives the records and count from the last read.
    ''' </summary>
    Private Sub ViewExtractedMetadataButton_Click(sender As System.Object, e As System.EventArgs) Handles ViewExtractedMetadataButton.Click
        Dim fileedit As New ItemImport.PagedExportForm()
        taskSettings.BatchOptions.BatchFileName = FileNameTextBox.Text.Trim()
        taskSettings.BatchOptions.BatchSheetName = SheetNameCombo.Text.ToString()
        fileedit.RecordCount = recordCount
        fileedit.PagewiseReader = taskSettings.BatchRecords
        fileedit.TaskType = CType(taskSettings, Pelvera.SPListX.TaskBase).TaskType
        fileedit.ShowDialog()
        fileedit = Nothing
        Me.FindForm().Refresh()
    End Sub

    ''' <summary>
    ''' Emptying the name raises FileNameTextBox_TextChanged, which disables the sheet panel and
    ''' returns early. The rest resets the batch controls, so Validate refuses the page until a file
    ''' is chosen again, unless the task is a command task.
    ''' </summary>
    Private Sub ClearButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearButton.Click
        FileNameTextBox.Text = ""
        ViewExtractedMetadataButton.Enabled = False
        ClearButton.Enabled = False
        SheetNameCombo.Items.Clear()
        StatusLabel.Text = ""
        IsDirty = True
    End Sub

    ''' <summary>
    ''' AcceptChanges commits pending row changes before the selection dialog works on the same
    ''' table.
    ''' </summary>
    Private Sub BrowseForSelectItemsDialogButton_Click(sender As System.Object, e As System.EventArgs) Handles BrowseForSelectItemsDialogButton.Click
        If ItemsToImportGrid.Rows.Count > 0 Then
            taskSettings.BatchItems.ContentTable.AcceptChanges()
        End If
        SelectDefinitionViewItems()
    End Sub

    ''' <summary>
    ''' Each task gets a fresh ProcessStatusUpdater. Because the field is declared WithEvents,
    ''' assigning it connects UpdateStatus, and setting it back to Nothing disconnects it. Methods
    ''' that use statusUpdater therefore work only while RunTaskExecution is running.
    ''' </summary>
    Private Sub StartTaskExecution(ByVal node As TreeNode, ByVal taskName As String)
        statusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        statusUpdater.RunTaskExecution(Me, taskName, node)
        statusUpdater = Nothing
    End Sub

    Private Sub ShowCSVFile_Click(sender As System.Object, e As System.EventArgs) Handles ShowCSVFile.Click
        ShowSampleFile(BatchExportPage2.BatchFileShowCase.CSV)
    End Sub

    Private Sub ShowXLSFile_Click(sender As System.Object, e As System.EventArgs) Handles ShowXLSFile.Click
        ShowSampleFile(BatchExportPage2.BatchFileShowCase.XLS)
    End Sub

    ''' <summary>
    ''' Copies an embedded sample file to the application temp directory and opens it with the
    ''' program registered for its type. The copy uses a 4,097-byte buffer (upper bound 4096) and
    ''' loops until Read returns 0. A missing resource yields Nothing, so the first Read throws and
    ''' the failure is only logged. The writer and streams are closed in Finally either way.
    ''' </summary>
    Private Sub ShowSampleFile(ByVal showCase As BatchExportPage2.BatchFileShowCase)
        Dim strBatchFilePath, strSourceFilePath As String
        Dim fs As FileStream = Nothing
        Dim m_SearchResource As Stream = Nothing
        Dim w As BinaryWriter = Nothing
        Try
            If Not System.IO.Directory.Exists(AppPaths.GetAppTempDirectory()) Then
                System.IO.Directory.CreateDirectory(AppPaths.GetAppTempDirectory())
            End If
            If showCase = BatchExportPage2.BatchFileShowCase.XLS Then
                strSourceFilePath = "Pelvera.SPListX.UIManagement.SampleExport.xlsx"
                m_SearchResource = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strSourceFilePath)
                strBatchFilePath = AppPaths.GetAppTempDirectory() & "ExportMetadata.xlsx"
                fs = New FileStream(strBatchFilePath, FileMode.Create, FileAccess.ReadWrite)
            ElseIf showCase = BatchExportPage2.BatchFileShowCase.CSV Then
                strSourceFilePath = "Pelvera.SPListX.UIManagement.SampleExport.csv"
                m_SearchResource = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strSourceFilePath)
                strBatchFilePath = AppPaths.GetAppTempDirectory() & "ExportMetadata.csv"
                fs = New FileStream(strBatchFilePath, FileMode.Create, FileAccess.ReadWrite)
            End If
            w = New BinaryWriter(fs)
            If Not w Is Nothing Then
                Dim iLen As Integer
                Dim byteArray(4096) As Byte
                iLen = m_SearchResource.Read(byteArray, 0, byteArray.Length)
                Do While iLen > 0
                    w.Write(byteArray, 0, iLen)
                    Array.Clear(byteArray, 0, byteArray.Length)
                    iLen = m_SearchResource.Read(byteArray, 0, byteArray.Length)
                Loop
            End If
            If showCase = BatchExportPage2.BatchFileShowCase.XLS Then
                System.Diagnostics.Process.Start(AppPaths.GetAppTempDirectory() & "ExportMetadata.xlsx")
            ElseIf showCase = BatchExportPage2.BatchFileShowCase.CSV Then
                Process.Start(AppPaths.GetAppTempDirectory() & "ExportMetadata.csv")
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to load sample File. Error :", ex.Message)
        Finally
            If Not (w Is Nothing) Then
                w.Flush()
                w.Close()
                w = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
            If Not m_SearchResource Is Nothing Then
                m_SearchResource.Flush()
                m_SearchResource.Close()
                m_SearchResource = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The remove task runs RemoveSelectedItems through UpdateStatus; the select-all box is then
    ''' cleared.
    ''' </summary>
    Private Sub RemoveButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveButton.Click
        StartTaskExecution(Nothing, "Remove Selected Source Object")
        SelectAllCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' After clearing through UpdateStatus, the grid is rebound with column generation off, so only
    ''' the designer columns show, and sorted by SNo. Remove All stays enabled only if rows are
    ''' left.
    ''' </summary>
    Private Sub RemoveAllButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveAllButton.Click
        StartTaskExecution(Nothing, CommonLanguageConstants.ClearTask)
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        ItemsToImportGrid.AutoGenerateColumns = False
        ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)
        Cursor.Current = Cursors.Default
        RemoveButton.Enabled = False
        RemoveAllButton.Enabled = (ItemsToImportGrid.Rows.Count() > 0)
        SelectAllCheckBox.Checked = False
    End Sub

    ''' <summary>
    ''' Toggles the check cell by hand when its content is clicked, treating column index 4 and
    ''' FolderTraversalOptionCheckBoxColumn as the same cell. Unchecking clears select-all and
    ''' recomputes Remove. Checking enables Remove and lets CheckSelectAllCheckBox decide
    ''' select-all.
    ''' </summary>
    Private Sub ItemsToImportGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellContentClick
        Try
            If e.ColumnIndex = 4 Then
                If ItemsToImportGrid.Rows(e.RowIndex).Cells("FolderTraversalOptionCheckBoxColumn").Value = True Then
                    ItemsToImportGrid.Rows(e.RowIndex).Cells("FolderTraversalOptionCheckBoxColumn").Value = False
                    SelectAllCheckBox.Checked = False
                    RemoveButton.Enabled = IsDeleteRowsEnabled()
                Else
                    ItemsToImportGrid.Rows(e.RowIndex).Cells("FolderTraversalOptionCheckBoxColumn").Value = True
                    RemoveButton.Enabled = True
                    CheckSelectAllCheckBox()
                End If
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to set delete rows flag. Error :", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the item selection dialog on the shared task settings in live mode. On OK the grid is
    ''' rebound to the content table, unless it was disposed while the dialog was open.
    ''' </summary>
    Private Sub SelectDefinitionViewItems()
        RefreshNavigation()
        Dim mySelectItem As ItemImport.ItemImportForm
        Try
            taskSettings.SearchOptions.SearchBy = CoreObjects.Model.SearchOptions.SearchOptionsType.Live
            mySelectItem = New ItemImport.ItemImportForm()
            mySelectItem.TaskSettings = taskSettings
            If mySelectItem.ShowDialog() = DialogResult.OK Then
                If (ItemsToImportGrid.IsDisposed = False) Then
                    ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
                    RemoveAllButton.Enabled = (ItemsToImportGrid.Rows.Count() > 0)
                End If
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to set delete rows flag. Error :", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any edit to the URL or destination re-enables Add; CheckDestinationPath checks the values
    ''' when Add is clicked.
    ''' </summary>
    Private Sub URLTextBox_TextChanged(sender As Object, e As EventArgs) Handles URLTextBox.TextChanged, DestinationPathTextBox.TextChanged
        AddButton.Enabled = True
        RefreshNavigation()
    End Sub

    Private Sub Path_SelectedIndexChanged(sender As Object, e As EventArgs)
        IsDirty = True
        RefreshNavigation()
    End Sub

    ''' <summary>
    ''' Applies select-all to every row's check cell, and Remove follows the box; with no rows
    ''' nothing changes.
    ''' </summary>
    Private Sub SelectAllCheckBox_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllCheckBox.Click
        Try
            If SelectAllCheckBox.Checked = True Then
                For Each selectRow As DataGridViewRow In ItemsToImportGrid.Rows
                    selectRow.Cells(4).Value = True
                    RemoveButton.Enabled = True
                Next
            Else
                For Each selectRow As DataGridViewRow In ItemsToImportGrid.Rows
                    selectRow.Cells(4).Value = False
                    RemoveButton.Enabled = False
                Next
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog("BasicSearchDefinitionView", "Failed to select rows. Error :", ex.Message)
        End Try
    End Sub

    Private Sub EditButton_Click(sender As System.Object, e As System.EventArgs) Handles EditButton.Click
        If ItemsToImportGrid.Rows.Count > 0 Then
            taskSettings.BatchItems.ContentTable.AcceptChanges()
        End If
        SelectDefinitionViewItems()
    End Sub

    ''' <summary>
    ''' Starts the online help address and passes the local help file path as its arguments.
    ''' </summary>
    Private Sub ShowHelpFilePictureBox_Click(sender As System.Object, e As System.EventArgs) Handles ShowHelpFilePictureBox.Click
        System.Diagnostics.Process.Start("http://www.help-portal.example/documentation-and-videos/tasks/search-documents-and-list-items/step-1-define-source-and-destination-objects/", AppPaths.GetHelpDirectory() & "Task_Search.html")
    End Sub

    ''' <summary>
    ''' Copies combo text into the matching text box on typing or selection, because
    ''' CheckDestinationPath reads the text boxes. The text box's own TextChanged handler then
    ''' re-enables Add.
    ''' </summary>
    Private Sub ComboBox_TextChanged(sender As Object, e As EventArgs) Handles URLComboBox.TextChanged, URLComboBox.SelectedIndexChanged, PathComboBox.TextChanged, PathComboBox.SelectedIndexChanged
        If sender Is URLComboBox Then
            URLTextBox.Text = URLComboBox.Text
        Else
            DestinationPathTextBox.Text = PathComboBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Reads the batch file again for the chosen sheet. The view button is enabled before the task
    ''' and then set to the read result; the status label is not updated here.
    ''' </summary>
    Private Sub SheetNameCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SheetNameCombo.SelectedIndexChanged
        ViewExtractedMetadataButton.Enabled = True
        RefreshNavigation()
        StartTaskExecution(Nothing, CommonLanguageConstants.ViewContentTask)
        ViewExtractedMetadataButton.Enabled = exportSucceeded
    End Sub

#End Region

#Region "Status Bar"
    ''' <summary>
    ''' Set only during StartTaskExecution; WithEvents routes its StatusUpdate event to
    ''' UpdateStatus.
    ''' </summary>
    Private WithEvents statusUpdater As ProcessStatusUpdater

    ''' <summary>
    ''' Dispatches on the task heading: the clear, remove and add headings run their own methods.
    ''' Any other heading reads the batch file through ReadBatchPayload, using the lowercased file
    ''' name, the selected sheet and recordCount. exportSucceeded is reset first, so only a
    ''' successful read leaves it True. An exception shows its message over the status window and
    ''' also leaves it False.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sender As Object, ByVal eventData As ProcessStatusArgs) Handles statusUpdater.StatusUpdate
        exportSucceeded = False
        Try
            Select Case eventData.StatusHeading
                Case CommonLanguageConstants.ClearTask
                    LoadListFromSharepoint()
                Case "Remove Selected Source Object"
                    RemoveSelectedItems()
                Case "Add Source Objects"
                    AddSourceObjects()
                Case Else
                    statusUpdater.SetStatusHeading(CommonLanguageConstants.EstablishConnectionTask) 'set the heading
                    statusUpdater.SetBusyStatus(True)
                    exportSucceeded = taskSettings.BatchRecords.ReadBatchPayload(FileNameTextBox.Text.ToLower(), SheetNameCombo.Text.ToString(), recordCount)
            End Select
        Catch ex As Exception
            exportSucceeded = False
            MessageBox.Show(CType(statusUpdater.GetStatusWindow(), IWin32Window), ex.Message, AssemblyProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            statusUpdater.SetBusyStatus(False)
        End Try
    End Sub
#End Region

End Class
End Namespace
