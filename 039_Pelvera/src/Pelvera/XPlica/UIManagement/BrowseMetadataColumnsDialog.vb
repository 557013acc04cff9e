Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.UIManagement.Wizards
Namespace Pelvera.XPlica.UIManagement
Public Class BrowseMetadataColumnsDialog

    Private _metadataExtractor As New Pelvera.XPlica.Controls.ExtractMetadata
    Private _extractionCompleted As Boolean = False
    Private _columnsList As New Dictionary(Of String, String)
    Private _hasFired As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property MetadataColumns() As Dictionary(Of String, String)
        Get
            ' This returns the stored instance, so Add appends to whatever dictionary the caller
            ' set.
            Return _columnsList
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _columnsList = value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Me.ExternalFileBrowserDialog.Title = "Browse metadata table column"
            ' This clears the designer default "OpenFileDialog1" so the dialog opens with an empty
            ' name.
            Me.ExternalFileBrowserDialog.FileName = ""
            If Me.ExternalFileBrowserDialog.ShowDialog(Me) = DialogResult.Cancel Then
                ' OpenFileDialog can change the current directory, so it is reset on both the
                ' cancel and the accept path.
                Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Exit Sub
            End If
            Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
            Me.Refresh()
            ' Setting the text raises TextChanged, which loads the sheets of an .xls or .xlsx file
            ' and selects the first one. Extraction below then uses that sheet.
            txtFileName.Text = ExternalFileBrowserDialog.FileName
            ExtractMetadataTable()
            btnclear.Enabled = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            ' After a failure the clear and view buttons are both disabled until the next
            ' successful browse.
            btnclear.Enabled = False
            btnView.Enabled = False
        End Try
    End Sub

    Private Sub ExtractMetadataTable()
        Dim extractionComplete As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        GridView.LockWindowUpdate(IntPtr.Zero)
        Refresh()
        processStatusUpdater.StartProcess(Me, "Extract", Nothing)
        ' The flag is read right after StartProcess, so it only holds this run's result if the
        ' "Extract" case has finished by then.
        extractionComplete = Me._extractionCompleted
        Refresh()
        GridView.LockWindowUpdate(Handle)
        btnView.Enabled = extractionComplete
        btnclear.Enabled = True
        lvwColumnsList.Items.Clear()
        If extractionComplete Then
            ' Load columns 
            ' The list is refilled only on success. After a failed extraction it stays empty.
            For Each column As DataColumn In _metadataExtractor.ExtractedMetadataTable().Columns
                lvwColumnsList.Items.Add(column.ColumnName)
            Next
        End If
        If lvwColumnsList.Items.Count > 0 Then
            chkSelectAll.Enabled = True
        Else
            chkSelectAll.Enabled = False
        End If
        Me.Cursor = Cursors.Default
        GridView.LockWindowUpdate(IntPtr.Zero)
        Refresh()
    End Sub

    Private Sub ProcessStatusUpdater_start(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' These names must match the strings passed to StartProcess for extraction and for Add.
        Select Case e.ProcessName
            Case "Extract"
                ' $$!!$$ Behavior : To extract the columns for Metadata table
                _extractionCompleted = False
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Extracting metadata table")
                    processStatusUpdater.MarqueeStyle = True
                    'extraction
                    _extractionCompleted = _metadataExtractor.IsValidMetadataTable(txtFileName.Text.ToLower, cmbSheetList.Text.ToString, True)
                Catch ex As Exception
                    _extractionCompleted = False
                    processStatusUpdater.MarqueeStyle = False
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Warning", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case "Add"
                ' $$!!$$ Behavior : On click Add button all selected values in the listview will be added in the List.
                Try
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate("Loading metadata table", 0)
                    For Each item As ListViewItem In lvwColumnsList.CheckedItems
                        ' Dictionary.Add throws on a key already present, for example two columns
                        ' that trim to the same name, so a name already present is not added again.
                        If Not _columnsList.ContainsKey(item.Text.Trim) Then
                            _columnsList.Add(item.Text.Trim, "")
                        End If
                    Next
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("BrowseMetadataColumnsDialog", "ProcessStatusUpdater_start", ex.Message)
                Finally
                    ' Setting DialogResult closes the modal dialog with OK, even when nothing was
                    ' checked or an Add failed.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End Try
        End Select
    End Sub
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False, ProcessStartThreadUsage.BackgroundThread)

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' $$!!$$ Behavior : On click view button the extracted metadata table is shown in a viewer dialog.
        Dim fileViewer As New Dialogs.DataFileViewerDialog(False)
        fileViewer.DataTable = _metadataExtractor.ExtractedMetadataTable()
        fileViewer.ShowDialog()
        fileViewer.Dispose()
        Me.FindForm().Refresh()
    End Sub

    Private Sub btnclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.Click
        ' $$!!$$ Behavior : On click clear the txtFileName textbox with empty and the items in the listview will be deleted.
        txtFileName.Text = ""
        btnView.Enabled = False
        btnclear.Enabled = False
        cmbSheetList.Items.Clear()
        chkSelectAll.Enabled = False
        chkSelectAll.Checked = False
        lblSheetName.Enabled = False
        cmbSheetList.Enabled = False
        btnSheetSelector.Enabled = False
        lvwColumnsList.Items.Clear()
    End Sub
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        If Trim(txtFileName.Text) <> String.Empty Then
            lblSheetName.Enabled = False
            cmbSheetList.Enabled = False
            btnSheetSelector.Enabled = False
            ' Only .xls and .xlsx files get a sheet list. Any other extension clears it and leaves
            ' the sheet controls disabled.
            If (Not (txtFileName.Text.ToLower.EndsWith(".xls", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso Not (txtFileName.Text.ToLower.EndsWith(".xlsx", System.StringComparison.InvariantCultureIgnoreCase))) Then
                cmbSheetList.Items.Clear()
                Return
            End If
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cmbSheetList.Enabled = (cmbSheetList.Items.Count > 0)
            If cmbSheetList.Enabled Then
                ' A selection set in code does not raise SelectionChangeCommitted, so this does
                ' not start a second extraction.
                cmbSheetList.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub LoadSheets()
        ' $$!!$$ Behavior : Get the sheet name in the Metadata file name.
        cmbSheetList.Items.Clear()
        Try
            cmbSheetList.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray())
            If cmbSheetList.Items.Count > 0 Then
                lblSheetName.Enabled = True
                cmbSheetList.Enabled = True
                btnSheetSelector.Enabled = True
            Else
                lblSheetName.Enabled = False
                cmbSheetList.Enabled = False
                btnSheetSelector.Enabled = False
            End If
        Catch ex As Exception
            ' On failure the list stays empty and the sheet controls stay disabled as set in
            ' TextChanged.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' $$!!$$ Behavior : Check the chkSelectAll CheckBox then all the items in the listview will be checked.
        If (Not _hasFired) Then
            SetAllSelected(chkSelectAll.Checked)
        End If
    End Sub

    Private Sub SetAllSelected(ByVal Selected As Boolean)
        ' $$!!$$ Behavior : To check the value(SelectAll or unselect) of the metadata value in the listview.
        Dim i As Integer
        For i = 0 To (lvwColumnsList.Items.Count - 1)
            ' Each change raises ItemChecked, which revalidates the select-all box under the guard
            ' flag.
            lvwColumnsList.Items(i).Checked = Selected
        Next
    End Sub

    Private Sub ValidateSelectAllCheckBox()
        ' $$!!$$ Behavior : To check all the column names in the CheckBox are selected.
        If (lvwColumnsList.SelectedItems.Count > 0) Then
            Dim i As Integer
            ' The result starts from True, so it stays True only when every item is checked.
            ' With 3 of 3 items checked the result is True, and with 2 of 3 it is False.
            Dim checkall As Boolean = True
            For i = 0 To (lvwColumnsList.Items.Count - 1)
                checkall = checkall And lvwColumnsList.CheckedItems.Contains(lvwColumnsList.Items(i))
            Next
            chkSelectAll.Checked = checkall
        End If
    End Sub

    Private Sub lbcolumns_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwColumnsList.ItemChecked
        ' $$!!$$ Behavior : To validate the value of the column name in the listview item check event.
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub

    Private Sub lbcolumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwColumnsList.Click
        ' $$!!$$ Behavior : To validate the value of the column name in the listview click event.
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub
    Private Sub lbcolumns_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwColumnsList.MouseClick
        ' $$!!$$ Behavior : To validate the value of the column name in the listview mouse click event.
        _hasFired = True
        ValidateSelectAllCheckBox()
        _hasFired = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' $$!!$$ Behavior :While click the add button with empty in the txtFileName textbox then Message box was displayed.
        If String.IsNullOrEmpty(txtFileName.Text) Then
            System.Windows.Forms.MessageBox.Show("Select a metadata file", "Source file", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return
        End If
        processStatusUpdater.StartProcess(Me, "Add", Nothing)
    End Sub

    Private Sub btnContext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContext.Click
        ' $$!!$$ Behavior : To show the menu of CSV and Excel sample files.
        ContextMenuStripForFiles.Show(CType(btnContext, Control), New Point(0, btnContext.Height))
    End Sub
    Private Sub CsvToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CsvToolStripMenuItem.Click
        ' $$!!$$  Behavior : On click CsvToolStripMenuItem the sample metadata file in CSV format is shown.
        Dim sampleReader As IO.Stream = Nothing
        Try
            ' The name must match the embedded resource exactly. GetManifestResourceStream returns
            ' Nothing when it does not.
            sampleReader = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.XPlica.UIManagement.SampleFiles.CsvMetadataFileSample.CSV")
            TaskWizardManager.ShowFileStream("CsvMetadataFileSample.CSV", sampleReader)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not (sampleReader Is Nothing) Then
                ' The stream is closed as soon as ShowFileStream returns, so it must not be kept
                ' for later reading.
                sampleReader.Close()
                sampleReader.Dispose()
                sampleReader = Nothing
            End If
        End Try
    End Sub
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExcelToolStripMenuItem.Click
        ' $$!!$$  Behavior : On click ExcelToolStripMenuItem the sample metadata file in Excel format is shown.
        Dim sampleReader As IO.Stream = Nothing
        Try
            sampleReader = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pelvera.XPlica.UIManagement.SampleFiles.ExcelMetadataFileSample.XLS")
            TaskWizardManager.ShowFileStream("ExcelMetadataFileSample.XLS", sampleReader)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not (sampleReader Is Nothing) Then
                sampleReader.Close()
                sampleReader.Dispose()
                sampleReader = Nothing
            End If
        End Try
    End Sub
    Private Sub btnSheetSelector_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSheetSelector.Click
        ' $$!!$$ Behavior : Using InputBox the user can enter a sheet name.
        Dim sheetName As String = String.Empty
        ' InputBox returns an empty string on Cancel, and -1, -1 centers it on the screen.
        sheetName = InputBox("Enter sheet name", "Sheet", "", -1, -1)
        If Not String.IsNullOrEmpty(sheetName) Then
            Try

                ' $$!!$$ Behavior : To check the value is not present in the combobox, add the sheet name in the combobox control.
                If Not cmbSheetList.Items.Contains(sheetName) Then

                    ' $$!!$$ Behavior : Add the sheet name in the combobox control and gets the index value of the sheet name item.
                    Dim selectedIndex As Integer = cmbSheetList.Items.Add(sheetName)
                    ' A selection set in code does not raise SelectionChangeCommitted, so
                    ' extraction is called directly below.
                    cmbSheetList.SelectedIndex = selectedIndex
                    ExtractMetadataTable()
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "btnSheetSelector_Click", ex.Message)
            End Try
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' $$!!$$ Behavior : While click the Close button in Metadatatable columns dialog will be closed.
        Me.Close()
    End Sub
    ''' <summary>
    ''' This fires only on a user choice in the list, not when the selection is set in code.
    ''' </summary>
    Private Sub cmbSheetList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSheetList.SelectionChangeCommitted

        ' $$!!$$ Behavior: To extract metadata columns in the selected worksheet.
        ExtractMetadataTable()
    End Sub
End Class
End Namespace
