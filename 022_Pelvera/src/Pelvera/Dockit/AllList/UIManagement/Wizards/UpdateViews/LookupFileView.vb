' Lets the user choose an Excel or CSV lookup file and a sheet, reads it, and maps its columns
' onto the task settings for an update wizard step. Typing or browsing a file name reloads the
' sheet list, and choosing a sheet runs ExtractMetadataFile. That method starts
' processStatusUpdater, whose ProcessStart handler validates the table and sets
' _extractionCompleted, _totalRecordCount and _errorMessage, which the method reads once
' StartProcess returns. It then refills the reference, attachment and action combo boxes and the
' column checklist from Lookup.ContentTable. Load restores all controls from _taskSettings,
' Validate checks them, and Save writes them back.
Imports System.IO
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.XPlica.Exporting.DocumentPreview
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Common
Imports Pelvera.Dockit.AllList.UIManagement.Common
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

    ''' <summary>
    ''' Implements IWizardViewTransition so the wizard host can ask which navigation buttons to
    ''' offer. The settings passed to the constructor are replaced in Load by the navigator's task
    ''' settings.
    ''' </summary>
    Public Class LookupFileView
        Inherits FormView
        Implements IWizardViewTransition
        ''' <summary>
        ''' Task model this view reads in Load and writes in Save. File, sheet, formats and column
        ''' choices live under Lookup; reference, attachment, action and warning choices live under
        ''' Metadata.
        ''' </summary>
        Dim _taskSettings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings
        Dim _metadata As Pelvera.Dockit.AllList.Updating.Model.MetadataSettings
        Dim _folderOptions As Pelvera.Dockit.AllList.Updating.Model.FolderOptions
        Dim _externalTable As DataTable
        Dim _taskType As String

        Dim _lookup As Pelvera.Dockit.AllList.Updating.Model.LookupDataFile
        Dim _tempList As New List(Of String)
        Dim _MetadataList As New List(Of String)
        ''' <summary>
        ''' Set while SetAllSelected changes check states, so lbColumns_ItemCheck ignores those
        ''' changes instead of switching the import option.
        ''' </summary>
        Dim m_ItemCheckedByCode As Boolean = False
        ''' <summary>
        ''' Refilled from a fixed list of names at the start of every Save.
        ''' </summary>
        Dim SystemFieldsList As New List(Of String)
        ''' <summary>
        ''' True while Browse or LoadBatchPanel sets the file name. While it is set, the sheet
        ''' combo's committed-selection handler starts no extraction, because Browse runs its own
        ''' extraction after the name is set.
        ''' </summary>
        Dim _isDuringBrowseButtonClickEvent As Boolean = False
        ''' <summary>
        ''' Message from the last failed extraction. It is reset at each ProcessStart and shown by
        ''' ExtractMetadataFile when it is not empty.
        ''' </summary>
        Dim _errorMessage As String = String.Empty
        ''' <summary>
        ''' Keeps the given settings before InitializeComponent, so designer-raised events see a
        ''' non-null _taskSettings.
        ''' </summary>
        Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings)
            MyBase.New(viewName)
            Me._taskSettings = settings
            InitializeComponent()
        End Sub

#Region " Wizard transition "

        ''' <summary>
        ''' Moving back from this page is never gated on Validate.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Next is offered only when the navigator names a following view.
        ''' </summary>
        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Finish is offered on the last view. It is also offered on any view when
        ''' GetWizardObjectIsNewValue reports that the wizard object is not new.
        ''' </summary>
        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
            End Get
        End Property

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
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

#Region " DialogButtonEvents "

        ''' <summary>
        ''' Every edit first disables the sheet panel and clears errors. Only a name ending,
        ''' case-insensitively on the text, with the Excel or CSV type constant re-enables the panel
        ''' and reloads sheet names. Any other name empties the sheet list and stops.
        ''' </summary>
        Private Sub FileNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
            SheetNamePanel.Enabled = False
            Me.ClearError()
            Me.IsDirty = True
            ' A blank or whitespace-only name leaves the panel disabled and the sheet list as it
            ' was.
            If Trim(txtFileName.Text) <> "" Then
                If Not txtFileName.Text.ToLower().EndsWith(FILE_TYPE_EXCEL) AndAlso Not txtFileName.Text.ToLower().EndsWith(FILE_TYPE_CSV) Then
                    cboSheetName.Items.Clear()
                    Exit Sub
                Else
                    SheetNamePanel.Enabled = True
                    ' The wait cursor covers LoadSheets, which reads the file to list its sheets.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    LoadSheets()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    ' The combo is usable only when at least one sheet name was read. The first
                    ' sheet is then preselected.
                    cboSheetName.Enabled = cboSheetName.Items.Count > 0
                    Me.IsDirty = True
                    If cboSheetName.Enabled Then
                        HiddenSheetButton.Enabled = True
                        ' In WinForms, setting SelectedIndex in code does not raise
                        ' SelectionChangeCommitted, so no extraction starts from this line.
                        cboSheetName.SelectedIndex = 0
                        Me.ClearError()
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Fires only on a user choice. It re-extracts the file for the newly chosen sheet, and
        ''' failures are logged rather than shown.
        ''' </summary>
        Private Sub SheetNameComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
            Me.IsDirty = True
            Me.ClearError()
            ' Skipped while Browse is running, since Browse extracts once itself after setting the
            ' file name.
            If Not _isDuringBrowseButtonClickEvent Then
                Try
                    cmdClear.Enabled = True
                    StatusLabel.Text = ""
                    ExtractMetadataFile()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Reading Data From File", ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shows the file dialog, puts the chosen path in the text box and extracts it. On any
        ''' exception the error is shown and the whole view is reset.
        ''' </summary>
        Private Sub Browse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
            Try
                _isDuringBrowseButtonClickEvent = True

                ' The current directory is reset to CommonUserDataPath on both the cancel and the
                ' OK path, because the file dialog can change it.
                If LookupFileSelectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                    ' Exit Sub inside the Try still runs the Finally, so the browse flag is
                    ' cleared on cancel too.
                    Exit Sub
                End If
                System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Me.IsDirty = True
                Me.ClearError()
                Me.Refresh()
                ' Assigning the text raises TextChanged, which loads the sheet names and selects
                ' the first sheet before the extraction below reads cboSheetName.
                txtFileName.Text = LookupFileSelectorDialog.FileName
                cmdClear.Enabled = True
                StatusLabel.Text = ""

                ' Extraction runs only when no error is attached to the file-name box at this
                ' point.
                If GetError(txtFileName) = "" Then
                    ExtractMetadataFile()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Browsing", ex.Message)
                ShowErrorMessage(txtFileName, ex.Message, Global.My.Resources.ErrorMessages.DefaultTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearLookupFileView()
            Finally
                _isDuringBrowseButtonClickEvent = False
            End Try
        End Sub


        ''' <summary>
        ''' Opens the data viewer on the current file and sheet. It uses the record count from the
        ''' last extraction, and the Lookup object serves as the page reader.
        ''' </summary>
        Private Sub cmdViewExtractedMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
            Dim dialog As New Pelvera.Dockit.AllList.UIManagement.Dialogs.DataFileViewerDialog()
            ' The file name is lower-cased the same way as in the ProcessStart handler, so the
            ' viewer reads the same path that was validated.
            _taskSettings.Lookup.FileName = txtFileName.Text.ToLower()
            _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString()
            dialog.RowCount = _totalRecordCount
            dialog.DataFilePageReader = _taskSettings.Lookup
            dialog.ShowDialog()
            ' Repaints the owning form after the modal viewer closes.
            Me.FindForm().Refresh()
        End Sub

        Private Sub Clear_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
            ClearLookupFileView()
        End Sub

        ''' <summary>
        ''' Choosing not to import disables the column list and Select All. Any other option
        ''' re-enables them.
        ''' </summary>
        Private Sub optDonotImport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDonotImport.CheckedChanged
            If optDonotImport.Checked Then
                lbColumns.Enabled = False
                chkSelectAll.Enabled = False
            Else
                lbColumns.Enabled = True
                chkSelectAll.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Checking Import All ticks every column through SetAllSelected. The suppression flag
        ''' keeps lbColumns_ItemCheck from switching the option back to Import Selected.
        ''' </summary>
        Private Sub optImportAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportAll.CheckedChanged
            Me.IsDirty = True
            If optImportAll.Checked Then SetAllSelected(True)
            Me.ClearError()
        End Sub

        Private Sub optImportSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportSelected.CheckedChanged
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        ''' <summary>
        ''' When the user unchecks a column, the option moves to Import Selected unless Ignore
        ''' Selected is active. Checking a column leaves the option alone. Changes made by
        ''' SetAllSelected are ignored entirely.
        ''' </summary>
        Private Sub lbColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbColumns.ItemCheck
            If m_ItemCheckedByCode Then Exit Sub

            Me.IsDirty = True
            Me.ClearError()

            If e.NewValue <> CheckState.Checked Then
                If optIgnoreSelected.Checked Then

                Else
                    optImportSelected.Checked = True
                End If
            End If
        End Sub

        Private Sub lbColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbColumns.SelectedIndexChanged
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        Private Sub DateAndTimeFormat_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
        End Sub

#End Region

#Region " DialogButtonEvents Helpers "

        ''' <summary>
        ''' Restores the page from the navigator's task settings with painting locked. It extracts
        ''' the saved file first, so the combo boxes hold the file's columns before saved selections
        ''' are looked up in them.
        ''' </summary>
        Public Overrides Sub Load()
            Try
                ' Suppresses repainting while controls are rebuilt. ExtractMetadataFile releases
                ' the lock on its own, and the Finally releases it again.
                GridView.LockWindowUpdate(Me.Handle)
                ' Each combo is reset to one placeholder item at index 0. Index 0 means "no
                ' column" throughout Validate and Save.
                ClearMetadataFileComboBox()
                Me._taskSettings = CType(Navigator, ITaskContext).TaskSettings
                ' Setting the text raises TextChanged, which reloads sheet names from the file, so
                ' cboSheetName can already hold items on the next line.
                txtFileName.Text = _taskSettings.Lookup.MetadataFile
                If _taskSettings.Lookup.MetadataSheet <> "" AndAlso cboSheetName.Items.Count > 0 Then
                    ' A match at index 0 falls to the Else branch, which selects that same first
                    ' item. A saved sheet name that is missing also ends on the first sheet.
                    If cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) > 0 Then
                        cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                    Else
                        cboSheetName.SelectedIndex = 0
                    End If
                    HiddenSheetButton.Enabled = True
                End If
                ' Extraction must come before the FindAndSelectMetadataField calls below, because
                ' it fills the combo items those calls search.
                If txtFileName.Text.Trim() <> String.Empty Then
                    ExtractMetadataFile()
                End If
                ' Set to the first entry before the saved error choice is applied below.
                ErrorOptionComboBox.SelectedIndex = 0
                ' Panel visibility depends on the action type. Create hides only the action panel.
                ' Delete hides columns, date/time, attachment, action and the skip checkbox. Item
                ' actions shows all panels. Save later decides the action flags from this
                ' visibility.
                If _taskSettings.ActionType = BaseActionType.CreateNewItem Then
                    ColumnsPanel.Visible = True
                    DateTimePanel.Visible = True
                    AttachmentPanel.Visible = True
                    ActionPanel.Visible = False
                    ReferencePanel.Visible = True
                ElseIf _taskSettings.ActionType = BaseActionType.DeleteItem Then
                    ColumnsPanel.Visible = False
                    DateTimePanel.Visible = False
                    AttachmentPanel.Visible = False
                    ActionPanel.Visible = False
                    ReferencePanel.Visible = True
                    SkipTheItemCheckbox.Visible = False
                ElseIf _taskSettings.ActionType = BaseActionType.ItemActions Then
                    ColumnsPanel.Visible = True
                    DateTimePanel.Visible = True
                    AttachmentPanel.Visible = True
                    ActionPanel.Visible = True
                    ReferencePanel.Visible = True
                    FindAndSelectMetadataField(ActionComboBox, _taskSettings.Metadata.ActionColumn)
                End If
                ' Saved attachment and reference columns are restored only when their option flag
                ' is on. Otherwise the placeholder chosen during extraction stays selected.
                If _taskSettings.Metadata.AttachmentOption Then
                    FindAndSelectMetadataField(AttachmentComboBox, _taskSettings.Metadata.AttachmentColumn)
                End If
                If _taskSettings.Metadata.ReferenceOption Then
                    FindAndSelectMetadataField(ReferenceComboBox, _taskSettings.Metadata.ReferenceColumn)
                End If
                ' CountAsError maps to the "Error" or "Warning" item. Save performs the reverse
                ' mapping.
                If _taskSettings.Metadata.CountAsError Then
                    ErrorOptionComboBox.SelectedItem = "Error"
                Else
                    ErrorOptionComboBox.SelectedItem = "Warning"
                End If
                ' The checkbox is the inverse of DoesContinueWithWarnings: checked means items
                ' with warnings are skipped.
                If _taskSettings.Metadata.DoesContinueWithWarnings Then
                    SkipTheItemCheckbox.Checked = False
                Else
                    SkipTheItemCheckbox.Checked = True
                End If
                ' An empty stored format selects the first entry, and Save stores the first entry
                ' back as an empty string. The time format follows the same rule.
                If _taskSettings.Lookup.DateFormat = "" Then
                    cboDateFormat.SelectedIndex = 0
                Else
                    cboDateFormat.Text = _taskSettings.Lookup.DateFormat
                End If
                If _taskSettings.Lookup.TimeFormat = "" Then
                    cboTimeFormat.SelectedIndex = 0
                Else
                    cboTimeFormat.Text = _taskSettings.Lookup.TimeFormat
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Loading Lookup View", ex.Message)
            Finally
                ' The Finally unlocks painting and runs the base Load even if a restore step
                ' threw.
                GridView.LockWindowUpdate(IntPtr.Zero)
                MyBase.Load()
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the column checklist from Lookup.ContentTable and reapplies the saved import
        ''' option and column names. ExtractMetadataFile calls it at the end of every extraction.
        ''' </summary>
        Public Sub LoadMetadataColumnsToUpdate()
            Dim tempColumnIndex As Integer
            Dim tempColumnHeader As String
            Dim MetadataOption As Pelvera.Dockit.AllList.Updating.Model.MetadataOptions
            Try
                _lookup = _taskSettings.Lookup
                _metadata = _taskSettings.Metadata
                Try
                    Dim localTable As DataTable = Me._taskSettings.Lookup.ContentTable
                    ' Lists every column as checked, and moves Do Not Import to Import All when
                    ' the table has columns.
                    Me.LoadMetadataFileColumns()
                    MetadataOption = _taskSettings.Lookup.MetadataOption

                    ' Do Not Import and Import All only set their radio button. Any other option
                    ' unchecks everything, then checks each saved name found in the list. For
                    ' example, saved {Title, Owner} against file columns Title, Owner and Size
                    ' checks Title and Owner only. A saved name absent from the file gives IndexOf
                    ' -1 and is skipped.
                    Select Case MetadataOption
                        Case Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.DoNotImport
                            optDonotImport.Checked = True
                        Case Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.ImportAll
                            optImportAll.Checked = True
                        Case Else
                            optImportSelected.Checked = (_taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.ImportSelected)
                            optIgnoreSelected.Checked = (_taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.IgnoreSelected)
                            ' Clears all checks under the suppression flag, so the option chosen
                            ' just above is not switched by the ItemCheck handler.
                            SetAllSelected(False)
                            For Each tempColumnHeader In _taskSettings.Lookup.Columns
                                tempColumnIndex = lbColumns.Items.IndexOf(tempColumnHeader)
                                If tempColumnIndex <> -1 Then
                                    lbColumns.SetItemChecked(tempColumnIndex, True)
                                End If
                            Next
                    End Select
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Loading Metadata Fields", ex.Message)
                End Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Loading Metadata Fields", ex.Message)

            Finally
                ' Runs the base Load and marks the view dirty whether or not reading the columns
                ' failed.
                MyBase.Load()
                Me.IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Fills the checklist with every ContentTable column, each one checked. A Nothing
        ''' ContentTable raises an exception that is logged here, leaving the list empty.
        ''' </summary>
        Private Sub LoadMetadataFileColumns()
            Try
                lbColumns.Items.Clear()
                If _taskSettings.Lookup.ContentTable.Columns.Count > 0 Then
                    For Each col As DataColumn In _taskSettings.Lookup.ContentTable.Columns
                        lbColumns.Items.Add(col.ColumnName, True)
                    Next

                    ' A file with columns cannot stay on Do Not Import after loading, so the
                    ' option becomes Import All.
                    If optDonotImport.Checked Then optImportAll.Checked = True
                End If
                Me.Refresh()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Loading Metadata Fields", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Checks or unchecks every column with the suppression flag raised, so lbColumns_ItemCheck
        ''' neither marks the view dirty nor changes the import option for these changes.
        ''' </summary>
        Private Sub SetAllSelected(ByVal Selected As Boolean)
            Try
                m_ItemCheckedByCode = True
                For i As Integer = 0 To lbColumns.Items.Count - 1
                    lbColumns.SetItemChecked(i, Selected)
                Next
                m_ItemCheckedByCode = False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Loading Metadata Fields", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Selects the item that exactly matches find. When there is no match, FindStringExact
        ''' returns -1, which becomes 0, so the placeholder is selected. An empty combo keeps no
        ''' selection.
        ''' </summary>
        Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
            Try
                Dim itemIndex As Integer = sender.FindStringExact(find)
                If itemIndex < 0 Then itemIndex = 0
                If sender.Items.Count > 0 Then sender.SelectedIndex = itemIndex
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Labels", "FindAndSelectLabel", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Leaves each combo with only the placeholder at index 0, which Validate and Save read as
        ''' "nothing chosen".
        ''' </summary>
        Private Sub ClearMetadataFileComboBox()
            AttachmentComboBox.Items.Clear()
            AttachmentComboBox.Items.Add(Global.My.Resources.Strings.Empty)
            ActionComboBox.Items.Clear()
            ActionComboBox.Items.Add(Global.My.Resources.Strings.Empty)
            ReferenceComboBox.Items.Clear()
            ReferenceComboBox.Items.Add(Global.My.Resources.Strings.Empty)
        End Sub

        ''' <summary>
        ''' Adds a file column to the three column pickers. A column named "Skip Attributes Option",
        ''' compared case-insensitively so that "SKIP ATTRIBUTES OPTION" also matches, is offered
        ''' only as a reference column.
        ''' </summary>
        Private Sub AddMetadataField(ByVal fieldName As String)
            If fieldName.ToLower() <> "Skip Attributes Option".ToLower Then
                AttachmentComboBox.Items.Add(fieldName)
                ActionComboBox.Items.Add(fieldName)
            End If
            ReferenceComboBox.Items.Add(fieldName)
        End Sub

        ''' <summary>
        ''' Starts all three pickers on the placeholder after a fresh extraction.
        ''' </summary>
        Private Sub SelectMetadataFieldByDefault()
            AttachmentComboBox.SelectedIndex = 0
            ActionComboBox.SelectedIndex = 0
            ReferenceComboBox.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Checks run in order, and the first failure puts its message on the offending control and
        ''' returns False.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            If Trim(txtFileName.Text) = "" Then
                ShowErrorMessage(txtFileName, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewEnterMetadataFile, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' The view button is enabled only after a successful extraction, so its state shows
            ' whether the file was read.
            If cmdViewExtractedMetadata.Enabled = False Then
                ShowErrorMessage(txtFileName, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewInvalidMetadataFile, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' A reference column is required for every action type except create.
            If _taskSettings.ActionType <> BaseActionType.CreateNewItem And ReferenceComboBox.SelectedIndex = 0 Then
                ShowErrorMessage(ReferenceComboBox, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewSelectReferenceField, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Item actions also need the column that holds each item's action.
            If _taskSettings.ActionType = BaseActionType.ItemActions And ActionComboBox.SelectedIndex = 0 Then
                ShowErrorMessage(ActionComboBox, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewSelectActionColumn, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Import Selected needs at least one checked column.
            If optImportSelected.Checked And lbColumns.CheckedItems.Count = 0 Then
                ShowErrorMessage(lbColumns, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewAtleastSelectOneColumn, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Ignore Selected needs at least one unchecked column. For example, 5 of 5 checked is
            ' rejected because nothing would be imported.
            If optIgnoreSelected.Checked And lbColumns.CheckedItems.Count = lbColumns.Items.Count Then
                ShowErrorMessage(lbColumns, Global.My.Resources.ErrorMessages.ErrorMessage_LookupFileViewAtleastSelectOneColumn, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Writes the page back to the task settings, storing the file name both as the lookup file
        ''' and as the batch file. In every combo, index 0 (the placeholder) is saved as "option
        ''' off" with an empty column name.
        ''' </summary>
        Public Overrides Sub Save()
            Try
                SystemFieldsList.Clear()
                SystemFieldsList.AddRange(New String() {"Item Id", "Item GUID", "Parent Path", "Action Option", "Mixed Action Option", "Attachment Option", "Reference Option", "Skip Attributes Option"})
                _taskSettings.Lookup.MetadataFile = txtFileName.Text
                _taskSettings.BatchOptions.BatchFileName = txtFileName.Text

                ' The sheet panel is enabled only when the last TextChanged saw a supported
                ' extension. Otherwise an empty sheet is stored.
                If SheetNamePanel.Enabled Then
                    _taskSettings.Lookup.MetadataSheet = cboSheetName.Text
                    _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
                Else
                    _taskSettings.Lookup.MetadataSheet = ""
                    _taskSettings.BatchOptions.BatchSheetName = ""
                End If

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

                ' Stores the import option and the checked columns before the action flags are
                ' derived below.
                SaveMetadataColumnsToUpdate()

                ' Branches on the visibility Load set. Item actions become mixed actions read from
                ' ActionComboBox. Create keeps its standard action and leaves ItemAction as it
                ' was. Delete stores a standard check-in-as-new-version action. Any other
                ' visibility mix is only logged.
                If ActionPanel.Visible Then
                    _taskSettings.Metadata.StandardActionOption = False
                    _taskSettings.Metadata.MixedActionOption = True
                    _taskSettings.Metadata.ItemAction = Dockit.AllList.Updating.Model.ItemActionOptions.DoNotTakeAnyAction
                    _taskSettings.Metadata.ActionColumn = ActionComboBox.Text
                ElseIf ColumnsPanel.Visible Then
                    _taskSettings.Metadata.StandardActionOption = True
                    _taskSettings.Metadata.MixedActionOption = False
                    _taskSettings.Metadata.ActionColumn = ""
                ElseIf Not AttachmentPanel.Visible Then
                    _taskSettings.Metadata.StandardActionOption = True
                    _taskSettings.Metadata.MixedActionOption = False
                    _taskSettings.Metadata.ItemAction = Dockit.AllList.Updating.Model.ItemActionOptions.CheckinItemOnlyAsNewVersion
                    _taskSettings.Metadata.ActionColumn = ""
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Saving Lookup", Global.My.Resources.ErrorMessages.ErrorMessage_SaveLookupView_ActionTypeUnhandled)
                End If

                ' Any selection other than "Error" is stored as a warning.
                If ErrorOptionComboBox.SelectedItem = "Error" Then
                    _taskSettings.Metadata.CountAsError = True
                Else
                    _taskSettings.Metadata.CountAsError = False
                End If
                ' The checkbox is inverted on save, just as on load.
                If SkipTheItemCheckbox.Checked Then
                    _taskSettings.Metadata.DoesContinueWithWarnings = False
                Else
                    _taskSettings.Metadata.DoesContinueWithWarnings = True
                End If


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Saving Lookup", ex.Message)
            Finally
                ' The Finally marks the navigator dirty and runs the base Save even when an
                ' assignment above threw.
                Navigator.IsDirty = True
                MyBase.Save()
            End Try
        End Sub

        ''' <summary>
        ''' Saves the import option. Do Not Import and Import All store an empty column list. Import
        ''' Selected and Ignore Selected store the checked names; for example, Title and Owner
        ''' checked under Ignore Selected give IgnoreSelected with Columns {Title, Owner}.
        ''' LoadMetadataColumnsToUpdate reads this back.
        ''' </summary>
        Public Sub SaveMetadataColumnsToUpdate()
            Try
                If optDonotImport.Checked Then
                    _taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.DoNotImport
                    _taskSettings.Lookup.Columns.Clear()

                ElseIf optImportAll.Checked Then
                    _taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.ImportAll
                    _taskSettings.Lookup.Columns.Clear()

                Else
                    If optImportSelected.Checked Then
                        _taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.ImportSelected
                    Else
                        _taskSettings.Lookup.MetadataOption = Pelvera.Dockit.AllList.Updating.Model.MetadataOptions.IgnoreSelected
                    End If
                    _taskSettings.Lookup.Columns.Clear()
                    Dim columnHeader As String
                    ' CheckedItems lists the names in checklist order, which is the file's column
                    ' order.
                    For Each columnHeader In lbColumns.CheckedItems
                        _taskSettings.Lookup.Columns.Add(columnHeader)
                    Next

                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Saving Metadata Fields", ex.Message)

            Finally
                ' The navigator is marked dirty even if saving the columns failed.
                Navigator.IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' The list is cleared before the read, so a failed read leaves it empty. TextChanged then
        ''' disables the sheet combo.
        ''' </summary>
        Private Sub LoadSheets()
            cboSheetName.Items.Clear()
            Try
                cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Retrieving SheetNames From Excel", ex.Message)
            End Try
        End Sub

#Region "Privates"
        ''' <summary>
        ''' Set by the ProcessStart handler and read by ExtractMetadataFile right after
        ''' StartProcess.
        ''' </summary>
        Private _extractionCompleted As Boolean = False
        ''' <summary>
        ''' Passed to IsValidMetadataTable during extraction. It is then shown in the status label
        ''' and handed to the viewer dialog as its row count.
        ''' </summary>
        Private _totalRecordCount As Long = 0

#End Region

#Region "Events"

        ''' <summary>
        ''' Declared WithEvents so processStatusUpdater_ProcessStart can run the validation when
        ''' StartProcess is called.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

#End Region

        ''' <summary>
        ''' Runs validation through processStatusUpdater, then updates buttons, status text and
        ''' column pickers from the outcome. It always finishes by rebuilding the column checklist.
        ''' Exceptions are logged, not shown.
        ''' </summary>
        Private Sub ExtractMetadataFile()
            Dim flag As Boolean
            Dim table As DataTable
            Try
                flag = False
                Me.Cursor = Cursors.WaitCursor
                GridView.LockWindowUpdate(IntPtr.Zero)
                Me.Refresh()
                ' This call leads to processStatusUpdater_ProcessStart, which fills
                ' _extractionCompleted, _totalRecordCount and _errorMessage for the lines below.
                processStatusUpdater.StartProcess(Me, "", Nothing)
                If Not String.IsNullOrEmpty(_errorMessage) Then
                    ' A validation failure is shown as an information message on the file-name
                    ' box.
                    ShowErrorMessage(txtFileName, _errorMessage, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                flag = _extractionCompleted
                Me.Refresh()
                GridView.LockWindowUpdate(Me.Handle)
                ' The outcome gates the view button (which Validate relies on) and the body panel,
                ' and it sets the status text. For example, 250 records give "250 items found".
                cmdViewExtractedMetadata.Enabled = flag
                cmdClear.Enabled = True
                pnlBody.Enabled = flag
                If flag Then
                    StatusLabel.Text = _totalRecordCount & " items found"
                Else
                    StatusLabel.Text = ""
                End If
                table = Nothing
                If flag Then
                    table = _taskSettings.Lookup.ContentTable
                    If table IsNot Nothing Then
                        ' The pickers are rebuilt from the table's columns. Each column is added
                        ' in its own Try, so one failing column is logged and the rest are still
                        ' added.
                        ClearMetadataFileComboBox()

                        For Each col As DataColumn In table.Columns
                            Try
                                AddMetadataField(col.ColumnName)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Loading View", New Object() {Messages.DefaultConstants.ContextMessage_UpdateMetadataColumnNotLoaded, ex.Message})
                            End Try
                        Next

                        SelectMetadataFieldByDefault()
                    End If
                End If
                ' Runs even after a failed extraction, rebuilding the checklist from whatever
                ' ContentTable holds.
                LoadMetadataColumnsToUpdate()
                Me.Cursor = Cursors.Default
                ' Releases the painting lock taken above so the rebuilt controls are drawn.
                GridView.LockWindowUpdate(IntPtr.Zero)
                Me.Refresh()
                Me.IsDirty = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Loading View", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Picks the file name to show. A batch task with no name yet uses the lookup file, falling
        ''' back to the batch file name when the lookup file is empty; every other task uses the
        ''' lookup file.
        ''' </summary>
        Private Sub LoadBatchPanel()
            Try
                ' Raised so a sheet selection during the text change does not start an extraction.
                _isDuringBrowseButtonClickEvent = True
                If String.IsNullOrEmpty(_taskSettings.TaskName) AndAlso _taskSettings.TaskType = Dockit.AllList.Updating.Model.TaskTypes.Batch Then
                    If String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) Then
                        txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
                    Else
                        txtFileName.Text = _taskSettings.Lookup.MetadataFile
                    End If
                Else
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey, "Loading View", ex.Message)
            Finally
                _isDuringBrowseButtonClickEvent = False
            End Try
        End Sub

        ''' <summary>
        ''' Resets the page to its empty state. Emptying the text raises TextChanged, which disables
        ''' the sheet panel. Choosing Do Not Import disables the column list through its handler.
        ''' </summary>
        Private Sub ClearLookupFileView()
            txtFileName.Text = ""
            cmdViewExtractedMetadata.Enabled = False
            cmdClear.Enabled = False
            cboSheetName.Items.Clear()
            lbColumns.Items.Clear()
            optDonotImport.Checked = True
            chkSelectAll.Checked = False
            pnlBody.Enabled = False
            StatusLabel.Text = ""
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        ''' <summary>
        ''' Runs the actual validation of the chosen file and sheet with a marquee progress display.
        ''' Any exception is kept in _errorMessage and reported as a failed extraction instead of
        ''' propagating to ExtractMetadataFile.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            ' The outcome fields are reset first, so a previous run's result cannot leak into this
            ' one.
            _extractionCompleted = False
            _errorMessage = String.Empty
            Try
                processStatusUpdater.OnProcessStatusUpdate(Global.My.Resources.ProcessStatusMessages.ProcessStatusMessage_ExtractingMetatdata)
                processStatusUpdater.MarqueeStyle = True
                ' The file name is lower-cased, matching what the viewer later reads. Success
                ' comes from the returned Boolean.
                _extractionCompleted = _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower(), cboSheetName.Text.ToString(), _totalRecordCount)
            Catch ex As Exception
                _extractionCompleted = False
                _errorMessage = ex.Message
            Finally
                ' The marquee is turned off in the Finally whether validation succeeded or threw.
                processStatusUpdater.MarqueeStyle = False
            End Try
        End Sub

#End Region

        Private Sub ViewSampleMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
            ' Opens the sample-format menu just below the button.
            ContextMenuStrip1.Show(ViewSampleMetadataButton, New System.Drawing.Point(0, ViewSampleMetadataButton.Height))
        End Sub

        ''' <summary>
        ''' Writes the embedded sample CSV, the delete variant for delete tasks, to the temp folder
        ''' and opens it with the shell's default program. When the resource stream is Nothing,
        ''' nothing is written or opened.
        ''' </summary>
        Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
            Dim stream As Stream = Nothing
            Dim fileStream As FileStream = Nothing
            Dim writer As StreamWriter
            Dim strValue As String = Nothing

            Try
                If _taskSettings.ActionType = BaseActionType.DeleteItem Then
                    stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.Dockit.AllList.UIManagement.SampleCSVDeleteMetadataFile.csv")
                Else
                    stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.Dockit.AllList.UIManagement.SampleCSVMetadataFile.csv")
                End If


                If stream IsNot Nothing Then
                    If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                        Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                    End If
                    ' FileMode.Create overwrites any earlier sample, so both variants share one
                    ' file name.
                    fileStream = New FileStream(TaskManagerBase.TempFolderPath & "SampleCSVMetadataFile.csv", FileMode.Create, FileAccess.ReadWrite)
                    ' The resource is copied as text, read whole into memory.
                    strValue = New StreamReader(stream).ReadToEnd()
                    writer = New StreamWriter(fileStream)
                    writer.Write(strValue)
                    If writer IsNot Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(TaskManagerBase.TempFolderPath & "SampleCSVMetadataFile.csv")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Starting Source Metadata Manager.", ex)
            Finally
                If stream IsNot Nothing Then
                    stream.Close()
                    stream.Dispose()
                    stream = Nothing
                End If
                If writer IsNot Nothing Then
                    writer.Flush()
                    writer.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Writes the embedded sample workbook, the delete variant for delete tasks, to the temp
        ''' folder and opens it. The bytes are copied as binary so the xlsx content is written
        ''' unchanged.
        ''' </summary>
        Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
            Dim stream As Stream = Nothing
            Dim fileStream As FileStream = Nothing
            Dim writer As BinaryWriter
            Try
                If _taskSettings.ActionType = BaseActionType.DeleteItem Then
                    Dim bytes() As Byte = My.Resources.SampleExcelDeleteMetadataFile

                    stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.Dockit.AllList.UIManagement.SampleExcelDeleteMetadataFile.xlsx")
                Else
                    stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.Dockit.AllList.UIManagement.SampleExcelMetadataFile.xlsx")
                End If

                If stream IsNot Nothing Then
                    If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                        Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                    End If
                    fileStream = New FileStream(TaskManagerBase.TempFolderPath & "SampleExcelMetadataFile.xlsx", FileMode.Create, FileAccess.ReadWrite)
                    writer = New BinaryWriter(fileStream)
                    If writer IsNot Nothing Then
                        ' Dim buffer(4096) declares an upper bound of 4096, so each read takes up
                        ' to 4097 bytes.
                        Dim buffer(4096) As Byte
                        Dim bytesRead As Integer = stream.Read(buffer, 0, buffer.Length)
                        ' Copies until Read returns 0, writing only the bytesRead bytes of each
                        ' chunk.
                        While bytesRead > 0
                            writer.Write(buffer, 0, bytesRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = stream.Read(buffer, 0, buffer.Length)
                        End While
                    End If

                    If writer IsNot Nothing Then writer.Flush()
                    System.Diagnostics.Process.Start(TaskManagerBase.TempFolderPath & "SampleExcelMetadataFile.xlsx")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationKey_TaskManagers, "Starting Source Metadata Manager.", ex)
            Finally
                If stream IsNot Nothing Then
                    stream.Close()
                    stream.Dispose()
                    stream = Nothing
                End If
                If writer IsNot Nothing Then
                    writer.Flush()
                    writer.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Lets the user type a sheet name that was not listed, then selects it and extracts it. An
        ''' empty reply, which is what InputBox returns on cancel, or a name already in the list
        ''' does nothing.
        ''' </summary>
        Private Sub HiddenSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
            Dim sheetName As String = String.Empty
            sheetName = InputBox(Global.My.Resources.ToolTip.ToolTip_SheetName, "", "", -1, -1)
            If Not String.IsNullOrEmpty(sheetName) And Not cboSheetName.Items.Contains(sheetName) Then
                Dim index As Integer = cboSheetName.Items.Add(sheetName)
                cboSheetName.SelectedIndex = index
                ExtractMetadataFile()
            End If
        End Sub

        Private Sub ListItemActions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionComboBox.SelectedIndexChanged
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
            Me.IsDirty = True
            Me.ClearError()
        End Sub

        ''' <summary>
        ''' Select All checks or unchecks every column. Unchecking moves the option to Import
        ''' Selected unless Ignore Selected is active, the same rule lbColumns_ItemCheck applies.
        ''' </summary>
        Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
            Me.IsDirty = True
            SetAllSelected(chkSelectAll.Checked)
            If chkSelectAll.Checked = False Then
                If optIgnoreSelected.Checked Then
                Else
                    optImportSelected.Checked = True
                End If
            End If
            Me.ClearError()
        End Sub
        ''' <summary>
        ''' Edits the fill-in settings in a modal dialog and stores the result only on OK. Using
        ''' disposes the dialog on every path.
        ''' </summary>
        Private Sub AllowFillInSettingsButton_Click(sender As System.Object, e As System.EventArgs) Handles AllowFillInSettingsButton.Click

            Using showSettings As New Pelvera.Dockit.AllList.UIManagement.Dialogs.AllowFillInSettingsDialog(_taskSettings.Metadata.AllowFillInSettings)
                Dim result As DialogResult = showSettings.ShowDialog()
                If result = DialogResult.OK Then
                    _taskSettings.Metadata.AllowFillInSettings = showSettings.AllowFillInSettings
                    Me.IsDirty = True
                    Me.ClearError()
                End If
            End Using

        End Sub

        Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As System.Windows.Forms.Control, ByVal errorMessage As String)
    End Class
End Namespace
