' Wizard page that lets the user pick a CSV or Excel metadata file and sheet, reads it, and maps
' its columns to the reference, attachment and action roles of an update, manage-items or reusable
' task. Choosing a file fills the sheet list, and selecting a sheet runs ExtractMetadataFile.
' ExtractMetadataFile starts a status process whose ProcessStart handler validates the sheet and
' records success, error text and record count in shared fields. ExtractMetadataFile then enables
' the option panels and rebuilds the three column combo boxes, each led by a strNone entry meaning
' no column. Load restores saved settings into the controls, Validate checks the required choices,
' and Save writes them back into the task settings; the page can also write sample CSV and Excel
' templates to the temp folder and open them.
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.DMS
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting
Imports System.Threading

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
''' <summary>
''' Holds the task settings, the results of the last extraction and a browse flag; together these
''' keep the event handlers from re-running extraction while the code itself is changing the file
''' name or sheet.
''' </summary>
Public Class MappingOptions
    Inherits FormView
    Implements IWizardViewTransition

#Region "Variable Declaration"
    ''' <summary>
    ''' Replaced in Load by the navigator's task settings, so the constructor's value only lasts
    ''' until the page loads.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _metadata As MetadataSettings
    Private _folderOptions As FolderOptions
    Private _externalTable As DataTable
    Private _taskType As String
    Private _lookup As LookupDataFile
    Private _tempList As New List(Of String)
    Private _MetadataList As New List(Of String)
    Private _allowFillInSettings As FillInFieldAppendType
    Private m_ItemCheckedByCode As Boolean = False
    Private SystemFieldsList As New List(Of String)
    ''' <summary>
    ''' True while a browse or batch-panel load writes txtFileName; the cascade TextChanged, then
    ''' sheet index 0, then SelectedIndexChanged, then skips extraction so the caller decides when
    ''' to extract.
    ''' </summary>
    Private _isDuringBrowseButtonClickEvent As Boolean = False
    ''' <summary>
    ''' Set by the ProcessStart handler when IsValidMetadataTable throws; ExtractMetadataFile shows
    ''' it to the user when it is not empty.
    ''' </summary>
    Private _errorMessage As String = String.Empty
    ''' <summary>
    ''' Declared WithEvents so that processStatusUpdater_ProcessStart runs when StartProcess is
    ''' called; that handler does the metadata read.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Result of the last metadata check; ExtractMetadataFile copies it into validLookupFile right
    ''' after StartProcess returns.
    ''' </summary>
    Private _extractionCompleted As Boolean = False
    ''' <summary>
    ''' Passed to IsValidMetadataTable, then shown in StatusLabel and handed to the data viewer as
    ''' its row count.
    ''' </summary>
    Private _totalRecordCount As Long = 0
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the given settings and builds the designer controls; Load later swaps in the settings
    ''' held by the navigator.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        Me.InitializeComponent()
    End Sub
#End Region

#Region "Properties"

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator has no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back does not run Validate, so the user can leave this page with an incomplete
            ' mapping.
            Return False
        End Get
    End Property


    Public Property TaskType() As String
        Get
            Return _taskType
        End Get
        Set(ByVal Value As String)
            _taskType = Value
        End Set
    End Property

#End Region

#Region "Methods"


    ''' <summary>
    ''' Same steps as txtFileName_TextChanged, which is wired to the text box; see that handler for
    ''' the flow.
    ''' </summary>
    Private Sub FileNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Clear the error if any for the text changed event.
        SheetNamePanel.Enabled = False
        ClearError()
        IsDirty = True
        If Not Trim(txtFileName.Text) = "" _
        Then
            'Check that the lookup file is a csv or an excel.
            If Not (txtFileName.Text.ToLower().EndsWith(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strExcelFileFilter) Or _
                txtFileName.Text.ToLower().EndsWith(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strCSVFileFilter)) Then
                cboSheetName.Items.Clear()
                Return
            Else
                SheetNamePanel.Enabled = True
            End If
            Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            Cursor.Current = Cursors.Default
            cboSheetName.Enabled = (cboSheetName.Items.Count > 0)

            IsDirty = True
            If cboSheetName.Enabled Then
                HiddenSheetButton.Enabled = True
                cboSheetName.SelectedIndex = 0
                'Clear the error if any for the text changed event.
                ClearError()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs an extraction for the committed sheet unless a browse is in progress; any exception is
    ''' written to the log and not shown to the user.
    ''' </summary>
    Private Sub SheetNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        'This event handler creates the lookup table object and requests LookupTable to read the lookup file.
        IsDirty = True
        ClearError()
        If _isDuringBrowseButtonClickEvent = False Then
            Try
                cmdClear.Enabled = True
                StatusLabel.Text = ""
                ExtractMetadataFile()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strSelectedSheetException, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as cmdBrowse_Click; see that handler for why the browse flag is set and in what
    ''' order the steps run.
    ''' </summary>
    Private Sub Browse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            _isDuringBrowseButtonClickEvent = True
            If LookupFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Return
            End If
            System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
            IsDirty = True
            ClearError()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            If Me.GetError(txtFileName) = "" Then
                ExtractMetadataFile()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strBrowseButtonClickException, ex.Message)
            ShowErrorMessage(txtFileName, ex.Message, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strInvalidFile, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearLookupFileView()
        Finally
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim DataFileViewerDialog As DataFileViewerDialog
        DataFileViewerDialog = New DataFileViewerDialog
        ' Writes the lower-cased file name and the sheet into the Lookup object before handing it
        ' to the viewer, which pages through the data by way of that object; the row count comes
        ' from the last extraction.
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower
        _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString
        DataFileViewerDialog.RowCount = _totalRecordCount
        DataFileViewerDialog.DataFilePageReader = _taskSettings.Lookup
        DataFileViewerDialog.ShowDialog()
        ' Disposed as soon as the modal dialog closes; the form is then refreshed so it repaints
        ' after the dialog.
        DataFileViewerDialog.Dispose()
        Me.FindForm.Refresh()
    End Sub
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click

        ClearLookupFileView()

    End Sub

    ''' <summary>
    ''' Only marks the page dirty; the chosen formats are read in Save, where index 0 means an empty
    ''' format.
    ''' </summary>
    Private Sub DateAndTimeFormat_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        cboDateFormat.SelectedIndexChanged, _
        cboTimeFormat.SelectedIndexChanged

        'Set the IsDirty property
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Restores this page from the navigator's task settings. Setting txtFileName.Text raises
    ''' txtFileName_TextChanged when the text changes, which reloads the sheet list and selects
    ''' sheet 0, and that selection runs an extraction. The saved sheet is applied after that.
    ''' Column choices are applied only after the extraction calls, because each extraction rebuilds
    ''' the column combo boxes and resets them to strNone.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            'Lock the UI
            GridView.LockWindowUpdate(Handle)
            ' Starts each combo with just the strNone entry, so FindAndSelectMetadataField always
            ' has an index 0 to fall back to.
            ClearMetadataFileComboBox()
            _taskSettings = DirectCast(Navigator, ITaskContext).TaskSettings
            txtFileName.Text = _taskSettings.Lookup.MetadataFile
            If _taskSettings.Lookup.MetadataSheet <> "" _
            AndAlso cboSheetName.Items.Count > 0 Then
                ' FindStringExact returns -1 when the text is absent. The test > 0 also sends a
                ' match at index 0 to the Else branch, which selects index 0, the same sheet.
                ' Example: a saved sheet at index 2 is selected by its text, and a sheet no longer
                ' in the file falls back to the first one.
                If cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) > 0 Then
                    cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                HiddenSheetButton.Enabled = True
            End If
            ' Extracts again for the restored file and sheet, but only when no error is set on the
            ' file name box.
            If txtFileName.Text.Trim <> String.Empty Then
                'Extract the metadata from the file.
                If String.IsNullOrEmpty(Me.GetError(txtFileName)) Then
                    ExtractMetadataFile()
                End If
            End If

            ' Panel layout per action type: Update hides the action column, ManageItems hides the
            ' date/time and attachment panels, and Reusable shows all of them; the sso panel is
            ' hidden for all three. Any other action type keeps the designer's visibility.
            If _taskSettings.ActionType = BaseActionType.Update Then
                AllowFillinPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = False
                ssoPanel.Visible = False

            ElseIf _taskSettings.ActionType = BaseActionType.ManageItems Then
                AllowFillinPanel.Visible = True
                DateTimePanel.Visible = False
                AttachmentPanel.Visible = False
                ReferencePanel.Visible = True
                ActionPanel.Visible = True
                ssoPanel.Visible = False

            ElseIf _taskSettings.ActionType = BaseActionType.Reusable Then
                AllowFillinPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = True
                ssoPanel.Visible = False
                ' Restores the saved action column; for the other two action types the action
                ' combo keeps the default left by the extraction.
                FindAndSelectMetadataField(ActionComboBox, _taskSettings.Metadata.ActionColumn)
            End If
            If DateTimePanel.Visible = True Then
                ' The ProcessStart handler acts only on strMetadataExtration, so starting
                ' strLoadingPannel runs no extraction in this class.
                processStatusUpdater.StartProcess(Me, strLoadingPannel, Nothing)
            End If
            ' Saved columns are selected only when the matching option was on; otherwise the combo
            ' stays where the extraction left it, on strNone.
            If _taskSettings.Metadata.AttachmentOption Then
                FindAndSelectMetadataField(AttachmentComboBox, _taskSettings.Metadata.AttachmentColumn)
            End If

            If _taskSettings.Metadata.ReferenceOption = True Then
                FindAndSelectMetadataField(ReferenceComboBox, _taskSettings.Metadata.ReferenceColumn)
            End If
            ' An empty saved format maps to index 0, and Save maps index 0 back to an empty
            ' string, so saving and reloading gives the same result.
            If Not _taskSettings.Lookup.DateFormat = "" Then
                cboDateFormat.Text = _taskSettings.Lookup.DateFormat
            Else
                cboDateFormat.SelectedIndex = 0
            End If
            If Not _taskSettings.Lookup.TimeFormat = "" Then
                cboTimeFormat.Text = _taskSettings.Lookup.TimeFormat
            Else
                cboTimeFormat.SelectedIndex = 0
            End If

            ' Any setting other than the two named values selects the third option, matching the
            ' Else branch in Save.
            If AllowFillinPanel.Visible Then
                If _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.DoNotAddNewValues Then
                    DoNotAddNewValuesOption.Checked = True
                ElseIf _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AddNewValuesRegardless Then
                    AddNewValuesRegardlessOption.Checked = True
                Else
                    AddNewValuesOnlyFillInChoiceEnabled.Checked = True
                End If
            End If

            ' The checkbox mirrors whether the destination site uses the Online provider.
            If _taskSettings.DestinationSite.Provider = RequestManagement.StsProvider.Online Then
                onLineCheckbox.Checked = True
            Else
                onLineCheckbox.Checked = False
            End If


        Catch ex As Exception
            ' Errors are only logged; the Finally block still unlocks painting and calls the base
            ' Load.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strLoadException, ex.Message)
        Finally
            'Reset the window visibility and updates the UI
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Selects the item whose text matches exactly; with no match the index falls back to 0, which
    ''' after ClearMetadataFileComboBox is strNone. An empty list is left alone, because setting
    ''' SelectedIndex 0 on it would throw.
    ''' </summary>
    Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim index As Integer
            index = sender.FindStringExact(find)
            If index < 0 Then index = 0
            If sender.Items.Count > 0 Then

                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strFindException, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets each column combo to a single strNone item; index 0 therefore means no column
    ''' wherever Validate and Save test SelectedIndex = 0.
    ''' </summary>
    Private Sub ClearMetadataFileComboBox()
        AttachmentComboBox.Items.Clear()
        AttachmentComboBox.Items.Add(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strNone)
        ActionComboBox.Items.Clear()
        ActionComboBox.Items.Add(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strNone)
        ReferenceComboBox.Items.Clear()
        ReferenceComboBox.Items.Add(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strNone)
    End Sub

    ''' <summary>
    ''' A column whose lower-cased name equals strContentType is offered only as a reference column,
    ''' never as an attachment or action column. Only the column name is lower-cased before the
    ''' comparison.
    ''' </summary>
    Private Sub AddMetadataField(ByVal fieldName As String)
        If fieldName.ToLower <> Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strContentType Then
            AttachmentComboBox.Items.Add(fieldName)
            ActionComboBox.Items.Add(fieldName)
        End If
        ReferenceComboBox.Items.Add(fieldName)
    End Sub

    ''' <summary>
    ''' Puts all three combos back on strNone after a rebuild, so earlier selections are dropped on
    ''' every successful extraction.
    ''' </summary>
    Private Sub SelectMetadataFieldByDefault()
        AttachmentComboBox.SelectedIndex = 0
        ActionComboBox.SelectedIndex = 0
        ReferenceComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, which is shown on the offending
    ''' control. They require a file name, a successful last extraction (the view button is enabled
    ''' only then), a reference column unless the action is Update, and an action column for
    ''' Reusable. Example: a ManageItems task with the reference combo on strNone fails at the third
    ''' check.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(txtFileName.Text) = "" Then
            ShowErrorMessage(txtFileName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strPleaseSpecifyFileName, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf cmdViewExtractedMetadata.Enabled = False Then
            ShowErrorMessage(txtFileName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.mlstrPleaseChooseFileName, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf _taskSettings.ActionType <> BaseActionType.Update And ReferenceComboBox.SelectedIndex = 0 Then
            ShowErrorMessage(ReferenceComboBox, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strPleaseSpecifyReferenceField, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf _taskSettings.ActionType = BaseActionType.Reusable And ActionComboBox.SelectedIndex = 0 Then
            ShowErrorMessage(ActionComboBox, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strPleaseSpecifyActionColumn, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the state of the controls into the task settings; the Finally block always marks the
    ''' navigator dirty and calls the base Save, even after a logged exception.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _taskSettings.Lookup.MetadataFile = txtFileName.Text
            ' The same file and sheet are written to both the lookup settings and the batch
            ' options.
            _taskSettings.BatchOptions.BatchFileName = txtFileName.Text
            ' SheetNamePanel is enabled only when the file name ended with the Excel or CSV
            ' filter, so any other name saves an empty sheet.
            If SheetNamePanel.Enabled = True Then
                _taskSettings.Lookup.MetadataSheet = cboSheetName.Text
                _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                _taskSettings.Lookup.MetadataSheet = ""
                _taskSettings.BatchOptions.BatchSheetName = ""
            End If

            ' Index 0 is strNone, so the option flag is cleared and the column emptied; any other
            ' index stores that column's text.
            If ReferenceComboBox.SelectedIndex = 0 Then
                _taskSettings.Metadata.ReferenceOption = False
                _taskSettings.Metadata.ReferenceColumn = ""
            Else
                _taskSettings.Metadata.ReferenceOption = True
                _taskSettings.Metadata.ReferenceColumn = ReferenceComboBox.Text
            End If

            If AttachmentComboBox.SelectedIndex = 0 Then
                _taskSettings.Metadata.AttachmentOption = False
                _taskSettings.Metadata.AttachmentColumn = ""
            Else
                _taskSettings.Metadata.AttachmentOption = True
                _taskSettings.Metadata.AttachmentColumn = AttachmentComboBox.Text
            End If

            ' Index 0 stores an empty format, which Load turns back into index 0.
            If cboDateFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.DateFormat = ""
            Else
                _taskSettings.Lookup.DateFormat = cboDateFormat.Text
            End If

            If cboTimeFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.TimeFormat = ""
            Else
                _taskSettings.Lookup.TimeFormat = cboTimeFormat.Text
            End If

            If IsDirty Then
                'Task Validation & Transition
            End If


            ' The action mode follows which panels Load made visible. ManageItems and Reusable
            ' show the action panel and get a mixed action from the chosen column. Update shows
            ' the fill-in panel and gets the standard action, with ItemAction left unchanged. With
            ' none of these panels visible, ItemAction becomes None. An attachment panel shown
            ' without the fill-in or action panel is only logged.
            If ActionPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = False
                _taskSettings.Metadata.MixedActionOption = True
                _taskSettings.Metadata.ItemAction = ItemActionOptions.Mixed
                _taskSettings.Metadata.ActionColumn = ActionComboBox.Text
            ElseIf AllowFillinPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ActionColumn = ""
            ElseIf Not AttachmentPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ItemAction = ItemActionOptions.None
                _taskSettings.Metadata.ActionColumn = ""
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                   Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, _
                   Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strMetadataDefaultException, _
                   Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strInvalidCast)
            End If
            ' The fill-in choice is saved even when its panel is hidden; when neither of the first
            ' two options is checked, the third value is stored.
            If DoNotAddNewValuesOption.Checked Then
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.DoNotAddNewValues
            ElseIf AddNewValuesRegardlessOption.Checked Then
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AddNewValuesRegardless
            Else
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AddNewValuesOnlyFillInChoiceEnabled
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strMetadataDefaultException, _
            ex.Message)
        Finally
            Navigator.IsDirty = True
            MyBase.Save()

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the sheet list with the names FileInfoFetcher returns for the current file; on an
    ''' exception the list stays empty, so the TextChanged handler disables the sheet combo.
    ''' </summary>
    Private Sub LoadSheets()
        'Under the file name filter textbox the sheet names or table names 
        'of the current file or table have to populated
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strLoadSheetException, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the chosen file and sheet and, when they are valid, fills the column combos from the
    ''' extracted table. The check itself runs in processStatusUpdater_ProcessStart, started here
    ''' through StartProcess; this method reads the fields that handler set right after StartProcess
    ''' returns.
    ''' </summary>
    Private Sub ExtractMetadataFile()
        'This sub gets the list of metadatafields and tries to load them on the comboboxes
        Dim validLookupFile As Boolean
        Dim loadingDT As DataTable
        Dim metadataFields As DataColumn
        Try
            validLookupFile = False
            Me.Cursor = Cursors.WaitCursor

            ' Painting is unlocked before the status process starts, so the progress display and
            ' the form can repaint during the read.
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()

            processStatusUpdater.StartProcess(Me, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strMetadataExtration, Nothing)
            ' A non-empty message means IsValidMetadataTable threw; the message is shown as
            ' information and the extraction counts as failed.
            If Not String.IsNullOrEmpty(_errorMessage) Then
                ShowErrorMessage(txtFileName, _errorMessage, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            validLookupFile = _extractionCompleted
            Me.Refresh()

            'Lock the UI
            GridView.LockWindowUpdate(Handle)
            ' The view button and every option panel follow the result, so Validate's check on
            ' cmdViewExtractedMetadata.Enabled passes only after a successful extraction.
            cmdViewExtractedMetadata.Enabled = validLookupFile
            cmdClear.Enabled = True
            ssoPanel.Enabled = validLookupFile
            ReferencePanel.Enabled = validLookupFile
            ActionPanel.Enabled = validLookupFile
            AttachmentPanel.Enabled = validLookupFile
            DateTimePanel.Enabled = validLookupFile
            FillinPanel.Enabled = validLookupFile
            Fillinheader.Enabled = validLookupFile

            If validLookupFile Then
                ' Example: 250 records give the text 250 followed by
                ' strMetadataFieldsExtractedfrom.
                StatusLabel.Text = _totalRecordCount & strMetadataFieldsExtractedfrom
            Else
                StatusLabel.Text = ""
            End If
            loadingDT = Nothing
            ' The combos are rebuilt only on success; after a failure they keep their earlier
            ' items while their panels are disabled.
            If validLookupFile Then
                loadingDT = _taskSettings.Lookup.ContentTable
                If Not loadingDT Is Nothing Then
                    ClearMetadataFileComboBox()
                    For Each metadataFields In loadingDT.Columns
                        Try
                            ' A column that cannot be added is logged and skipped, so one bad
                            ' column does not stop the others from being added.
                            AddMetadataField(metadataFields.ColumnName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                              Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, _
                              Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strLoadDTException, _
                              New Object() {Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strMetadataFieldCaptionHasAlreadybeenAdded, ex.Message})
                        End Try
                    Next
                    SelectMetadataFieldByDefault()
                End If
            End If
            Me.Cursor = Cursors.Default
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()
            ' The page is marked dirty after every extraction, whether it succeeded or not.
            IsDirty = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
           Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, _
           Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strLoadDTException, _
           ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the file name for a batch task while the browse flag suppresses the extraction that a
    ''' sheet change would start. A new task (empty TaskName) of type strBatchOptions uses the
    ''' lookup file when one is set and otherwise the batch file name; any other task uses the
    ''' lookup file.
    ''' </summary>
    Private Sub LoadBatchPanel()
        Try
            _isDuringBrowseButtonClickEvent = True
            If String.IsNullOrEmpty(_taskSettings.TaskName) AndAlso _taskSettings.TaskType = strBatchOptions Then
                If String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) Then
                    txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
                Else
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile
                End If
            Else
                txtFileName.Text = _taskSettings.Lookup.MetadataFile
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
              Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, _
              Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strLoadBatchPanelException, ex.Message)
        Finally
            ' Reset in Finally so that a failure cannot leave extraction suppressed for later
            ' sheet changes.
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub
    ''' <summary>
    ''' Setting the text to empty raises TextChanged, which disables the sheet panel and stops
    ''' there. The view button is disabled as well, so Validate rejects the page until a new file
    ''' has been extracted.
    ''' </summary>
    Private Sub ClearLookupFileView()
        'This  sub clears the Lookup textbox name the caption  combobox ,value combobox and the sheet name combobox
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        ssoPanel.Enabled = False
        ReferencePanel.Enabled = False
        ActionPanel.Enabled = False
        AttachmentPanel.Enabled = False
        DateTimePanel.Enabled = False
        StatusLabel.Text = ""
        IsDirty = True
        ClearError()
    End Sub
#End Region

#Region "Events fired by workerThread"

    Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)

#Region "Processstatusupdater vars, props and event handler"

#Region "Variables for Callback Functions"
    Private Delegate Sub SetErrorCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)


#End Region

    ''' <summary>
    ''' Does the metadata read for ExtractMetadataFile and ignores every other process name. Both
    ''' result fields are reset first, so a failed read leaves _extractionCompleted False and the
    ''' exception text in _errorMessage.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As _
    Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim name As String = e.ProcessName
        If name = strMetadataExtration Then
            _extractionCompleted = False
            _errorMessage = String.Empty
            Try
                processStatusUpdater.OnProcessStatusUpdate(strReadingMetadata)
                processStatusUpdater.MarqueeStyle = True
                _extractionCompleted = _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower, cboSheetName.Text.ToString, _totalRecordCount)
            Catch ex As Exception
                ' Assigning Nothing to a Boolean sets it to False.
                _extractionCompleted = Nothing
                _errorMessage = ex.Message
            Finally
                ' The marquee is switched off in Finally, whether the read succeeded or threw.
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If
    End Sub

#End Region

#End Region


#Region "Event Handler added later"
    Private Sub ViewSampleMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Opens the template menu just under the button, at x 0 and y equal to the button height.
        ContextMenuStrip1.Show(Me.ViewSampleMetadataButton, New Point(0, Me.ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Copies the embedded CSV template for the action type into the temp folder and opens it with
    ''' the program registered for that file type. Update uses the plain template, and every other
    ''' action type uses the template with an action column. A missing resource gives Nothing, and
    ''' then nothing is written.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim manifest_stream As Stream = Nothing
        Dim fStr As FileStream = Nothing
        Dim sr As StreamWriter
        Dim templateContent As String = Nothing
        Try
            If _taskSettings.ActionType = BaseActionType.Update Then
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueTemplateCsv)
            ElseIf _taskSettings.ActionType = BaseActionType.Reusable Then
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueWithActionTemplateCsv)
            Else
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueWithActionTemplateCsv)
            End If
            If Not (manifest_stream Is Nothing) Then
                If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                    Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                End If
                ' FileMode.Create overwrites any template left in the temp folder by an earlier
                ' click.
                fStr = New FileStream(TaskManagerBase.TempFolderPath & strSampleMetadataTemplateFileName, FileMode.Create, FileAccess.ReadWrite)
                templateContent = (New StreamReader(manifest_stream)).ReadToEnd
                sr = New StreamWriter(DirectCast(fStr, System.IO.Stream))
                sr.Write(templateContent)
                If Not sr Is Nothing Then
                    ' Flushed before Process.Start, so the file on disk holds the whole template
                    ' when it is opened.
                    sr.Flush()
                End If
                Process.Start(TaskManagerBase.TempFolderPath & strSampleMetadataTemplateFileName)
            End If
        Catch ex As Exception
            ' Failures are only logged; the user sees no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strSampleMetadataTemplateCsvExceptionCategory, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strSampleMetadataTemplateCsvException, ex)
        Finally
            ' Closes the resource stream and the writer; closing the writer also closes the file
            ' stream under it.
            If Not manifest_stream Is Nothing Then
                manifest_stream.Close()
                manifest_stream.Dispose()
                manifest_stream = Nothing
            End If
            If Not sr Is Nothing Then
                sr.Flush()
                sr.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the CSV handler, but for the Excel template, which is copied as raw bytes
    ''' through a BinaryWriter.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim manifest_stream As Stream = Nothing
        Dim fStr As FileStream = Nothing
        Dim sr As BinaryWriter
        Try
            If _taskSettings.ActionType = BaseActionType.Update Then
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueTemplateExcel)
            ElseIf _taskSettings.ActionType = BaseActionType.Reusable Then
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueWithActionTemplateExcel)
            Else
                manifest_stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strUpdateMetadataValueWithActionTemplateExcel)
            End If
            If Not (manifest_stream Is Nothing) Then
                If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                    Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                End If
                fStr = New FileStream(TaskManagerBase.TempFolderPath & strMetadataTemplateFileName, FileMode.Create, FileAccess.ReadWrite)
                sr = New BinaryWriter(DirectCast(fStr, System.IO.Stream))
                If Not sr Is Nothing Then
                    ' New Byte(4096) has 4097 elements, because the number is the upper bound.
                    ' Each pass writes only the nBytes just read, so clearing the buffer does not
                    ' change the output. Example: a 10000-byte resource read in full chunks is
                    ' written as 4097, 4097 and 1806 bytes, and the next Read returns 0, which
                    ' ends the loop.
                    Dim Buffer() As Byte = New Byte(4096) {}
                    Dim nBytes As Integer = manifest_stream.Read(Buffer, 0, Buffer.Length)
                    While (nBytes > 0)
                        sr.Write(Buffer, 0, nBytes)
                        Array.Clear(Buffer, 0, Buffer.Length)
                        nBytes = manifest_stream.Read(Buffer, 0, Buffer.Length)
                    End While
                End If

                If Not sr Is Nothing Then
                    sr.Flush()
                End If

                Process.Start(TaskManagerBase.TempFolderPath & strMetadataTemplateFileName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strSampleMetadataTemplateCsvExceptionCategory, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strSampleMetadataTemplateCsvException, ex)
        Finally
            If Not manifest_stream Is Nothing Then
                manifest_stream.Close()
                manifest_stream.Dispose()
                manifest_stream = Nothing
            End If
            If Not sr Is Nothing Then
                sr.Flush()
                sr.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Lets the user type the name of a sheet that the sheet list does not show. An empty answer,
    ''' which includes Cancel, or a name already in the list does nothing. Otherwise the name is
    ''' added and selected, which raises cboSheetName_SelectedIndexChanged, and then
    ''' ExtractMetadataFile is called as well.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim hiddenSheetName As String = String.Empty
        Dim hiddenSheetIndex As Integer = Nothing
        hiddenSheetName = InputBox(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strEnterHiddenSheetName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strHiddenSheetName, "", -1, -1)
        If Not String.IsNullOrEmpty(hiddenSheetName) And Not cboSheetName.Items.Contains(hiddenSheetName) Then
            hiddenSheetIndex = cboSheetName.Items.Add(hiddenSheetName)
            cboSheetName.SelectedIndex = hiddenSheetIndex
            ExtractMetadataFile()
        End If
    End Sub

    Private Sub ListItemActions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
    End Sub


    ''' <summary>
    ''' Also fires when an extraction resets the combo to strNone, so rebuilding the columns marks
    ''' the page dirty too.
    ''' </summary>
    Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionComboBox.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Lets the user choose a lookup file. The browse flag is set first because writing
    ''' txtFileName.Text raises TextChanged, which selects sheet 0 and would otherwise extract from
    ''' SelectedIndexChanged; with the flag set, only the explicit ExtractMetadataFile call below
    ''' runs. The working directory is reset to CommonUserDataPath whether or not a file was chosen.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            _isDuringBrowseButtonClickEvent = True
            If LookupFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Return
            End If
            System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
            IsDirty = True
            ClearError()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            ' Extraction runs only when no error is set on the file name box.
            If Me.GetError(txtFileName) = "" Then
                ExtractMetadataFile()
            End If
        Catch ex As Exception
            ' On failure the error is logged and shown on the file name box, and the whole file
            ' selection is cleared.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strModuleName, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strBrowseButtonClickException, ex.Message)
            ShowErrorMessage(txtFileName, ex.Message, Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strInvalidFile, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearLookupFileView()
        Finally
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to every change of the file name. The sheet panel is disabled first and enabled again
    ''' only when the lower-cased name ends with strExcelFileFilter or strCSVFileFilter; any other
    ''' name clears the sheet list and stops. For a matching name the sheets are loaded, and if
    ''' there are any, sheet 0 is selected. That raises cboSheetName_SelectedIndexChanged, which
    ''' starts an extraction unless the browse flag is set.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        'Clear the error if any for the text changed event.
        SheetNamePanel.Enabled = False
        ClearError()
        IsDirty = True
        If Not Trim(txtFileName.Text) = "" _
        Then
            'Check that the lookup file is a csv or an excel.
            If Not (txtFileName.Text.ToLower().EndsWith(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strExcelFileFilter) Or _
                txtFileName.Text.ToLower().EndsWith(Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.strCSVFileFilter)) Then
                cboSheetName.Items.Clear()
                Return
            Else
                SheetNamePanel.Enabled = True
            End If
            Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            Cursor.Current = Cursors.Default
            ' An empty sheet list, for example after LoadSheets failed, leaves the combo disabled
            ' with nothing selected.
            cboSheetName.Enabled = (cboSheetName.Items.Count > 0)

            IsDirty = True
            If cboSheetName.Enabled Then
                HiddenSheetButton.Enabled = True
                cboSheetName.SelectedIndex = 0
                'Clear the error if any for the text changed event.
                ClearError()

            End If
        End If
    End Sub


    Private Sub DoNotAddNewValuesOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Each sheet change reruns the extraction unless a browse or batch load is writing the file
    ''' name; the extraction is also skipped while the file name box shows an error.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        If _isDuringBrowseButtonClickEvent = False Then
            ClearError()
            If String.IsNullOrEmpty(Me.GetError(txtFileName)) Then
                ExtractMetadataFile()
            End If
            IsDirty = True
        End If
    End Sub

#End Region


End Class
End Namespace
