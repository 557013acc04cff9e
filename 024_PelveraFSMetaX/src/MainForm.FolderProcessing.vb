' Adds folder-list management and metadata-export orchestration to the main form.
' ValidateExportInputs checks the output file name, format and sheet name, then calls
' CollectDetailNames, which fills MetadataHandler._specificProperties from the DetailsListView
' item texts and then runs ProcessFolders and ShowCompletionPrompt. AddFolder and
' RemoveCurrentFolder keep FoldersDataGridView in step, with the folder path in column 0 and the
' recurse flag in column 1, and they enable or disable the Remove, RemoveAll and Generate buttons.
' StartFolderProcessing walks the grid rows, copies each row and the validated export settings
' into form properties, and starts processStatusUpdater. The methods share state through fields
' such as _isOperationCanceled, _isErrorOccured, _outputFolder, FileBaseName, FileExtension2 and
' _sheetName.
#Region "Imports directives"

Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging

#End Region

Partial Public Class MainForm
    Inherits Form

#Region "Private variable declarations"

    ''' <summary>
    ''' Declared WithEvents so the form can handle its events. StartFolderProcessing drives it
    ''' through CanCancel, StartProcess, IsCancelRequested and CancelProcess, and
    ''' ShowCompletionPrompt reads IsCancelRequested to choose its message.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True)

#End Region

#Region "Private method implementations"

    ''' <summary>
    ''' Runs in two passes. The first pass checks that every row has a recurse cell with a value,
    ''' and any gap blocks all processing. The second pass starts a process for each row that has a
    ''' folder name. An exception from any step is shown as an error box and ends the method.
    ''' </summary>
    Private Sub StartFolderProcessing()
        Dim count As Integer
        Dim allFilesWithSubDir As Boolean
        Dim allowContinue As Boolean = True
        Dim source As String
        Try
            ' An empty grid does nothing and shows no message.
            If FoldersDataGridView.RowCount >= 1 Then
                For count = 0 To FoldersDataGridView.RowCount - 1
                    ' The message is shown once for each bad row, so three rows without a recurse
                    ' value produce three boxes before processing is refused.
                    If FoldersDataGridView.Rows(count).Cells(RecurseColumn.Name) Is Nothing Then
                        allFilesWithSubDir = False
                        MessageBox.Show(NoFolderSelectedMessageText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        allowContinue = False
                    ElseIf FoldersDataGridView.Rows(count).Cells(RecurseColumn.Name).Value Is Nothing Then
                        allFilesWithSubDir = False
                        MessageBox.Show(NoFolderSelectedMessageText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        allowContinue = False
                    End If
                Next
                If allowContinue = True Then
                    If Not FoldersDataGridView Is Nothing Then
                        'for every row in the fileslist
                        For count = 0 To FoldersDataGridView.RowCount - 1 Step 1
                            ' The cancel flag is checked before each row, so a cancel set while
                            ' one row runs stops the rows after it.
                            If _isOperationCanceled Then
                                Exit For
                            ElseIf FoldersDataGridView.Rows(count) Is Nothing Then
                                Continue For
                            ElseIf FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name) Is Nothing Then
                                Continue For
                            ElseIf FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name).Value Is Nothing Then
                                Continue For
                            Else
                                ' Rows with no folder-name cell or value were skipped above, so
                                ' ToString here always has a value to work on.
                                source = FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name).Value.ToString

                                ' The recurse flag is True only when the cell text equals YesText
                                ' exactly. A missing cell, an empty value or the NoText that
                                ' AddFolder writes all give False.
                                If FoldersDataGridView.Rows(count).Cells(RecurseColumn.Name) Is Nothing Then
                                    allFilesWithSubDir = False
                                ElseIf FoldersDataGridView.Rows(count).Cells(RecurseColumn.Name).Value Is Nothing Then
                                    allFilesWithSubDir = False
                                ElseIf FoldersDataGridView.Rows(count).Cells(RecurseColumn.Name).Value.ToString = YesText Then 'process only when the recurse flag is checked
                                    allFilesWithSubDir = True
                                Else : allFilesWithSubDir = False
                                End If


                                ' set status parameter here and continue with other process status update functions
                                If processStatusUpdater.IsCancelRequested = False AndAlso IsFinished = False Then
                                    ' The counters are zeroed before every folder, so each row's
                                    ' progress starts fresh. The Boolean that ResetProgress
                                    ' returns is not used.
                                    ResetProgress()
                                    ' These properties are assigned before StartProcess so they
                                    ' hold this row's folder and recurse flag, plus the base name,
                                    ' extension and sheet name set by ValidateExportInputs, when
                                    ' the process begins.
                                    _currentFolderPath = source
                                    SourceFolder = source
                                    IncludeSubFolders = allFilesWithSubDir
                                    OutputPath = FileBaseName
                                    ExportFileName = FileExtension2
                                    ExportFormat = _sheetName
                                    ' Performing process 
                                    If Err.Number = vbEmpty Then
                                        processStatusUpdater.CanCancel = True
                                        processStatusUpdater.StartProcess(Me, MetadataExtractionStartedStatusMessage, Nothing)
                                    Else
                                        _isErrorOccured = True

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, UnableToExtractMetadataFileLogFilename, UnableToExtractMetadata, Err.Number, Err.Description)
                                    End If

                                Else
                                    ' A cancel request or a finished state cancels the updater and
                                    ' leaves the loop, so no later rows are started.
                                    processStatusUpdater.CancelProcess()
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        If (_isErrorOccured = True) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, UnableToExtractMetadataFileLogFilename, ErrorOccuredTextDescription, Err.Number, Err.Description)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether to open the exported file, but only when no error occurred. The text differs
    ''' for a completed run and a cancelled one. Both texts name the path built from _outputFolder,
    ''' FileBaseName, FileExtensionSeparator and the lower-cased FileExtension2.
    ''' </summary>
    Private Sub ShowCompletionPrompt()
        ' A new DialogResult is 0, which is not Yes. When _isErrorOccured is True, no box is shown
        ' and OpenExportedFile is not called.
        Dim reply As DialogResult = New DialogResult
        If _isErrorOccured = False Then
            If _isOperationCanceled = False AndAlso processStatusUpdater.IsCancelRequested = False AndAlso IsFinished = False Then
                reply = MessageBox.Show(MetadataExtractedMessageText & Path.Combine(_outputFolder, FileBaseName & FileExtensionSeparator & FileExtension2.ToLower) + PromptTextForExportingFileListText, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            Else
                reply = MessageBox.Show(MetadataExtractionCanceledMessageText & Path.Combine(_outputFolder, FileBaseName & FileExtensionSeparator & FileExtension2.ToLower) + PromptTextForExportingFileListAfterCancelText, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            End If
        End If
        If reply = DialogResult.Yes Then
            OpenExportedFile()
        End If
    End Sub

    ''' <summary>
    ''' Zeroes the progress counters, since CLng(vbEmpty) is 0L, and sets TotalAmount to 100. It
    ''' always returns True.
    ''' </summary>
    Private Function ResetProgress() As Boolean
        'Local variable declarations
        Dim AllowProcess As Boolean
        'Initializing the variables 
        AllowProcess = True
        DirectoryCount = CLng(vbEmpty)
        FileCount = CLng(vbEmpty)
        ProcessIndex = vbEmpty
        TotalAmount = 100
        CurrentStatusCode = vbEmpty
        Return AllowProcess
    End Function

    ''' <summary>
    ''' Builds an image list that holds the same resource image 47 times, at indexes 0 to 46. Any
    ''' ExportListView item whose image index falls in that range therefore shows this icon.
    ''' </summary>
    Private Sub LoadExportImages()
        Dim imagelist As ImageList = New ImageList()
        With imagelist.Images
            'Assigning the icon for the ListItem
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
            .Add(My.Resources.custom)
        End With
        ExportListView.SmallImageList = imagelist
    End Sub

    ''' <summary>
    ''' Removes the row that has focus and then sets the buttons from the number of rows left. An
    ''' exception is shown with an information icon rather than an error icon.
    ''' </summary>
    Private Sub RemoveCurrentFolder()
        Try
            If FoldersDataGridView.RowCount >= 1 Then 'To Check if the DataGridView is not empty
                ' VB evaluates this as (CurrentRow Is Nothing) = False, so a row is removed only
                ' when one is current.
                If FoldersDataGridView.CurrentRow Is Nothing = False Then
                    FoldersDataGridView.Rows.Remove(FoldersDataGridView.CurrentRow)  'delete the current selected row
                End If
            End If

            ' Removing the last row disables RemoveAll, Remove and Generate, so the export cannot
            ' start with an empty list.
            If FoldersDataGridView.RowCount <= 0 Then 'To Disable the RemoveButton in the toolbar if there are no records present in the Listview
                RemoveAllButton.Enabled = False
                RemoveButton.Enabled = False
                GenerateButton.Enabled = False
            Else
                RemoveAllButton.Enabled = True
                RemoveAllButton.Enabled = True
                RemoveButton.Enabled = True
                GenerateButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Validates a folder path typed or picked by the user and appends it as a new grid row with
    ''' its recurse flag set to NoText. A blank, missing, unreadable or duplicate folder is refused
    ''' with a message. In every case that passes the empty-name check, focus returns to
    ''' FolderNameTextBox.
    ''' </summary>
    Private Sub AddFolder(ByVal folderName As String)
        Dim sin As Boolean
        Dim count As Integer
        Dim FileContent() As String
        'Initializing the duplicate variable with value false to handle the multiple entry made by the user. 
        'i.e, if there is any one entry that matches the entry made by the user, the variable sin is set to true
        Dim duplicate As Boolean = False
        Dim folderNamePath As String

        Try
            ' Trim removes surrounding spaces first, so "  C:\Data " is checked as "C:\Data".
            folderName = Trim(folderName)
            ' In VB an empty string equals vbNullString, so a name made only of spaces is rejected
            ' here.
            If folderName = vbNullString Then
                MessageBox.Show(FolderNameTextBoxEmptyWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A path that does not exist, or that names a file, fails Directory.Exists and is
            ' refused before any row is touched.
            If Directory.Exists(folderName) = False Then
                MessageBox.Show(InvalidFolderNameErrorText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FolderNameTextBox.Focus()
                Exit Sub
            Else
                Try
                    ' The file list is not used afterwards. The call makes a folder that cannot be
                    ' listed throw, which sends it to the inner Catch and its invalid-folder
                    ' message.
                    FileContent = Directory.GetFiles(folderName)
                    ' A trailing separator is removed before any row is compared, so every
                    ' folder is stored without it. A drive root keeps it.
                    If folderName.EndsWith(FolderSeparator) AndAlso Path.GetPathRoot(folderName) <> folderName Then
                        ' For example, "C:\Data\" becomes "C:\Data". "C:\" is kept as it is,
                        ' because Path.GetPathRoot returns the same string for it.
                        folderName = folderName.Remove(folderName.Length - 1)
                    End If

                    ' If the SelectFile item in the listview contains no items then this "if" 
                    ' condition will be ignored 

                    If FoldersDataGridView.RowCount >= 1 Then

                        ' Compares the item value to the other items in the listview for duplicate
                        ' values
                        For count = 0 To FoldersDataGridView.RowCount - 1 Step 1
                            ' sin starts as False by default and is set True only on a match, so
                            ' the rows with no value that are skipped here never count as
                            ' duplicates.
                            If FoldersDataGridView.Rows(count) Is Nothing Then
                                sin = False
                            ElseIf FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name) Is Nothing Then
                                sin = False
                            ElseIf FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name).Value Is Nothing Then
                                sin = False
                            Else
                                folderNamePath = FoldersDataGridView.Rows(count).Cells(FolderNameColumn.Name).Value.ToString


                                ' if the value in the item is same as the duplicate value , then 
                                ' the sin value is set to true

                                If String.Compare(folderName.ToLower(), folderNamePath.ToLower()) = 0 Then
                                    ' The comparison ignores case, so "C:\DATA" is a duplicate of
                                    ' "c:\data". Scanning stops at the first match.
                                    sin = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If


                    ' On different occasions the control shifts according to 
                    ' the if conditions described. 
                    If sin = True Then ' if sin is true, then the following dialog 
                        ' box will be displayed
                        MessageBox.Show(DuplicatedFolderNameWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' else the value is entered in the item. 
                        If FoldersDataGridView.RowCount = 1 Then
                            ' A grid with one row whose folder value is Nothing has that row
                            ' reused instead of a second row being added. A grid with one filled
                            ' row grows to two.
                            If FoldersDataGridView.Rows(0) Is Nothing = False Then
                                If FoldersDataGridView.Rows(0).Cells(FolderNameColumn.Name) Is Nothing = False Then
                                    If Not FoldersDataGridView.Rows(0).Cells(FolderNameColumn.Name).Value Is Nothing Then
                                        FoldersDataGridView.RowCount = FoldersDataGridView.RowCount + 1
                                    End If
                                End If
                            End If
                        Else
                            ' With zero rows this sets RowCount to 1, and otherwise it adds one
                            ' row at the end. The writes below then always target the last row.
                            FoldersDataGridView.RowCount = FoldersDataGridView.RowCount + 1
                        End If
                        FoldersDataGridView.Rows(FoldersDataGridView.RowCount - 1).Cells(0).Value = folderName.ToString
                        ' New folders start with their recurse flag off, which
                        ' StartFolderProcessing reads as IncludeSubFolders = False.
                        FoldersDataGridView.Rows(FoldersDataGridView.RowCount - 1).Cells(1).Value = NoText
                        FolderNameTextBox.Clear()
                    End If

                    ' Condition added for RemoveAll button to get enabled by default
                    ' when files are added initially into the listview

                    If FoldersDataGridView.RowCount <= 0 Then
                        RemoveAllButton.Enabled = False
                        RemoveButton.Enabled = False
                        GenerateButton.Enabled = False
                    Else
                        RemoveAllButton.Enabled = True
                        RemoveButton.Enabled = True
                        GenerateButton.Enabled = True
                    End If
                Catch ex As Exception
                    ' Any failure from listing, comparing or adding rows is reported as an invalid
                    ' folder name.
                    MessageBox.Show(InvalidFolderNameErrorText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
                FolderNameTextBox.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Predicate that matches when columnDetail is not empty and equals the text of the
    ''' DetailsListView item at _detailIndex. An empty or null value gives False. An index outside
    ''' the list throws, and the exception is logged and gives False.
    ''' </summary>
    Private Function IsCurrentDetailText(ByVal columnDetail As String) As Boolean
        Dim output As Boolean
        Try

            If Not String.IsNullOrEmpty(columnDetail) Then
                If columnDetail = DetailsListView.Items(_detailIndex).Text Then
                    output = True
                Else
                    output = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, ErrorLogFilename, MethodError, ex.Message)
        End Try
        Return output
    End Function

    ''' <summary>
    ''' Same test as IsCurrentDetailText. CollectDetailNames passes it to Array.Exists, which calls
    ''' it once for each element of MetadataHandler._specificProperties.
    ''' </summary>
    Private Function IsDetailTextMatch(ByVal columnDetail As String) As Boolean
        Dim output As Boolean
        Try

            If Not String.IsNullOrEmpty(columnDetail) Then
                If columnDetail = DetailsListView.Items(_detailIndex).Text Then
                    output = True
                Else
                    output = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, ErrorLogFilename, MethodError, ex.Message)
        End Try
        Return output
    End Function


    ''' <summary>
    ''' Rebuilds MetadataHandler._specificProperties from the DetailsListView item texts, adding
    ''' each text only when the predicate finds no existing match. It then runs the export and shows
    ''' the completion prompt. Any exception is shown with the form's caption.
    ''' </summary>
    Private Sub CollectDetailNames()
        Dim columncount As Integer
        Dim totalCount As Integer
        MetadataHandler._specificProperties = Nothing
        _currentDetailText = Nothing
        ' Initializing the variables 
        totalCount = vbEmpty
        columncount = vbEmpty
        ' ReDim Preserve on a Nothing array creates a one-element array holding Nothing.
        ' Array.Exists therefore always receives an array, and the null first slot fails the
        ' predicate's empty check.
        ReDim Preserve MetadataHandler._specificProperties(0)
        Try
            If DetailsListView.Items.Count <= 0 Then
                ' This branch runs only for an empty list, so the loop body never executes and the
                ' array stays as the single Nothing element.
                For count As Integer = 0 To DetailsListView.Items.Count - 1 Step 1
                    _currentDetailText = DetailsListView.Items(count).Text
                    If Not Array.Exists(MetadataHandler._specificProperties, AddressOf IsDetailTextMatch) Then

                        ReDim Preserve MetadataHandler._specificProperties(columncount)
                        MetadataHandler._specificProperties(columncount) = DetailsListView.Items(count).Text
                        columncount = columncount + 1
                    End If
                    _detailIndex = count + 1
                Next
            Else
                For count As Integer = 0 To DetailsListView.Items.Count - 1 Step 1
                    _currentDetailText = DetailsListView.Items(count).Text
                    If Not Array.Exists(MetadataHandler._specificProperties, AddressOf IsDetailTextMatch) Then

                        ' The first stored text overwrites slot 0 while the length stays 1. Each
                        ' later distinct text grows the array by one, so columncount 1 makes the
                        ' length 2.
                        ReDim Preserve MetadataHandler._specificProperties(columncount)
                        MetadataHandler._specificProperties(columncount) = DetailsListView.Items(count).Text
                        columncount = columncount + 1
                    End If
                    ' _detailIndex is advanced after each item. When the next item is checked, the
                    ' predicate therefore compares against that item's own text.
                    _detailIndex = count + 1
                Next

            End If

            ' The export and the prompt run only after the property list is complete, and in that
            ' order, because the prompt reports the result of the run.
            ProcessFolders()
            ShowCompletionPrompt()


        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub



    ''' <summary>
    ''' Checks the output name, format and sheet name, and starts CollectDetailNames only if every
    ''' check leaves allowExecute True. On Error Resume Next makes runtime errors continue at the
    ''' next statement with Err set, which is why the sheet lookup is judged by Err.Number.
    ''' </summary>
    Private Sub ValidateExportInputs()
        On Error Resume Next

        'Local variable declaration
        _isOperationCanceled = False
        Dim changeCase As Char = Chr(0)
        Dim allowExecute As Boolean = True

        'initializing variable with the user specified values
        FileBaseName = Trim(MetadataFileNameTextBox.Text)
        _sheetName = Trim(SheetNameTextBox.Text)

        ' A blank trimmed name equals vbNullString in VB and leads to the empty-name message
        ' below.
        If Not FileBaseName = vbNullString Then
            FileExtension2 = MetadataFileFormatCombobox.Text


            For Each changeCase In FileBaseName
                ' The codes are the ASCII characters " * / : ; < > ? \ and |. Any one of them in
                ' the base name refuses the export.
                If Asc(changeCase) = 34 Or Asc(changeCase) = 42 Or Asc(changeCase) = 47 Or Asc(changeCase) = 58 Or Asc(changeCase) = 59 Or Asc(changeCase) = 60 Or Asc(changeCase) = 62 Or Asc(changeCase) = 63 Or Asc(changeCase) = 92 Or Asc(changeCase) = 124 Then
                    allowExecute = False
                End If
            Next
            If allowExecute = True Then
                Dim sPos As Integer
                Dim strExt As String = Nothing
                Dim reply As DialogResult
                If FileBaseName.Contains(FileExtensionSeparator) = True Then
                    ' InStrRev finds the last separator, with a 1-based position. Mid then takes
                    ' the text after it, and the part before it becomes the base name.
                    sPos = InStrRev(FileBaseName, FileExtensionSeparator) 'check whether user givens file extension within metadata file name
                    strExt = Mid(FileBaseName, sPos + FileExtensionSeparator.Length)
                    ' Only a suffix matching CSVFileFormat, TextFileFormat or ExcelFile2007Format,
                    ' ignoring case, is treated as an extension. Any other suffix stays part of
                    ' the base name and the combo box format is used.
                    If strExt.ToLower = CSVFileFormat Or _
                        strExt.ToLower = TextFileFormat Or _
                        strExt.ToLower = ExcelFile2007Format Then
                        FileExtension2 = strExt.ToLower.ToString
                        ' The combo box is switched to the upper-case form of the typed extension,
                        ' so the displayed format follows the name.
                        MetadataFileFormatCombobox.SelectedItem = strExt.ToUpper.ToString
                        FileBaseName = Mid(FileBaseName, 1, sPos - 1)
                        ' If stripping the extension leaves nothing, because the name was only the
                        ' separator and an extension, the full trimmed text is used as the base
                        ' name.
                        If FileBaseName = vbNullString Then
                            FileBaseName = Trim(MetadataFileNameTextBox.Text)
                        End If
                    End If
                End If
                'checks if the metadata file already exists

                If File.Exists(Path.Combine(_outputFolder, FileBaseName & FileExtensionSeparator & FileExtension2.ToLower)) Then
                    ' For an existing Excel workbook, the overwrite question is skipped. The
                    ' sheet-name checks below then decide whether the export goes ahead.
                    If FileExtension2.ToLower <> ExcelFile2007Format Then
                        'if the metadata file already exists the user is given option to overwrite 
                        'permission explicitly.
                        reply = MessageBox.Show(OverwriteExistinMetadataFileWarningText, Product.FullName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else : reply = DialogResult.Yes
                    End If
                    If reply = DialogResult.Yes Then
                        If FileExtension2.ToLower = ExcelFile2007Format Then

                            If _sheetName = vbNullString Then
                                allowExecute = False
                                MessageBox.Show(NewSheetNameTextBoxEmptyWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                SheetNameTextBox.Focus()
                            ElseIf MetadataHandler.IsValidUserInput(_sheetName) Then
                                'gets validated for the invalid characters.
                                Err.Clear()
                                If Err.Number = vbEmpty Then
                                    ' The sheet is looked up by name in the existing workbook, so
                                    ' choosing a sheet that is already there is refused.
                                    Dim sheetExists As Boolean = OpenXmlManager.IssheetExists(Path.Combine(_outputFolder, FileBaseName & FileExtensionSeparator & FileExtension2.ToLower), _sheetName)
                                    ' If the lookup raised a runtime error, execution continued
                                    ' past it with Err set. That error is reported, logged and
                                    ' cleared, and the export is refused.
                                    If Err.Number = vbEmpty Then
                                        If sheetExists = True Then
                                            allowExecute = False
                                            SheetNameTextBox.Enabled = True
                                            SheetNameLabel.Enabled = True
                                            MessageBox.Show(DuplicateSheetNameExists1Text & _sheetName & DuplicateSheetNameExistsText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            SheetNameTextBox.Focus()
                                        End If
                                    Else
                                        allowExecute = False
                                        MessageBox.Show(UnableToValidateSheetNameWarningText & Err.Description, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, UnableToValidateSheetNameLogFilename, UnableToValidateSheetNameText, Err.Number, Err.Description)

                                        Err.Clear()
                                        SheetNameTextBox.Focus()
                                    End If
                                Else
                                    allowExecute = False
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationStartupPath, UnableToValidateSheetNameLogFilename, SheetNameValidationErrorText, Err.Number, Err.Description)

                                End If
                            Else
                                allowExecute = False
                                MessageBox.Show(NewSheetNameContainsInvalidCharsWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                SheetNameTextBox.Focus()
                            End If
                        End If
                    ElseIf reply = DialogResult.No Then
                        ' Declining the overwrite stops the export and returns focus to the
                        ' file-name box so the user can choose another name.
                        allowExecute = False
                        MetadataFileNameTextBox.Focus()
                    End If
                Else
                    ' A new file needs a sheet name only for the Excel format. The other formats
                    ' pass with no sheet checks.
                    If FileExtension2.ToLower = ExcelFile2007Format Then
                        If _sheetName = vbNullString Then
                            allowExecute = False
                            MessageBox.Show(NewSheetNameTextBoxEmptyWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            SheetNameTextBox.Focus()
                        ElseIf MetadataHandler.IsValidUserInput(_sheetName) = False Then
                            allowExecute = False
                            MessageBox.Show(NewSheetNameContainsInvalidCharsWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            SheetNameTextBox.Focus()
                        End If
                    End If
                End If

                ' Reached with True only when no check above refused the name, overwrite or sheet.
                If allowExecute = True Then
                    CollectDetailNames()
                End If
            Else
                ' This branch is reached when the base name contains one of the listed characters.
                MessageBox.Show(InvalidMetadataFilenameErrorText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                MetadataFileNameTextBox.Focus()
            End If

        Else
            MessageBox.Show(EmptyMetdataFilenameWarningText, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            MetadataFileNameTextBox.Focus()
        End If
    End Sub

#End Region

End Class
