' Handles the main form's lifecycle, button, text box and combo box events that gather source
' folders, custom property names and an output metadata folder, then starts and cancels
' extraction. The Generate click resets the run state and checks the folder path. It then creates
' the folder, records it in _outputFolder and MetadataHandler.metadatafolderpath, and hands over
' to ValidateExportInputs. The processStatusUpdater ProcessStart event sends the named process to
' one of two ProcessDirectory overloads, and ProcessCancel asks the user to confirm. Shared state
' lives in MetadataHandler (folder path, PropertyTable, _inputProperties), and failures are either
' shown in message boxes or written to ErrorLog.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Win32
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.FileSystem
Imports Pelvera.FSMetaX.My.Resources
Imports Pelvera.Windows.FileSystem.Specialized
Imports Pelvera.FSMetaX.Extensions.ListViewExtension
Imports Pelvera.FSMetaX.My
Imports Pelvera.FSMetaX.Extensions.StringExtension

Partial Public Class MainForm

    Inherits Form
#Region "Global variables"

#End Region
#Region "Set File Names for export  "
    ''' <summary>
    ''' Reads the trimmed FileTypeComboBox text and empties exactly one FileTypeItems array, the one
    ''' paired with the first matching EXPORTLIST constant. If the text matches no constant, every
    ''' array is left untouched. Any exception is logged under METHOD_SET_FILTER instead of being
    ''' shown to the user.
    ''' </summary>
    Private Sub ClearItemsForFileType()
        Try
            Dim _FileFilterType As String = FileTypeComboBox.Text.Trim()

            If _FileFilterType = EXPORTLIST_ALL Then
                Array.Resize(Me.FileTypeItems03, 0)
            ElseIf _FileFilterType = EXPORTLIST_DOC Then
                Array.Resize(Me.FileTypeItems13, 0)
            ElseIf _FileFilterType = EXPORTLIST_DOCX Then
                Array.Resize(Me.FileTypeItems16, 0)
            ElseIf _FileFilterType = EXPORTLIST_EXCEL Then
                Array.Resize(Me.FileTypeItems04, 0)
            ElseIf _FileFilterType = EXPORTLIST_XLSX Then
                Array.Resize(Me.FileTypeItems15, 0)
            ElseIf _FileFilterType = EXPORTLIST_PPT Then
                Array.Resize(Me.FileTypeItems17, 0)
            ElseIf _FileFilterType = EXPORTLIST_PPTX Then
                Array.Resize(Me.FileTypeItems32, 0)
            ElseIf _FileFilterType = EXPORTLIST_PDF Then
                Array.Resize(Me.FileTypeItems02, 0)
            ElseIf _FileFilterType = EXPORTLIST_ALL_MEDIA_FILES Then
                Array.Resize(Me.FileTypeItems25, 0)
            ElseIf _FileFilterType = EXPORTLIST_MP3 Then
                Array.Resize(Me.FileTypeItems27, 0)
            ElseIf _FileFilterType = EXPORTLIST_P3F Then
                Array.Resize(Me.FileTypeItems26, 0)
            ElseIf _FileFilterType = EXPORTLIST_MP4 Then
                Array.Resize(Me.FileTypeItems28, 0)
            ElseIf _FileFilterType = EXPORTLIST_AVI Then
                Array.Resize(Me.FileTypeItems29, 0)
            ElseIf _FileFilterType = EXPORTLIST_MPEG Then
                Array.Resize(Me.FileTypeItems20, 0)
            ElseIf _FileFilterType = EXPORTLIST_MKV Then
                Array.Resize(Me.FileTypeItems21, 0)
            ElseIf _FileFilterType = EXPORTLIST_WMA Then
                Array.Resize(Me.FileTypeItems22, 0)
            ElseIf _FileFilterType = EXPORTLIST_WAV Then
                Array.Resize(Me.FileTypeItems30, 0)
            ElseIf _FileFilterType = EXPORTLIST_OGG Then
                Array.Resize(Me.FileTypeItems23, 0)
            ElseIf _FileFilterType = EXPORTLIST_MOV Then
                Array.Resize(Me.FileTypeItems24, 0)
            ElseIf _FileFilterType = EXPORTLIST_WMV Then
                Array.Resize(Me.FileTypeItems31, 0)
            ElseIf _FileFilterType = EXPORTLIST_GIF Then
                Array.Resize(Me.FileTypeItems33, 0)
            ElseIf _FileFilterType = EXPORTLIST_PNG Then
                Array.Resize(Me.FileTypeItems34, 0)
            ElseIf _FileFilterType = EXPORTLIST_JP2 Then
                Array.Resize(Me.FileTypeItems35, 0)
            ElseIf _FileFilterType = EXPORTLIST_JPEG Then
                Array.Resize(Me.FileTypeItems36, 0)
            ElseIf _FileFilterType = EXPORTLIST_BMP Then
                Array.Resize(Me.FileTypeItems10, 0)
            ElseIf _FileFilterType = EXPORTLIST_ALL_IMAGE_FILES Then
                Array.Resize(Me.FileTypeItems19, 0)
            ElseIf _FileFilterType = EXPORTLIST_JPG Then
                Array.Resize(Me.FileTypeItems09, 0)
            ElseIf _FileFilterType = EXPORTLIST_TIF Then
                Array.Resize(Me.FileTypeItems18, 0)
            ElseIf _FileFilterType = EXPORTLIST_ALL_ARCHIVE_FILES Then
                Array.Resize(Me.FileTypeItems11, 0)
            ElseIf _FileFilterType = EXPORTLIST_ZIP Then
                Array.Resize(Me.FileTypeItems14, 0)
            ElseIf _FileFilterType = EXPORTLIST_ZERO Then
                Array.Resize(Me.FileTypeItems06, 0)
            ElseIf _FileFilterType = EXPORTLIST_Jar Then
                Array.Resize(Me.FileTypeItems05, 0)
            ElseIf _FileFilterType = EXPORTLIST_LZH Then
                Array.Resize(Me.FileTypeItems08, 0)
            ElseIf _FileFilterType = EXPORTLIST_ARJ Then
                Array.Resize(Me.FileTypeItems07, 0)
            ElseIf _FileFilterType = EXPORTLIST_7Z Then
                Array.Resize(Me.FileTypeItems37, 0)
            ElseIf _FileFilterType = EXPORTLIST_ZZP Then
                Array.Resize(Me.FileTypeItems12, 0)
            ElseIf _FileFilterType = EXPORTLIST_XAP Then
                Array.Resize(Me.FileTypeItems38, 0)
            ElseIf _FileFilterType = EXPORTLIST_PDP Then
                Array.Resize(Me.FileTypeItems39, 0)
            ElseIf _FileFilterType = EXPORTLIST_JPF Then
                Array.Resize(Me.FileTypeItems40, 0)
            ElseIf _FileFilterType = EXPORTLIST_PCKG Then
                Array.Resize(Me.FileTypeItems41, 0)
            ElseIf _FileFilterType = EXPORTLIST_AOX Then
                Array.Resize(Me.FileTypeItems42, 0)
            ElseIf _FileFilterType = EXPORTLIST_AppImage Then
                Array.Resize(Me.FileTypeItems43, 0)
            ElseIf _FileFilterType = EXPORTLIST_TYPE_43 Then
                Array.Resize(Me.FileTypeItems44, 0)
            ElseIf _FileFilterType = EXPORTLIST_TYPE_44 Then
                Array.Resize(Me.FileTypeItems45, 0)
            ElseIf _FileFilterType = EXPORTLIST_TYPE_45 Then
                Array.Resize(Me.FileTypeItems46, 0)
            ElseIf _FileFilterType = EXPORTLIST_TYPE_46 Then
                Array.Resize(Me.FileTypeItems47, 0)
            ElseIf EXPORTLIST_DEFAULT = FileTypeComboBox.Text Then
                Array.Resize(Me.FileTypeItems01, 0)
            End If
        Catch ex As Exception
            ' Log exception message
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NO_EXCEPTION_POLICY, METHOD_SET_FILTER, ERROR_IN_SETTING_FILTER, ex.Message)
        End Try
    End Sub
#End Region
#Region "Display Error log file"

    ''' <summary>
    ''' Opens the exported log file with its associated viewer through ShellExecute, using the
    ''' VIEW_METHOD verb. If _outputFolder, FileBaseName or FileExtension2 is Nothing, it silently
    ''' does nothing.
    ''' </summary>
    Private Sub OpenExportedFile()
        Dim errorLogFile As String
        Dim showCommand As Integer
        Try
            If ((Not (Me._outputFolder) Is Nothing) AndAlso (Not (Me.FileBaseName) Is Nothing)) AndAlso (Not (Me.FileExtension2) Is Nothing) Then
                ' String.Concat inserts no separators, so every separator must come from
                ' _outputFolder, LOG_FOLDER_PATH or FILE_EXTENSION_SEPARATOR. For example, an
                ' extension of "LOG" is lowercased to "log" before being appended.
                errorLogFile = String.Concat(Me._outputFolder, LOG_FOLDER_PATH, Me.FileBaseName, FILE_EXTENSION_SEPARATOR, Me.FileExtension2.ToLower())
                If File.Exists(errorLogFile) Then
                    showCommand = 1
                    Win32.ShellExecute(Me.Handle.ToInt32(), VIEW_METHOD, errorLogFile, Nothing, Nothing, showCommand)
                Else
                    ' The warning includes the full path that was tried, so the user can see where
                    ' the file was expected.
                    MessageBox.Show(ERROR_LOG_NOT_FOUND + errorLogFile + CLOSE_APPLICATION_ERROR_QUESTION_MESSAGE, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NO_EXCEPTION_POLICY, METHOD_DISPLAY_ERROR_LOG_FILE, ERROR_IN_DISPLAY_ERROR_LOG_FILE, ex.Message)
        End Try
    End Sub
#End Region
#Region "Check Metadata folder path"

    ''' <summary>
    ''' Stores the trimmed text box value in MetadataHandler.metadatafolderpath before checking it,
    ''' so the shared path changes even when validation fails. The path is accepted only if it
    ''' already equals its own fully qualified form, ignoring case.
    ''' </summary>
    Private Function ValidateMetadataFolder() As Boolean
        Dim folderPathIsValid As Boolean = False
        Try
            MetadataHandler.metadatafolderpath = MetadataFolderPathTextBox.Text.Trim()
            Dim formattedPath As String = Path.GetFullPath(MetadataHandler.metadatafolderpath)
            ' A relative entry such as "meta\out" fails because GetFullPath expands it against the
            ' current directory. An entry like "C:\a\..\b" also fails, because it normalizes to
            ' "C:\b".
            If String.Compare(MetadataHandler.metadatafolderpath, formattedPath.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                folderPathIsValid = True
                Return folderPathIsValid
            Else
                MessageBox.Show(METADATAFOLDERPATH_ERROR_MESSAGE, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch e As Exception
            ' GetFullPath throws on empty input or invalid characters. Only this exception path
            ' returns focus to the text box; the mismatch branch above does not.
            folderPathIsValid = False
            MessageBox.Show(METADATAFOLDERPATH_ERROR_MESSAGE, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            MetadataFolderPathTextBox.Focus()
        End Try
        Return folderPathIsValid
    End Function
#End Region
#Region "Form_Closing"

    ''' <summary>
    ''' When ConfirmOnClose is False, result keeps its default DialogResult.None, so the No check
    ''' fails and the form closes without a prompt.
    ''' </summary>
    Private Sub ConfirmExit(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim result As DialogResult
        If ConfirmOnClose Then
            result = MessageBox.Show(EXIT_APPLICATION_QUESTION + Product.FullName + CLOSE_APPLICATION_QUESTION, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        End If
        If (result = DialogResult.No) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' On a first run the form is initialized and filled with the default folder and file names.
    ''' Otherwise ConfirmOnClose is cleared before Close, so ConfirmExit lets the form shut without
    ''' asking.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsFirstRun Then
            InitializeForm()
            MetadataFolderPathTextBox.Text = Path.Combine(TaskManagerBase.CommonAppDataPath, DEFAULT_METADATA_FOLDER_NAME)
            MetadataFileNameTextBox.Text = DEFAULT_METADATA_FILE_NAME
            Me.Text = Product.FullName
        Else
            Me.ConfirmOnClose = False
            Me.Close()
        End If
    End Sub
#End Region
#Region "Listview Item cursor changed"

    Private Sub HandleUnusedClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsListView.Click

    End Sub
#End Region
#Region "Listview Item Double Checked"

    Private Sub HandleUnusedChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsListView.DoubleClick

    End Sub
#End Region
#Region " Listview Item checked"

    Private Sub HandleItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles DetailsListView.ItemChecked

    End Sub
#End Region

    ''' <summary>
    ''' Because a DataError handler is attached, the grid does not show its default error dialog for
    ''' bad cell data.
    ''' </summary>
    Private Sub HandleGridDataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles FoldersDataGridView.DataError

    End Sub

#Region "Add button Click"

    ''' <summary>
    ''' The empty check and IsValidPropertyName both run on the raw text, but AddFolder receives the
    ''' trimmed text. Any exception thrown by AddFolder is reported in an information box.
    ''' </summary>
    Private Sub AddFolderFromTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            Dim addButonPath As String = Nothing
            addButonPath = Me.FolderNameTextBox.Text
            If (addButonPath = STRING_EMPTY) Then
                MessageBox.Show(STRING_EMPTY_MESSAGE, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.FolderNameTextBox.Focus()
            Else
                If (IsValidPropertyName(addButonPath) = True) Then
                    AddFolder(Trim(Me.FolderNameTextBox.Text))
                Else
                    MessageBox.Show(FOLDERPATH_ERROR_MESSAGE, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.FolderNameTextBox.Focus()
                End If
            End If
        Catch exception As System.Exception
            MessageBox.Show(exception.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

    Private Sub BrowseForFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseCmdButton.Click
        ' The dialog's return value is ignored; whether a folder was chosen is decided only by
        ' SelectedPath.
        FolderBrowserDialog.ShowDialog()

        If (Not FolderBrowserDialog.SelectedPath = STRING_EMPTY) Then
            AddFolder(FolderBrowserDialog.SelectedPath)
            ' Clearing SelectedPath after adding means the next browse starts with no folder
            ' preselected.
            FolderBrowserDialog.SelectedPath = Nothing
        End If
    End Sub

#Region "Remove all button click"

    ''' <summary>
    ''' Runs only after the user confirms with Yes. It empties both the folder grid and
    ''' ExportListView, then disables the buttons that act on folders.
    ''' </summary>
    Private Sub ClearAllFolders(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        Try
            Dim removeButtonStatus As DialogResult = MessageBox.Show(REMOVE_ALL_BUTTON_MESSAGE, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If removeButtonStatus = DialogResult.Yes Then
                FoldersDataGridView.Rows.Clear()
                Me.GenerateButton.Enabled = False
                Me.RemoveButton.Enabled = False
                Me.RemoveAllButton.Enabled = False
                Me.ExportListView.Items.Clear()
                Me.FolderNameTextBox.Focus()
                'Generate button enable only if grid row available
                Me.GenerateButton.Enabled = FoldersDataGridView.RowCount > 0
            End If
        Catch exception As Exception
            MessageBox.Show(exception.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
#Region "Generate Button Click"
    ''' <summary>
    ''' Resets the running, finished and error flags and sets ProcessingStage to 0 and ExecutionStep
    ''' to 1. It gives MetadataHandler a fresh PropertyTable before any validation runs, so even a
    ''' rejected click discards the previous table.
    ''' </summary>
    Private Sub InitializeMetadataFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateButton.Click
        Me.IsRunning = False
        Me.IsFinished = False
        Me._isErrorOccured = False
        Err.Clear()
        Me.ProcessingStage = 0
        Me.ExecutionStep = 1
        MetadataHandler.PropertyTable = New DataTable
        If Err.Number = 0 Then
            If Me.ValidateMetadataFolder() Then
                Try
                    ' Creation and storage use the untrimmed text box value, whereas
                    ' ValidateMetadataFolder compared the trimmed one.
                    If Not Directory.Exists(MetadataFolderPathTextBox.Text) Then
                        Directory.CreateDirectory(MetadataFolderPathTextBox.Text)
                    End If
                    ' Both folder fields are set before ValidateExportInputs, so that call sees
                    ' this run's output folder. A failure in CreateDirectory skips it and is shown
                    ' with the RUNNING_EXTRACTION_MESSAGE prefix.
                    Me._outputFolder = MetadataFolderPathTextBox.Text
                    MetadataHandler.metadatafolderpath = Me._outputFolder
                    Me.ValidateExportInputs()
                Catch ex As Exception
                    MessageBox.Show(RUNNING_EXTRACTION_MESSAGE & ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                End Try
            End If
        End If
    End Sub


#End Region
#Region "Progress Start Event"

    ''' <summary>
    ''' Enables cancelling and then starts the work chosen by process name. DOC_METHOD calls the
    ''' six-argument ProcessDirectory with the output path, export file name and format, and
    ''' TXT_METHOD calls the three-argument overload. Both reset progress first, and any other name
    ''' does nothing.
    ''' </summary>
    Private Sub OnProcessStarted(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        If Err.Number = 0 Then
            Me.processStatusUpdater.CanCancel = True
            Select Case e.ProcessName
                Case DOC_METHOD
                    ResetProgress()
                    ProcessDirectory(Me.SourceFolder, Me.IncludeSubFolders, Me.OutputPath, Me.ExportFileName, Me.ExportFormat, 1.0)
                Case TXT_METHOD
                    ResetProgress()
                    ProcessDirectory(Me.SourceFolder, 1.0, Me.IncludeSubFolders)
            End Select
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Prompts only when no cancel has been confirmed yet and the updater reports no pending cancel
    ''' request. In any other case cancelButtonStatus stays None, neither branch below runs, and
    ''' e.Cancel is left as it arrived.
    ''' </summary>
    Private Sub OnProcessCancelRequested(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Conforming to quite or continue foler exportion
        Dim cancelButtonStatus As DialogResult
        If Not (Me._isOperationCanceled) Then
            If Not (Me.processStatusUpdater.IsCancelRequested) Then
                cancelButtonStatus = MessageBox.Show(CANCEL_BUTTON_MESSAGE, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            End If
        End If
        If (cancelButtonStatus = DialogResult.Yes) Then
            Me.CancelConfirmed = True
            ' Latching _isOperationCanceled makes every later cancel request for the run skip the
            ' prompt.
            Me._isOperationCanceled = True
            e.Cancel = True
        ElseIf (cancelButtonStatus = DialogResult.No) Then
            Me.CancelConfirmed = False
            e.Cancel = False
        End If

    End Sub

#Region "Remove Button Click"

    ''' <summary>
    ''' Wired to RemoveButton.Click; it only delegates to RemoveCurrentFolder.
    ''' </summary>
    Private Sub OnGenerateClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveCurrentFolder()
    End Sub
#End Region

    ''' <summary>
    ''' The sheet name label and box are enabled, and the box focused, only for ITEXTSHARP_TEXT.
    ''' They are disabled for ITEXTSHARP_DOC and ITEXTSHARP_HTML, and any other selection leaves
    ''' them as they were.
    ''' </summary>
    Private Sub OnMetadataFormatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetadataFileFormatCombobox.SelectedIndexChanged
        Try
            Dim metadataFileFormat As String = MetadataFileFormatCombobox.Text
            Select Case metadataFileFormat
                Case ITextSharpComboItemModel.ITEXTSHARP_DOC, ITextSharpComboItemModel.ITEXTSHARP_HTML
                    SheetNameLabel.Enabled = False : SheetNameTextBox.Enabled = False
                Case ITextSharpComboItemModel.ITEXTSHARP_TEXT
                    SheetNameLabel.Enabled = True : SheetNameTextBox.Enabled = True : SheetNameTextBox.Focus()
            End Select
        Catch exception As Exception
            MessageBox.Show(exception.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnCustomPropertyKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CustomPropertyNameTextBox.KeyDown
        'Log Detils Property Value in DetailsListView
        Dim list_detail_text_i As Integer
        Try
            ' Only the Enter key acts. Other keys pass through to the text box untouched.
            If e.KeyCode = Keys.Enter Then
                'On Enter Set focus Field
                Me.CustomPropertyNameTextBox.Focus()
                AddCustomProperty()
                ' Rebuilds _inputProperties from scratch so it mirrors DetailsListView in order.
                ' ReDim Preserve grows the array by one slot per item, so three items give indexes
                ' 0 to 2. An empty list leaves it Nothing.
                MetadataHandler._inputProperties = Nothing
                For list_detail_text_i = 0 To DetailsListView.Items.Count - 1
                    ReDim Preserve MetadataHandler._inputProperties(list_detail_text_i)
                    MetadataHandler._inputProperties(list_detail_text_i) = DetailsListView.Items(list_detail_text_i).Text
                Next

            End If
        Catch exception As Exception
            MessageBox.Show(exception.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnCustomPropertyNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomPropertyNameTextBox.TextChanged
        ' Trimming first means text of only spaces keeps AddCustomPropertyButton disabled.
        If Len(Trim(CustomPropertyNameTextBox.Text)) <> 0 Then
            'add button should visible without grid  not empty
            Me.AddCustomPropertyButton.Enabled = True
        Else
            Me.AddCustomPropertyButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shows CustomPropertyDialog modally and ignores its result. The Using block disposes the
    ''' dialog once it closes.
    ''' </summary>
    Private Sub OnAddCustomPropertyClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Using customPropertyDialog As New CustomPropertyDialog()
            customPropertyDialog.ShowDialog()
        End Using
    End Sub
End Class
