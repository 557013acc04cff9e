' A wizard page where the user picks a batch descriptor file and, for Excel files, a worksheet. It
' then runs a metadata check that counts the file's rows. It also maps the site, folder, list and
' item-merge radio buttons and check boxes to and from the shared TaskSettings. Load copies
' settings into the controls and starts an extraction when a file name is already stored, and Save
' writes the controls back. Validate lets the wizard move on only after an extraction has
' succeeded. ExtractBatchFile starts processStatusUpdater, whose ProcessStart handler sets
' _extractionCompleted and _totalRecordCount; ExtractBatchFile reads both once StartProcess
' returns.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports System.IO
Imports System.Reflection
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica.UIManagement.Dialogs


Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' Wizard view whose Back, Next, Finish and Cancel availability comes from the Navigator's
''' neighbouring view names and from the wizard object's new-or-existing state.
''' </summary>
Public Class BatchFileView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Set from the constructor argument, then replaced in Load by the settings of the Navigator's
    ''' ITaskContext; every later read and write goes to that replacement.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _folderOptions As FolderOptions
    Private _externalTable As DataTable
    Private _taskType As String

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.new(viewName)
        _taskSettings = settings

        ' Holds the BatchOptions of the constructor's settings and is not refreshed when Load
        ' swaps _taskSettings.
        _batchSettings = _taskSettings.BatchOptions

        InitializeComponent()

    End Sub

#Region " Public Properties "
    Private _batchSettings As BatchFileOptions

    Private MemoryDatatable As DataTable
    Private totalMemorySpace As Double = 0
    Private totalRequiredSpace As Double = 0

    Private sourceServiceStatus As String = String.Empty
    Private destinationServicestatus = String.Empty

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            '  Return True because none of the tasks will make any changes after the WizardDialog displayed
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last view, or on any view when the wizard is editing an
            ' object that is not new. Or does not short-circuit, so GetWizardObjectIsNewValue is
            ' called in both cases.
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(MyBase.ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when a previous view name exists.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when a next view name exists.
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property


    Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back never runs Validate, so an empty or unextracted file does not block
            ' moving back.
            Return False
        End Get
    End Property

    Public Property TaskType() As String
        Get
            Return _taskType
        End Get
        Set(ByVal value As String)
            _taskType = value
        End Set
    End Property


#End Region

#Region " Event Procedures "

    ''' <summary>
    ''' Every edit disables the sheet panel and clears errors. The panel is re-enabled only for
    ''' names ending in either Excel extension constant, and Save reads the panel's state to decide
    ''' whether a sheet name is stored. Empty text leaves the old sheet list in place.
    ''' </summary>
    Private Sub FileNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        MyBase.ClearError()
        IsDirty = True

        If Trim(txtFileName.Text) <> "" Then

            ' The text is lower-cased and also compared ignoring case, so "Data.XLSX" matches the
            ' same as "data.xlsx"; any other ending empties the sheet list and stops here.
            If Not txtFileName.Text.ToLower.EndsWith(ExcelFileExtension, StringComparison.InvariantCultureIgnoreCase) AndAlso Not txtFileName.Text.ToLower.EndsWith(ExcelFileExtensionXLSX, StringComparison.InvariantCultureIgnoreCase) Then
                cboSheetName.Items.Clear()
                Exit Sub
            End If
            SheetNamePanel.Enabled = True


            ' LoadSheets opens the file to read its sheet names, which can take time, hence the
            ' wait cursor around it.
            Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            Cursor.Current = Cursors.Default
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so choosing
            ' the first sheet here does not start an extraction; callers such as Browse and Load
            ' start it themselves.
            cboSheetName.Enabled = cboSheetName.Items.Count > 0
            If cboSheetName.Enabled Then
                cboSheetName.SelectedIndex = 0
                ClearError()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Runs only for a sheet choice the user commits in the combo box. It marks the page dirty and
    ''' re-extracts with the new sheet.
    ''' </summary>
    Private Sub SheetNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
        IsDirty = True
        ClearError()
        ' While Browse is running it starts the extraction itself, so this handler skips that work
        ' to avoid running it twice.
        If Not _isDuringBrowseButtonClickEvent Then
            Try
                cmdClear.Enabled = True
                StatusLabel.Text = ""

                ExtractBatchFile()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
            End Try

        End If

    End Sub

    Private _fileName As String
    ''' <summary>
    ''' True only between the start of Browse_Button_Click and its Finally block.
    ''' </summary>
    Private _isDuringBrowseButtonClickEvent As Boolean = False
    Private StorageFolderSelectorDialog As New FolderBrowserDialog

    ''' <summary>
    ''' Setting txtFileName.Text raises TextChanged, which loads the sheets and selects the first
    ''' one. The extraction then runs only when LoadSheets left no error on the text box. The
    ''' Finally block always resets the browse flag and marks the page dirty, even on Cancel.
    ''' </summary>
    Private Sub Browse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try


            _isDuringBrowseButtonClickEvent = True

            If BatchDescriptorFileSelectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' The file dialog can change the process's current directory, so it is put back to
                ' the common user data path on Cancel and on OK alike.
                Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Exit Sub
            End If
            Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath


            ClearError()
            Me.Refresh()
            ' Raises FileNameTextBox_TextChanged before the next line runs, so the sheet list is
            ' already filled when the extraction starts.
            txtFileName.Text = BatchDescriptorFileSelectorDialog.FileName

            cmdClear.Enabled = True
            StatusLabel.Text = ""

            'Enable or disable the View Metadata button
            If GetError(txtFileName) = "" Then
                ' The extraction leaves View Metadata enabled only when it succeeds.
                ExtractBatchFile()
            Else
                cmdViewExtractedMetadata.Enabled = False
            End If

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            IsDirty = True
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current file and sheet in BatchOptions before showing the viewer, since the
    ''' viewer is built on the same settings object. The file name is stored lower-cased here, while
    ''' Save keeps the typed case. The row count passed in is the one from the last extraction.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click

        Dim objDataFileViewerDialog As New DataFileViewerDialog(_taskSettings)

        _taskSettings.BatchOptions.BatchFileName = txtFileName.Text.ToLower
        _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text.ToString

        objDataFileViewerDialog.RowCount = _totalRecordCount
        objDataFileViewerDialog.DataFilePageReader = _taskSettings.ExportItems
        objDataFileViewerDialog.Text = ApplicationResourceManager.GetString("Label.Text.TitleDataFileViewerDialog")
        objDataFileViewerDialog.ShowSiteTemplate = True
        objDataFileViewerDialog.ShowDialog()
        MyBase.FindForm.Refresh()

    End Sub

    ''' <summary>
    ''' Empties the file name, which also runs TextChanged. It disables Clear and View Metadata, so
    ''' Validate fails until a new file has been extracted.
    ''' </summary>
    Private Sub Clear_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        StatusLabel.Text = ""
        IsDirty = True
    End Sub

    ''' <summary>
    ''' No Handles clause is attached in this code. It opens the profile manager modally, reloads
    ''' profiles afterwards and marks the page dirty.
    ''' </summary>
    Private Sub LoadProfileButton_Click( _
       ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim objProfileManagerDialog As New ProfileManagerDialog
        objProfileManagerDialog.ShowDialog(Me)
        LoadProfiles()
        IsDirty = True

    End Sub


    ''' <summary>
    ''' No Handles clause is attached in this code; it reloads profiles and marks the page dirty.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadProfiles()
        IsDirty = True
    End Sub

#End Region

#Region " Overridden Procedures "


    'Loading all the componenets
    Public Overrides Sub Load()

        ' ToBitmap creates a new bitmap for each picture box, so the images stay valid after Using
        ' disposes the icon.
        Using informationIcon As New Icon(SystemIcons.Information, 16, 16)
            CreatePictureBox.Image = informationIcon.ToBitmap()
            MergePictureBox.Image = informationIcon.ToBitmap()
            ReplacePictureBox.Image = informationIcon.ToBitmap()
        End Using

        ' File migration tasks hide the credential panel and use the batch-files description;
        ' other tasks move that panel to the top of the page.
        If _taskSettings.TaskType.Contains("FileMigration") Then
            UserCredentialPanel.Hide()
            MyBase.Description = ApplicationResourceManager.GetString("View.Description.BatchFiles")
        Else
            UserCredentialPanel.Location = New System.Drawing.Point(0, 56)
        End If


        Try
            ' LockWindowUpdate stops the form repainting while many controls change; the Finally
            ' block always releases the lock.
            GridView.LockWindowUpdate(MyBase.Handle)

            _taskSettings = CType(Navigator, ITaskContext).TaskSettings
            ' Assigning the stored file name runs TextChanged, which fills the sheet list for
            ' Excel files; the sheet-name block below depends on that list being filled first.
            txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
            If _taskSettings.SiteOptions.CreateTopLevelSite Then
                createTopSiteYes.Checked = True
            Else
                CreateTopSiteNo.Checked = True
            End If

            If _taskSettings.FolderOptions.CreateRootFolder Then
                YesToCreateOption.Checked = True
            Else
                NoToCreateOption.Checked = True
            End If

            ' A stored sheet is restored only when TextChanged found sheets. For a non-Excel file
            ' the list is empty and the stored name is ignored.
            If _taskSettings.BatchOptions.BatchSheetName <> "" Then
                If Me.cboSheetName.Items.Count > 0 Then
                    ' FindStringExact is a case-insensitive whole-name match that returns -1 when
                    ' nothing matches. A name missing from the list, as a sheet typed through the
                    ' hidden-sheet button, is added to it, as that button does.
                    If cboSheetName.FindStringExact(_taskSettings.BatchOptions.BatchSheetName) < 0 Then
                        cboSheetName.Items.Add(_taskSettings.BatchOptions.BatchSheetName)
                    End If
                    cboSheetName.Text = _taskSettings.BatchOptions.BatchSheetName
                End If
            End If

            ' Runs after the stored sheet has been restored, so the extraction reads that sheet
            ' rather than the first one.
            If txtFileName.Text.Trim <> String.Empty Then
                cmdViewExtractedMetadata.Enabled = True
                ExtractBatchFile()
            End If

            ' The list options are read in a fixed order: ReplaceAvailableList selects overwrite;
            ' otherwise IsImportList False selects do-not-overwrite; otherwise retain. They are
            ' restored only when the top-level site is not being created.
            If CreateTopSiteNo.Checked Then
                If _taskSettings.SiteOptions.ReplaceAvailableList Then
                    rdbOverwriteList.Checked = True
                ElseIf _taskSettings.IsImportList = False Then ' Not Retains the existing content
                    rdbDoNotOverwrite.Checked = True
                ElseIf _taskSettings.SiteOptions.ReplaceAvailableList = False AndAlso _taskSettings.IsImportList = True Then
                    rdbRetainList.Checked = True
                End If
            End If


            If _taskSettings.SiteOptions.ReplaceAvailableSite Then
                rdbReplaceSite.Checked = True
            Else
                rdbReplaceSite.Checked = False
            End If

            ' When list replacement is on, the merge controls keep their designer state. Otherwise
            ' Skip is tested before CreateNewVersion and CreateNewVersion before Begin, and either
            ' the item or the file option can match. Example: item CreateNewVersion with file Skip
            ' selects Skip.
            If _taskSettings.IsListLevelMigrationReplaceList Then
                chkReplace.Checked = True
            Else
                chkReplace.Checked = False
                If _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Skip Or _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Skip Then
                    chkMerge.Checked = True
                    SkipRadioButton.Checked = True
                ElseIf _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion Or _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion Then
                    chkMerge.Checked = True
                    rdbNewVersion.Checked = True
                ElseIf _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Begin Or _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Begin Then
                    chkMerge.Checked = True
                    rdbDoNotOverwriteList.Checked = True
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            ' The base Load and the dirty flag run even if restoring the settings threw.
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub


    ''' <summary>
    ''' Passes only when a file name is present and both Clear and View Metadata are enabled. View
    ''' Metadata is enabled only after a successful extraction, so this also requires that one has
    ''' succeeded. Or evaluates all three tests.
    ''' </summary>
    Public Overloads Overrides Function Validate() As Boolean

        If Trim(txtFileName.Text) = "" Or Not cmdClear.Enabled Or Not cmdViewExtractedMetadata.Enabled Then
            MyBase.ShowErrorMessage(txtFileName, ApplicationResourceManager.GetString("Error.BatchFieldName"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            Dim dt As DataTable = _taskSettings.ExportItems.ContentTable
            Return True
        End If


    End Function


    ''' <summary>
    ''' Mirrors Load: each control is written back to _taskSettings.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _taskSettings.BatchOptions.BatchFileName = txtFileName.Text
            If createTopSiteYes.Checked Then
                _taskSettings.SiteOptions.CreateTopLevelSite = True
            Else
                _taskSettings.SiteOptions.CreateTopLevelSite = False
            End If

            If YesToCreateOption.Checked Then
                _taskSettings.FolderOptions.CreateRootFolder = True
            Else
                _taskSettings.FolderOptions.CreateRootFolder = False
            End If

            ' The sheet panel is enabled only for Excel file names, so any other file stores an
            ' empty sheet name.
            If SheetNamePanel.Enabled Then
                _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                _taskSettings.BatchOptions.BatchSheetName = ""
            End If


            ' The list options are written only when the top-level site is not being created;
            ' otherwise their previous values stay.
            If CreateTopSiteNo.Checked Then

                If rdbOverwriteList.Checked Then
                    _taskSettings.SiteOptions.ReplaceAvailableList = True
                    _taskSettings.IsImportList = True
                ElseIf rdbDoNotOverwrite.Checked Then  'Remove the  content existing in the list
                    _taskSettings.SiteOptions.ReplaceAvailableList = False
                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Begin
                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Begin
                    _taskSettings.IsImportList = False
                ElseIf rdbRetainList.Checked Then
                    _taskSettings.SiteOptions.ReplaceAvailableList = False
                    _taskSettings.IsImportList = True
                End If

            End If

            If rdbReplaceSite.Checked Then
                _taskSettings.SiteOptions.ReplaceAvailableSite = True
            Else
                _taskSettings.SiteOptions.ReplaceAvailableSite = False
            End If


            If chkReplace.Checked Then
                _taskSettings.IsListLevelMigrationReplaceList = True
            Else
                _taskSettings.IsListLevelMigrationReplaceList = False
            End If

            If chkMerge.Checked Then
                If SkipRadioButton.Checked Then
                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Skip
                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Skip
                ElseIf rdbNewVersion.Checked Then
                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion
                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion
                ElseIf rdbDoNotOverwriteList.Checked Then
                    _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Begin
                    _taskSettings.FileOptions.Option = Exporting.Model.FileOptions.ExistingFileSettingsOptions.Begin
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            ' The Navigator is marked dirty and the base Save runs even if copying a value threw.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try

    End Sub

#End Region

#Region " Helper Procedures "
    ''' <summary>
    ''' On failure the exception text is shown as an error on txtFileName and the list stays empty;
    ''' Browse checks that error before extracting.
    ''' </summary>
    Private Sub LoadSheets()

        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray())
        Catch ex As System.Exception
            MyBase.ShowErrorMessage(txtFileName, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub


    ''' <summary>
    ''' Passed to IsValidMetadataTable in ProcessStart, then shown in the status label and handed to
    ''' the metadata viewer as its row count.
    ''' </summary>
    Private _totalRecordCount As Long = 0
    Private _extractionCompleted As Boolean = False

    ''' <summary>
    ''' Releases the window lock and repaints before the progress process starts, then locks again
    ''' while the buttons and status are set. Example: a count of 250 shows "250" followed by the
    ''' rows-extracted resource text. Clear is enabled whether or not the extraction succeeded.
    ''' </summary>
    Private Sub ExtractBatchFile()
        Dim hasContent As Boolean = False

        Me.Cursor = Cursors.WaitCursor
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

        ' StartProcess is what raises ProcessStart, handled below; the flag that handler sets
        ' becomes this page's result.
        processStatusUpdater.StartProcess(Me, String.Empty, Nothing)
        hasContent = _extractionCompleted

        Me.Refresh()
        GridView.LockWindowUpdate(MyBase.Handle)

        cmdViewExtractedMetadata.Enabled = hasContent
        cmdClear.Enabled = True
        If (hasContent) Then
            StatusLabel.Text = _totalRecordCount & ApplicationResourceManager.GetString("Text.RowsExtracted")
        Else
            StatusLabel.Text = ""
        End If

        Me.Cursor = Cursors.Default
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
    End Sub
    Private Sub LoadProfiles()
    End Sub

    ''' <summary>
    ''' Selects the item whose text matches find exactly, ignoring case, or the first item when none
    ''' matches. Example: "B" in {"A","B"} selects 1 and "C" selects 0. An empty list is left with
    ''' no selection.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As System.Windows.Forms.ComboBox, ByVal find As String)
        Try
            Dim index As Integer = sender.FindStringExact(find)
            If index < 0 Then
                index = 0
            End If
            If sender.Items.Count > 0 Then sender.SelectedIndex = index
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Declared WithEvents so the ProcessStart handler below is attached.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)


    ''' <summary>
    ''' Resets the success flag first, so any failure leaves it False. The exception message is
    ''' shown with the updater's UI as owner, and the marquee is always switched off afterwards.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        _extractionCompleted = False

        Try
            processStatusUpdater.OnProcessStatusUpdate(My.Application.Resources.GetString("Progress.Status.FetchMetadata"))

            processStatusUpdater.MarqueeStyle = True

            ' Checks the chosen file and sheet through the export items, passing _totalRecordCount
            ' so the row count is available afterwards.
            _extractionCompleted = _taskSettings.ExportItems.IsValidMetadataTable(txtFileName.Text, cboSheetName.Text.ToString, _totalRecordCount)

        Catch ex As System.Exception
            _extractionCompleted = False
            MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, MyBase.Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

    End Sub

    ''' <summary>
    ''' Show the sample CSV file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LaunchCSVMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchCSVMenuItem.Click

        ' The resource stream is closed and disposed in Finally, whatever ShowFileStream does.
        Dim stream As System.IO.Stream = Nothing

        Try

            ' A CSV sample exists only for the live lists task; other task types do nothing.
            Select Case _taskSettings.TaskType
                Case LiveListsTaskMenu
                    stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.XPlica.UIManagement.Templates.xPlica-Column-Info.csv")
                    TaskWizardManager.ShowFileStream("xPlica-Column-Info.csv", stream)
            End Select

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, MyBase.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not stream Is Nothing Then
                stream.Close()
                'Release all resources that are used in this object instance.
                stream.Dispose()
                stream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Show the sample EXCEL file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LaunchXLSMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchXLSMenuItem.Click

        Dim stream As System.IO.Stream = Nothing

        Try
            ' Live lists and libraries share one template; task types not listed here open
            ' nothing.
            Select Case _taskSettings.TaskType
                Case LiveListsTaskMenu
                    stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.XPlica.UIManagement.Templates.xPlica-Column-Info.xls")
                    TaskWizardManager.ShowFileStream("xPlica-Column-Info.xls", stream)
                Case LibrariesMenu
                    stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.XPlica.UIManagement.Templates.xPlica-Column-Info.xls")
                    TaskWizardManager.ShowFileStream("xPlica-Column-Info.xls", stream)
                Case OneNoteNotebooksTaskMenu
                    stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.XPlica.UIManagement.Templates.xPlica-OneNote.xls")
                    TaskWizardManager.ShowFileStream("xPlica-OneNote.xls", stream)
                Case ImportUserProfileToSPOMenu
                    stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.XPlica.UIManagement.Templates.XPlica-ImportUserProfileToSPO.xls")
                    TaskWizardManager.ShowFileStream("XPlica-ImportUserProfileToSPO.xls", stream)
            End Select

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, MyBase.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not stream Is Nothing Then
                stream.Close()
                'Release all resources that are used in this object instance.
                stream.Dispose()
                stream = Nothing
            End If
        End Try

    End Sub

    Private Sub LaunchSampleFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchSampleFileButton.Click

        ' Opens the sample-file menu directly below the button, aligned with its left edge.
        LaunchSampleFileMenuStrip.Show(LaunchSampleFileButton, New System.Drawing.Point(0, LaunchSampleFileButton.Height))

    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so nothing happens then. Items.Contains compares
    ''' the exact string, so a name already in the list is neither added nor selected again. A new
    ''' name is added and selected, which raises no SelectionChangeCommitted, so the extraction is
    ''' started here directly.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click

        Dim newSheetName As String = String.Empty

        newSheetName = InputBox(ApplicationResourceManager.GetString("Error.SheetNameEmpty"), Title:="Input")

        If Not String.IsNullOrEmpty(newSheetName) Then
            Try
                If Not Me.cboSheetName.Items.Contains(newSheetName) Then
                    Dim newItemIndex As Integer = Me.cboSheetName.Items.Add(newSheetName)
                    Me.cboSheetName.SelectedIndex = newItemIndex
                    ExtractBatchFile()
                End If
            Catch ex As System.Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationResourceManager.GetString("ModuleName"), MethodInfo.GetCurrentMethod.Name, ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Sets the dialog's private rootFolder field through reflection before showing it. It returns
    ''' the selected path on OK and an empty string for any other result.
    ''' </summary>
    Public Shared Function GetNetworkFolders(ByVal oFolderBrowserDialog As FolderBrowserDialog) As String

        Dim field = oFolderBrowserDialog.GetType.GetField("rootFolder", System.Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        ' Set this field to the Network folder, which includes all mapped network drives.
        field.SetValue(oFolderBrowserDialog, CType(18, Environment.SpecialFolder))

        If oFolderBrowserDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return oFolderBrowserDialog.SelectedPath
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' No Handles clause is attached in this code; it only clears errors.
    ''' </summary>
    Private Sub txtTempStorage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearError()
    End Sub

    ''' <summary>
    ''' No Handles clause is attached in this code; it only clears errors.
    ''' </summary>
    Private Sub txtSrcServerName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearError()
    End Sub

    Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)

    Private Sub folderSelectorDialogClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub rdositeSkip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Shared by two controls, so both panels are recomputed whichever raised the event. The list
    ''' panel follows CreateTopSiteNo and the item panel follows chkMerge. Load checking these
    ''' controls raises this too, so the panels match the restored settings.
    ''' </summary>
    Private Sub CreateTopSiteNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTopSiteNo.CheckedChanged, chkMerge.CheckedChanged
        If CreateTopSiteNo.Checked Then
            ListMergePanel.Enabled = True
        Else
            ListMergePanel.Enabled = False
        End If

        If chkMerge.Checked Then
            ItemMergePanel.Enabled = True
        Else
            ItemMergePanel.Enabled = False
        End If

    End Sub
End Class
End Namespace
