' A wizard page that lets the user pick a CSV or XLSX metadata file and a sheet in it, checks the
' choice by having the task's pagewise reader initialize against it, and records what to do with
' the file after import. UpdateView loads the path, sheet and move settings from the task's reader
' into the controls, Update writes them back, and DoesPageContainValidData accepts the page only
' after a file was taken in and the last extraction succeeded. Every extraction goes through
' processStatusUpdater.StartProcess with the name FetchmetadataSamples, whose handler reads
' NewFilePath and NewSheet, so those two fields are set just before each call, and it leaves its
' outcome in _Success and _RecordCount for the caller to read afterwards. The sheet combo handler
' does nothing while inViewUpdate is set, which cmdBrowse_Click holds for its whole run.
Imports WizardFramework
Imports ImportModel
Imports Win = Pelvera.Windows.Application
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.Importing

Namespace App.Filters
Partial Class ExcelMetadataPage
    Inherits WizardPageBase
#Region "Private / Protected / Friend Variables"
    Public Property TaskType As String
        Get
            Return _TaskType
        End Get
        Set(ByVal value As String)
            _TaskType = value
        End Set
    End Property
    Private _TaskType As String
    ''' <summary>
    ''' Path and sheet handed to the StartProcess handler; each caller copies them from the controls
    ''' right before starting FetchmetadataSamples.
    ''' </summary>
    Private NewFilePath As String = String.Empty
    Private NewSheet As String = String.Empty

#End Region

    Public Sub New(ByVal isNewTask As Boolean, ByVal taskName As String)
        InitializeComponent()
        Me.PageTitle = ""
        Me.Name = "MetadataPathControl"
        Me.PageDescription = ""
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged

        Dim trimmedPath As String

        ' Any edit of the path invalidates the last extraction, so viewing stays disabled until a
        ' later fetch succeeds.
        ResetIcon(txtFileName)
        SetDirty(True)
        cmdViewExtractedMetadata.Enabled = False

        trimmedPath = Trim(txtFileName.Text)
        ' Blank or whitespace-only text returns and leaves the sheet list as it was; other
        ' extensions clear it and lock sheet selection. The extension test is case-insensitive but
        ' runs on the untrimmed text, so "DATA.XLSX" passes while "data.csv " with a trailing
        ' space does not.
        If trimmedPath = "" Then
            Return
        ElseIf txtFileName.Text.ToLower.EndsWith(".csv") = False _
        AndAlso txtFileName.Text.ToLower.EndsWith(".xlsx") = False Then
            cboSheetName.Items.Clear()
            DisableHiddenSheetSelection()
            Return
        End If

        ' The form is repainted before the wait cursor is shown because reading the sheet names
        ' may block.
        Me.ParentForm.Refresh()
        Cursor.Current = Cursors.WaitCursor
        InitializeHiddenSheetSelection()
        Cursor.Current = Cursors.Default
        ' When reading failed or found no sheets, selection stays disabled and the error icon set
        ' while reading remains on the path box.
        If cboSheetName.Items.Count > 0 Then
            ' FindStringExact is a case-insensitive whole-name match. No match (-1) goes to the
            ' Else branch, which selects the first item.
            If cboSheetName.FindStringExact(_PagewiseReader.ContentSettings.ContentSheetName) >= 0 Then
                cboSheetName.Text = _PagewiseReader.ContentSettings.ContentSheetName
            Else
                cboSheetName.SelectedIndex = 0
            End If
            ' Clears any icon left by the reading step now that sheet names were found.
            ResetIcon(txtFileName)
            EnableHiddenSheetSelection()
        End If
    End Sub

    Private Sub cboSheetName_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
        SetDirty(True)
        ResetIcon(txtFileName)
        ' SelectionChangeCommitted comes only from a user choice; a new sheet means the reader
        ' must be initialized again for that sheet.
        If inViewUpdate = False Then

            Try
                cmdClear.Enabled = True
                NewFilePath = txtFileName.Text
                NewSheet = cboSheetName.Text
                ' The outcome is read from _Success directly after StartProcess returns.
                processStatusUpdater.StartProcess(Me, "FetchmetadataSamples", Nothing)
                cmdClear.Enabled = True
                cmdViewExtractedMetadata.Enabled = _Success
            Catch ex As Exception
                Win.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("MetadataPathControl", "cboSheetName_SelectionChangeCommitted", ex.Message)
            End Try

        End If
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        Try
            inViewUpdate = True
            ExternalMetadataFileSelectorDialog.Title = "Please select the metadata file"
            Dim selectedOption As DialogResult = ExternalMetadataFileSelectorDialog.ShowDialog
            ' On cancel the working directory, which the file dialog can change, is set back to
            ' the installation path before leaving; Finally still clears inViewUpdate.
            If selectedOption = Windows.Forms.DialogResult.Cancel Then
                Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.GetInstallationPath()
                Exit Sub
            End If
            SetDirty(True)
            Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.GetInstallationPath()
            ResetIcon(txtFileName)
            Me.Refresh()
            ' Setting the text fires txtFileName_TextChanged, which reloads the sheet list and
            ' picks a sheet before NewSheet is captured below.
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
            NewFilePath = txtFileName.Text
            NewSheet = cboSheetName.Text
            processStatusUpdater.StartProcess(Me, "FetchmetadataSamples", Nothing)
            SetDirty(True)
            cmdClear.Enabled = True
            cmdViewExtractedMetadata.Enabled = _Success
        Catch ex As Exception
            Win.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("MetadataPathControl", "cmdBrowse_Click", ex.Message)
            cmdClear.Enabled = False
            cmdViewExtractedMetadata.Enabled = False
            ' The error icon is set through Invoke with the SetTooltip delegate, and both buttons
            ' are disabled so validation rejects the page.
            Invoke(New SetTooltip(AddressOf Me.SetIcon), txtFileName, ex.Message)
        Finally
            inViewUpdate = False
        End Try

    End Sub

    ''' <summary>
    ''' Extraction runs again so the browser form gets a reader and record count for the current
    ''' file and sheet; the form is shown modally and disposed after it closes.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        NewFilePath = txtFileName.Text
        NewSheet = cboSheetName.Text
        processStatusUpdater.StartProcess(Me, "FetchmetadataSamples", Nothing)
        Dim metadataView As New SharePointConnection.MetadataBrowserForm(False)
        metadataView.RecordCount = _RecordCount
        metadataView.PagewiseReader = _PagewiseReader
        metadataView.ShowDialog()
        metadataView.Dispose()
        metadataView = Nothing
        Me.FindForm.Refresh()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearStoredCredential()
        SetDirty(True)
    End Sub

    ''' <summary>
    ''' Resets the file selection: emptying the path also fires TextChanged, and disabling cmdClear
    ''' makes DoesPageContainValidData reject the page until a new file is taken in.
    ''' </summary>
    Private Sub ClearStoredCredential()
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False

        cboSheetName.Items.Clear()
        DisableHiddenSheetSelection()
    End Sub

#Region "Update View and Update process "

    '~~>Update the view
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        ' Window redraw is locked while the controls are filled from the reader and released once
        ' the sheet is set.
        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(Me.Handle)
        ' TaskItem must implement IImportTaskSource; otherwise CType throws InvalidCastException.
        _PagewiseReader = CType(TaskItem, IImportTaskSource).Tasksettings
        txtFileName.Text = _PagewiseReader.ContentSource.ContentPath
        _SharepointLocationDefinition = _PagewiseReader.SharepointLocationDefinition.Provider
        ' The stored sheet is restored only when the list already has names; setting
        ' txtFileName.Text above fires TextChanged, which fills the list when the path changes and
        ' ends in .csv or .xlsx.
        If _PagewiseReader.ContentSource.ContentSheetName <> "" Then
            If cboSheetName.Items.Count > 0 Then
                If cboSheetName.FindStringExact(_PagewiseReader.ContentSource.ContentSheetName) >= 0 Then
                    cboSheetName.Text = _PagewiseReader.ContentSource.ContentSheetName
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                EnableHiddenSheetSelection()
            End If
        End If
        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)

        ' ''~~>>To show the metadata path
        If txtFileName.Text <> "" Then
            NewFilePath = txtFileName.Text
            NewSheet = cboSheetName.Text
            processStatusUpdater.StartProcess(Me, "FetchmetadataSamples", Nothing)
            cmdClear.Enabled = True
            cmdViewExtractedMetadata.Enabled = _Success
        End If

        ' ''~~>Assigning the value to the Package properties Move Option
        MoveMetadataFiles = CBool(_PagewiseReader.MoveOption.MoveFilePost)

        ' ''~~>Assigning the value to the Package properties Delete the file if it already exists in the move location
        MoveFileExists = _PagewiseReader.MoveOption.DeleteIfExists

        ' The target file name is taken from the reader and written back unchanged in Update; no
        ' control on this page edits it.
        MoveFilename = _PagewiseReader.MoveOption.TargetFileName

        ' ''~~>Assigning the value to the Package properties Target Location
        MoveLocation = _PagewiseReader.MoveOption.TargetLocation

        ' ''~~>Assigning the value to the Package properties Move metadata files in target location and develop path variables
        SaveMoveMetadataOption = _PagewiseReader.MoveOption.MoveFilePost

        ' CBool turns a zero MoveFilePost into no move. Options are stored one above the combo
        ' index, so a stored value of 2 selects index 1; Update reverses this with index + 1.
        If MoveMetadataFiles = True Then
            MoveYes.Checked = True
            cboFileOption.SelectedIndex = CInt(SaveMoveMetadataOption) - 1
        Else
            MoveNo.Checked = True
            cboFileOption.SelectedIndex = 0
        End If
        txtTargetLocation.Text = MoveLocation
        DeleteTheFileAlreadyExistsCheckbox.Checked = MoveFileExists

        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)

        ' Filling the controls fired change handlers that set the dirty flag; clearing it last
        ' makes a freshly loaded page start clean.
        SetDirty(False)
    End Sub

    '~~>Check the field values in the view
    Public Overrides Function DoesPageContainValidData() As Boolean
        If MyBase.DoesPageContainValidData = False Then Return False

        If Trim(txtFileName.Text) = "" Then
            SetIcon(txtFileName, "Please select a metadata file")
            Return False
        End If

        ' The two button states serve as state flags: clear is enabled once a file was taken in,
        ' view only after the last extraction succeeded, so a failed read blocks the wizard.
        If cmdClear.Enabled = False Then
            SetIcon(txtFileName, "Please select a metadata file")
            Return False
        End If

        If cmdViewExtractedMetadata.Enabled = False Then
            SetIcon(txtFileName, "Please select a metadata file")
            Return False
        End If

        Return True
    End Function

    '~~>Commit to the package
    Public Overrides Sub Update()
        MyBase.Update()

        _PagewiseReader.ContentSource.ContentPath = txtFileName.Text
        ' The sheet is saved only while selection is enabled and the list has names; otherwise the
        ' reader keeps its previous sheet.
        If cboSheetName.Enabled And cboSheetName.Items.Count > 0 Then
            _PagewiseReader.ContentSource.ContentSheetName = cboSheetName.Text
        End If


        ' ''~~> Storing the variable value of the controls
        MoveMetadataFiles = MoveYes.Checked

        If MoveMetadataFiles = True Then
            ' Combo index 0 maps to option value 1, so index 2 stores 3.
            SaveMoveMetadataOption = CType(cboFileOption.SelectedIndex + 1, FileMoveConstants.MoveOptions)
            MoveLocation = txtTargetLocation.Text
            MoveFileExists = DeleteTheFileAlreadyExistsCheckbox.Checked
        Else
            ' When not moving, the option is None, the location reverts to the default move
            ' location, and DeleteIfExists is forced True whatever the checkbox shows.
            SaveMoveMetadataOption = FileMoveConstants.MoveOptions.None
            MoveLocation = AppEnvironmentHost.CredentialLookup.GetDefaultMoveLocation()
            MoveFileExists = True
        End If

        _PagewiseReader.MoveOption.MoveFilePost = SaveMoveMetadataOption
        _PagewiseReader.MoveOption.TargetLocation = MoveLocation
        _PagewiseReader.MoveOption.TargetFileName = MoveFilename
        _PagewiseReader.MoveOption.DeleteIfExists = MoveFileExists
        ' Marks the task item dirty with this page as the source of the change.
        TaskItem.SetDirty(Me)
    End Sub
#End Region

#Region "Hidden Sheet selection handling methods"

    ''' <summary>
    ''' Rebuilds the sheet list from the file; on any read error the list stays empty and the
    ''' message becomes the path box's error icon.
    ''' </summary>
    Private Sub InitializeHiddenSheetSelection()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(AppEnvironmentHost.MetadataFileReader.GetSheetNames(txtFileName.Text).ToArray())
        Catch ex As Exception
            SetIcon(txtFileName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The same extraction as the other callers, wrapped in cursor and redraw handling: redraw is
    ''' unlocked so the progress display can paint, locked while the buttons change, then released
    ''' and the page repainted.
    ''' </summary>
    Private Sub FetchMetadataSamples()
        Dim success As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
        NewFilePath = txtFileName.Text
        NewSheet = cboSheetName.Text
        processStatusUpdater.StartProcess(Me, "FetchmetadataSamples", Nothing)
        success = _Success
        Me.Refresh()
        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(Me.Handle)
        cmdViewExtractedMetadata.Enabled = success
        cmdClear.Enabled = True
        Me.Cursor = Cursors.Default
        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
    End Sub

    Private Sub HiddenSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim sheetName As String = String.Empty
        ' InputBox returns an empty string on Cancel, which the test below rejects.
        sheetName = InputBox("Enter your new sheetname", "New sheet")
        ' Items.Contains compares with string equality, which is case-sensitive, so "Sheet1" and
        ' "sheet1" can both be listed.
        If Not String.IsNullOrEmpty(sheetName) And Not cboSheetName.Items.Contains(sheetName) Then
            Dim i As Integer = cboSheetName.Items.Add(sheetName)
            ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so the
            ' extraction is started explicitly.
            cboSheetName.SelectedIndex = i
            FetchMetadataSamples()
        End If

    End Sub

    ''' <summary>
    ''' The label, the combo and the button for typing a sheet name are switched together;
    ''' EnableHiddenSheetSelection and DisableHiddenSheetSelection keep them in step.
    ''' </summary>
    Private Sub EnableHiddenSheetSelection()
        lblSheetName.Enabled = True
        cboSheetName.Enabled = True
        HiddenSheetButton.Enabled = True
    End Sub

    Private Sub DisableHiddenSheetSelection()
        lblSheetName.Enabled = False
        cboSheetName.Enabled = False
        HiddenSheetButton.Enabled = False
    End Sub
#End Region

#Region "Move option related properties and methods"

    ''' <summary>
    ''' Move settings mirrored between the reader's MoveOption and the controls; UpdateView fills
    ''' them from the reader and Update rebuilds them from the controls.
    ''' </summary>
    Private MoveFileExists As Boolean = False
    Private MoveFilename As String = String.Empty
    Private MoveMetadataFiles As Boolean = False
    Private MoveLocation As String = ""
    Private SaveMoveMetadataOption As FileMoveConstants.MoveOptions = FileMoveConstants.MoveOptions.MetadataFile

    Private Sub MoveYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveYes.CheckedChanged
        ' Only the panel's enabled state changes here; the values themselves are read in Update.
        MovePanel.Enabled = True
        SetDirty(True)
    End Sub

    Private Sub MoveNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveNo.CheckedChanged
        MovePanel.Enabled = False
        SetDirty(True)
    End Sub

    Private Sub FolderBrowserButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click

        ' The dialog opens at the current target; on cancel the text is kept but the page is still
        ' marked dirty.
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        If (MoveFolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK) Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
        SetDirty(True)
    End Sub

    Private Sub cboFileOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFileOption.SelectedIndexChanged
        SetDirty(True)
    End Sub

    Private Sub txtTargetLocation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetLocation.TextChanged
        SetDirty(True)
    End Sub

    Private Sub DeleteTheFileAlreadyExistsCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTheFileAlreadyExistsCheckbox.CheckedChanged
        SetDirty(True)
    End Sub

#End Region

#Region "Hyperlink configuration"

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Drops the menu just below the button, at point (0, Height) relative to its top-left
        ' corner.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New System.Drawing.Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Copies the embedded sample CSV to a path built from a timestamp folder under the current
    ''' directory, then opens it with the shell's default program. The folder name follows
    ''' yyyyMMddTHHmmss: four-digit year down to seconds, with a literal T between date and time.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim objStream As System.IO.Stream = Nothing
        Dim objFileStream As System.IO.FileStream = Nothing
        Dim objStreamReader As System.IO.StreamReader = Nothing
        Dim myString As String = Nothing
        Dim foldername As String = Nothing
        Dim ch As String = "yyyyMMddTHHmmss"
        Dim objStreamWriter As System.IO.StreamWriter = Nothing
        Try
            foldername = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.GetCurrentDirectory(), Date.Now.ToString(ch))
            objStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.DocKIT.UIManagement.MappingMetadata.csv")
            ' When the resource is absent nothing is created and nothing is logged.
            If objStream IsNot Nothing Then
                If Not System.IO.Directory.Exists(foldername) Then
                    System.IO.Directory.CreateDirectory(foldername)
                End If
                objFileStream = New System.IO.FileStream(foldername & ".\MappingMetadata.csv", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                objStreamReader = New System.IO.StreamReader(objStream)

                ' The whole resource is read as text and written through a StreamWriter; the Flush
                ' has to run before Process.Start so the file holds the content when the program
                ' opens it.
                myString = objStreamReader.ReadToEnd

                objStreamWriter = New System.IO.StreamWriter(objFileStream)
                objStreamWriter.Write(myString)
                If Not objStreamWriter Is Nothing Then
                    objStreamWriter.Flush()
                End If

                System.Diagnostics.Process.Start(foldername & ".\MappingMetadata.csv")
            End If
        Catch ex As Exception
            Win.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSVToolStripMenuItem_Click", "Error: Cannot launch the sample import file.", ex)
        Finally
            If objStream IsNot Nothing Then
                objStream.Close()
                objStream.Dispose()
                objStream = Nothing
            End If
            ' Closing the writer also closes objFileStream.
            If Not objStreamWriter Is Nothing Then
                objStreamWriter.Flush()
                objStreamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The binary counterpart of the CSV handler: the embedded XLSX is copied in chunks so its
    ''' bytes pass through unchanged.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim objStream As System.IO.Stream = Nothing
        Dim objFileStream As System.IO.FileStream = Nothing
        Dim objStreamReader As System.IO.BinaryReader = Nothing
        Dim myString As String = Nothing
        Dim foldername As String = Nothing
        Dim ch As String = "yyyyMMddTHHmmss"

        Dim buf() As Byte
        Dim readcount As Integer
        Dim writer As System.IO.BinaryWriter = Nothing
        Try
            foldername = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.GetCurrentDirectory(), Date.Now.ToString(ch))
            objStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.DocKIT.UIManagement.MappingMetadata.xlsx")
            If objStream IsNot Nothing Then
                If Not System.IO.Directory.Exists(foldername) Then
                    System.IO.Directory.CreateDirectory(foldername)
                End If
                objFileStream = New System.IO.FileStream(foldername & ".\MappingMetadata.xlsx", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
                writer = New System.IO.BinaryWriter(objFileStream)

                If Not writer Is Nothing Then
                    ' ReDim buf(4096) gives 4097 bytes, indexes 0 to 4096. Each Read returns how
                    ' many it filled and 0 ends the loop; a 10,000-byte resource read in full
                    ' chunks takes 4097, 4097 and 1806, then a read returning 0.
                    ReDim buf(4096)
                    readcount = objStream.Read(buf, 0, buf.Length)

                    While readcount > 0
                        writer.Write(buf, 0, readcount)
                        Array.Clear(buf, 0, buf.Length)
                        readcount = objStream.Read(buf, 0, buf.Length)
                    End While
                End If
                If Not writer Is Nothing Then
                    writer.Flush()
                End If
                System.Diagnostics.Process.Start(foldername & ".\MappingMetadata.xlsx")
            End If
        Catch ex As Exception
            Win.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CSVToolStripMenuItem_Click", "Error: Cannot launch the sample import file.", ex)
        Finally
            If objStream IsNot Nothing Then
                objStream.Close()
                objStream.Dispose()
                objStream = Nothing
            End If

            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub

#End Region

#Region "Process Status Updater and Control points"

    Private inViewUpdate As Boolean = False
    ''' <summary>
    ''' Its ProcessStart event is handled by StartProcess below.
    ''' </summary>
    Private WithEvents processStatusUpdater As Win.UI.ProcessStatusUpdater = New Win.UI.ProcessStatusUpdater(False, CType(1, Win.UI.ProcessStartThreadUsage))
    Private _PagewiseReader As IPagewiseReader
    Private _SharepointLocationDefinition As StsProvider
    ''' <summary>
    ''' Outcome of the most recent extraction; every caller reads these right after StartProcess.
    ''' </summary>
    Private _Success As Boolean = False
    Private _RecordCount As Long = 0

    Private Sub StartProcess(ByVal sender As Object, ByVal e As Win.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim strMessage As String = String.Empty
        ' Only FetchmetadataSamples is handled; any other process name does nothing.
        Select Case e.ProcessName
            Case "FetchmetadataSamples"
                ' Reset first so an exception can never leave a success from an earlier run.
                _Success = False

                Try
                    processStatusUpdater.OnProcessStatusUpdate("Extracting metadata from the file specified...")
                    processStatusUpdater.MarqueeStyle = True
                    ' The reader takes the captured path and sheet, not the controls, so it sees
                    ' the values fixed when the run was asked for.
                    _PagewiseReader.ContentFileName = NewFilePath
                    _PagewiseReader.ContentSheetName = NewSheet
                    ' InitializeForImport's return becomes the success flag; TotalSourceCount is
                    ' read only when it doesn't throw.
                    _Success = _PagewiseReader.InitializeForImport()
                    _RecordCount = _PagewiseReader.TotalSourceCount
                Catch ex As Exception
                    strMessage = ex.Message
                    _Success = False
                End Try

                If _Success = False Then
                    ' Invoke runs SetIcon on the control's UI thread; a False return with no
                    ' exception shows an empty message.
                    Invoke(New SetTooltip(AddressOf Me.SetIcon), txtFileName, strMessage)
                End If
                ' The marquee stops after success and after failure alike, because the catch keeps
                ' exceptions from leaving the handler.
                processStatusUpdater.MarqueeStyle = False

        End Select
    End Sub


#End Region

End Class
End Namespace
