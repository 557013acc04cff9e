' Displays a DataTable in a DataGridView. The table is either a page of up to 1000 rows read from
' Source or a table handed in through ResultTable. Showing the form and clicking Back or Next each
' start processStatusUpdater.RunProcess with a key, and its StatusChanged event runs
' showMetadataInGrid. That handler moves the row offset by the key, fills the grid through the
' column, row and clear helpers and their delegates, and in its Finally block updates the paging
' buttons outside summary mode and the storage label. Grid columns are built on the first run
' only, a cancel request sets a flag that stops the row loop, and Source's connection is closed
' when the form closes.
Imports WizardViews
Namespace MetadataViewer
Partial Public Class MetadataBrowserForm
    Inherits Form

    ''' <summary>
    ''' pageAccess decides whether each run reads its page from Source; when False, the table must
    ''' already be set through ResultTable.
    ''' </summary>
    Public Sub New(ByVal pageAccess As Boolean)
        MyBase.New()
        InitializeComponent()
        pageAccessChkStatus = pageAccess
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Without an argument the form reads its pages from Source.
        pageAccessChkStatus = True
    End Sub

#Region "Variable Declaration"
    ''' <summary>
    ''' Defined max number of rows
    ''' </summary>
    ''' <remarks></remarks>
    Const ROWSPERPAGE As Integer = 1000
    ''' <summary>
    ''' Process status updater
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents processStatusUpdater As New ProgressReporter(True)
    ''' <summary>
    ''' Datatable to bind to datagrid
    ''' </summary>
    ''' <remarks></remarks>
    Private resultTableValue As DataTable
    ''' <summary>
    ''' Backs IsCompactView; when True, the listed metadata columns are left out of the grid.
    ''' </summary>
    Private showMetadata As Boolean = False
    Private pageAccessChkStatus As Boolean = False
    ''' <summary>
    ''' Backs HasTotalRowCount; when True, the next run asks Source for the row count before
    ''' loading.
    ''' </summary>
    Private hasTotalRowCountValue As Boolean = False
    ''' <summary>
    ''' Cancel flag, set by the CancelRequested handler and checked before each row is added; each
    ''' run resets it before loading.
    ''' </summary>
    Private sortingProcess As Boolean = False

    ''' <summary>
    ''' Status indicating whether to show pageAccess column
    ''' </summary>
    ''' <remarks>Default false</remarks>
    Private showAllColumnsValue As Boolean = False

    ''' <summary>
    ''' Backs IsSummaryMode; summary runs show ResultTable as given, hide the paging buttons and
    ''' skip the button update.
    ''' </summary>
    Private summaryModeValue As Boolean

    ''' <summary>
    ''' Variable for currentpage.
    ''' </summary>
    ''' <remarks></remarks>
    Private currentpage As Integer = 0
    ''' <summary>
    ''' Variable for total record count.
    ''' </summary>
    ''' <remarks></remarks>
    Private totalrecord As Double = 0

    ''' <summary>
    ''' Variable for total column count.
    ''' </summary>
    ''' <remarks></remarks>
    Private totalColumn As Integer = 0
#End Region

#Region "Property Declaration"
    ''' <summary>
    ''' Property for the connection object
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Source As Pelvera.XPlica.Exporting.Model.IDataFilePageable
    ''' <summary>
    ''' Property indicating count calculation
    ''' </summary>
    ''' <remarks></remarks>
    Public Property HasTotalRowCount As Boolean
        Get
            Return hasTotalRowCountValue
        End Get
        Set(ByVal value As Boolean)
            hasTotalRowCountValue = value
        End Set
    End Property
    ''' <summary>
    ''' Property indicating total row count
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TotalRowCount As Double
        Get
            Return totalrecord
        End Get
        Set(ByVal value As Double)
            ' Clearing the flag here means a count fetched in showMetadataInGrid through this
            ' setter is not fetched again on later Back or Next runs.
            HasTotalRowCount = False
            totalrecord = value
        End Set
    End Property
    ''' <summary>
    ''' Property indicating the datatable to show
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ResultTable As DataTable
        Get
            Return resultTableValue
        End Get
        Set(ByVal value As DataTable)
            ' value must not be Nothing, since its Columns are read at once; the offset goes back
            ' to the first page.
            resultTableValue = value
            currentpage = 0
            totalColumn = resultTableValue.Columns.Count
        End Set
    End Property

    ''' <summary>
    ''' Property indicating whether to show metadata
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsCompactView As Boolean
        Get
            Return showMetadata
        End Get
        Set(ByVal value As Boolean)
            showMetadata = value
            ' Only True changes the title; setting False leaves the current caption in place.
            If value = True Then
                Me.Text = ExportWizard.Strings2.fff()
            End If
        End Set
    End Property

    Public Property IsSummaryMode As Boolean
        Get
            Return summaryModeValue
        End Get
        Set(ByVal value As Boolean)
            summaryModeValue = value
        End Set
    End Property

    Public Property ShowAllColumns As Boolean
        Get
            Return showAllColumnsValue
        End Get
        Set(ByVal value As Boolean)
            showAllColumnsValue = value
        End Set
    End Property
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Closing the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetadataBrowserForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Any exception here, including one from a Source that was never set, is logged and
            ' the form still closes.
            Source.CloseConnection()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fen(), ExportWizard.Strings2.jpg(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loading form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetadataBrowserForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()
        ' The key passed here goes to showMetadataInGrid, where any key other than the Next or
        ' Back key starts at offset 0.
        processStatusUpdater.RunProcess(Me, ExportWizard.Strings2.ejd(), Nothing)
    End Sub

    Private Sub processStatusUpdater_ProBarValUpdate(ByVal sender As Object, ByVal e As CancelRequestEventArgs) Handles processStatusUpdater.CancelRequested
        ' Only sets the flag; the row loop in showMetadataInGrid sees it before its next row and
        ' leaves, and that method's Finally block still runs.
        sortingProcess = True
    End Sub
    ''' <summary>
    ''' Thread to add datas to datagrid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub showMetadataInGrid(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.StatusChanged
        Dim row As DataRow
        Dim data As Object()
        Dim dataSize As Integer
        Dim i As Integer = 0
        ' Overwritten with the table's row count before the loop uses it.
        Dim rowNo As Double = ROWSPERPAGE
        Try
            processStatusUpdater.SetMarqueeStyle(True)

            'Disable datagrid
            AppHost.GridHelper.SuspendGridPainting(MetadataDataGridView)

            If HasTotalRowCount Then
                processStatusUpdater.ShowStatusText(ExportWizard.Strings2.feq(), 0)
                ' Assigning through the property clears HasTotalRowCount, so the count is fetched
                ' once each time the flag is set.
                TotalRowCount = Source.GetTotalRowCount()
            End If
            processStatusUpdater.__nf0af8cc65dc0498c2851cd99(True)

            ' Reset before loading so a cancel from an earlier run does not stop this one.
            sortingProcess = False
            ClearDataGridViewRows(MetadataDataGridView)

            ' currentpage is a row offset moved by ROWSPERPAGE. With 500 rows in total at offset
            ' 0, Next gives 1000, which passes 500, so it becomes 500 - 1000 = -500 and is clamped
            ' to 0. With 2500 rows, Next from 1000 gives 2000, which stays.
            If e.GetKey() = ExportWizard.Strings2.eec() Then
                'next click
                currentpage = currentpage + ROWSPERPAGE
                If currentpage > totalrecord Then
                    currentpage = CInt(totalrecord - ROWSPERPAGE)
                End If
                If currentpage < 0 Then
                    currentpage = 0
                End If
            ElseIf e.GetKey() = ExportWizard.Strings2.eeg() Then
                'back click
                currentpage = currentpage - ROWSPERPAGE
                If currentpage < 0 Then
                    currentpage = 0
                End If
            Else
                ' Any other key, such as the one from the Shown event, returns to the first page.
                currentpage = 0
            End If
            ' Outside summary mode with page access, the table is replaced by the page Source has
            ' just read; without page access the table set earlier is shown as it is.
            If Not summaryModeValue Then
                If pageAccessChkStatus Then
                    Source.ReadPage(currentpage, ROWSPERPAGE)
                    resultTableValue = CType(Source, Pelvera.XPlica.Exporting.Model.IDataFileReadable).ContentTable
                End If
                OkButton.Visible = False
                StorageLabel.Visible = False
            Else
                ' Summary mode never reads from Source, so ResultTable must have been set; the
                ' title and buttons depend on which of these columns the table has.
                If resultTableValue.Columns.Contains(ExportWizard.Strings2.fer()) Then
                    Me.Text = ExportWizard.Strings2.fes()
                    CloseButton.Text = ExportWizard.Strings2.ezg()
                    OkButton.Visible = False
                ElseIf resultTableValue.Columns.Contains(ExportWizard.Strings2.fet()) Then
                    Me.Text = ExportWizard.Strings2.feu()
                    OkButton.Visible = False
                    StorageLabel.Visible = False
                Else
                    Me.Text = ExportWizard.Strings2.fev()
                    OkButton.Visible = False
                    StorageLabel.Visible = False
                End If
                Me.MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' Paging is hidden because this run shows the whole table set through ResultTable.
                BackButton.Visible = False
                NextButton.Visible = False
            End If

            totalColumn = resultTableValue.Columns.Count
            ' Every row of the table is copied, not only ROWSPERPAGE of them; the page size limits
            ' only what Source reads.
            rowNo = resultTableValue.Rows.Count

            ' Columns are built only when the grid has none, so later pages reuse the first page's
            ' columns. Row data is copied by grid column name, so every page must keep the same
            ' columns.
            If Me.MetadataDataGridView.ColumnCount = 0 Then
                'Add columns to datagrid
                For Each column As DataColumn In resultTableValue.Columns
                    ' In compact view the listed columns are skipped; in either view the dxh
                    ' column is added only when ShowAllColumns is True.
                    If Not IsCompactView OrElse (
                        column.ColumnName <> ExportWizard.Strings2.DataColumnKey() And column.ColumnName <> ExportWizard.Strings2.dmk() And column.ColumnName <> ExportWizard.Strings2.egq() And column.ColumnName <> ExportWizard.Strings2.ehp() And
                        column.ColumnName <> ExportWizard.Strings2.few() And column.ColumnName <> ExportWizard.Strings2.egt() And column.ColumnName <> ExportWizard.Strings2.egv() And column.ColumnName <> ExportWizard.Strings2.egw() And
                        column.ColumnName <> ExportWizard.Strings2.fex() And column.ColumnName <> ExportWizard.Strings2.fey() And column.ColumnName <> ExportWizard.Strings2.eha() And column.ColumnName <> ExportWizard.Strings2.ehc() And
                        column.ColumnName <> ExportWizard.Strings2.ehe() And column.ColumnName <> ExportWizard.Strings2.ehh() And column.ColumnName <> ExportWizard.Strings2.ehk() And column.ColumnName <> ExportWizard.Strings2.ehn() And
                        column.ColumnName <> ExportWizard.Strings2.ehv()) Then
                        If column.ColumnName <> ExportWizard.Strings2.dxh() Then
                            AddColumnsToDataGrid(MetadataDataGridView, column.ColumnName, column.Caption)
                        ElseIf showAllColumnsValue Then
                            AddColumnsToDataGrid(MetadataDataGridView, column.ColumnName, column.Caption)
                        End If
                    End If
                Next
            End If

            ' Invoke runs ApplyAutosize on the grid's thread once the columns exist.
            MetadataDataGridView.Invoke(New RefreshDelegate(AddressOf ApplyAutosize))

            ' The grid is refreshed between a call with IntPtr.Zero and one with the grid's
            ' handle; the Finally block repeats the IntPtr.Zero call so it runs after a cancel or
            ' failure too.
            AppHost.GridHelper.LockWindowPainting(IntPtr.Zero)
            'Enable datagrid
            MetadataDataGridView.Refresh()
            AppHost.GridHelper.LockWindowPainting(MetadataDataGridView.Handle)

            processStatusUpdater.SetMarqueeStyle(False)

            processStatusUpdater.StatusWindow().Refresh()

            ' i runs from 1 to rowNo while rows are indexed from 0. Progress is i / rowNo * 100,
            ' so with 250 rows, row 125 reports 50. A table with no rows skips the loop.
            For i = 1 To rowNo Step 1
                If sortingProcess Then
                    Exit Sub
                End If
                row = resultTableValue.Rows(i - 1)

                'Create object array to add to datagrid
                data = New Object(0 To MetadataDataGridView.ColumnCount - 1) {}
                For dataSize = 0 To MetadataDataGridView.ColumnCount - 1 Step 1
                    ' Values are taken by grid column name, so a grid column missing from this
                    ' table throws, and the outer Catch logs it and ends the load.
                    data(dataSize) = row(MetadataDataGridView.Columns(dataSize).Name)
                Next

                'Add row to datagrid
                AddRowsToDatagrid(MetadataDataGridView, data)
                data = Nothing

                data = Nothing

                processStatusUpdater.ShowStatusText(ExportWizard.Strings2.fez(), CInt(i / rowNo * 100))
            Next
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.ffa(), ExportWizard.Strings2.ejl(), ex.Message)
        Finally
            ' Runs after a cancel or an error too, so the progress always ends at 100.
            processStatusUpdater.ShowStatusText(ExportWizard.Strings2.fez(), 100)
            If Not summaryModeValue Then
                ' Invoke puts the button and label update on the form's thread.
                Me.Invoke(New RefreshDelegate(AddressOf ChangeButtonsEnabledStateEntry))
            End If

            AppHost.GridHelper.LockWindowPainting(IntPtr.Zero)

            ' This runs in Finally, outside the Catch. Empty cells in this column and in the fer
            ' column count as 0; non-numeric text throws here. The sums cover only the rows in
            ' the grid and are rounded to 2 places.
            If MetadataDataGridView.Columns.Contains(ExportWizard.Strings2.ffb()) Then
                Dim totalSize As Double = 0
                Dim fileCount As Double = 0
                For Each r As DataGridViewRow In MetadataDataGridView.Rows
                    totalSize += CellValueToDouble(r.Cells(ExportWizard.Strings2.ffb()).Value)
                    fileCount += CellValueToDouble(r.Cells(ExportWizard.Strings2.fer()).Value)
                Next
                ' The label shows the rounded fer sum and then the ffb sum, each followed by the
                ' ffd text.
                StorageLabel.Text = ExportWizard.Strings2.ffc() & Math.Round(fileCount, 2) & ExportWizard.Strings2.ffd() & System.Environment.NewLine &
                    ExportWizard.Strings2.ffe() & Math.Round(totalSize, 2) & ExportWizard.Strings2.ffd()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Delegate Updates DataGridView
    ''' </summary>
    ''' <param name="MetadataDataGridView"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Private Sub AddRowsToDatagrid(ByVal MetadataDataGridView As DataGridView, ByVal data As Object())
        Try
            Dim row As New DataGridViewRow
            ' CreateCells builds cells from the grid's columns and fills them from data in order,
            ' so data must follow the grid's column order.
            row.CreateCells(MetadataDataGridView, data)

            ' Rows.Add is marshalled to the grid's thread when called from another thread; a
            ' failure is logged and only that row is lost.
            If MetadataDataGridView.InvokeRequired Then
                MetadataDataGridView.Invoke(New AddRowDelegate(AddressOf MetadataDataGridView.Rows.Add), row)
            Else
                MetadataDataGridView.Rows.Add(row)
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fen(), ExportWizard.Strings2.fep(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Delegate update DataGridView
    ''' </summary>
    ''' <param name="MetadataDataGridView"></param>
    ''' <param name="columnName"></param>
    ''' <param name="caption"></param>
    ''' <remarks></remarks>
    Private Sub AddColumnsToDataGrid(ByVal MetadataDataGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
        Dim columnIndex As Integer
        Dim column As DataGridViewColumn
        Try
            If MetadataDataGridView.InvokeRequired Then
                ' Columns.Add returns the new column's index, which is used to reach the column it
                ' created.
                columnIndex = CInt(MetadataDataGridView.Invoke(New AddColumnDelegate(AddressOf MetadataDataGridView.Columns.Add), columnName, caption))
            Else
                columnIndex = MetadataDataGridView.Columns.Add(columnName, caption)
            End If
            column = MetadataDataGridView.Columns(columnIndex)
            ' Headers cannot sort, since rows are added one by one and the grid is not bound to
            ' the table.
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fen(), ExportWizard.Strings2.feo(), ex.Message, columnName, caption)
        End Try
    End Sub
    ''' <summary>
    ''' Delegate clear datagridview
    ''' </summary>
    ''' <param name="MetadataDataGridView"></param>
    ''' <remarks></remarks>
    Private Sub ClearDataGridViewRows(ByVal MetadataDataGridView As DataGridView)
        ' Always goes through Invoke, so the grid's handle must already exist; a failure here
        ' reaches the caller's Catch.
        MetadataDataGridView.Invoke(New ClearRowsDelegate(AddressOf MetadataDataGridView.Rows.Clear))
    End Sub
    ''' <summary>
    ''' Event fired while user clicks back
    ''' </summary>
    ''' <param name="sender">Object that fired event</param>
    ''' <param name="e">Event arguments of BackButton_Click event</param>
    ''' <remarks></remarks>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        ' The Back key moves the offset back by ROWSPERPAGE, stopping at 0.
        processStatusUpdater.RunProcess(Me, ExportWizard.Strings2.eeg(), Nothing)
    End Sub
    ''' <summary>
    ''' Event fired while user clicks next
    ''' </summary>
    ''' <param name="sender">object that fired the event</param>
    ''' <param name="e">Event Arguments for the event </param>
    ''' <remarks></remarks>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.RunProcess(Me, ExportWizard.Strings2.eec(), Nothing)
    End Sub

    Private Sub ChangeButtonsEnabledStateEntry()
        ' Back is off only on the first page of a non-empty source, and Next is on while another
        ' page follows. At offset 1000 of 2500 rows, Next is on (2000 < 2500) and the label reads
        ' 1001, 2000, 2500. At offset 2000, Next is off (3000 is not below 2500) and the label
        ' reads 2001, 2500, 2500.
        BackButton.Enabled = (currentpage <> 0 OrElse totalrecord = 0)
        NextButton.Enabled = (currentpage + ROWSPERPAGE < totalrecord)
        StatusLabel.Text = CStr(CStr(currentpage + 1) & ExportWizard.Strings2.fem() & IIf(NextButton.Enabled, currentpage + ROWSPERPAGE, totalrecord) & ExportWizard.Strings2.dyo() & totalrecord)
    End Sub

    Private Sub ApplyAutosize()
        ' Turns off the grid's own auto-size mode, including the Fill set in summary mode, before
        ' FitGridColumns runs.
        Me.MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppHost.GridHelper.FitGridColumns(MetadataDataGridView)
    End Sub

    Private Function CellValueToDouble(ByVal value As Object) As Double
        Dim text As String = Convert.ToString(value)
        If String.IsNullOrEmpty(text) Then
            Return 0
        End If
        Return Convert.ToDouble(text)
    End Function
#End Region

    ''' <summary>
    ''' These signatures match Columns.Add(String, String), Rows.Clear and
    ''' Rows.Add(DataGridViewRow), so those methods can be passed to Invoke.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub RefreshDelegate()
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer
End Class
End Namespace
