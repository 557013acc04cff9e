' Shows the rows of a supplied DataTable as a checkable grid and writes the rows the user picks
' into a delimited retry file at OriginalFilePath with ".log" appended. The caller sets
' OriginalDataTable and OriginalFilePath before showing the form. The Shown event starts a process
' on processStatusUpdater, whose ProcessStart handler fills the grid and recreates the retry file
' with a header line. Check clicks and the select-all box keep each row's selection equal to its
' check. The Retry button starts a second process, "parseData", whose handler writes every
' selected row through the shared row fields and TrackRetryEntries; the StreamWriter in
' _retryEntryWriter stays open between the two processes and is disposed by the Retry button.
Imports Pelvera.Windows.Application.UI
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.XPlica.UIManagement.Dialogs

    Public Class RetryFileViewerDialog

        Private Const PAGE_ROW_COUNT As Integer = 1000

        ''' <summary>
        ''' DataGridView CallBack method that represent the <see cref="System.Windows.Forms.DataGridView"/> AddColumn method declaration
        ''' </summary>
        ''' <param name="columnName">Column name to be added in <see cref="System.Windows.Forms.DataGridView"/></param>
        ''' <param name="caption">Caption of the column</param>
        ''' <returns>Returns the Column index</returns>
        Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
        ''' <summary>
        ''' DataGridView CallBack method that represent the <see cref="System.Windows.Forms.DataGridView"/> AddRow method declaration
        ''' </summary>
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        ''' <summary>
        ''' General Method CallBack declaration.
        ''' </summary>
        Private Delegate Sub GeneralMethodCallBack()
        ''' <summary>
        ''' Lets ClearRows pass the grid's Rows.Clear to Control.Invoke, so the clear runs on the
        ''' thread that owns the grid.
        ''' </summary>
        Private Delegate Sub ClearGridCallBack()
        ''' <summary>
        ''' Declared WithEvents so processStatusUpdater_ProcessStart handles its ProcessStart event;
        ''' the same instance is started by the Shown handler and by the Retry button, and the
        ''' handler tells the two apart by process name.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True)
        Private _originalDataTable, _filterDataTable As DataTable
        Private _originalFilePath, _preparedFileName As String
        Private _retryEntryWriter As StreamWriter
        Private _rowIndex As Integer = 0
        Private _rowCount As Double = 0
        Private _columnCount As Integer = 0
        Private _stopLoading As Boolean = False
        ''' <summary>
        ''' Must be set before the form is shown: ProcessStart reads SNo, SourcePath,
        ''' DestinationPath, StoragePath, Source Repository Address, Dest Repository Address and
        ''' SourceTotalObjects from each row. A Nothing table makes that handler throw, and its
        ''' Catch only logs the error.
        ''' </summary>
        Public Property OriginalDataTable() As DataTable
            Get
                Return _originalDataTable
            End Get
            Set(ByVal value As DataTable)
                _originalDataTable = value
            End Set
        End Property

        Public Property FilteredDataTable() As DataTable
            Get
                Return _filterDataTable
            End Get
            Set(ByVal value As DataTable)
                _filterDataTable = value
            End Set
        End Property

        ''' <summary>
        ''' Base path of the retry file; ProcessStart deletes and recreates the file at this path
        ''' with ".log" appended.
        ''' </summary>
        Public Property OriginalFilePath() As String
            Get
                Return _originalFilePath
            End Get
            Set(ByVal value As String)
                _originalFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' Set by ProcessStart to OriginalFilePath &amp; ".log" once the retry file is created;
        ''' when the table has no rows it keeps whatever value it had.
        ''' </summary>
        Public Property PreparedRetryFileName() As String
            Get
                Return _preparedFileName
            End Get
            Set(ByVal value As String)
                _preparedFileName = value
            End Set
        End Property


        ''' <summary>
        ''' Handles both processes started in this form: the name "parseData" from the Retry button
        ''' writes the selected rows, and any other name, such as "Uploading_DataGridView" from the
        ''' Shown handler, rebuilds the grid and the retry file. Errors are logged, not rethrown,
        ''' and the Finally block always reports completion at 100 and calls LockWindowUpdate with
        ''' IntPtr.Zero.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            Try
                processStatusUpdater.MarqueeStyle = True
                If Not e.ProcessName.Equals("parseData") Then

                    GridView.BeginUpdate(Me.MetadataDataGridView)
                    processStatusUpdater.CanCancel = True
                    _stopLoading = False
                    ClearRows(MetadataDataGridView)
                    Dim rowIndex As Integer = 0
                    If (_originalDataTable.Rows.Count > 0) Then

                        Dim rowCollection As DataRowCollection = _originalDataTable.Rows
                        For rowCounter As Integer = 0 To rowCollection.Count - 1
                            Dim entryRow As DataRow = rowCollection(rowCounter)

                            Dim gridRow As New DataGridViewRow()
                            ' The handler may run off the UI thread, so the row is added through
                            ' Invoke when needed; Rows.Add returns the new row's index, which the
                            ' cell writes below use.
                            If InvokeRequired Then
                                rowIndex = CType(Invoke(New AddGridViewRowCallBack(AddressOf MetadataDataGridView.Rows.Add), gridRow), Integer)
                            Else
                                rowIndex = MetadataDataGridView.Rows.Add(gridRow)
                            End If
                            ' Column 0 gets a fresh unchecked box for each row. Cells 1 to 7 take
                            ' the table's values in a fixed order, and SNo is shown but never
                            ' written to the retry file.
                            Dim checkBoxCell As New DataGridViewCheckBoxCell()
                            checkBoxCell.Value = False
                            MetadataDataGridView.Rows(rowIndex).Cells(0) = checkBoxCell
                            MetadataDataGridView.Rows(rowIndex).Cells(1).Value = entryRow.Item("SNo")
                            MetadataDataGridView.Rows(rowIndex).Cells(2).Value = entryRow.Item("SourcePath")
                            MetadataDataGridView.Rows(rowIndex).Cells(3).Value = entryRow.Item("DestinationPath")
                            MetadataDataGridView.Rows(rowIndex).Cells(4).Value = entryRow.Item("StoragePath")
                            MetadataDataGridView.Rows(rowIndex).Cells(5).Value = entryRow.Item("Source Repository Address")
                            MetadataDataGridView.Rows(rowIndex).Cells(6).Value = entryRow.Item("Dest Repository Address")
                            MetadataDataGridView.Rows(rowIndex).Cells(7).Value = entryRow.Item("SourceTotalObjects")
                        Next

                        ' An empty configured delimiter falls back to a comma; TrackRetryEntries
                        ' applies the same rule, so the header and data lines use the same
                        ' separator.
                        Dim delimiter As String = Usage.Product.JetTextDelimiter

                        If (delimiter = String.Empty) Then
                            delimiter = ","
                        End If

                        ' The retry file is rebuilt from scratch each time the grid loads, so it
                        ' holds only this header of six names until rows are written.
                        If (File.Exists(_originalFilePath & ".log")) Then
                            File.Delete(_originalFilePath & ".log")
                        End If

                        _retryEntryWriter = New StreamWriter(_originalFilePath & ".log", False, System.Text.Encoding.Unicode)
                        _retryEntryWriter.WriteLine(StringFormat.DoubleQuotes("SourcePath") + delimiter +
                         StringFormat.DoubleQuotes("DestinationPath") + delimiter +
                         StringFormat.DoubleQuotes("StoragePath") + delimiter +
                         StringFormat.DoubleQuotes("Source Repository Address") + delimiter +
                         StringFormat.DoubleQuotes("Dest Repository Address") + delimiter +
                         StringFormat.DoubleQuotes("TotalObjectCount"))

                        ' Flushing puts the header on disk at once, while the writer stays open in
                        ' _retryEntryWriter for the rows written during the parseData process.
                        _retryEntryWriter.Flush()

                        _preparedFileName = _originalFilePath & ".log"
                    End If
                    ' Painting is released for one refresh so the filled grid shows, then locked
                    ' again on the grid's handle; the Finally block releases it afterwards.
                    GridView.LockWindowUpdate(IntPtr.Zero)
                    Me.MetadataDataGridView.Refresh()
                    GridView.LockWindowUpdate(Me.MetadataDataGridView.Handle)
                Else
                    ' For "parseData" the grid is not rebuilt; the rows selected now are appended
                    ' to the retry file opened when the grid loaded.
                    createFilteredDataTable()

                End If
                processStatusUpdater.MarqueeStyle = False
                processStatusUpdater.UpdaterUI.Refresh()

            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("processStatusUpdater_ProcessStart", "RetryFileViewerDialog", ex.Message)
            Finally
                processStatusUpdater.OnProcessStatusUpdate("Completed", 100)
                GridView.LockWindowUpdate(IntPtr.Zero)
            End Try
        End Sub

        ''' <summary>
        ''' Clears row in <see cref="System.Windows.Forms.DataGridView"/>
        ''' </summary>
        Private Sub ClearRows(ByVal contentGridView As DataGridView)

            ' Rows.Clear always goes through the grid's Invoke, whichever thread calls this
            ' method.
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))

        End Sub

        ''' <summary>
        ''' Resizes all the views in this form.
        ''' </summary>
        ''' <remarks>This method resizes only the datagrid which is currently visible in the form.</remarks>
        Private Sub ResizeGridview()
            MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            GridView.ResizeGridView(MetadataDataGridView)
        End Sub


        ''' <summary>
        ''' Represents the <see cref="RetryFileViewerDialog"></see> constructor
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        'RetryFileViewerDialog
        Private Sub RetryFileViewerDialog_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
            ' Raises ProcessStart with a name other than "parseData", so the grid loads as soon as
            ' the form first appears.
            processStatusUpdater.StartProcess(Me, "Uploading_DataGridView", Nothing)
        End Sub

        Private Sub MetadataDataGridView_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetadataDataGridView.CellClick

            ' Clicking any row cell toggles the row's check. Every row's selection is then resynced to
            ' its check, because createFilteredDataTable reads SelectedRows rather than the check
            ' values. A header click (row -1) leaves the checks as they are.
            If e.RowIndex < 0 Then Return
            ' The current row's check is flipped; a value other than True, including Nothing,
            ' counts as unchecked, so the first click checks the row.
            If Not (MetadataDataGridView.CurrentRow.Cells(0).Value = True) Then
                MetadataDataGridView.CurrentRow.Cells(0).Value = True
                MetadataDataGridView.CurrentRow.Selected = True
            Else
                MetadataDataGridView.CurrentRow.Cells(0).Value = False
                MetadataDataGridView.CurrentRow.Selected = False
            End If

            For Each row As DataGridViewRow In MetadataDataGridView.Rows
                If row.Cells(0).Value = True Then
                    row.Selected = True
                Else
                    row.Selected = False
                End If

            Next

        End Sub

        ''' <summary>
        ''' Checks or clears every row and sets its selection to match, because
        ''' createFilteredDataTable and the Retry button read SelectedRows; on an empty grid nothing
        ''' happens.
        ''' </summary>
        Private Sub chkBoxSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBoxSelectAll.CheckedChanged
            If MetadataDataGridView.RowCount > 0 Then
                If chkBoxSelectAll.Checked Then
                    For Each row As DataGridViewRow In MetadataDataGridView.Rows
                        row.Cells(0).Value = True
                        row.Selected = True
                    Next
                Else
                    For Each row As DataGridViewRow In MetadataDataGridView.Rows
                        row.Cells(0).Value = False
                        row.Selected = False
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Scratch values for one grid row: createFilteredDataTable fills them and
        ''' TrackRetryEntries reads them right after, and between calls they still hold the last row
        ''' written.
        ''' </summary>
        Dim srcPath, desPath, stragePath, sourcePort, destinationPort, srctotalObj As String
        ''' <summary>
        ''' Appends one line for the row in the scratch fields and flushes after each line, so rows
        ''' already written stay on disk if a later one fails. With no open writer nothing is
        ''' written, and errors are logged, not rethrown.
        ''' </summary>
        Private Sub TrackRetryEntries()

            Try
                Dim delimiter As String = Usage.Product.JetTextDelimiter

                If (delimiter = String.Empty) Then
                    delimiter = ","
                End If
                If (Not _retryEntryWriter Is Nothing) Then
                    ' Argument 0 is the delimiter, reused between the six values at indexes 1 to
                    ' 6: with a comma and values a to f, the line is a to f, each passed through
                    ' StringFormat.DoubleQuotes, joined by five commas in the header's column
                    ' order.
                    _retryEntryWriter.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}", delimiter, StringFormat.DoubleQuotes(srcPath), _
                    StringFormat.DoubleQuotes(desPath), _
                    StringFormat.DoubleQuotes(stragePath), _
                     StringFormat.DoubleQuotes(sourcePort), _
                     StringFormat.DoubleQuotes(destinationPort), _
                     StringFormat.DoubleQuotes(srctotalObj))

                    _retryEntryWriter.Flush()
                End If
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TrackRetryEntries", "RetryFileViewerDialog", ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Builds no table. It copies cells 2 to 7 of each selected row into the shared fields and
        ''' calls TrackRetryEntries once per row, in the order SelectedRows yields them.
        ''' </summary>
        Private Sub createFilteredDataTable()
            For Each row As DataGridViewRow In MetadataDataGridView.SelectedRows
                srcPath = row.Cells(2).Value
                desPath = row.Cells(3).Value
                stragePath = row.Cells(4).Value

                sourcePort = row.Cells(5).Value
                destinationPort = row.Cells(6).Value
                srctotalObj = row.Cells(7).Value
                TrackRetryEntries()
            Next
        End Sub

        ''' <summary>
        ''' Needs at least one selected row. The rows are written by the parseData process, and the
        ''' writer is then disposed, which closes the retry file.
        ''' </summary>
        Private Sub btnRetry_Click(sender As System.Object, e As System.EventArgs) Handles btnRetry.Click

            If MetadataDataGridView.SelectedRows.Count > 0 Then

                processStatusUpdater.StartProcess(Me, "parseData", "")

                If Not (_retryEntryWriter Is Nothing) Then
                    _retryEntryWriter.Dispose()
                End If

            Else
                ' Resetting DialogResult to None keeps the form open, so the user can pick rows
                ' after reading the message.
                DialogResult = DialogResult.None
                MessageBox.Show("Please select the rows shown as failed", "Retry", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Sub

    End Class
End Namespace
