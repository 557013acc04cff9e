' Lets the user pick an external metadata file, either a worksheet of an Excel workbook or a
' non-Excel file, and saves that choice on the wizard's task settings. It also saves date and time
' formats, the rule for adding new choice values, and the errors-or-warnings option. UpdateView
' copies the settings into the controls while suppressEvents is set, Update writes them back, and
' DoesPageContainValidData decides whether the wizard may move on. Each path or sheet change
' stores lastFilePath and lastSheetName and then starts the "Metadata" process, whose ProcessStart
' handler checks the file and sets hasExtractedData. The callers read hasExtractedData right after
' StartProcess returns, so the enabled state of the view button records whether the last
' extraction found data.
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Namespace App.Scheduling
Partial Friend Class MetadataFillInPage
    Inherits Controls2.WizardPageBase

    ''' <summary>
    ''' Lets the ProcessStart handler pass ShowFieldError to Control.Invoke, so the error display
    ''' runs on the thread that owns the page's handle.
    ''' </summary>
    Private Delegate Sub ShowErrorDelegate(ByVal control As Control, ByVal message As String)

    ''' <summary>
    ''' Set only in UpdateView from the wizard's Tasksettings, so every handler that reads it
    ''' assumes UpdateView has already run.
    ''' </summary>
    Dim importJob As App2.TaskSettings2
    ''' <summary>
    ''' Set through TaskType and compared only in DoesPageContainValidData, where it decides whether
    ''' a blank path is an error.
    ''' </summary>
    Dim taskTypeValue As String
    Private isLoaded As Boolean = False
    ''' <summary>
    ''' WithEvents sends its ProcessStart event to processStatusHost_ProcessStart, which is where
    ''' the "Metadata" extraction actually runs.
    ''' </summary>
    Private WithEvents processStatusHost As ProcessStatusUpdater = New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Written only by the extraction handler; the callers copy it into the view button and the
    ''' date format panel right after each StartProcess.
    ''' </summary>
    Private hasExtractedData As Boolean = False
    Private recordCount As Long = 0
    Private _SheetNames As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' While True, the batch-file and sheet handlers do nothing, so code can set those controls
    ''' without starting an extraction or clearing the path; txtFileName_TextChanged and the format
    ''' and option handlers ignore it.
    ''' </summary>
    Private suppressEvents As Boolean = False
    ''' <summary>
    ''' These two values are what the extraction handler copies into MetadataSource, so every caller
    ''' must set both before it starts the "Metadata" process.
    ''' </summary>
    Private lastFilePath As String = String.Empty
    Private lastSheetName As String = String.Empty
    ''' <summary>
    ''' Holds the path that the checkbox and sheet handlers are about to write back into
    ''' txtFileName.
    ''' </summary>
    Private pendingPath As String

    ''' <summary>
    ''' Holds the import type that validation compares against ImportFileType.Excel.
    ''' </summary>
    Public Property TaskType() As String
        Get
            Return taskTypeValue
        End Get
        Set(ByVal value As String)
            taskTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the task's metadata settings into the controls, then re-runs extraction for a saved
    ''' path when the saved column data needs it; suppressEvents stays set until the controls are
    ''' filled.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        ' Setting the checkbox and sheet combo below would otherwise run their handlers, which
        ' could blank the path or start extraction before the page has been filled.
        suppressEvents = True

        ' Stops the page from repainting until the handle is released with IntPtr.Zero, so the
        ' control changes below show up at once.
        Contracts.GridHelper.LockWindowUpdate(Me.Handle)
        importJob = DirectCast(Me.Wizard, App2.TaskWizardForm).Tasksettings

        ' The checkbox is the inverse of HasNoAuthentication, and Update writes it back inverted
        ' the same way.
        If importJob.CredentialSupport.HasNoAuthentication Then
            MigrateWithErrorsOrWaningsCheckbox.Checked = False
        Else
            MigrateWithErrorsOrWaningsCheckbox.Checked = True
        End If

        ' Only Excel imports show the batch-file panel; the branches below pick the checkbox
        ' state, the path shown and the text colour from whether a metadata path is saved, the
        ' mapping count and MetadataFileName.
        If CType(importJob, Contracts.ITaskSettings).ImportFileType = Pelvera.DocKIT.Importing.ImportFileType.Excel Then

            ' A metadata file name with no saved path leaves the box unchecked; because
            ' DataSourcePath is empty here, the text box is left empty too.
            If String.IsNullOrEmpty(importJob.MetadataSource.DataSourcePath) And Not CType(importJob, Contracts.ITaskSettings).MetadataFileName = "" Then
                pnlUseBatchAsMetadata.Visible = True
                UseBatchFileAsMetadataCheckBox.Checked = False
                txtFileName.Text = importJob.MetadataSource.DataSourcePath

            ElseIf String.IsNullOrEmpty(importJob.MetadataSource.DataSourcePath) And importJob.HasMultipleMappings And String.IsNullOrEmpty(CType(importJob, Contracts.ITaskSettings).MetadataFileName) Then
                ' With no saved path, several mappings and no file name, the batch source file is
                ' offered as the default, in gray with the box ticked.
                pnlUseBatchAsMetadata.Visible = True
                txtFileName.ForeColor = Color.Gray
                cmdBrowse.Focus()
                UseBatchFileAsMetadataCheckBox.Checked = True
                txtFileName.Text = importJob.SourceBrowseDataSource.SourcePath

            ElseIf importJob.MetadataSource.DataSourcePath <> "" And importJob.HasMultipleMappings And Not CType(importJob, Contracts.ITaskSettings).MetadataFileName = "" Then
                ' With a saved path, the box is ticked only when that path equals the batch source
                ' path, for example both "C:\in\batch.xlsx".
                pnlUseBatchAsMetadata.Visible = True
                If importJob.SourceBrowseDataSource.SourcePath = importJob.MetadataSource.DataSourcePath Then
                    UseBatchFileAsMetadataCheckBox.Checked = True
                Else
                    UseBatchFileAsMetadataCheckBox.Checked = False
                End If

                txtFileName.ForeColor = Color.Gray
                txtFileName.Text = importJob.MetadataSource.DataSourcePath
            ElseIf importJob.MetadataSource.DataSourcePath <> "" And importJob.IsSingleMapping And Not CType(importJob, Contracts.ITaskSettings).MetadataFileName = "" Then
                ' Same as the branch above for a single mapping, but the panel's visibility is
                ' left as it was and the colour follows the checkbox: gray for the batch file,
                ' black for any other file.
                If importJob.SourceBrowseDataSource.SourcePath = importJob.MetadataSource.DataSourcePath Then
                    UseBatchFileAsMetadataCheckBox.Checked = True
                    txtFileName.ForeColor = Color.Gray
                Else
                    UseBatchFileAsMetadataCheckBox.Checked = False
                    txtFileName.ForeColor = Color.Black
                End If
                txtFileName.Text = importJob.MetadataSource.DataSourcePath
            Else
                ' Every other Excel case: a path equal to the batch path or an empty path both
                ' show the batch path ticked in gray; any other path is shown unticked in black.
                pnlUseBatchAsMetadata.Visible = True
                If importJob.SourceBrowseDataSource.SourcePath = importJob.MetadataSource.DataSourcePath Then
                    txtFileName.ForeColor = Color.Gray
                    UseBatchFileAsMetadataCheckBox.Checked = True
                    txtFileName.Text = importJob.SourceBrowseDataSource.SourcePath
                ElseIf String.IsNullOrEmpty(importJob.MetadataSource.DataSourcePath) Then
                    txtFileName.ForeColor = Color.Gray
                    UseBatchFileAsMetadataCheckBox.Checked = True
                    txtFileName.Text = importJob.SourceBrowseDataSource.SourcePath
                Else
                    UseBatchFileAsMetadataCheckBox.Checked = False
                    txtFileName.ForeColor = Color.Black
                    txtFileName.Text = importJob.MetadataSource.DataSourcePath
                End If

            End If
        Else
            ' Non-Excel imports hide the panel and simply show the saved path.
            pnlUseBatchAsMetadata.Visible = False
            txtFileName.Text = importJob.MetadataSource.DataSourcePath
        End If

        ' Assigning txtFileName.Text above raised TextChanged, which for a workbook has already
        ' filled cboSheetName, so the saved sheet is chosen only when that list is not empty.
        If importJob.MetadataSource.SheetOrTableName <> "" Then
            If cboSheetName.Items.Count > 0 Then
                ' FindStringExact returns -1 when the name is absent, so a missing sheet falls
                ' back to the first entry; a match at index 0 also takes the else path and ends on
                ' the same item.
                If cboSheetName.FindStringExact(importJob.MetadataSource.SheetOrTableName) > 0 Then
                    cboSheetName.Text = importJob.MetadataSource.SheetOrTableName
                Else
                    cboSheetName.SelectedIndex = 0
                End If

            End If
        End If

        ' Date and time formats can be chosen only once a metadata path is saved.
        DateFormatPanel.Enabled = Not (String.IsNullOrEmpty(importJob.MetadataSource.DataSourcePath))

        ' Index 0 stands for "no format", matching Update, which saves an empty string whenever
        ' index 0 is selected.
        If importJob.MetadataSource.DateFormat = "" Then
            cboDateFormat.SelectedIndex = 0
        Else
            cboDateFormat.Text = importJob.MetadataSource.DateFormat
        End If

        If importJob.MetadataSource.TimeFormat = "" Then
            cboTimeFormat.SelectedIndex = 0
        Else
            cboTimeFormat.Text = importJob.MetadataSource.TimeFormat
        End If

        ' Clear is available only while a path is shown; validation later treats a disabled Clear
        ' as an invalid file.
        cmdClear.Enabled = Not String.IsNullOrEmpty(txtFileName.Text)


        Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

        ' The ProcessStart handler acts only on the name "Metadata", so it does no extraction work
        ' for any other name passed here.
        Me.processStatusHost.StartProcess(Me, My.Resources.FrameworkMessages.Extract_Metadata_Process_Name, Nothing)

        ' Any value other than the first two enum values ticks the third option, which mirrors the
        ' fallback in Update.
        If importJob.MetadataSource.AllowNewValueForChoice = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.NotAddNewValues Then
            DoNotAddNewValuesOption.Checked = True
            AddNewValuesRegardlessOption.Checked = False
            AddNewValuesOnlyFillInChoiceEnabled.Checked = False

        ElseIf importJob.MetadataSource.AllowNewValueForChoice = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.AddNewValuesRegardlessOfSomeSettings Then
            DoNotAddNewValuesOption.Checked = False
            AddNewValuesRegardlessOption.Checked = True
            AddNewValuesOnlyFillInChoiceEnabled.Checked = False
        Else
            DoNotAddNewValuesOption.Checked = False
            AddNewValuesRegardlessOption.Checked = False
            AddNewValuesOnlyFillInChoiceEnabled.Checked = True
        End If

        ' From here on, control changes run their handlers again.
        suppressEvents = False

        ' An error left on the text box, for example one set by GetSheetList while TextChanged
        ' read an unreadable workbook, skips the extraction.
        If Not (txtFileName.Text = "") And GetFieldError(txtFileName) = "" Then
            lastFilePath = Me.txtFileName.Text
            lastSheetName = Me.cboSheetName.Text
            ' Extraction runs again only when MetadataSource has no columns; otherwise the saved
            ' result counts as valid and the view button is enabled directly.
            If Not importJob.MetadataSource.HasColumn Then
                Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = hasExtractedData
            Else
                Me.cmdClear.Enabled = True
                Me.cmdViewExtractedMetadata.Enabled = True
            End If
        End If
        Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)

    End Sub

    ''' <summary>
    ''' Lets the wizard move on only when the base checks pass and the path is blank for a non-Excel
    ''' task, or a non-blank path has been extracted successfully.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData() Then
            Return False
        End If
        ' A blank path is an error only when taskTypeValue equals ImportFileType.Excel; for other
        ' task types the metadata file is optional and the page is valid.
        If Trim(txtFileName.Text) = "" Then
            If taskTypeValue = Pelvera.DocKIT.Importing.ImportFileType.Excel Then
                ShowFieldError(txtFileName, My.Resources.FrameworkMessages.Invalid_Metadata_File_Message)
            Else
                Return True
            End If
            Return False
        End If
        ' Clear is disabled after ClearExcelCSVButtons and after a failed browse, so this catches
        ' a path that was never loaded.
        If Not cmdClear.Enabled Then
            ShowFieldError(txtFileName, My.Resources.FrameworkMessages.Invalid_Metadata_File_Message)
            Return False
        End If
        ' The view button's enabled state holds the last extraction result, so a file in which
        ' DoesMetadataFileExists found nothing fails here.
        If Not cmdViewExtractedMetadata.Enabled Then
            ShowFieldError(txtFileName, My.Resources.FrameworkMessages.Invalid_Metadata_File_Message)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the controls back to MetadataSource and the credential settings, then marks the page
    ''' dirty on the wizard.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        importJob.MetadataSource.DataSourcePath = txtFileName.Text
        ' SheetNamePanel is enabled only for a workbook with at least one sheet, so non-Excel
        ' files and empty workbooks save an empty sheet name.
        If SheetNamePanel.Enabled Then
            importJob.MetadataSource.SheetOrTableName = cboSheetName.Text
        Else
            importJob.MetadataSource.SheetOrTableName = ""
        End If
        importJob.MetadataSource.UseBatchFileAsMetadata = UseBatchFileAsMetadataCheckBox.Checked
        ' The option buttons map one-to-one onto FillInFieldAppendType, with the third value as
        ' the fallback when neither of the first two is ticked.
        If DoNotAddNewValuesOption.Checked Then
            importJob.MetadataSource.AllowNewValueForChoice = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.NotAddNewValues
        ElseIf AddNewValuesRegardlessOption.Checked Then
            importJob.MetadataSource.AllowNewValueForChoice = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.AddNewValuesRegardlessOfSomeSettings
        Else
            importJob.MetadataSource.AllowNewValueForChoice = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.AddNewValuesOnlyIfFillInChoiceEnabled
        End If
        ' Index 0 is saved as an empty string so that UpdateView selects index 0 again on the next
        ' visit.
        If cboDateFormat.SelectedIndex = 0 Then
            importJob.MetadataSource.DateFormat = ""
        Else
            importJob.MetadataSource.DateFormat = cboDateFormat.Text
        End If
        If cboTimeFormat.SelectedIndex = 0 Then
            importJob.MetadataSource.TimeFormat = ""
        Else
            importJob.MetadataSource.TimeFormat = cboTimeFormat.Text
        End If
        ' Saved inverted: a ticked box stores False in HasNoAuthentication.
        importJob.CredentialSupport.HasNoAuthentication = Not MigrateWithErrorsOrWaningsCheckbox.Checked
        Me.Wizard.SetDirty(Me)
    End Sub

    ''' <summary>
    ''' Runs the "Metadata" extraction: it points MetadataSource at lastFilePath and lastSheetName,
    ''' asks the task whether that file has metadata, and stores the result in hasExtractedData; any
    ''' other process name is ignored.
    ''' </summary>
    Private Sub processStatusHost_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusHost.ProcessStart
        Dim lstrProcessName As String = e.ProcessName
        Select Case lstrProcessName
            Case "Metadata"
                hasExtractedData = False
                Try
                    processStatusHost.OnProcessStatusUpdate(My.Resources.FrameworkMessages.Extract_Metadata_Upate_Status_Label_Text)
                    processStatusHost.MarqueeStyle = True
                    ' The extraction reads the path and sheet recorded by the caller, not the text
                    ' box, so both fields must be set before StartProcess.
                    importJob.MetadataSource.DataSourcePath = lastFilePath
                    importJob.MetadataSource.SheetOrTableName = lastSheetName
                    ' hasExtractedData is reset to False before the Try, so a failure in either
                    ' call leaves it False and the view button disabled.
                    hasExtractedData = importJob.DoesMetadataFileExists
                    recordCount = importJob.GetMetaDataCount
                    cmdViewExtractedMetadata.Enabled = hasExtractedData
                    DateFormatPanel.Enabled = hasExtractedData
                    Me.cmdClear.Enabled = True
                Catch ex As Exception
                    hasExtractedData = False
                    ' Control.Invoke runs ShowFieldError on the page's UI thread, which sets the
                    ' error icon on txtFileName and shows a message box.
                    Invoke(New ShowErrorDelegate(AddressOf ShowFieldError), txtFileName, ex.Message)
                Finally
                    processStatusHost.MarqueeStyle = False
                End Try

        End Select
    End Sub

    ''' <summary>
    ''' Handles both the date and the time combo; it checks no flag, so it also runs while
    ''' UpdateView selects the saved formats.
    ''' </summary>
    Private Sub cboTimeFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectedIndexChanged, cboTimeFormat.SelectedIndexChanged
        ConfigurationChanged(True)
    End Sub

    ''' <summary>
    ''' blnImportCSVInUnicode only swaps the errors-or-warnings checkbox label; the other argument
    ''' is not read here.
    ''' </summary>
    Public Sub New(ByVal blnUseFilterNamesAsDataColumnNames As Boolean, ByVal blnImportCSVInUnicode As Boolean)
        MyBase.New()
        ' This call is required by the Windows(R) Form Designer.
        InitializeComponent()
        Me.panelmapping.Visible = True
        mappingPanel.Visible = True

        If blnImportCSVInUnicode Then
            Me.MigrateWithErrorsOrWaningsCheckbox.Text = My.Resources.FrameworkMessages.Migrate_With_Errors_Warnings_Check_Box_Label_Text
        End If

    End Sub

    Private Sub AddNewValuesRegardlessOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoNotAddNewValuesOption.CheckedChanged, AddNewValuesRegardlessOption.CheckedChanged, AddNewValuesOnlyFillInChoiceEnabled.CheckedChanged
        ConfigurationChanged(True)
    End Sub

    Private Sub CreateNewListChoiceOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ConfigurationChanged(True)
    End Sub

    Private Sub ImportAllSheetsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ConfigurationChanged(True)
    End Sub

    Private Sub MigrateWithErrorsOrWaningsCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrateWithErrorsOrWaningsCheckbox.CheckedChanged
        ConfigurationChanged(True)
    End Sub

    ''' <summary>
    ''' Checks whether the typed file holds metadata by setting MetadataFileName, lower-cased, and
    ''' MetadataSheetName, then enables the view button from that result while painting is locked.
    ''' </summary>
    Private Sub UpdateStatus()
        Cursor = Cursors.WaitCursor
        Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

        ' The empty process name matches no case in the ProcessStart handler, so this call does no
        ' extraction.
        Me.processStatusHost.StartProcess(Me, "", Nothing)
        Dim _Result As Boolean = hasExtractedData
        Try
            ' If the check throws, the result is False and the message is shown on the text box.
            importJob.MetadataFileName = txtFileName.Text.ToLower
            importJob.MetadataSheetName = cboSheetName.Text
            _Result = importJob.DoesMetadataFileExists
        Catch ex As Exception
            _Result = False
            ShowFieldError(txtFileName, ex.Message)
        End Try

        Me.Refresh()
        Contracts.GridHelper.LockWindowUpdate(Me.Handle)
        cmdViewExtractedMetadata.Enabled = _Result
        cmdClear.Enabled = True
        Cursor = Cursors.Default
        Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Shows the message twice: as the error provider icon beside the control and in a modal
    ''' message box titled with the control's form caption.
    ''' </summary>
    Protected Sub ShowFieldError(ByVal control As Control, ByVal message As String)
        ErrorProvider1.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        ErrorProvider1.SetError(control, message)
        MessageBox.Show(message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


    End Sub

    Protected Sub ClearFieldError(ByVal control As Control)
        ErrorProvider1.SetError(control, "")

    End Sub
    ''' <summary>
    ''' Returns an empty string when no error is set, which UpdateView treats as "no error".
    ''' </summary>
    Protected Function GetFieldError(ByVal control As Control) As String
        Return ErrorProvider1.GetError(control)
    End Function
    Protected Sub ClearAllErrors()
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Copies an embedded sample CSV to a file under the temp location and opens it with the
    ''' program that the shell associates with .csv files.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click

        Dim streamInput As System.IO.Stream = Nothing
        Dim outputStream As System.IO.FileStream = Nothing
        Dim inputReader As System.IO.StreamReader = Nothing
        Dim inputContent As String = Nothing
        Dim filePath As String = Nothing
        Dim fileNameFormat As String = Constants.FolderNameFormat
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            ' The timestamp formatted with Constants.FolderNameFormat gives each copy a different
            ' name.
            filePath = System.IO.Path.Combine(Contracts.AppPaths.TempDirectoryLocation, DateTime.Now.ToString(fileNameFormat))
            ' Excel tasks get the "ImportingSample.csv" resource and other tasks get
            ' "ImportingSample1.csv", each saved under its own output name.
            If CType(importJob, Contracts.ITaskSettings).ImportFileType = ImportFileType.Excel Then
                streamInput = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("ImportingSample.csv")
                If (Not streamInput Is Nothing) Then
                    If Not System.IO.Directory.Exists(filePath) Then
                        System.IO.Directory.CreateDirectory(filePath)
                    End If
                    outputStream = New System.IO.FileStream(filePath + "" + "Import_Sample_for_Excel_to_Choice.csv", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                    inputReader = New System.IO.StreamReader(streamInput)
                    inputContent = inputReader.ReadToEnd()
                    writer = New System.IO.StreamWriter(outputStream)
                    writer.Write(inputContent)
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    ' Flushed before opening, so the program that opens the file sees the whole
                    ' content.
                    Process.Start(filePath + "" + "Import_Sample_for_Excel_to_Choice.csv")
                End If
            Else
                streamInput = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("ImportingSample1.csv")
                If (Not streamInput Is Nothing) Then
                    If Not System.IO.Directory.Exists(filePath) Then
                        System.IO.Directory.CreateDirectory(filePath)
                    End If
                    outputStream = New System.IO.FileStream(filePath + "" + "Import_Sample.csv", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                    inputReader = New System.IO.StreamReader(streamInput)
                    inputContent = inputReader.ReadToEnd()
                    writer = New System.IO.StreamWriter(outputStream)
                    writer.Write(inputContent)
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    Process.Start(filePath + "" + "Import_Sample.csv")
                End If
            End If

        Catch ex As Exception
            ' Failures are only logged; the user sees no message and no file opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SaveIDXFileError, Constants.SaveIDXFileException, ex)
        Finally

            ' Runs on success and on failure; closing the writer also closes the file stream it
            ' wraps.
            If Not streamInput Is Nothing Then
                streamInput.Close()
                streamInput.Dispose()
                streamInput = Nothing
            End If

            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Copies the embedded "ImportingSample.xlsx" resource to a file under the temp location and
    ''' opens it; both branches use the same resource and differ only in the output file name.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click

        Dim streamInput As System.IO.Stream = Nothing
        Dim outputStream As System.IO.FileStream = Nothing
        Dim inputReader As System.IO.BinaryReader = Nothing
        Dim inputContent As String = Nothing
        Dim filePath As String = Nothing
        Dim fileNameFormat As String = Constants.FolderNameFormat
        Dim writer As System.IO.BinaryWriter = Nothing
        Try
            filePath = System.IO.Path.Combine(Contracts.AppPaths.TempDirectoryLocation, DateTime.Now.ToString(fileNameFormat))
            If CType(importJob, Contracts.ITaskSettings).ImportFileType = ImportFileType.Excel Then
                streamInput = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("ImportingSample.xlsx")
                If (Not streamInput Is Nothing) Then
                    If Not System.IO.Directory.Exists(filePath) Then
                        System.IO.Directory.CreateDirectory(filePath)
                    End If
                    outputStream = New System.IO.FileStream(filePath + "" + "Import_Sample_for_Excel_to_Choice.xlsx", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                    writer = New System.IO.BinaryWriter(outputStream)
                    If Not writer Is Nothing Then
                        ' A VB array bound of 4096 gives 4097 bytes; each Read returns 0 at the
                        ' end of the resource, which ends the loop.
                        Dim chunk As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer = streamInput.Read(chunk, 0, chunk.Length)
                        While bytesRead > 0
                            writer.Write(chunk, 0, bytesRead)
                            Array.Clear(chunk, 0, chunk.Length)
                            bytesRead = streamInput.Read(chunk, 0, chunk.Length)
                        End While
                    End If
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    Process.Start(filePath + "" + "Import_Sample_for_Excel_to_Choice.xlsx")

                End If
            Else
                streamInput = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("ImportingSample.xlsx")
                If (Not streamInput Is Nothing) Then
                    If Not System.IO.Directory.Exists(filePath) Then
                        System.IO.Directory.CreateDirectory(filePath)
                    End If
                    outputStream = New System.IO.FileStream(filePath + "" + "Import_Sample.xlsx", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                    writer = New System.IO.BinaryWriter(outputStream)
                    If Not writer Is Nothing Then
                        Dim chunk As Byte() = New Byte(4096) {}
                        Dim bytesRead As Integer = streamInput.Read(chunk, 0, chunk.Length)
                        While bytesRead > 0
                            writer.Write(chunk, 0, bytesRead)
                            Array.Clear(chunk, 0, chunk.Length)
                            bytesRead = streamInput.Read(chunk, 0, chunk.Length)
                        End While
                    End If
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    Process.Start(filePath + "" + "Import_Sample.xlsx")
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SaveIDXFileError, Constants.SaveIDXFileException, ex)
        Finally
            If Not streamInput Is Nothing Then
                streamInput.Close()
                streamInput.Dispose()
                streamInput = Nothing
            End If

            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick a metadata file, then runs extraction once and updates the buttons from
    ''' the result; a cancelled dialog leaves the page unchanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            Me.ClearFieldError(Me.txtFileName)
            ' The flag stays set until Finally, so setting the batch-file box at 1390 does not
            ' run its handler, which would call ClearExcelCSVButtons and blank the path just
            ' chosen. txtFileName_TextChanged does not check this flag and still runs at 1384.
            Me.suppressEvents = True
            ExternalMetadataFileSelectorDialog.Title = My.Resources.FrameworkMessages.External_Metadata_File_Command
            Dim lresult As DialogResult = ExternalMetadataFileSelectorDialog.ShowDialog
            ' Exit Sub inside Try still runs Finally, so suppressEvents is reset on cancel as
            ' well.
            If lresult = Windows.Forms.DialogResult.Cancel Then
                ' The file dialog can change the process's current directory, so it is set back to
                ' the execution folder on both paths.
                Environment.CurrentDirectory = Contracts.AppPaths.ExecutionLocation
                Exit Sub
            End If
            Environment.CurrentDirectory = Contracts.AppPaths.ExecutionLocation

            Me.Refresh()
            ' TextChanged runs here and, for a workbook, fills and selects the sheet list;
            ' suppressEvents keeps the sheet handler from starting its own extraction, so it runs
            ' only once, below.
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
            lastFilePath = Me.txtFileName.Text
            lastSheetName = Me.cboSheetName.Text
            ' Runs with the sheet that TextChanged just chose, which lastSheetName recorded on the
            ' line above.
            Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)
            Me.cmdClear.Enabled = True
            Me.cmdViewExtractedMetadata.Enabled = hasExtractedData
            ' Ticked only when the chosen file is the batch file, as TextChanged set it.
            Me.UseBatchFileAsMetadataCheckBox.Checked = (importJob.SourceBrowseDataSource.SourcePath = txtFileName.Text)
            DateFormatPanel.Enabled = hasExtractedData
            Me.ClearFieldError(Me.txtFileName)

        Catch ex As Exception
            ' On failure the page is left with Clear, view and date formats disabled, so
            ' validation rejects it until another file loads.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.FrameworkMessages.Logging_Source_Name, My.Resources.FrameworkMessages.NucleusExceptionMessage, ex.Message)
            Me.cmdClear.Enabled = False
            Me.cmdViewExtractedMetadata.Enabled = False
            Me.DateFormatPanel.Enabled = False
            Me.ClearFieldError(Me.txtFileName)
        Finally
            Me.suppressEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the sample menu just below the button, aligned to its left edge.
    ''' </summary>
    Private Sub ViewSampleMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Adds a sheet name typed by the user that the workbook's sheet list did not return, then
    ''' extracts from it.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim lstrSheetName As String = String.Empty
        lstrSheetName = InputBox(My.Resources.FrameworkMessages.Sheet_Name_Input_Box, My.Resources.FrameworkMessages.Sheet_Name_Title)
        ' An empty answer, which includes cancelling the input box, or a name already in the list
        ' adds nothing.
        If Not String.IsNullOrEmpty(lstrSheetName) And Not cboSheetName.Items.Contains(lstrSheetName) Then
            Dim lintIndex As Int32 = cboSheetName.Items.Add(lstrSheetName)
            ' Selecting the new entry raises cboSheetName_SelectedIndexChanged, which already
            ' starts extraction when events are not suppressed; the call below starts it again.
            cboSheetName.SelectedIndex = lintIndex
            lastFilePath = DirectCast(txtFileName, TextBox).Text
            lastSheetName = Me.cboSheetName.Text
            Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Re-runs extraction for the current path and sheet so the buttons reflect the file as it is
    ''' now, then opens the extracted data only if that run found any.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click

        lastFilePath = DirectCast(txtFileName, TextBox).Text
        lastSheetName = Me.cboSheetName.Text
        Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)

        Me.cmdClear.Enabled = True
        Me.cmdViewExtractedMetadata.Enabled = hasExtractedData
        DateFormatPanel.Enabled = hasExtractedData

        If (hasExtractedData = True) Then
            ' The dialog pages through the data by using the task itself as its reader, with
            ' GetMetaDataCount as the total; it is disposed after it closes.
            Dim lobjExtractedData As ActivityDialogs.ComputationDialog = New ActivityDialogs.ComputationDialog(True)
            lobjExtractedData.ShowComputation = False
            lobjExtractedData.RecordCount = importJob.GetMetaDataCount
            lobjExtractedData.PagewiseReader = importJob

            lobjExtractedData.ShowDialog()
            lobjExtractedData.Dispose()
            lobjExtractedData = Nothing
        End If

        Me.FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the file section to its empty state: no path, no sheets, buttons and date formats
    ''' disabled.
    ''' </summary>
    Private Sub ClearExcelCSVButtons()
        txtFileName.Text = ""
        ' If the box was ticked and events are not suppressed, this runs the checkbox handler,
        ' which calls this method once more; the second call stops there because the box is
        ' already unticked.
        UseBatchFileAsMetadataCheckBox.Checked = False
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        DateFormatPanel.Enabled = False
        StatusLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the path and sheets, then removes any error icon from the text box.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearExcelCSVButtons()
        Me.ClearFieldError(Me.txtFileName)
    End Sub

    Private Sub cmdColumnConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lobjFileColumns As ActivityDialogs.MetadataDetailsDialog = New ActivityDialogs.MetadataDetailsDialog(importJob)
        lobjFileColumns.ShowDialog()
    End Sub

    ''' <summary>
    ''' Ticking the box loads the batch source file as metadata and extracts it; unticking clears
    ''' the path and all the file controls. Nothing happens while suppressEvents is set.
    ''' </summary>
    Private Sub UseBatchFileAsMetadataCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckedChanged
        Try

            If Not suppressEvents Then
                If UseBatchFileAsMetadataCheckBox.Checked Then
                    pendingPath = importJob.SourceBrowseDataSource.SourcePath
                    ' With no batch source path, ticking changes nothing on the page except
                    ' reporting the configuration change.
                    If Not pendingPath = "" Then
                        txtFileName.ForeColor = System.Drawing.Color.Gray
                        txtFileName.Text = pendingPath
                        lastFilePath = DirectCast(txtFileName, TextBox).Text
                        lastSheetName = Me.cboSheetName.Text
                        Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)
                    End If

                Else
                    ' Setting the text to empty raises TextChanged, which disables the sheet panel
                    ' before ClearExcelCSVButtons resets everything else.
                    pendingPath = importJob.SourceBrowseDataSource.SourcePath
                    txtFileName.Text = ""
                    If Not suppressEvents Then
                        Me.ClearExcelCSVButtons()
                    End If
                End If
                ConfigurationChanged(True)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.FrameworkMessages.Logging_Source_Name, My.Resources.FrameworkMessages.NucleusExceptionMessage, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every edit of the path, even while suppressEvents is set: it reloads the sheet list
    ''' when the path ends in an Excel extension and keeps the batch checkbox and colour in step
    ''' with the batch source path.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Try
            SheetNamePanel.Enabled = False
            Me.ClearFieldError(Me.txtFileName)
            ConfigurationChanged(True)
            ' A blank path only leaves the sheet panel disabled; the checkbox and colour are left
            ' as they were.
            If Not (Trim(txtFileName.Text) = "") Then
                ' The extension test is case-insensitive because the text is lower-cased; any
                ' other ending counts as a non-Excel file and has no sheets.
                If Not txtFileName.Text.ToLower.EndsWith(Constants.ExcelExtension) AndAlso Not txtFileName.Text.ToLower.EndsWith(Constants.ExcelExtension97) Then
                    cboSheetName.Items.Clear()
                    'This not Excel
                    If importJob.SourceBrowseDataSource.SourcePath = txtFileName.Text Then
                        txtFileName.ForeColor = System.Drawing.Color.Gray
                        UseBatchFileAsMetadataCheckBox.Checked = True
                    Else
                        ' The untick is done with suppressEvents set, so the checkbox handler does
                        ' not blank the path just entered; the earlier flag value is restored
                        ' afterwards.
                        Dim wasSuppressed As Boolean = suppressEvents
                        suppressEvents = True
                        UseBatchFileAsMetadataCheckBox.Checked = False
                        suppressEvents = wasSuppressed
                        txtFileName.ForeColor = System.Drawing.Color.Black
                    End If

                Else
                    ' The list is read from the file on each edit that ends in an Excel extension,
                    ' so the wait cursor covers the read.
                    ParentForm.Refresh()
                    SheetNamePanel.Enabled = True
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    GetSheetList()
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    ' A workbook whose sheets could not be read leaves the list empty, so the
                    ' combo and panel stay disabled and Update saves no sheet name.
                    cboSheetName.Enabled = (cboSheetName.Items.Count > 0)
                    SheetNamePanel.Enabled = cboSheetName.Enabled
                    If cboSheetName.Enabled Then
                        ' Selecting an item raises cboSheetName_SelectedIndexChanged, which starts
                        ' extraction unless suppressEvents is set, as it is during UpdateView and
                        ' browsing.
                        If cboSheetName.FindStringExact(importJob.MetadataSource.SheetOrTableName) > 0 Then
                            cboSheetName.Text = importJob.MetadataSource.SheetOrTableName
                        Else
                            cboSheetName.SelectedIndex = 0
                        End If
                        ' Cleared only when sheets were found, so an error set by GetSheetList
                        ' stays on the text box.
                        Me.ClearFieldError(Me.txtFileName)

                    End If

                    If importJob.SourceBrowseDataSource.SourcePath = txtFileName.Text Then
                        txtFileName.ForeColor = System.Drawing.Color.Gray
                        UseBatchFileAsMetadataCheckBox.Checked = True
                    Else
                        Dim wasSuppressed As Boolean = suppressEvents
                        suppressEvents = True
                        UseBatchFileAsMetadataCheckBox.Checked = False
                        suppressEvents = wasSuppressed
                        txtFileName.ForeColor = System.Drawing.Color.Black
                    End If
                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.FrameworkMessages.Logging_Source_Name, My.Resources.FrameworkMessages.NucleusExceptionMessage, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills cboSheetName with the worksheet names read from the path in the text box.
    ''' </summary>
    Private Sub GetSheetList()
        ' Cleared before the read, so a failed read leaves the combo empty instead of holding the
        ' previous workbook's sheets.
        cboSheetName.Items.Clear()
        Try
            Dim listSheetNames As List(Of String) = Contracts.ConnectionStringBuilder.GetWorksheetNameList(txtFileName.Text)
            cboSheetName.Items.AddRange(listSheetNames.ToArray)
        Catch ex As Exception
            ShowFieldError(Me.txtFileName, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A sheet picked by the user re-extracts metadata from the current path and that sheet;
    ''' nothing runs while suppressEvents is set or the path is empty.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        Try
            If Not suppressEvents Then
                Me.ClearFieldError(Me.txtFileName)
                pendingPath = txtFileName.Text
                If Not pendingPath = "" Then
                    If pendingPath = importJob.SourceBrowseDataSource.SourcePath Then
                        txtFileName.ForeColor = System.Drawing.Color.Gray
                    Else
                        txtFileName.ForeColor = System.Drawing.Color.Black
                    End If
                    ' Writes back the same path only to re-apply the colour chosen above; gray
                    ' marks the batch source file.
                    txtFileName.Text = pendingPath
                    lastFilePath = DirectCast(txtFileName, TextBox).Text
                    lastSheetName = Me.cboSheetName.Text
                    ' Updates the buttons from hasExtractedData right after the extraction, as the
                    ' other callers do.
                    Me.processStatusHost.StartProcess(Me, "Metadata", Nothing)
                    Me.cmdClear.Enabled = True
                    Me.cmdViewExtractedMetadata.Enabled = hasExtractedData
                    DateFormatPanel.Enabled = hasExtractedData
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.FrameworkMessages.Logging_Source_Name, My.Resources.FrameworkMessages.NucleusExceptionMessage, ex.Message)
        End Try
    End Sub

    Private Sub UseBatchFileAsMetadataCheckBox_CheckStateChanged(sender As Object, e As System.EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckStateChanged

    End Sub
End Class
End Namespace
