' Collects a metadata file, an Excel sheet when the file is .xls or .xlsx, date and time formats
' and an apply-all flag, and hands them back through read-only properties. Changing the file name
' fills the sheet list. Browsing, adding a sheet by name, committing a sheet choice, or showing
' the dialog with a file already set runs ExtractMetadataTable. That method starts
' processStatusUpdater, whose ProcessStart handler validates the table through the task settings'
' lookup and stores the outcome, error text and row count in fields that ExtractMetadataTable
' reads once StartProcess returns. The View button then opens a viewer over the same lookup, sized
' by the stored row count.
Imports System.Collections.Generic
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports Pelvera.XPlica.UIManagement.Wizards
Imports Pelvera.XPlica.Exporting
Imports System.Reflection


Namespace Pelvera.XPlica.UIManagement

Public Class MetadataColumnsDialog
    ''' <summary>
    ''' Passed to IsValidMetadataTable during validation and later handed to the viewer as its row
    ''' count; no other shown code writes it.
    ''' </summary>
    Private _totalRecordCount As Long = 0

    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Written only by the ProcessStart handler and read by ExtractMetadataTable right after
    ''' StartProcess returns, which is how the validation result gets back to the UI code.
    ''' </summary>
    Private _extractionCompleted As Boolean = False
    ''' <summary>
    ''' TextChanged and SelectionChangeCommitted return early while this is True; the shown code
    ''' only ever sets it to False.
    ''' </summary>
    Private _hasFired As Boolean = False
    ''' <summary>
    ''' Reset to empty at the start of each validation and filled with the exception message if
    ''' validation throws.
    ''' </summary>
    Private _extractionError As String = ""

    Public Sub New(ByVal settings As TaskSettings, ByVal metadataFileName As String, ByVal sheetName As String, ByVal dateFormat As String, ByVal timeFormat As String, ByVal applyAll As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _taskSettings = settings
        ' txtFileName must be set before the sheet is looked up, because setting it raises
        ' TextChanged, which loads the sheet list for Excel files; a sheet name not in that list
        ' gives IndexOf -1 and leaves nothing selected.
        chkApplyAll.Checked = applyAll
        txtFileName.Text = metadataFileName
        cmbSheetList.SelectedIndex = cmbSheetList.Items.IndexOf(sheetName)
        ' Blank or whitespace-only formats select the first entry, while a format missing from the
        ' list gives -1 and clears the selection; dateFormat and timeFormat must not be Nothing,
        ' since Trim is called on them.
        If (String.IsNullOrEmpty(dateFormat.Trim)) Then
            cboDateFormat.SelectedIndex = 0
        Else
            cboDateFormat.SelectedIndex = cboDateFormat.Items.IndexOf(dateFormat)
        End If
        If (String.IsNullOrEmpty(timeFormat.Trim)) Then
            cboTimeFormat.SelectedIndex = 0
        Else
            cboTimeFormat.SelectedIndex = cboTimeFormat.Items.IndexOf(timeFormat)
        End If

        _hasFired = False
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            ExternalFileBrowserDialog.Title = My.Resources.ExportExternalFileBrowsertitle

            ExternalFileBrowserDialog.FileName = ""
            Dim result As DialogResult = ExternalFileBrowserDialog.ShowDialog(Me)
            If result = System.Windows.Forms.DialogResult.Cancel Then
                ' The current directory is reset on both the cancel and the accept path, so a
                ' folder chosen in the file dialog does not persist as the working directory.
                System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath()
                Return
            End If
            System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath()
            Me.Refresh()

            ' Setting the name first lets TextChanged load and select a sheet, so
            ' ExtractMetadataTable validates against that sheet.
            txtFileName.Text = ExternalFileBrowserDialog.FileName
            ExtractMetadataTable()
            btnclear.Enabled = True
        Catch ex As Exception
            ' Any failure in browsing or validation leaves Clear and View disabled.
            MessageBox.Show(ex.Message, My.Resources.ProgramName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnclear.Enabled = False
            btnView.Enabled = False
        End Try

    End Sub

    Private Sub ExtractMetadataTable()
        Dim extractionCompleted As Boolean = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        GridView.LockWindowUpdate(IntPtr.Zero)

        Me.Refresh()
        ' The ProcessStart handler below does the validation; this method reads its result from
        ' _extractionCompleted once StartProcess returns.
        processStatusUpdater.StartProcess(Me, My.Resources.LoadMetadataTable, Nothing)
        extractionCompleted = _extractionCompleted
        Me.Refresh()
        GridView.LockWindowUpdate(Me.Handle)

        ' View is enabled only after a successful validation, while Clear is enabled either way so
        ' a bad file can be removed.
        btnView.Enabled = extractionCompleted
        btnclear.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

        ' The error text comes from the handler's catch block and is empty when validation simply
        ' returned False.
        If (Not extractionCompleted) Then
            MessageBox.Show(_extractionError, My.Resources.ProgramName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ProcessStatusUpdater_start(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName

        Select Case processName
            ' Only this process name does any work; other names fall through untouched.
            Case My.Resources.LoadMetadataTable
                    _extractionCompleted = False
                    _extractionError = ""
                    Try
                        processStatusUpdater.OnProcessStatusUpdate(My.Resources.LoadingMetadataTable)
                        processStatusUpdater.MarqueeStyle = True
                        ' The file name is lower-cased before validation, so "C:\Data\Meta.XLSX"
                        ' is checked as "c:\data\meta.xlsx", the same form btnView_Click later
                        ' stores on the lookup.
                        _extractionCompleted = _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower(), cmbSheetList.Text.ToString(), _totalRecordCount)
                    Catch ex As Exception
                        _extractionCompleted = False
                        processStatusUpdater.MarqueeStyle = False
                        _extractionError = ex.Message
                    Finally
                        ' Runs on success as well, so the marquee is always switched off when
                        ' validation ends.
                        processStatusUpdater.MarqueeStyle = False
                    End Try
            End Select
    End Sub

    ''' <summary>
    ''' Its ProcessStart event is handled by ProcessStatusUpdater_start above.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False, ProcessStartThreadUsage.ExternalThreadRequired)

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Dim dfpd As New DataFileViewerDialog

        ' The lookup gets the same lower-cased file name and sheet that validation used, so the
        ' viewer pages through the validated table, with the row count from the last validation.
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower
        _taskSettings.Lookup.SheetName = cmbSheetList.Text.ToString

        dfpd.RowCount = _totalRecordCount
        dfpd.DataFilePageReader = _taskSettings.Lookup

        dfpd.ShowDialog()
        dfpd.Dispose()
        Me.FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged, which does nothing for blank text, so the controls are
    ''' disabled here directly.
    ''' </summary>
    Private Sub btnclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.Click
        txtFileName.Text = ""
        btnView.Enabled = False
        btnclear.Enabled = False
        cmbSheetList.Items.Clear()
        lblSheetName.Enabled = False
        cmbSheetList.Enabled = False
        btnSheetSelector.Enabled = False
    End Sub


    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
         If _hasFired = True Then Return

        If Not Trim(txtFileName.Text) = "" Then

            lblSheetName.Enabled = False
            cmbSheetList.Enabled = False
            btnSheetSelector.Enabled = False
            ' Files other than .xls or .xlsx, for example "meta.csv", get an empty sheet list and
            ' keep the sheet controls disabled.
            If (Not txtFileName.Text.ToLower.EndsWith(My.Resources.ext_xls, StringComparison.InvariantCultureIgnoreCase) AndAlso Not txtFileName.Text.ToLower.EndsWith(My.Resources.ext_xlsx, StringComparison.InvariantCultureIgnoreCase)) Then
                cmbSheetList.Items.Clear()
                Return
            End If

            Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            Cursor.Current = Cursors.Default
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so choosing
            ' the first sheet here does not start a validation.
            cmbSheetList.Enabled = cmbSheetList.Items.Count > 0
            If cmbSheetList.Enabled Then
                cmbSheetList.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub LoadSheets()
        cmbSheetList.Items.Clear()
        Try
            ' On failure the error is shown and the list stays empty, so the sheet controls remain
            ' disabled as TextChanged left them.
            Dim sheets As List(Of String) = FileInfoFetcher.GetSheetNames(txtFileName.Text)
            cmbSheetList.Items.AddRange(sheets.ToArray())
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
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    Private Sub btnContext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContext.Click
        ' Drops the menu down from the bottom-left corner of the button.
        ContextMenuStripForFiles.Show(btnContext, New Point(0, btnContext.Height))
    End Sub

    Private Sub CsvToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CsvToolStripMenuItem.Click

        Dim _str As Stream = Nothing
        Try
            ' The resource name comes from a resource string; the stream is closed in Finally
            ' whether or not showing it succeeds.
            _str = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(My.Resources.AboutBox2)
            TaskWizardManager.ShowFileStream(My.Resources.Delimited_File_Format_Example, _str)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If _str IsNot Nothing Then
                _str.Close()
                _str.Dispose()
                _str = Nothing
            End If
        End Try
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click

        Dim _str As Stream = Nothing
        Try
            _str = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(My.Resources.my_resx_k)
            TaskWizardManager.ShowFileStream(My.Resources.Excel_File_Format_Example, _str)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If _str IsNot Nothing Then
                _str.Close()
                _str.Dispose()
                _str = Nothing
            End If
        End Try
    End Sub

    Private Sub btnSheetSelector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSheetSelector.Click
        Dim sheet As String = String.Empty

        sheet = InputBox(My.Resources.InputBx1, My.Resources.InputBx2)

        ' A blank entry, or a cancelled InputBox, which returns an empty string, does nothing; a
        ' name already in the list is neither added again nor validated.
        If (Not String.IsNullOrEmpty(sheet.Trim)) Then
            Try
                If cmbSheetList.Items.Contains(sheet) = False Then
                    Dim index As Integer = cmbSheetList.Items.Add(sheet)
                    cmbSheetList.SelectedIndex = index
                    ExtractMetadataTable()
                End If
            Catch ex As Exception
                ' Errors here are written to the error log instead of being shown to the user.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.AboutBox1, My.Resources.InputBx3, ex.Message)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Callers read these properties once the dialog closes; each text value is trimmed.
    ''' </summary>
    Public ReadOnly Property MetadataFileName() As String
        Get
            Return txtFileName.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property SheetName() As String
        Get
            Return cmbSheetList.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property DateFormat() As String
        Get
            Return cboDateFormat.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property TimeFormat() As String
        Get
            Return cboTimeFormat.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property ApplyAll() As Boolean
        Get
            Return chkApplyAll.Checked
        End Get
    End Property

    Private Sub MetadataColumnsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub MetadataColumnsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' A file name passed to the constructor is validated once the dialog first appears on
        ' screen.
        If (Not String.IsNullOrEmpty(MetadataFileName)) Then
            ExtractMetadataTable()
        End If
    End Sub


    Private Sub cmbSheetList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSheetList.SelectionChangeCommitted
        ' Only user-committed sheet changes reach here, and each one validates the newly chosen
        ' sheet.
        If _hasFired = True Then Return
        ExtractMetadataTable()
    End Sub
End Class
End Namespace
