' Implements a form that loads an external metadata file (.xlsx or .csv) and lists its columns as
' checkable items, so the user can pick favourite columns. The user browses to a file, sheet names
' are loaded, and the selected sheet is validated through the shared FileInfoFetcher; on success
' the list shows its column names. Extraction and saving are started through a
' ProcessStatusUpdater whose ProcessStart handler picks the work by process name. The checked
' names go into ColumnsList for the caller. The Select All box and the item check marks keep each
' other in step, using the _hasFired flag to stop them from triggering each other.
Imports Pelvera.DMS
Imports Pelvera.Windows.Application.Logging
Imports System.IO
Imports Pelvera.Windows.Application.UI
Namespace Pelvera.Dockit.UIManagement
Public Class BrowseFavouriteColumnsDialog
    Inherits System.Windows.Forms.Form
    Dim fileproperty As Boolean
    Dim advfileproperty As Boolean
    Private Delegate Sub SetErrorCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)
    ''' <summary>
    ''' Created with BackgroundThread usage, so the ProcessStart handler below reaches the UI
    ''' through Invoke. The strings passed to StartProcess must match the Case labels in that
    ''' handler exactly, or nothing runs.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False, ProcessStartThreadUsage.BackgroundThread)
    ''' <summary>
    ''' Written by the ProcessStart handler and read by ExtractMetadataFile right after
    ''' StartProcess, which then decides whether columns are listed and View is enabled.
    ''' </summary>
    Dim _extractionCompleted As Boolean = False
    ''' <summary>
    ''' Filled from FileInfoFetcher after each extraction and passed to the metadata viewer as its
    ''' record count.
    ''' </summary>
    Dim _totalRecordCount As Long = 0
    ''' <summary>
    ''' The dictionary is not emptied before a save, so keys from an earlier save, or from a
    ''' dictionary assigned through ColumnsList, stay in it.
    ''' </summary>
    Private _columnsList As New Dictionary(Of String, String)
    Private _fileProperties As New List(Of String)
    Private _advfileProperties As New List(Of String)
    Private _overwritefileproperty As Boolean
#Region "Process Status Updater Handling"

    ''' <summary>
    ''' The method that handles process status update.
    ''' </summary>
    ''' <param name="sender">processStatusUpdater Object</param>
    ''' <param name="e">Event arguments containing information about the process status and other related information.</param>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' Any other process name falls through and does nothing.
        Select Case e.ProcessName
            Case "Extracting metadata file"
                _extractionCompleted = False
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Extracting metadata file")

                    processStatusUpdater.MarqueeStyle = True
                    ' FileInfoFetcher holds shared state, so the file and sheet must be set before
                    ' IsValidMetadataTable and TotalReordCount are read.
                    FileInfoFetcher.MetadataFile = txtFileName.Text
                    FileInfoFetcher.MetaddataSheetName = cboSheetName.Text
                    _extractionCompleted = FileInfoFetcher.IsValidMetadataTable()
                    _totalRecordCount = FileInfoFetcher.TotalReordCount
                Catch ex As Exception
                    _extractionCompleted = False
                    ' A failed check leaves the flag False, so no columns are listed and View
                    ' stays disabled.
                    Invoke(Function() MessageBox.Show(ex.Message, "Browse External Metadata File", MessageBoxButtons.OK, MessageBoxIcon.Error))
                Finally
                    ' The marquee is reset whether validation succeeded or threw.
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case "Saving favourite columns"
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Saving favourite columns")
                    processStatusUpdater.MarqueeStyle = True
                    For Each li As ListViewItem In lbcolumns.CheckedItems
                        ' Keys are trimmed item texts and values are always empty. Repeated texts
                        ' share one key, and any other error is shown by the Catch.
                        _columnsList(li.Text.Trim()) = ""
                    Next
                Catch ex As Exception
                    Invoke(Function() MessageBox.Show(ex.Message, "Browse External Metadata File", MessageBoxButtons.OK, MessageBoxIcon.Error))
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select

    End Sub

#End Region
    ''' <summary>
    ''' Returns the same dictionary instance that the save step fills, so a caller keeping a
    ''' reference sees later saves. The setter replaces the target of future saves.
    ''' </summary>
    Public Property ColumnsList() As Dictionary(Of String, String)
        Get
            Return _columnsList
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _columnsList = value
        End Set
    End Property

    ''' <summary>
    ''' Setting txtFileName.Text raises TextChanged, which loads the sheet names and selects the
    ''' first one. That selection triggers extraction through SelectedIndexChanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(sender As System.Object, e As System.EventArgs) Handles cmdBrowse.Click
        Try
            ExternalMetadataFileSelectorDialog.Title = "Browse External Metadata File"

            ' The current directory is restored on both cancel and accept, because the file dialog
            ' can change it.
            If ExternalMetadataFileSelectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Environment.CurrentDirectory = TaskManager.CommonUserDataPath
                Exit Sub
            End If
            Environment.CurrentDirectory = TaskManager.CommonUserDataPath
            Refresh()

            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName

            ' For "data.xlsx" this extracts again after the sheet selection has already done so.
            ' For "data.csv" only the sheet-selection path runs.
            If Not txtFileName.Text.EndsWith(".csv") Then
                ExtractMetadataFile()
            End If
            cmdClear.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Browse External Metadata File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' After an error, both Clear and View stay disabled until a later browse or extraction
            ' enables them.
            cmdClear.Enabled = False
            cmdViewExtractedMetadata.Enabled = False
        End Try
    End Sub
    Private Sub ViewSampleMetadataButton_Click(sender As System.Object, e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Opens the sample menu just below the button, with Y equal to the button's height. Its
        ' CSV and Excel items are handled further down.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub
    Private Sub HiddenSheetButton_Click(sender As System.Object, e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim HiddenSheet As String = String.Empty
        ' InputBox returns an empty string on Cancel, which the check below rejects.
        HiddenSheet = InputBox("Enter the sheetname:", "Browse External Metadata File")
        ' Only a non-empty name that is not already listed is added. Setting SelectedIndex raises
        ' SelectedIndexChanged, which extracts, and the call below extracts again for the same
        ' sheet.
        If (Not String.IsNullOrEmpty(HiddenSheet)) And (Not cboSheetName.Items.Contains(HiddenSheet)) Then
            Dim selectedIndex As Integer = cboSheetName.Items.Add(HiddenSheet)
            cboSheetName.SelectedIndex = selectedIndex
            ExtractMetadataFile()
        End If
    End Sub
    Private Sub ExtractMetadataFile()
        Dim extractionCompleted As Boolean = False
        Me.Cursor = Cursors.WaitCursor

        ' Passes IntPtr.Zero around the extraction, the form's Handle while the list is rebuilt,
        ' and IntPtr.Zero again at the end.
        GridView.LockWindowUpdate(IntPtr.Zero)
        Refresh()

        processStatusUpdater.StartProcess(Me, "Extracting metadata file", Nothing)

        ' The result is copied from the field that the "Extracting metadata file" case of the
        ' handler sets.
        extractionCompleted = _extractionCompleted

        Refresh()
        GridView.LockWindowUpdate(Handle)

        ' View is enabled only after a successful check, while Clear is always enabled. On failure
        ' the column list stays empty.
        cmdViewExtractedMetadata.Enabled = extractionCompleted
        cmdClear.Enabled = True
        ' Select All is unchecked after the list is cleared. Its CheckedChanged then calls
        ' SetAllSelected(False) over an empty list, which changes nothing.
        lbcolumns.Items.Clear()
        chkSelectAll.Checked = False
        If extractionCompleted Then
            ' Each column of the extracted table becomes one unchecked item named after the
            ' column.
            For Each __column As DataColumn In FileInfoFetcher.ExtractedMetadataTable().Columns
                lbcolumns.Items.Add(__column.ColumnName)
            Next
        End If

        Me.Cursor = Cursors.Default

        GridView.LockWindowUpdate(IntPtr.Zero)
        Refresh()
    End Sub
    Private Sub txtFileName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFileName.TextChanged
        ' The sheet panel stays disabled for blank text and for extensions other than .xlsx or
        ' .csv. The check ignores case, so "Book.XLSX" is accepted.
        SheetNamePanel.Enabled = False

        If Not Trim(txtFileName.Text) = "" Then
            If Not txtFileName.Text.ToLower.EndsWith(".xlsx") AndAlso Not txtFileName.Text.ToLower.EndsWith(".csv") Then
                ' For an unsupported extension the old sheet names are dropped, so no stale sheet
                ' can be extracted.
                cboSheetName.Items.Clear()
                Exit Sub
            End If

            SheetNamePanel.Enabled = True
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            System.Windows.Forms.Cursor.Current = Cursors.Default

            ' If LoadSheets failed or found no sheets, the combo is disabled. Otherwise selecting
            ' index 0 raises SelectedIndexChanged and extracts the first sheet.
            cboSheetName.Enabled = cboSheetName.Items.Count > 0
            If cboSheetName.Enabled Then
                cboSheetName.SelectedIndex = 0
            End If

        End If

    End Sub
    ''' <summary>
    ''' Emptying txtFileName raises TextChanged, which disables the sheet panel. Unchecking Select
    ''' All before the list is cleared unchecks any remaining items first.
    ''' </summary>
    Private Sub ClearControls()

        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        StatusLabel.Text = ""
        chkSelectAll.Checked = False
        lbcolumns.Items.Clear()
    End Sub

    ''' <summary>
    ''' On an error the message is shown and the list stays empty, which later disables the sheet
    ''' combo.
    ''' </summary>
    Private Sub LoadSheets()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub cmdViewExtractedMetadata_Click(sender As System.Object, e As System.EventArgs) Handles cmdViewExtractedMetadata.Click


        ' The form is disposed by Using as soon as the modal viewer closes.
        Using metadataFormInstance As New Dialogs.ShowMetadataForm(True, True)
            metadataFormInstance.RecordCount = _totalRecordCount
            metadataFormInstance.ShowDialog()
        End Using
        FindForm().Refresh()
    End Sub
    Private Sub cmdClear_Click(sender As System.Object, e As System.EventArgs) Handles cmdClear.Click
        ClearControls()
    End Sub
    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click


        ' Copies the checked column names into ColumnsList through the "Saving favourite columns"
        ' case of the handler.
        processStatusUpdater.StartProcess(Me, "Saving favourite columns", Nothing)

    End Sub
    Private Sub chkSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' While a list event is recomputing the box, its change must not check or uncheck every
        ' item. For example, with three items all checked, unchecking one sets the box to False,
        ' this returns early, and the other two stay checked.
        If _hasFired Then Return
        SetAllSelected(chkSelectAll.Checked)
    End Sub

    ''' <summary>
    ''' Each Checked change raises ItemChecked, which recomputes the box under the guard. When
    ''' checking 3 items, the box reads False after items 1 and 2 and True after item 3.
    ''' </summary>
    Private Sub SetAllSelected(Selected As Boolean)
        For i As Integer = 0 To lbcolumns.Items.Count - 1 Step 1
            lbcolumns.Items(i).Checked = Selected
        Next
    End Sub

    Private Sub CSVToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim csvFileStream As Stream = Nothing
        Dim csvWriterFileStream As FileStream = Nothing
        Dim csvStreamReader As StreamReader
        Dim csvData As String = Nothing
        Dim csvWriter As StreamWriter = Nothing
        Dim strPath As String = Nothing
        Dim _extension As String = ".csv"

        Try

            ' A new GUID-named folder per click, so each copy gets its own path and does not
            ' replace an earlier one.
            strPath = IO.Path.Combine(TaskManager.TempFolderPath, Guid.NewGuid().ToString())
            ' If the embedded resource is not found, the stream is Nothing and the click does
            ' nothing.
            csvFileStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.UIManagement.SampleExternalMetadataFile.csv")
            If csvFileStream IsNot Nothing Then
                If System.IO.Directory.Exists(strPath) = False Then
                    System.IO.Directory.CreateDirectory(strPath)
                End If
                csvWriterFileStream = New FileStream(strPath + "\SampleExternalFile.csv", FileMode.Create, FileAccess.ReadWrite)
                csvStreamReader = New StreamReader(csvFileStream)
                csvData = csvStreamReader.ReadToEnd()
                csvWriter = New StreamWriter(csvWriterFileStream)
                csvWriter.Write(csvData)
                If csvWriter IsNot Nothing Then csvWriter.Flush()
                ' The copy is flushed before being opened with the program Windows associates with
                ' .csv.
                System.Diagnostics.Process.Start(strPath + "\SampleExternalFile.csv")
            End If
        Catch ex As Exception
            ' Errors are only logged; the user sees no message.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Dockit.Visualbasic", "Browse External Metadata File", ex)
        Finally
            ' Closing the writer also closes the FileStream under it.
            If csvFileStream IsNot Nothing Then
                csvFileStream.Close()
                csvFileStream.Dispose()
                csvFileStream = Nothing
            End If
            If csvWriter IsNot Nothing Then
                csvWriter.Flush()
                csvWriter.Close()
            End If
        End Try
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExcelToolStripMenuItem.Click

        Dim excelFileStream As Stream = Nothing
        Dim excelWriterFileStream As FileStream = Nothing
        Dim excelWriter As BinaryWriter = Nothing
        Dim strDownloadPath As String = Nothing
        Dim _extension As String = ".csv"

        Try

            strDownloadPath = IO.Path.Combine(TaskManager.TempFolderPath, Guid.NewGuid().ToString())
            excelFileStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.UIManagement.SampleExternalMetadataFile.xlsx")
            If excelFileStream IsNot Nothing Then
                If System.IO.Directory.Exists(strDownloadPath) = False Then
                    System.IO.Directory.CreateDirectory(strDownloadPath)
                End If
                excelWriterFileStream = New FileStream(strDownloadPath + "\SampleExternalFile.xlsx", FileMode.Create, FileAccess.ReadWrite)
                excelWriter = New BinaryWriter(excelWriterFileStream)
                If excelWriter IsNot Nothing Then
                    ' The buffer holds 4097 bytes (0 To 4096). Each pass writes only the length
                    ' actually read, and the loop ends when Read returns 0.
                    Dim bytes As Byte() = New Byte(0 To 4096) {}
                    Dim length As Integer = excelFileStream.Read(bytes, 0, bytes.Length)
                    While (length > 0)
                        excelWriter.Write(bytes, 0, length)
                        Array.Clear(bytes, 0, bytes.Length)
                        length = excelFileStream.Read(bytes, 0, bytes.Length)
                    End While
                    If excelWriter IsNot Nothing Then excelWriter.Flush()
                    ' Opens the copied workbook with the program Windows associates with .xlsx.
                    System.Diagnostics.Process.Start(strDownloadPath + "\SampleExternalFile.xlsx")
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Dockit.Visualbasic", "Browse External Metadata File", ex)
        Finally
            If excelFileStream IsNot Nothing Then
                excelFileStream.Close()
                excelFileStream.Dispose()
                excelFileStream = Nothing
            End If
            If excelWriter IsNot Nothing Then
                excelWriter.Flush()
                excelWriter.Close()
            End If
        End Try
    End Sub
    Private Sub ValidateSelectAllCheckBox()
        ' Checked only when every item is checked. With an empty list both counts are 0, so the
        ' box becomes checked.
        chkSelectAll.Checked = IIf(lbcolumns.Items.Count = lbcolumns.CheckedItems.Count, True, False)
    End Sub

    ''' <summary>
    ''' Set only while a list event updates Select All, so chkSelectAll_CheckedChanged skips
    ''' SetAllSelected during that update.
    ''' </summary>
    Private _hasFired As Boolean = False
    Private Sub lbcolumns_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lbcolumns.ItemChecked
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub
    ''' <summary>
    ''' Click and MouseClick also resync the box.
    ''' </summary>
    Private Sub lbcolumns_Click(sender As Object, e As EventArgs) Handles lbcolumns.Click
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub

    Private Sub lbcolumns_MouseClick(sender As Object, e As MouseEventArgs) Handles lbcolumns.MouseClick
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub

    Private Sub cboSheetName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSheetName.SelectedIndexChanged
        ' Every change of the selected sheet runs a full extraction and rebuilds the column list,
        ' dropping any check marks.
        ExtractMetadataFile()
    End Sub
End Class
End Namespace
