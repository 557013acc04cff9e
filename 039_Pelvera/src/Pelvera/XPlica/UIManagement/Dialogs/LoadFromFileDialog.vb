' Shows a dialog where the user picks a CSV or Excel file, and for Excel a sheet, then adds the
' first column of each row to a string list that callers read through ExtractedList. When the file
' name ends in .xls or .xlsx, the sheet panel is enabled and its combo box is filled. The Load
' button checks the selection and starts a ProcessStatusUpdater, whose ProcessStart handler reads
' the rows and reports progress. That handler signals errors through a shared flag instead of
' throwing, and the Load handler uses the flag to undo that run's additions and keep the dialog
' open.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class LoadFromFileDialog
    ''' <summary>
    ''' WithEvents ties ProcessStart to its handler; ShowProcessStatusDialog puts a new instance
    ''' here for each run, and the handler follows it.
    ''' </summary>
    Dim WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)
    Dim processindex As Integer
    Dim processcount As Integer
    Dim percentcomplete As Integer
    ''' <summary>
    ''' Each successful load appends to this list and does not replace it, so values from earlier
    ''' loads in the same dialog remain.
    ''' </summary>
    Private _extractedList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Set by the ProcessStart handler and read by the Load handler once StartProcess returns.
    ''' </summary>
    Private _loadFailed As Boolean = False
 
    Public Sub New(Optional ByVal loadUsers As Boolean = False, Optional ByVal loadPermissions As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        If loadUsers = True Then
            Me.BannerLabel.Text = "Choose Users (CSV) file and click 'Load' to add users and/or add permission to document library."
        Else
            Me.BannerLabel.Text = "Choose Permissions (CSV) file and click 'Load' to add permission for users to the selected document library."
        End If

    End Sub
    Public Property ExtractedList As List(Of String)
        Get
            Return _extractedList
        End Get
        Set(value As List(Of String))
            _extractedList = value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLoad.Click
        Try

            If String.IsNullOrEmpty(txtFileName.Text) Then
                ' A DialogResult of None keeps the form open so the user can correct the input.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                MessageBox.Show("Please select a file to load metadata values.", "Import from file...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Dim sheetname As String = ""
                If SheetNamePanel.Enabled Then
                    If cboSheetName.SelectedItem Is Nothing Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.None
                        MessageBox.Show("Please select a sheet to load metadata values.", "Import from file...", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    sheetname = cboSheetName.SelectedItem.ToString
                End If
                ' The count before this run marks where rollback starts; with 3 existing items and
                ' 5 added before a failure, RemoveRange(3, 5) leaves the first 3.
                Dim startCount As Integer = _extractedList.Count
                _loadFailed = False
                ' Index 0 is the file path and index 1 the sheet name, empty for non-Excel files;
                ' the handler reads them in that order.
                Me.ShowProcessStatusDialog(New Object() {txtFileName.Text, sheetname}, "")
                ' Cancelling does not set the flag, so rows read before a cancel stay in the list.
                If _loadFailed Then
                    _extractedList.RemoveRange(startCount, _extractedList.Count - startCount)
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    MessageBox.Show("The metadata values could not be read from the selected file.", "Import from file...", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "cmdOK_Click", ex.Message)
        End Try
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.MarqueeStyle = False
            processStatusUpdater.CanCancel = True

            processStatusUpdater.OnProcessStatusUpdate("Exporting...")
            Dim filename As String = e.ProcessStartInfo(0).ToString
            Dim metadataset As String = e.ProcessStartInfo(1).ToString

            ' The counters are reset for each run because the fields persist across loads.
            processindex = 0
            processcount = 0

            Dim extractMeta As Pelvera.XPlica.Controls.ExtractMetadata
            Try
                extractMeta = New Pelvera.XPlica.Controls.ExtractMetadata
                If extractMeta.IsValidMetadataTable(filename, metadataset, False) Then
                    ' The loop runs only when rows exist, so processcount is never zero during the
                    ' division below.
                    processcount = extractMeta.ExtractedMetadataTable.Rows.Count
                    For Each j As DataRow In extractMeta.ExtractedMetadataTable.Rows
                        ' Only the first column of each row is taken.
                        _extractedList.Add(j(0).ToString)
                        processindex += 1
                        ' Progress is the rounded share of rows done; with 4 rows, the first row
                        ' reports 25 and the last reports 100.
                        processStatusUpdater.OnProcessStatusUpdate("Extracting...", CInt(processindex / processcount * 100))
                        ' Cancel is checked after the current row is stored, so that row is kept.
                        If processStatusUpdater.IsCancelRequested Then
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                ' The exception is logged but not rethrown, so the Load handler sees the failure
                ' only through the flag.
                _loadFailed = True
                ErrorLog.ActiveErrorLogWriter.WriteToLog("processStatusUpdater_ProcessStart", "LoadFromExcelInExtractMetadata", ex.Message)
            End Try

        Catch ex As Exception
            _loadFailed = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog("processStatusUpdater_ProcessStart", "LoadFromExcelInExtractMetadata", ex.Message)
        End Try

    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.ClearControls()
    End Sub

    Private Sub ClearControls()
        Me.txtFileName.Text = ""
        Me.cmdClear.Enabled = False
        ' Clearing the text raises TextChanged, which disables the sheet panel again.
        Me.cboSheetName.Items.Clear()
    End Sub
    Private Sub LoadSheets()
        ' Clearing first means a failed read leaves the combo box empty, and the caller then
        ' disables it.
        Me.cboSheetName.Items.Clear()
        Try
            Dim Sheets As List(Of String) = FileInfoFetcher.GetSheetNames(Me.txtFileName.Text)
            Me.cboSheetName.Items.AddRange(Sheets.ToArray)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("processStatusUpdater_ProcessStart", "LoadFromExcel", ex.Message)
        End Try

    End Sub

    Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
        ' For non-Excel files the panel stays disabled, so the Load handler skips the sheet check
        ' and passes an empty sheet name.
        Me.SheetNamePanel.Enabled = False
        If Trim(Me.txtFileName.Text) <> "" Then
            ' Both endings are matched without regard to case; any other file clears old sheet
            ' names and stops here.
            If Not (Me.txtFileName.Text.ToLower.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase) OrElse Me.txtFileName.Text.ToLower.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase)) Then
                Me.cboSheetName.Items.Clear()
                Exit Sub
            End If

            Me.SheetNamePanel.Enabled = True
            Cursor.Current = Cursors.WaitCursor
            Me.LoadSheets()

            Cursor.Current = Cursors.Default


            ' The combo box is enabled only when sheets were found, and the first one is
            ' preselected so Load has a selection.
            Me.cboSheetName.Enabled = (Me.cboSheetName.Items.Count > 0)

            If cboSheetName.Enabled Then
                Me.cboSheetName.SelectedIndex = 0
            End If

        End If
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try

            ExternalMetadataFileSelectorDialog.Title = "Select a metadata definitions file"

            If ExternalMetadataFileSelectorDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                ' The file dialog can change the process's current directory, so both branches set
                ' it back to the common user data path.
                System.Environment.CurrentDirectory = Datamanagement.TaskManagerBase.CommonUserDataPath
                Exit Sub
            Else
                System.Environment.CurrentDirectory = Datamanagement.TaskManagerBase.CommonUserDataPath
                Me.Refresh()
                Me.txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
                cmdClear.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Import from file...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cmdClear.Enabled = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("processStatusUpdater_ProcessStart", "cmdBrowse_Click", ex.Message)
        End Try
    End Sub
    Private Sub ShowProcessStatusDialog(ByVal info As Object, ByVal processName As String)
        ' Each run gets a fresh updater, and the field is cleared after StartProcess returns, so
        ' an instance exists only for the length of a run.
        processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.WindowsAPICodePack)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, processName, info)
        processStatusUpdater = Nothing
    End Sub

End Class
End Namespace
