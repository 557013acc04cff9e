' Lets the user pick a metadata file, and a sheet for Excel files, then copies two columns from it
' into the DataTable the caller passed in. Choosing or typing a file name fills the sheet list. OK
' hands the path and sheet to a ProcessStatusUpdater, and that updater's ProcessStart handler
' reads the file through FileInfoFetcher and appends the rows. The canLoadUsers flag picks the
' column pair to copy: user name with user list reference, or content type with list reference.
' IsGridDirty tells the caller whether a copy loop ran to the end.
Imports System.IO
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.DMS
Imports System.Data
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS.AllList
Imports Pelvera.Windows.Application

Namespace Pelvera.Dockit.UIManagement.Dialogs
Partial Public Class LoadFromFileDialog
    ''' <summary>
    ''' The WithEvents field is what ties processStatusUpdater_ProcessStart to the updater, so each
    ''' instance assigned to it in ShowProcessStatusDialog gets that handler.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Both counters are reset at each process start, and processcount then takes the number of
    ''' rows read from the file.
    ''' </summary>
    Private processindex As Integer
    Private processcount As Integer
    Private percentcomplete As Integer
    Dim _canLoadUser As Boolean = False
    Dim _isDirty As Boolean = False
    ''' <summary>
    ''' Replaced in the constructor by the caller's table, so rows are added straight to it. Rows
    ''' are filled by position, so the table needs at least two columns.
    ''' </summary>
    Dim _table As New DataTable

    Public Sub New(ByVal table As DataTable, ByVal canLoadUsers As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _table = table
        _canLoadUser = canLoadUsers

        ' The banner and the later column check both follow the same flag, so the text shown
        ' matches the columns that will be copied.
        If canLoadUsers Then
            BannerLabel.Text = Resources.LoadFromMetaDataDialogLabelMsg
        Else
            BannerLabel.Text = Resources.LoadFromMetaDataDialogLabelMsgContentTypes
        End If


    End Sub
    ''' <summary>
    ''' Becomes True once a copy loop finishes, even if some rows in it failed and were only logged.
    ''' </summary>
    Public ReadOnly Property IsGridDirty As Boolean
        Get
            Return _isDirty
        End Get
    End Property
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim sheetName As String = ""
            ' The panel is enabled only for .xlsx or .xls names, so other files pass an empty
            ' sheet name. If the panel is enabled but nothing is selected, SelectedItem is Nothing
            ' and the Catch below handles it.
            If (SheetNamePanel.Enabled) Then
                sheetName = cboSheetName.SelectedItem.ToString()
            End If
            ' Path goes at index 0 and sheet at index 1, the positions the ProcessStart handler
            ' reads back.
            ShowProcessStatusDialog(New Object() {txtFileName.Text, sheetName}, "")
        Catch ex As Exception
            ' Setting DialogResult.None keeps the dialog open after the error.
            DialogResult = DialogResult.None
            MessageBox.Show(ex.Message, Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            ' Shows a determinate, cancellable progress display instead of a marquee.
            processStatusUpdater.MarqueeStyle = False
            processStatusUpdater.CanCancel = True
            processStatusUpdater.OnProcessStatusUpdate(Resources.FetchingDetailsFromMetadataMessage)
            Dim path As String = e.ProcessStartInfo(0).ToString()
            Dim sheetName As String = e.ProcessStartInfo(1).ToString()
            processindex = 0
            processcount = 0
            Try
                ' If the file is not a valid metadata table, nothing is copied and no message is
                ' shown.
                If FileInfoFetcher.IsValidMetadataTable(path, sheetName, False) Then
                    ' Reads from record 0 for TotalReordCount records, so the whole file comes in
                    ' as one page.
                    FileInfoFetcher.ReadMetadataFileAsPage(0, CInt(FileInfoFetcher.TotalReordCount))
                    processcount = FileInfoFetcher.ExtractedMetadataTable().Rows.Count
                    If _canLoadUser = True Then

                        ' Both user columns must be present; otherwise the user is told the
                        ' mapping is not valid and the table is left untouched.
                        If FileInfoFetcher.ExtractedMetadataTable().Columns.Contains(Resources.UserNameColumn) AndAlso FileInfoFetcher.ExtractedMetadataTable().Columns.Contains(Resources.UserListsByRefColumn) Then
                            'get allowed users only
                            Try
                                Dim allowedUserDetails As DataView = FileInfoFetcher.ExtractedMetadataTable().DefaultView
                                ' ToTable with distinct False keeps duplicates and projects just
                                ' the two named columns in this order, so index 0 is the user name
                                ' and index 1 the list reference.
                                For Each metadataRow As DataRow In allowedUserDetails.ToTable(False, Resources.UserNameColumn, Resources.UserListsByRefColumn).Rows
                                    ' A failing row is logged and skipped, and the loop carries on
                                    ' with the rest.
                                    Try
                                        Dim row = _table.NewRow
                                        row(0) = metadataRow(0)
                                        row(1) = metadataRow(1)
                                        _table.Rows.Add(row)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DocumentTypeLogSource, Resources.ArgumentError, Resources.UserDetailsMapping, ex.Message)
                                    End Try
                                Next
                                _isDirty = True
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DocumentTypeLogSource, Resources.ArgumentError, Resources.ExceptionMUPopulatingCompositeColumns, ex.Message)
                            End Try
                        Else
                            MessageBox.Show(Resources.MappingUsersNotValid, Resources.DocitTitle)
                        End If
                    Else

                        ' Same flow as the user branch, using the content type and list reference
                        ' columns.
                        If FileInfoFetcher.ExtractedMetadataTable().Columns.Contains(Resources.ContentTypeColumn) AndAlso FileInfoFetcher.ExtractedMetadataTable().Columns.Contains(Resources.ListsByRefColumn) Then
                            Try
                                Dim contentTypeDetails As DataView = FileInfoFetcher.ExtractedMetadataTable().DefaultView
                                For Each metadataRow As DataRow In contentTypeDetails.ToTable(False, Resources.ContentTypeColumn, Resources.ListsByRefColumn).Rows
                                    Try
                                        Dim row = _table.NewRow
                                        row(0) = metadataRow(0)
                                        row(1) = metadataRow(1)
                                        _table.Rows.Add(row)
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DocumentTypeLogSource, Resources.ArgumentError, Resources.ContentTypeMapping, ex.Message)
                                    End Try
                                Next
                                _isDirty = True
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DocumentTypeLogSource, Resources.ArgumentError, Resources.ContentTypeMapping, ex.Message)
                            End Try
                        Else
                            MessageBox.Show(Resources.ContentTypeMappingNotValid, Resources.DocitTitle)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DocumentTypeLogSource, Resources.ArgumentError, ex.Message)
                ' Keeps the dialog open after a read failure, with the error shown to the user.
                DialogResult = DialogResult.None
                MessageBox.Show(ex.Message, Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearControls()
    End Sub

    ''' <summary>
    ''' Setting the text to empty raises TextChanged, which also disables the sheet panel.
    ''' </summary>
    Private Sub ClearControls()
        txtFileName.Text = ""
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
    End Sub

    Private Sub LoadSheets()
        cboSheetName.Items.Clear()
        Try
            ' If reading sheet names fails, the message is shown and the list stays empty, so the
            ' caller then disables the combo.
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        ' A blank or whitespace name leaves the panel disabled and does not clear the sheet list.
        If Trim(txtFileName.Text) <> "" Then
            ' The lowered name is compared, so the extension check ignores the case the user
            ' typed.
            If txtFileName.Text.ToLower.EndsWith(Resources.xlsx_extension) OrElse txtFileName.Text.ToLower.EndsWith(Resources.xls_extension) Then
                SheetNamePanel.Enabled = True
                Cursor.Current = Cursors.WaitCursor
                LoadSheets()
                Cursor.Current = Cursors.Default
                cboSheetName.Enabled = cboSheetName.Items.Count > 0
                If cboSheetName.Enabled Then
                    ' The first sheet is preselected so that OK finds a non-Nothing SelectedItem.
                    cboSheetName.SelectedIndex = 0
                End If
            Else
                cboSheetName.Items.Clear()
            End If
        End If
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            ExternalMetadataFileSelectorDialog.Title = Resources.MetadataFileSelectorDialog

            If ExternalMetadataFileSelectorDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                ' The working directory is reset whether the user cancels or picks a file.
                Environment.CurrentDirectory = TaskManager.CommonUserDataPath
                Exit Sub
            End If

            Environment.CurrentDirectory = TaskManager.CommonUserDataPath
            Me.Refresh()

            ' Setting Text raises TextChanged, which loads the sheet names for Excel files.
            txtFileName.Text = ExternalMetadataFileSelectorDialog.FileName
            cmdClear.Enabled = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, Resources.ErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Error)
            cmdClear.Enabled = False
        End Try
    End Sub

    Private Delegate Function AddItem(ByVal item As ListViewItem) As ListViewItem
    Private Sub ShowProcessStatusDialog(ByVal info As Object, ByVal processName As String)

        ' Runs on the current thread, and assigning it to the WithEvents field connects the
        ' ProcessStart handler to this new instance.
        processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.CurrentThread)

        Me.Refresh()
        ' info is the array built in cmdOK_Click.
        processStatusUpdater.StartProcess(Me, processName, info)
        ' Clearing the field detaches the handler from this instance once StartProcess returns.
        processStatusUpdater = Nothing


    End Sub

End Class
End Namespace
