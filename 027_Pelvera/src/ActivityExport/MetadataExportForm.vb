' A form that picks a spreadsheet or other metadata file, has the shared
' AppEnvironmentHost.MetadataFileReader extract its metadata, lists the extracted columns with
' check boxes, and keeps the chosen column names in ColumnsList. Extraction and column collection
' run as named processes through processStatusUpdater, whose ProcessStart handler switches on the
' process name. Choosing a file fills the sheet list, and selecting a sheet runs LoadMetadata. A
' Select All box and the item check events keep each other in step through a guard flag. Two menu
' items copy embedded sample files into a timestamped temp folder and open them.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports System.IO

Namespace ActivityExport
Public Class MetadataExportForm

    Private _reservedFlag1 As Boolean
    Private _reservedFlag2 As Boolean

    Private _reservedFlag3 As Boolean

    ''' <summary>
    ''' Declared WithEvents so that processStatusUpdater_ProcessStart is wired through its Handles
    ''' clause; it is built with False and SeparateThread.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False, ProcessStartThreadUsage.SeparateThread)
    ''' <summary>
    ''' Written by the extract branch of the ProcessStart handler and read by LoadMetadata right
    ''' after StartProcess returns.
    ''' </summary>
    Private _extractSucceeded As Boolean = False
    Private _recordCount As Long = 0

    ''' <summary>
    ''' Keyed by trimmed column name; the OK branch adds to it and never clears it, and ColumnsList
    ''' exposes this same instance.
    ''' </summary>
    Private _columnsList As New Collections.Generic.Dictionary(Of String, String)

    Private _reservedList1 As New Collections.Generic.List(Of String)
    Private _reservedList2 As New Collections.Generic.List(Of String)

    ''' <summary>
    ''' Set while the Select All box is being updated to match the items, so that its CheckedChanged
    ''' handler does not push that state back onto every item.
    ''' </summary>
    Private _isSyncingSelectAll As Boolean = False

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            ' The names compared here are the same resource strings passed to StartProcess in
            ' LoadMetadata and OKButton_Click.
            Case My.Resources.r1SA_Form1_074ExtractMetadataProcessName
                _extractSucceeded = False
                Try
                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.r1SA_Form1_042ExtractingMetadata)
                    processStatusUpdater.MarqueeStyle = True

                    AppEnvironmentHost.MetadataFileReader.SetFileName(txtFileName.Text)
                    AppEnvironmentHost.MetadataFileReader.SetSheetName(cboSheetName.Text)

                    _extractSucceeded = AppEnvironmentHost.MetadataFileReader.ExtractMetadata()
                    ' The record count is read even when ExtractMetadata returned False;
                    ' cmdViewExtractedMetadata_Click later hands it to the browser.
                    _recordCount = AppEnvironmentHost.MetadataFileReader.GetRecordCount()

                Catch ex As Exception
                    _extractSucceeded = False
                    ' The message box is raised through Me.Invoke so that it runs on the thread
                    ' that owns the form.
                    Me.Invoke(New Func(Of DialogResult)(Function() MessageBox.Show(ex.Message, My.Resources.r1SA_Form1_043ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)))

                Finally
                    ' Runs after success and failure alike, so the marquee never stays on.
                    processStatusUpdater.MarqueeStyle = False
                End Try
            ' Collects the checked column names into _columnsList; started from OKButton_Click.
            Case My.Resources.r1SA_Form1_048GetListOfColumns
                Try
                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.r1SA_Form1_050GettingListOfColumns)
                    processStatusUpdater.MarqueeStyle = True

                    For Each item As System.Windows.Forms.ListViewItem In lbcolumns.CheckedItems
                        ' The indexer overwrites an entry with the same trimmed name instead of
                        ' throwing, so later checked columns are still added. Duplicates can come
                        ' from two columns differing only in outer spaces, or from a second OK
                        ' click, since _columnsList is never cleared. Every key gets the same
                        ' value; only the keys carry the selection.
                        _columnsList(item.Text.Trim()) = My.Resources.r1SA_Form1_124Label2Text
                    Next

                Catch ex As Exception

                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try

        End Select

    End Sub

    Public Property ColumnsList() As Collections.Generic.Dictionary(Of String, String)
        Get
            Return _columnsList
        End Get
        Set(ByVal value As Collections.Generic.Dictionary(Of String, String))
            _columnsList = value
        End Set
    End Property

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            ExternalMetadataFileSelectorDialog.Title = My.Resources.r1SA_Form1_041ExcelSkyMetadataExtractDesignLookupFileSelection

            If ExternalMetadataFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then

                ' A file dialog can change the process's current directory, so it is reset to the
                ' application folder on both the cancel and the success path.
                Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.GetApplicationFolder()

                Exit Sub
            End If

            Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.GetApplicationFolder()

            Me.Refresh()
            ' Setting the text raises txtFileName_TextChanged, which for spreadsheet extensions
            ' loads sheet names and selects the first, and that selection runs LoadMetadata
            ' through cboSheetName_SelectedIndexChanged.
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName

            ' This extension test is case-sensitive, unlike the lowercased tests in
            ' txtFileName_TextChanged; a name without this ending also runs LoadMetadata directly.
            If Not txtFileName.Text.EndsWith(My.Resources.r1SA_Form1_115ExcelXlsxExtension) Then
                LoadMetadata()
            End If

            cmdClear.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.r1SA_Form1_043ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            cmdClear.Enabled = False
            cmdViewExtractedMetadata.Enabled = False
        End Try
    End Sub

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click

        ContextMenuStrip1.Show(ViewSampleMetadataButton, New System.Drawing.Point(0, ViewSampleMetadataButton.Height))

    End Sub

    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim sheetName As String = String.Empty

        sheetName = InputBox(My.Resources.r1SA_Form1_109SheetName, My.Resources.r1SA_Form1_110SheetNameFound)

        ' Both operands of And are evaluated; the name is added only when it is non-empty and not
        ' already listed.
        If Not (String.IsNullOrEmpty(sheetName)) And Not cboSheetName.Items.Contains(sheetName) Then
            Dim newIndex As Integer = cboSheetName.Items.Add(sheetName)
            ' Selecting the new entry raises SelectedIndexChanged, which already calls
            ' LoadMetadata before the call below.
            cboSheetName.SelectedIndex = newIndex

            LoadMetadata()
        End If

    End Sub

    ''' <summary>
    ''' Runs the extract process, then rebuilds the column list from the reader's metadata table,
    ''' but only when the extraction reported success; a failure keeps the old list and disables
    ''' View.
    ''' </summary>
    Private Sub LoadMetadata()
        Dim succeeded As Boolean = False


        Me.Cursor = Cursors.WaitCursor

        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)

        Me.Refresh()

        processStatusUpdater.StartProcess(Me, My.Resources.r1SA_Form1_074ExtractMetadataProcessName, Nothing)

        ' Copied only after StartProcess returns, so the flag must already be set by the handler
        ' at that point.
        succeeded = _extractSucceeded
        Me.Refresh()

        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(Me.Handle)

        cmdViewExtractedMetadata.Enabled = succeeded
        cmdClear.Enabled = True

        If succeeded Then

            ' The list is cleared before Select All is unchecked, so the unchecking has no items
            ' to walk.
            lbcolumns.Items.Clear()

            chkSelectAll.Checked = False

            For Each dcol As DataColumn In AppEnvironmentHost.MetadataFileReader.GetMetadataTable().Columns
                lbcolumns.Items.Add(dcol.ColumnName)
            Next
        End If
        Me.Cursor = Cursors.Default

        AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)

        Me.Refresh()
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        ' Disabled first so that empty and non-spreadsheet names leave the sheet panel off.
        SheetNamePanel.Enabled = False

        If Trim(txtFileName.Text) = "" Then
            Exit Sub
        End If

        If Not txtFileName.Text.ToLower().EndsWith(My.Resources.r1SA_Form1_114ExcelXlsExtension) AndAlso Not txtFileName.Text.ToLower().EndsWith(My.Resources.r1SA_Form1_115ExcelXlsxExtension) Then
            ' Non-spreadsheet names drop any sheet names left from a previous file.
            cboSheetName.Items.Clear()
            Exit Sub
        End If

        SheetNamePanel.Enabled = True

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        LoadSheetNames()
        Windows.Forms.Cursor.Current = Cursors.Default

        ' If LoadSheetNames failed or found no sheets, the empty combo box stays disabled and no
        ' sheet is selected.
        cboSheetName.Enabled = (cboSheetName.Items.Count > 0)


        If cboSheetName.Enabled Then
            ' Setting index 0 raises SelectedIndexChanged and so starts a metadata load for the
            ' first sheet.
            cboSheetName.SelectedIndex = 0
        End If

    End Sub

    Private Sub ClearForm()

        ' Clearing the text raises txtFileName_TextChanged, which disables the sheet panel and
        ' exits on the empty name.
        Me.txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        StatusLabel.Text = ""
        ' Unchecking Select All while items are still listed unchecks every item through
        ' chkSelectAll_CheckedChanged before the list is cleared.
        chkSelectAll.Checked = False
        lbcolumns.Items.Clear()

    End Sub

    Private Sub LoadSheetNames()

        cboSheetName.Items.Clear()

        Try
            ' Errors from reading sheet names are shown and leave the combo box empty.
            cboSheetName.Items.AddRange(AppEnvironmentHost.MetadataFileReader.GetSheetNames(Me.txtFileName.Text).ToArray())

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        ' Only the record count is passed in; the browser is disposed once its modal dialog
        ' closes.
        Dim browser As New SharePointConnection.MetadataBrowserForm(True, True)

        browser.RecordCount = _recordCount

        browser.ShowDialog()
        browser.Dispose()
        browser = Nothing

        Me.FindForm().Refresh()

    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearForm()
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' The chosen columns reach _columnsList only through the ProcessStart handler's column
        ' branch.
        processStatusUpdater.StartProcess(Me, My.Resources.r1SA_Form1_048GetListOfColumns, Nothing)
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Acts only on user changes; when the item handlers sync the box, the flag is set and the
        ' items are left alone.
        If _isSyncingSelectAll = False Then
            SetAllItemsChecked(chkSelectAll.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Each assignment raises ItemChecked, which re-syncs Select All; checking 3 items sets it
    ''' False after 1 of 3 and True after 3 of 3, ending consistent.
    ''' </summary>
    Private Sub SetAllItemsChecked(ByVal isChecked As Boolean)
        For index As Integer = 0 To lbcolumns.Items.Count - 1
            lbcolumns.Items(index).Checked = isChecked
        Next
    End Sub

    Private Sub CSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim fileContent As String
        Dim resourceStream As Stream = Nothing
        Dim outputStream As FileStream = Nothing

        Dim reader As StreamReader = Nothing
        fileContent = Nothing

        Dim targetFolder As String = Nothing

        Dim dateFormat As String = My.Resources.r1SA_Form1_113DateFormatMMDDYYYYThhmmss

        Dim writer As StreamWriter

        Try

            ' The folder is named from the current time with the resource date format, under the
            ' temp folder from CredentialLookup.
            targetFolder = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.GetTempFolder(), System.DateTime.Now.ToString(dateFormat))

            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.r1SA_Form1_111BatchControlDatesTabbedespecials)

            ' A missing manifest resource yields Nothing here, and the method then writes and
            ' opens nothing, without an error.
            If Not resourceStream Is Nothing Then

                If Not System.IO.Directory.Exists(targetFolder) Then
                    System.IO.Directory.CreateDirectory(targetFolder)
                End If

                ' The path is joined by plain concatenation, so any separator has to come from the
                ' file-name resource.
                outputStream = New FileStream(targetFolder + My.Resources.r1SA_Form1_112SampleMetadataDateSpecialcsv, FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)

                reader = New StreamReader(resourceStream)

                fileContent = reader.ReadToEnd()

                writer = New StreamWriter(outputStream)
                writer.Write(fileContent)

                If Not writer Is Nothing Then
                    writer.Flush()
                End If

                ' Opens the written file with whatever program the shell associates with it.
                System.Diagnostics.Process.Start(targetFolder + My.Resources.r1SA_Form1_112SampleMetadataDateSpecialcsv)
            End If
        Catch ex As Exception
            ' Failures are logged only; the user sees no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.r1SA_Form1_070ErrorSource, My.Resources.r1SA_Form1_009ErrorTitle, ex)
        Finally
            If Not resourceStream Is Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If

            ' Closing the writer also closes outputStream underneath it.
            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Copies the embedded workbook byte for byte instead of as text, so binary content is kept
    ''' intact.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim fileContent As String
        Dim resourceStream As Stream = Nothing
        Dim outputStream As FileStream = Nothing

        Dim reader As BinaryReader = Nothing
        fileContent = Nothing

        Dim targetFolder As String = Nothing

        Dim dateFormat As String = My.Resources.r1SA_Form1_113DateFormatMMDDYYYYThhmmss

        Dim writer As BinaryWriter

        Try

            targetFolder = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.GetTempFolder(), System.DateTime.Now.ToString(dateFormat))

            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(My.Resources.r1SA_Form1_117BatchControlDatesGeneralExcel)

            If Not resourceStream Is Nothing Then

                If Not System.IO.Directory.Exists(targetFolder) Then
                    System.IO.Directory.CreateDirectory(targetFolder)
                End If

                outputStream = New FileStream(targetFolder + My.Resources.r1SA_Form1_118SampleMetadataDateSpecialxlsx, FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)

                writer = New BinaryWriter(outputStream)

                If Not writer Is Nothing Then


                    ' VB array bounds are inclusive, so this buffer holds 4097 bytes.
                    Dim buffer() As Byte = New Byte(4096) {}
                    Dim bytesRead As Integer = resourceStream.Read(buffer, 0, buffer.Length)

                    ' Writes exactly the count each Read returned; a 10,000-byte resource is read
                    ' as 4097, 4097 and 1806 bytes, then 0 ends the loop.
                    While bytesRead > 0
                        writer.Write(buffer, 0, bytesRead)
                        Array.Clear(buffer, 0, buffer.Length)
                        bytesRead = resourceStream.Read(buffer, 0, buffer.Length)
                    End While


                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If

                    System.Diagnostics.Process.Start(targetFolder + My.Resources.r1SA_Form1_118SampleMetadataDateSpecialxlsx)
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.r1SA_Form1_070ErrorSource, My.Resources.r1SA_Form1_009ErrorTitle, ex)
        Finally
            If Not resourceStream Is Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If

            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If

        End Try
    End Sub

    Private Sub UpdateSelectAllState()
        ' An empty list gives 0 = 0 and so checks the box, while 2 of 3 checked unchecks it
        ' without touching the items.
        chkSelectAll.Checked = IIf(lbcolumns.Items.Count = lbcolumns.CheckedItems.Count, True, False)
    End Sub

    Private Sub lbcolumns_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lbcolumns.ItemChecked
        ' The flag brackets the update so the resulting CheckedChanged does not re-apply the state
        ' to all items.
        _isSyncingSelectAll = True
        UpdateSelectAllState()
        _isSyncingSelectAll = False
    End Sub

    Private Sub lbcolumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbcolumns.Click
        ' Same guarded sync as in lbcolumns_ItemChecked, run on a click as well.
        _isSyncingSelectAll = True
        UpdateSelectAllState()
        _isSyncingSelectAll = False
    End Sub

    Private Sub lbcolumns_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbcolumns.MouseClick
        ' Same guarded sync again, run on a mouse click as well.
        _isSyncingSelectAll = True
        UpdateSelectAllState()
        _isSyncingSelectAll = False
    End Sub

    Private Delegate Sub ErrorMessageHandler(ByVal textBoxObject As Control, ByVal errorMessage As String)

    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        ' Every sheet selection, whether from the user, txtFileName_TextChanged or
        ' HiddenSheetButton_Click, triggers a full metadata load.
        LoadMetadata()
    End Sub

End Class
End Namespace
