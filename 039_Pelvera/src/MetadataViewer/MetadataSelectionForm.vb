' Shows the rows of a report DataTable in a checkbox grid and writes the rows the user picks to a
' delimited report file. Control runs through the progress reporter's StatusChanged handler. Any
' status text other than CopyMoveCommand clears and refills the grid, then recreates the report
' file and writes its header. CopyMoveCommand instead writes one report line per selected grid
' row. The click and select-all handlers keep checkbox column 0 and each row's Selected flag in
' step, because the write step reads SelectedRows rather than the checkboxes.
Imports System.IO
Imports ExportWizard
Imports WizardViews

Namespace MetadataViewer
Partial Public Class MetadataSelectionForm
    Inherits System.Windows.Forms.Form


    Private Const MaxObjects As Integer = 1000


    ''' <summary>
    ''' Source rows for the grid; each row must carry the columns named by the Strings2 keys read in
    ''' the load loop.
    ''' </summary>
    Private m_datatableReport As DataTable
    Private m_datatableErrors As DataTable

    ''' <summary>
    ''' Folder prefix for the report file. It is joined to the file name by plain concatenation, so
    ''' it needs its own trailing separator.
    ''' </summary>
    Private m_report As String
    ''' <summary>
    ''' Set to the full report path only after the header line has been written, so it stays
    ''' unchanged when the source table is empty.
    ''' </summary>
    Private m_Errors As String

    ''' <summary>
    ''' Opened by the load branch and shared with AddDataToReportFile. It stays Nothing until a
    ''' non-empty table has been loaded.
    ''' </summary>
    Private m_file As StreamWriter

    Private Delegate Function ColumnLookupHandler(ByVal columnName As String, ByVal caption As String) As Integer

    ''' <summary>
    ''' The m_source and m_destination fields below hold one grid row at a time, copied from cells 2
    ''' to 7 by DoStageRollback and read by AddDataToReportFile.
    ''' </summary>
    Private m_sourcePortAddress As String
    Private m_sourcePath As String
    Private m_destinationPortAddress As String
    Private m_storagePath As String
    Private m_sourceTotalObjects As String
    Private m_destinationPath As String


    Public Property SourceTable() As DataTable
        Get
            Return m_datatableReport
        End Get
        Set(ByVal value As DataTable)
            m_datatableReport = value
        End Set
    End Property


    Public Property TargetTable() As DataTable
        Get
            Return m_datatableErrors
        End Get
        Set(ByVal value As DataTable)
            m_datatableErrors = value
        End Set
    End Property


    Public Property OutputFolder() As String
        Get
            Return m_report
        End Get
        Set(ByVal value As String)
            m_report = value
        End Set
    End Property


    Public Property OutputFilePath() As String
        Get
            Return m_Errors
        End Get
        Set(ByVal value As String)
            m_Errors = value
        End Set
    End Property


    ''' <summary>
    ''' The status text picks the branch. CopyMoveCommand, the text the retry button passes to
    ''' NotifyStatus, writes the selected rows; any other text reloads the grid and restarts the
    ''' report.
    ''' </summary>
    Private Sub StartProcessForExport(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.StatusChanged
        Try
            Dim item As DataRow
            Dim counter As Integer = 0
            Dim maxObjectsDoneSoFar As Double = 1000
            processStatusUpdater.SetProcessing(True)

            If Not e.StatusText().Equals(Strings2.CopyMoveCommand()) Then
                AppHost.GridHelper.ConfigureGrid(Me.MetadataGrid)
                processStatusUpdater.EnableProgress(True)
                firstPartDoneForCancelButton = False
                ' Every load starts from an empty grid, so repeated loads don't stack rows.
                ClearRows(Me.MetadataGrid)
                Dim [boolean] As Boolean
                [boolean] = True
                Dim i As Integer
                i = 0
                If (Me.m_datatableReport.Rows.Count > 0) Then

                    Dim el As DataRowCollection
                    Dim j As Integer
                    Dim chkboxColumn As DataGridViewCheckBoxCell
                    Dim gridRow As DataGridViewRow

                    el = Me.m_datatableReport.Rows

                    For j = 0 To el.Count - 1
                        item = el.Item(j)

                        gridRow = New DataGridViewRow()

                        ' Grid rows must be added on the grid's owning thread. Rows.Add returns
                        ' the new row's index, which addresses its cells below.
                        If Me.InvokeRequired Then
                            Dim myAdd As New AddRowHandler(AddressOf Me.MetadataGrid.Rows.Add)
                            Dim args(0) As Object
                            args(0) = gridRow
                            i = CType(Me.Invoke(myAdd, args), Integer)
                        Else
                            i = Me.MetadataGrid.Rows.Add(gridRow)
                        End If
                        chkboxColumn = New DataGridViewCheckBoxCell()
                        chkboxColumn.Value = False
                        ' Column 0 gets a fresh checkbox cell holding False, so every loaded row
                        ' starts unchecked.
                        Me.MetadataGrid.Rows.Item(i).Cells(0) = chkboxColumn

                        ' Cell 1 takes the key column, which the report lines leave out; cells 2
                        ' to 7 line up with the six report fields read back by DoStageRollback.
                        Me.MetadataGrid.Rows.Item(i).Cells(1).Value = item.Item(Strings2.DataColumnKey())
                        Me.MetadataGrid.Rows.Item(i).Cells(2).Value = item.Item(Strings2.SourcePath())
                        Me.MetadataGrid.Rows.Item(i).Cells(3).Value = item.Item(Strings2.DestinationPath())
                        Me.MetadataGrid.Rows.Item(i).Cells(4).Value = item.Item(Strings2.StoragePath())
                        Me.MetadataGrid.Rows.Item(i).Cells(5).Value = item.Item(Strings2.SourcePortAddress())
                        Me.MetadataGrid.Rows.Item(i).Cells(6).Value = item.Item(Strings2.DestinationPortAddress())
                        Me.MetadataGrid.Rows.Item(i).Cells(7).Value = item.Item(Strings2.SourceTotalObjects())
                    Next
                    Dim strDelimiter As String
                    strDelimiter = MessageResourcesNamespace.MessageResources.GetDelimiter()
                    ' An empty delimiter from the resources falls back to the double-quote string.
                    If strDelimiter = String.Empty Then
                        strDelimiter = Strings2.DoubleQuotes()
                    End If
                    If (System.IO.File.Exists(String.Concat(Me.m_report, Strings2.ReportFileName()))) Then
                        System.IO.File.Delete(String.Concat(Me.m_report, Strings2.ReportFileName()))
                    End If
                    Me.m_file = New StreamWriter(String.Concat(Me.m_report, Strings2.ReportFileName()), False, System.Text.Encoding.Unicode)
                    ' The header is the six formatted field names joined by the delimiter, in the
                    ' same order AddDataToReportFile writes values. With a comma delimiter this
                    ' gives six names separated by five commas.
                    Me.m_file.WriteLine(String.Concat(New String() {RemotingHelpers.CsvFormatter.FormatValue(Strings2.SourcePath()), strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(Strings2.DestinationPath()), strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(Strings2.StoragePath()), strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(Strings2.SourcePortAddress()), strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(Strings2.DestinationPortAddress()), strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(Strings2.SourceTotalObjects())}))

                    ' Flushing puts the header on disk before any data line is written.
                    Me.m_file.Flush()
                    Me.m_Errors = String.Concat(Me.m_report, Strings2.ReportFileName())
                End If
                ' Releases any window-update lock, repaints the grid, then locks updates on the
                ' grid handle. The finally block releases it again.
                AppHost.GridHelper.LockWindowUpdate(IntPtr.Zero)
                Me.MetadataGrid.Refresh()
                AppHost.GridHelper.LockWindowUpdate(Me.MetadataGrid.Handle)
            Else
                Me.DoStageRollback()
            End If


            processStatusUpdater.SetProcessing(False)
            processStatusUpdater.ProgressControl().Refresh()


        Catch ex As Exception
            ' The exception is only logged and not rethrown. The finally block still reports
            ' status 100 and releases the window lock.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ExceptionStringCopyDataOnFSClass(), Strings2.ExceptionStringDoStageRollback(), ex.Message)
        Finally
            processStatusUpdater.UpdateStatus(Strings2.CancelCopyMoveOperation(), 100)
            AppHost.GridHelper.LockWindowUpdate(IntPtr.Zero)

        End Try
    End Sub

    Private Sub ClearRows(ByVal data As DataGridView)
        ' Invoke runs the clear on the grid's owning thread whether or not the caller is already
        ' on it.
        data.Invoke(New ClearRowsHandler(AddressOf data.Rows.Clear))
    End Sub
    ''' <summary>
    ''' Turns off automatic column sizing and leaves column widths to the helper.
    ''' </summary>
    Private Sub SettingAutoSizeModesToNone()
        Me.MetadataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppHost.GridHelper.ResizeColumns(Me.MetadataGrid)
    End Sub

    Private iHGIncrementForCancelButton As Integer
    Private perHGIncrementForCancelButton As Double
    Private lastHGReadForCancelButton As Integer
    Private firstPartDoneForCancelButton As Boolean

    ''' <summary>
    ''' Assigning the WithEvents field attaches the Handles-bound StatusChanged handler. The
    ''' cancel-button counters start at zero.
    ''' </summary>
    Public Sub New()

        processStatusUpdater = New ProgressReporter(True)
        iHGIncrementForCancelButton = 0
        perHGIncrementForCancelButton = 0
        lastHGReadForCancelButton = 0
        firstPartDoneForCancelButton = False
        InitializeComponent()

    End Sub
    Private Sub ExportReportForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' This text is not CopyMoveCommand, so when it reaches the StatusChanged handler the
        ' grid-loading branch runs.
        processStatusUpdater.NotifyStatus(Me, Strings2.RollBackButtonName(), Nothing)
    End Sub

    Private Sub MetadataDataGridView_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetadataGrid.CellClick

        ' Header clicks have a negative row index and are ignored.
        If MetadataGrid.CurrentRow Is Nothing OrElse e.RowIndex < 0 Then
            Return
        End If

        ' Toggles the checkbox of the clicked row. With late-bound comparison a Nothing value
        ' counts as unchecked.
        If Not (MetadataGrid.CurrentRow.Cells(0).Value = True) Then
            MetadataGrid.CurrentRow.Cells(0).Value = True
            MetadataGrid.CurrentRow.Selected = True
        Else
            MetadataGrid.CurrentRow.Cells(0).Value = False
            MetadataGrid.CurrentRow.Selected = False
        End If

        ' The click can change the grid's own selection, so every row's Selected flag is reset to
        ' match its checkbox. DoStageRollback reads only SelectedRows.
        For Each row As DataGridViewRow In MetadataGrid.Rows

            If row.Cells(0).Value = True Then
                row.Selected = True
            Else
                row.Selected = False
            End If
        Next
    End Sub

    Private Sub chkBoxSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        ' Checking or unchecking select-all sets both the checkbox and Selected on every row,
        ' keeping the two in step.
        If MetadataGrid.RowCount > 0 Then
            If SelectAllCheckBox.Checked = True Then
                For Each row As DataGridViewRow In MetadataGrid.Rows

                    row.Cells(0).Value = True
                    row.Selected = True
                Next
            Else
                For Each row As DataGridViewRow In MetadataGrid.Rows

                    row.Cells(0).Value = False
                    row.Selected = False
                Next
            End If
        End If
    End Sub

    Private Sub AddDataToReportFile()
        Try
            Dim strDelimiter As String
            strDelimiter = MessageResourcesNamespace.MessageResources.GetDelimiter()
            If (strDelimiter = String.Empty) Then
                strDelimiter = Strings2.DoubleQuotes()
            End If
            ' Nothing is written if no report file has been opened, for example after loading an
            ' empty table.
            If (Not Me.m_file Is Nothing) Then
                ' Argument 0 is the delimiter, and arguments 1 to 6 are the formatted fields in
                ' the header's order.
                Me.m_file.WriteLine(Strings2.ReportLineFormat(), New Object() {strDelimiter, RemotingHelpers.CsvFormatter.FormatValue(m_sourcePath), RemotingHelpers.CsvFormatter.FormatValue(m_destinationPath), RemotingHelpers.CsvFormatter.FormatValue(m_storagePath), RemotingHelpers.CsvFormatter.FormatValue(m_sourcePortAddress), RemotingHelpers.CsvFormatter.FormatValue(m_destinationPortAddress), RemotingHelpers.CsvFormatter.FormatValue(m_sourceTotalObjects)})
                Me.m_file.Flush()
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.AddDataToReportFile(), Strings2.TryCatchAddDataToReportFile(), ex.Message)
        End Try
    End Sub

    Private Sub DoStageRollback()
        ' Each selected row is copied into the shared fields and then written at once, so the
        ' fields hold only the current row.
        For Each item1 As DataGridViewRow In MetadataGrid.SelectedRows

            m_sourcePath = CStr(item1.Cells(2).Value)
            m_destinationPath = CStr(item1.Cells(3).Value)
            m_storagePath = CStr(item1.Cells(4).Value)
            m_sourcePortAddress = CStr(item1.Cells(5).Value)
            m_destinationPortAddress = CStr(item1.Cells(6).Value)
            m_sourceTotalObjects = CStr(item1.Cells(7).Value)
            AddDataToReportFile()
        Next
    End Sub
    Private Sub btnRetry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RetryButton.Click
        If (MetadataGrid.SelectedRows.Count > 0) Then
            processStatusUpdater.NotifyStatus(Me, Strings2.CopyMoveCommand(), "")
            ' The writer is disposed after NotifyStatus returns, so report lines from the rollback
            ' branch must be written during that call.
            If Not Me.m_file Is Nothing Then
                Me.m_file.Dispose()
            End If
        Else
            ' Resetting DialogResult to None keeps a modal form open while the user is told to
            ' pick a row.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            MessageBox.Show(Strings2.PleaseSelectObjectToRollBack(), Strings2.CopyButtonName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private WithEvents processStatusUpdater As ProgressReporter

    Private Delegate Sub StatusHandler()
    Private Delegate Sub ClearRowsHandler()
    Private Delegate Function AddRowHandler(ByVal row As DataGridViewRow) As Integer
End Class

End Namespace
