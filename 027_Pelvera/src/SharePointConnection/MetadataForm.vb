' Shows the rows of a data file in a grid, one page of at most 1000 rows at a time, with Back and
' Next buttons to move between pages. The Shown event and both buttons call
' processStatusUpdater.StartProcess with a process name. That raises ProcessStart, which runs
' ReadFilePageContent. The updater is built to use a separate thread, so every grid change inside
' ReadFilePageContent goes through Invoke. The shared errorMessage field carries any read failure
' back to the caller, which shows it in a message box once StartProcess returns.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage

Namespace SharePointConnection
Public Class MetadataForm

    ''' <summary>
    ''' Closes the reader's connection when the form closes. A failure is only logged, so it cannot
    ''' stop the form from closing.
    ''' </summary>
    Private Sub MetadataForm_FormClosed(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            DataFilePageReader.CloseConnection()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceDictionary.TitleLabel, ResourceDictionary.CLOSE_ERROR, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The process name passed here matches neither the Next name nor the Back name, so
    ''' ReadFilePageContent starts at the first page.
    ''' </summary>
    Private Sub MetadataForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()
        errorMessage = String.Empty
        processStatusUpdater.StartProcess(Me, ResourceDictionary.READING_CONTENTS_MESSAGE, Nothing)
        If Not String.IsNullOrEmpty(errorMessage) Then
            MessageBox.Show(errorMessage, Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Holds the page most recently read from DataFilePageReader.ContentTable, not the whole file.
    ''' </summary>
    Private dataPageTable As DataTable
    ''' <summary>
    ''' Zero-based file row index of the first row on the current page. It always moves in steps of
    ''' pageRowCount and is clamped at 0.
    ''' </summary>
    Private pageStartRowIndex As Integer = 0
    Private Const pageRowCount As Integer = 1000
    Private fileRowCount As Double = 0
    Private columnsCount As Integer = 0
    ''' <summary>
    ''' Set by the updater's cancel event and checked before each row is added, so a cancel stops
    ''' filling the page partway.
    ''' </summary>
    Private processCanceled As Boolean = False


    Private WithEvents processStatusUpdater As ProcessStatusUpdater = _
                        New ProcessStatusUpdater(True, ProcessStartThreadUsage.SeparateThread)


    Public Property DataFilePageReader As AppEnvironmentHost.DataFilePageReaderBase

    Public Property PrepareRowCountByItself() As Boolean = False

    ''' <summary>
    ''' Setting a count from outside turns off PrepareRowCountByItself. The assignment inside
    ''' ReadFilePageContent does the same, so the reader is asked for the total only on the first
    ''' read.
    ''' </summary>
    Public Property RowCount() As Double
        Get
            Return Me.fileRowCount
        End Get
        Set(ByVal value As Double)
            PrepareRowCountByItself = False
            Me.fileRowCount = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the table starts paging again from row 0 and caches its column count for row
    ''' copying.
    ''' </summary>
    Public Property DataTable() As DataTable
        Get
            Return dataPageTable
        End Get
        Set(ByVal value As DataTable)
            dataPageTable = value
            pageStartRowIndex = 0
            columnsCount = dataPageTable.Columns.Count
        End Set
    End Property

    Public Property UpdateItemsMode() As Boolean = False


    Private updateMode As Boolean = False

    Public Property IsUpdateMode() As Boolean
        Get
            Return updateMode
        End Get
        Set(ByVal value As Boolean)
            updateMode = value
            If value Then
                Me.Text = ResourceDictionary.UPDATE_CONNECTION_DATA
            Else
                Me.Text = ResourceDictionary.CREATE_CONNECTION_DATA
            End If
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub CancelProcess(ByVal sender As System.Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        processCanceled = True
    End Sub

    ''' <summary>
    ''' Reads one page and fills the grid. Any exception is logged and stored in errorMessage. The
    ''' Finally block still runs on an early exit or a cancel, which sets the progress to 100 and
    ''' refreshes the buttons and status label.
    ''' </summary>
    Private Sub ReadFilePageContent(ByVal sender As System.Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim rowIndex As Integer = 0
        Dim stepSize As Double = pageRowCount
        Try
            Me.processStatusUpdater.MarqueeStyle = True
            AppEnvironmentHost.GridNativeHelper.SuspendDrawing(Me.MetadataDataGridView)
            If Me.PrepareRowCountByItself Then
                processStatusUpdater.OnProcessStatusUpdate(ResourceDictionary.GETTING_INFORMATION_MESSAGE, 0)
                Dim errorMsg As String = String.Empty
                Me.RowCount = DataFilePageReader.GetTotalRowCount(errorMsg)
                ' A count of -1 together with an error message means the count failed. The count
                ' becomes 0 and Exit Try skips the page read.
                If Me.RowCount = -1 And Not String.IsNullOrEmpty(errorMsg) Then
                    Me.RowCount = 0
                    errorMessage = errorMsg
                    Exit Try
                End If
            End If
            processStatusUpdater.CanCancel = True
            processCanceled = False
            RemovePageElements(Me.MetadataDataGridView)


            ' Example with 1500 rows and start 0: Next gives 1000, which is not above 1500, so it
            ' stays. A result past the end falls back to fileRowCount minus 1000, and a negative
            ' result becomes 0.
            If e.ProcessName = ResourceDictionary.PROCESS_NAME_NEXT Then
                pageStartRowIndex += pageRowCount
                If pageStartRowIndex > Me.fileRowCount Then
                    pageStartRowIndex = Me.fileRowCount - pageRowCount
                End If
                If pageStartRowIndex < 0 Then
                    pageStartRowIndex = 0
                End If
            ElseIf e.ProcessName = ResourceDictionary.PROCESS_NAME_BACK Then
                pageStartRowIndex -= pageRowCount
                If pageStartRowIndex < 0 Then
                    pageStartRowIndex = 0
                End If
            Else
                pageStartRowIndex = 0
            End If

            DataFilePageReader.ReadPage(pageStartRowIndex, pageRowCount, False)

            Me.dataPageTable = DataFilePageReader.ContentTable
            columnsCount = dataPageTable.Columns.Count

            ' The progress total is the page's real row count, so a short last page still reaches
            ' 100%.
            stepSize = dataPageTable.Rows.Count

            ' Grid columns are built only once, on the first page. In update mode the
            ' serial-number and update columns are left out of the grid.
            If Me.MetadataDataGridView.ColumnCount = 0 Then
                For Each colm As DataColumn In Me.dataPageTable.Columns
                    If (Not Me.UpdateItemsMode OrElse (colm.ColumnName <> ResourceDictionary.SERIAL_NO_COLUMN_HEADER And _
                        colm.ColumnName <> ResourceDictionary.UPDATE_COLUMN_HEADER)) Then
                        AddColumn(Me.MetadataDataGridView, colm.ColumnName, colm.Caption)
                    End If
                Next
            End If
            Me.MetadataDataGridView.Invoke(New RefreshGridHandler(AddressOf AdjustGridColumns))
            AppEnvironmentHost.GridNativeHelper.SendMessage(IntPtr.Zero)
            Me.MetadataDataGridView.Invoke(New RefreshGridHandler(AddressOf RefreshGridDrawing))

            ' The indeterminate progress style ends here, so the row loop below can report a
            ' percentage.
            processStatusUpdater.MarqueeStyle = False
            processStatusUpdater.UpdaterUI.Refresh()

            Dim stepIndex As Integer
            ' Example: with 250 rows, row 125 reports 50%.
            For rowIndex = 1 To stepSize
                If processCanceled Then
                    Exit Sub
                End If
                Dim tempRow As DataRow = dataPageTable.Rows(rowIndex - 1)
                Dim tempRowContents(columnsCount - 1) As Object
                ' In update mode the table's first column is skipped, and each later value moves
                ' one slot left. The last array slot stays Nothing.
                If Me.UpdateItemsMode Then
                    For stepIndex = 1 To columnsCount - 1
                        tempRowContents(stepIndex - 1) = tempRow.Item(stepIndex)
                    Next
                Else
                    For stepIndex = 0 To columnsCount - 1
                        tempRowContents(stepIndex) = tempRow.Item(stepIndex)
                    Next
                End If

                AddNewRow(Me.MetadataDataGridView, tempRowContents)
                tempRowContents = Nothing
                tempRowContents = Nothing
                processStatusUpdater.OnProcessStatusUpdate(ResourceDictionary.FETCHING_CONTENTS_MESSAGE, _
                                                  CInt((rowIndex / stepSize) * 100))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBConnectionCreator", ResourceDictionary.READ_FILE_ERROR, ex.Message)
            errorMessage = ex.Message
        Finally
            processStatusUpdater.OnProcessStatusUpdate(ResourceDictionary.FETCHING_CONTENTS_MESSAGE, 100)
            Me.Invoke(New RefreshGridHandler(AddressOf NavificationButtonsEnableStatus))

            AppEnvironmentHost.GridNativeHelper.SendMessage(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' CreateCells fills a new row from the grid's column templates and the given values. The row
    ''' is added on the UI thread when called from another thread. Errors are logged, not thrown.
    ''' </summary>
    Private Sub AddNewRow(ByVal grid As DataGridView, ByVal objRow() As Object)
        Try

            Dim dgvRowAdd As DataGridViewRow

            dgvRowAdd = New DataGridViewRow()
            dgvRowAdd.CreateCells(grid, objRow)
            If grid.InvokeRequired Then
                grid.Invoke(New AddRowHandler(AddressOf grid.Rows.Add), dgvRowAdd)
            Else
                grid.Rows.Add(dgvRowAdd)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceDictionary.TitleLabel, ResourceDictionary.ADD_ROW_ERROR, _
                                                    ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Columns.Add returns the new column's index, which is used to turn off sorting on that
    ''' column. Both steps run on the UI thread when needed.
    ''' </summary>
    Private Sub AddColumn(ByVal grid As DataGridView, ByVal columnName As String, ByVal caption As String)
        Try

            Dim dcColumn As DataGridViewColumn
            Dim index As Integer
            If grid.InvokeRequired Then
                index = grid.Invoke(New ColumnAddHandler(AddressOf grid.Columns.Add), New Object() {columnName, caption})

            Else
                index = grid.Columns.Add(columnName, caption)

            End If

            dcColumn = grid.Columns(index)
            If grid.InvokeRequired Then
                grid.Invoke(New Action(Of DataGridViewColumn)(AddressOf SetColumnNotSortable), dcColumn)
            Else
                SetColumnNotSortable(dcColumn)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceDictionary.TitleLabel, ResourceDictionary.ADD_COLUMN_ERROR, _
                                                    ex.Message, columnName, caption)
        End Try
    End Sub

    ''' <summary>
    ''' Always goes through Invoke, so the grid's window handle must already exist.
    ''' </summary>
    Private Sub RemovePageElements(ByVal grid As DataGridView)
        grid.Invoke(New ClearRowsHandler(AddressOf grid.Rows.Clear))
    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Me.errorMessage = String.Empty
        processStatusUpdater.StartProcess(Me, ResourceDictionary.PROCESS_NAME_BACK, Nothing)
        If Not String.IsNullOrEmpty(Me.errorMessage) Then
            MessageBox.Show(Me.errorMessage, Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        Me.errorMessage = String.Empty
        processStatusUpdater.StartProcess(Me, ResourceDictionary.PROCESS_NAME_NEXT, Nothing)
        If Not String.IsNullOrEmpty(Me.errorMessage) Then
            MessageBox.Show(Me.errorMessage, Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Example with 2500 rows: start 1000 gives "1001" … "2000" … "2500" and Next enabled, because
    ''' 2000 &lt; 2500. Start 2000 disables Next and shows 2500 as the upper bound.
    ''' </summary>
    Private Sub NavificationButtonsEnableStatus()
        Me.BackButton.Enabled = pageStartRowIndex <> 0 OrElse Me.fileRowCount = 0
        Me.NextButton.Enabled = pageStartRowIndex + pageRowCount < Me.fileRowCount
        ' With no rows, both buttons end up disabled. The label shows the zero-based start index,
        ' because adding 1 would report a row that does not exist.
        If Me.fileRowCount = 0 Then
            Me.BackButton.Enabled = False
            StatusLabel.Text = pageStartRowIndex & ResourceDictionary.RECORDS_OUT_OF & _
                IIf(Me.NextButton.Enabled, pageStartRowIndex + pageRowCount, Me.fileRowCount) & ResourceDictionary.NUMBER_OF_RECORDS & _
                Me.fileRowCount
        Else
            StatusLabel.Text = (pageStartRowIndex + 1) & ResourceDictionary.RECORDS_OUT_OF & _
                                           IIf(Me.NextButton.Enabled, pageStartRowIndex + pageRowCount, Me.fileRowCount) & _
                                           ResourceDictionary.NUMBER_OF_RECORDS & Me.fileRowCount
        End If
    End Sub
    ''' <summary>
    ''' Written by ReadFilePageContent and read by the Shown and button handlers after StartProcess
    ''' returns. Each handler clears it before starting a read.
    ''' </summary>
    Private errorMessage As String = String.Empty

    ''' <summary>
    ''' Turns off auto-sizing before the helper sets the column widths, so the grid's own sizing
    ''' does not override them.
    ''' </summary>
    Private Sub AdjustGridColumns()
        Me.MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppEnvironmentHost.GridNativeHelper.FitColumnWidths(Me.MetadataDataGridView)
    End Sub

    Private Sub RefreshGridDrawing()
        Me.MetadataDataGridView.Refresh()
        AppEnvironmentHost.GridNativeHelper.SendMessage(Me.MetadataDataGridView.Handle)
    End Sub

    Private Sub SetColumnNotSortable(ByVal column As DataGridViewColumn)
        column.SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub

    ''' <summary>
    ''' These signatures match Columns.Add(name, caption), Rows.Clear and Rows.Add(row), so those
    ''' grid methods can be passed to Invoke directly.
    ''' </summary>
    Private Delegate Function ColumnAddHandler(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub RefreshGridHandler()
    Private Delegate Sub ClearRowsHandler()
    Private Delegate Function AddRowHandler(ByVal row As DataGridViewRow) As Integer

End Class
End Namespace
