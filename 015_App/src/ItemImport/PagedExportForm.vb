' Shows the rows of a paged data source in a grid, one block of DEFAULT_PAGE_READ_COUNT rows at a
' time, with Back and Next navigation and a progress reporter. The Shown handler and the Back/Next
' buttons pass a label to processStatusUpdater.UpdateStatus. ShowMetaDetails handles the
' reporter's WorkPerformed event and branches on that label in ButtonPressed. It moves
' currentPageIndex, reads that page through PagewiseReader, builds the grid columns once, copies
' the rows in and then refreshes the navigation buttons and status text. PagewiseReader must be
' set before the form is shown, and closing the form closes its connection.
Imports System.IO
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting
Imports Logging
Imports ConfigHelpers
Imports App.Strings
Imports DataReaders

Namespace ItemImport
Public Class PagedExportForm

#Region "Private Variables"

    ''' <summary>
    ''' Holds the page last read; ShowMetaDetails replaces it with the reader's ContentTable on
    ''' every run.
    ''' </summary>
    Private innerDataTable As DataTable

    ''' <summary>
    ''' Page size: currentPageIndex moves by this many rows, each read asks for this many, and the
    ''' page total divides RecordCount by it.
    ''' </summary>
    Private Const DEFAULT_PAGE_READ_COUNT As Integer = 1000

#End Region

#Region "Event Receivers"
    ''' <summary>
    ''' Its UserCancelled and WorkPerformed events are handled below, so all loading runs through
    ''' this reporter.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProcessStatusReporter(True)
#End Region

#Region "Properties"

    ''' <summary>
    ''' ShowMetaDetails casts this to PagewiseDataReader for ContentTable and FileName; any other
    ''' implementation throws InvalidCastException there, which the method's Catch logs.
    ''' </summary>
    Public Property PagewiseReader As IPagewiseDataExportQuery

    ''' <summary>
    ''' When True, the next ShowMetaDetails run asks the reader for its total row count before
    ''' navigating.
    ''' </summary>
    Private innerPrepareRecordCount As Boolean = False

    'myproperty to display the batchwisereadflg in ItemsToExportMode:
    Private innerItemsToExportMode As Boolean = False

    ''' <summary>
    ''' Zero-based row offset of the first row shown, not a page number: the second page starts at
    ''' 1000.
    ''' </summary>
    Private currentPageIndex As Integer = 0

    ''' <summary>
    ''' Stored as Double; it sets when Next is enabled and how many pages the status text reports.
    ''' </summary>
    Private innerRecordCount As Double = 0.0

    ''' <summary>
    ''' Column count of innerDataTable, used to size the per-row value array.
    ''' </summary>
    Private totalColumns As Integer = 0

    'intial the isCanceled =false
    Dim isCanceled As Boolean = False

    Public Property PrepareRecordCountByItself() As Boolean
        Get
            Return innerPrepareRecordCount
        End Get
        Set(ByVal value As Boolean)
            innerPrepareRecordCount = value
        End Set
    End Property

    Public Property RecordCount() As Double
        Get
            Return innerRecordCount
        End Get
        Set(ByVal value As Double)
            ' Any assignment, including the one ShowMetaDetails makes after GetTotalRowCount,
            ' clears the self-count flag. The count is therefore fetched at most once unless the
            ' flag is set again.
            PrepareRecordCountByItself = False
            innerRecordCount = value
        End Set
    End Property

    Public Property DataTable() As DataTable
        Get
            Return Me.innerDataTable
        End Get
        Set(ByVal value As DataTable)
            Me.innerDataTable = value
            ' A new table restarts at the first row; passing Nothing throws on the Columns access
            ' below.
            currentPageIndex = 0
            totalColumns = Me.innerDataTable.Columns.Count
        End Set
    End Property

#Region "Merge ExportToHTML"
    Public Property ItemsToExportMode() As Boolean
        Get
            Return innerItemsToExportMode
        End Get
        Set(ByVal value As Boolean)
            innerItemsToExportMode = value
            ' Only True changes the title; setting False leaves the current title in place.
            If value = True Then
                Me.Text = StringTable.GetItemsToExportTitle()
            End If
        End Set
    End Property
#End Region

    'property for display the metadata
    Public Property settingname() As String
        Get
            Return innersettingname
        End Get
        Set(ByVal value As String)
            innersettingname = value
        End Set
    End Property
    'to get and set the value of tasktype
    Public Property TaskType() As String
        Get
            Return innerTaskType
        End Get
        Set(ByVal value As String)
            innerTaskType = value
        End Set
    End Property

    Private innersettingname As String
    Private innerTaskType As String

#End Region

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub DataViewForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Failures, including a PagewiseReader that was never set, are logged and not
            ' rethrown, so closing always completes.
            Me.PagewiseReader.CloseConnection()
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog("STTTool_Public", "SaveSettings", ex.Message)
        End Try
    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()

        ' Starts the first page load through the reporter once the form is visible.
        Me.processStatusUpdater.UpdateStatus(Me, StringTable.DecodeAt12562Len10(), Nothing)
    End Sub

    Private Sub processStatus(ByVal sender As Object, ByVal e As WizardViews.LoadRequestEventArgs) Handles processStatusUpdater.UserCancelled
        isCanceled = True
    End Sub

    ''' <summary>
    ''' Loads one page into MetadataDataGridView. The ButtonPressed label picks the page, and the
    ''' reporter shows progress per row.
    ''' </summary>
    Private Sub ShowMetaDetails(ByVal sender As Object, ByVal e As WizardViews.ActionEventArgs) Handles processStatusUpdater.WorkPerformed

        Dim cnt As Integer = 0
        Dim loopCount As Double = 1000

        Dim j As Integer
        Dim result As DataRow

        ' A default TaskSettings is kept for every task type except the export type, which
        ' restores its saved settings by name.
        Dim exportTaskSetting As New Pelvera.SPListX.Exporting.Model.TaskSettings
        If TaskType = StringTable.GetExportTaskType() Then
            exportTaskSetting = SettingsFileStore(Of Pelvera.SPListX.Exporting.Model.TaskSettings).RestoreTaskSettings(Pelvera.SPListX.TaskBase.BuildSettingsPath(innersettingname))
        End If
        Try

            processStatusUpdater.EnableAbort(True)
            RedrawUtil.ClearGrid(MetadataDataGridView)

            If PrepareRecordCountByItself = True Then
                'get the record count
                processStatusUpdater.AddMessage(StringTable.DecodeAt119602Len24(), 0)
                ' The count is fetched before the index moves, so the Next clamp below uses the
                ' current total.
                RecordCount = Me.PagewiseReader.GetTotalRowCount
            End If

            processStatusUpdater.ShowAbortButton(True)

            isCanceled = False

            ClearRows(MetadataDataGridView)

            ' Example with RecordCount 2500: Next from 1000 gives 2000; from 2000 it gives 3000,
            ' which exceeds 2500, so the index becomes 1500 and the last full block is shown.
            If e.ButtonPressed = "Next" Then

                'sets the start page index to current page index
                currentPageIndex = currentPageIndex + DEFAULT_PAGE_READ_COUNT

                If currentPageIndex > RecordCount Then
                    currentPageIndex = RecordCount - DEFAULT_PAGE_READ_COUNT
                End If

                'checks is current page index with 0
                'And if yes, it sets the current page index to 0.
                '
                If currentPageIndex < 0 Then
                    currentPageIndex = 0
                End If

            ElseIf e.ButtonPressed = "Back" Then
                'sets the start page index to current page index
                currentPageIndex = currentPageIndex - DEFAULT_PAGE_READ_COUNT

                'checks is current page index with 0
                'And if yes, it sets the current page index to 0.
                '
                If currentPageIndex < 0 Then
                    ' Back from 1500 gives 500; from 500 it gives -500, which is raised to 0.
                    currentPageIndex = 0
                End If
            Else
                'sets the start page index to current page index
                currentPageIndex = 0
            End If

            'read a page with page index
            PagewiseReader.ReadPage(currentPageIndex, DEFAULT_PAGE_READ_COUNT, False)

            'gets the datatable from the reader object
            '
            innerDataTable = CType(PagewiseReader, PagewiseDataReader).ContentTable
            totalColumns = innerDataTable.Columns.Count
            ' The actual row count of this page, which can be below 1000 on the last page or 0
            ' when empty.
            loopCount = innerDataTable.Rows.Count

            'checks is any columns are newly added
            'And if Yes it adds the new columns

            If MetadataDataGridView.ColumnCount = 0 Then

                For Each col As DataColumn In innerDataTable.Columns

                    If TaskType = StringTable.GetExportTaskType() Then

                        ' And binds tighter than OrElse: outside ItemsToExportMode every column is
                        ' kept, and inside it a column is kept only if its name differs from all
                        ' four names listed.
                        If Not ItemsToExportMode = True OrElse Not col.ColumnName = StringTable.DecodeAt640Len6() And Not col.ColumnName = StringTable.DecodeAt58306Len50() And Not col.ColumnName = StringTable.DecodeAt97740Len18() And Not col.ColumnName = StringTable.DecodeAt91988Len46() Then

                            If exportTaskSetting.FileOptions.ExportPhysicalFile Then
                                AddColumn(MetadataDataGridView, col.ColumnName, col.Caption)
                            Else
                                ' When physical files are not exported, one more named column is
                                ' left out.
                                If Not col.ColumnName.Equals(StringTable.DecodeAt25012Len32()) Then
                                    AddColumn(MetadataDataGridView, col.ColumnName, col.Caption)
                                End If
                            End If

                        End If

                    ElseIf TaskType = StringTable.DecodeAt118202Len8() Or TaskType = StringTable.GetBatchTaskType() Then

                        ' For these two task types six names are excluded in ItemsToExportMode,
                        ' with no file-option check. Other task types get no columns at all.
                        If Not ItemsToExportMode = True OrElse Not col.ColumnName = StringTable.DecodeAt640Len6() And Not col.ColumnName = StringTable.DecodeAt7160Len10() And Not col.ColumnName = StringTable.DecodeAt58306Len50() And Not col.ColumnName = StringTable.DecodeAt97740Len18() And Not col.ColumnName = StringTable.DecodeAt91988Len46() And Not col.ColumnName = StringTable.DecodeAt49404Len32() Then

                            AddColumn(MetadataDataGridView, col.ColumnName, col.Caption)

                        End If

                    End If
                Next
            End If

            ' Runs RepeatTask on the grid's UI thread.
            MetadataDataGridView.Invoke(New UiUpdateDelegate(AddressOf RepeatTask))

            ' Unlocks drawing, repaints, then locks again to the grid while rows are added; the
            ' Finally block unlocks once more.
            RedrawUtil.LockWindowUpdate(IntPtr.Zero)
            MetadataDataGridView.Refresh()
            RedrawUtil.LockWindowUpdate(MetadataDataGridView.Handle)

            processStatusUpdater.EnableAbort(False)
            processStatusUpdater.GetParent().Refresh()

            ' cnt is one-based, so row cnt-1 is read; on an empty page the loop is skipped and
            ' Finally still reports 100.
            For cnt = 1 To loopCount

                If processStatusUpdater.IsWorkCanceled Then
                    Exit Sub
                End If

                result = innerDataTable.Rows(cnt - 1)
                Dim data(totalColumns - 1) As Object

                If ItemsToExportMode = True Then

                    ' For .xlsx with no physical file, source column 2 is dropped and later ones
                    ' shift left: source 3 goes to data(2).
                    If CType(PagewiseReader, PagewiseDataReader).FileName.EndsWith(".xlsx") Then

                        For j = 0 To totalColumns - 1

                            If exportTaskSetting.FileOptions.ExportPhysicalFile Then
                                data(j) = result(j)
                            Else
                                If j <> 2 Then
                                    If j < 2 Then
                                        data(j) = result(j)
                                    Else
                                        data(j - 1) = result(j)
                                    End If
                                End If
                            End If

                        Next

                    Else

                        ' Other files skip source column 0, so source j goes to data(j-1). Without
                        ' physical files column 2 is also dropped, and source 3 goes to data(1).
                        ' Unfilled trailing slots stay Nothing.
                        For j = 1 To totalColumns - 1
                            If exportTaskSetting.FileOptions.ExportPhysicalFile Then
                                data(j - 1) = result(j)
                            Else
                                If j <> 2 Then
                                    If j < 2 Then

                                        data(j - 1) = result(j)
                                    Else

                                        data(j - 2) = result(j)
                                    End If
                                End If
                            End If

                        Next

                    End If

                Else
                    For j = 0 To totalColumns - 1
                        data(j) = result(j)
                    Next

                End If

                AddRow(MetadataDataGridView, data)
                'set the processbar
                Erase data
                data = Nothing
                ' Percent done: row 250 of 1000 gives 25.
                processStatusUpdater.AddMessage(StringTable.DecodeAt57566Len18(), CType((cnt / loopCount) * 100, Integer))
            Next

        Catch ex As Exception
            ' Errors are logged, not rethrown; Finally still completes progress and refreshes
            ' navigation.
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt21944Len76(), StringTable.DecodeAt12548Len24(), ex.Message)
        Finally
            processStatusUpdater.AddMessage(StringTable.DecodeAt57566Len18(), 100)
            Me.Invoke(New UiUpdateDelegate(AddressOf ComputeNavigationStatusByIterating))
            RedrawUtil.LockWindowUpdate(IntPtr.Zero)
        End Try

    End Sub

    ''' <summary>
    ''' Creates cells against the grid's current columns, then adds the row on the UI thread when
    ''' called from another thread.
    ''' </summary>
    Private Sub AddRow(ByVal grid As System.Windows.Forms.DataGridView, ByVal data As Object())
        Dim row As System.Windows.Forms.DataGridViewRow
        Try
            row = New System.Windows.Forms.DataGridViewRow()
            row.CreateCells(grid, data)
            If grid.InvokeRequired Then
                grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New Object() {row})
                Exit Sub
            End If
            grid.Rows.Add(row)
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog("STTTool_Public", StringTable.DecodeAt2852Len12(), ex.Message)
        End Try
    End Sub

    Private Sub AddColumn(ByVal grid As System.Windows.Forms.DataGridView, ByVal columnName As String, ByVal caption As String)
        Dim index As Integer
        Dim colAdded As System.Windows.Forms.DataGridViewColumn
        Try

            If grid.InvokeRequired Then
                ' The marshalled Columns.Add returns the new column's index, which is needed to
                ' set its sort mode.
                index = CInt(grid.Invoke(New AddColumnDelegate(AddressOf grid.Columns.Add), New Object() {columnName, caption}))
            Else
                index = grid.Columns.Add(columnName, caption)
            End If

            colAdded = grid.Columns(index)

            ' Header clicks cannot reorder the rows of a page.
            colAdded.SortMode = DataGridViewColumnSortMode.NotSortable

        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog("STTTool_Public", "Metadetails", ex.Message, columnName, caption)
        End Try
    End Sub

    Private Sub ClearRows(ByVal grid As System.Windows.Forms.DataGridView)
        ' Always marshals through Invoke, so the grid's handle must already exist.
        grid.Invoke(New ClearRowsDelegate(AddressOf grid.Rows.Clear))
    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        processStatusUpdater.UpdateStatus(Me, "Back", Nothing)
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.UpdateStatus(Me, "Next", Nothing)
    End Sub

    Private Sub Close_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click
    End Sub

    Dim recordcal As Double

    ''' <summary>
    ''' Sets the Back/Next states and the status text after each page load.
    ''' </summary>
    Private Sub ComputeNavigationStatusByIterating()

        recordcal = 0.0
        'to enable and disable the navigation button
        BackButton.Enabled = Not (currentPageIndex = 0 AndAlso RecordCount <> 0)
        ' Example: index 1000 with 2500 records gives 2000 < 2500, so Next stays enabled; at 1500
        ' it gives 2500, so Next is disabled.
        NextButton.Enabled = currentPageIndex + DEFAULT_PAGE_READ_COUNT < RecordCount
        ' This divides the total by the page size and rounds any fraction up.
        ' Example: 2500 / 1000 = 2.5, which shows as 3.
        recordcal = RecordCount / DEFAULT_PAGE_READ_COUNT

        Dim recordcal1 As String
        recordcal1 = recordcal.ToString
        ' Truncates the quotient as text and adds one when there is a fraction; exact multiples
        ' such as 2000 give 2, and 0 records give 0 pages.
        If recordcal1.Contains(".") Then
            recordcal1 = recordcal1.Substring(0, recordcal1.IndexOf("."))
            recordcal = CDbl(recordcal1) + 1
        Else
            recordcal = CDbl(recordcal1)
        End If
        'to set the Status of the page being displayed

        StatusLabel.Text = CStr(currentPageIndex + 1 & StringTable.DecodeAt1820Len6() & IIf(Me.NextButton.Enabled = True, currentPageIndex + DEFAULT_PAGE_READ_COUNT, RecordCount) & StringTable.DecodeAt4990Len8() & recordcal)
    End Sub

    Private Sub RepeatTask()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        RedrawUtil.SetDrawStatus(MetadataDataGridView)
    End Sub

    Private Sub MetadataDataGridView_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles MetadataDataGridView.CellClick
        ' Replaces the first row number with the clicked row's one-based position within the page,
        ' keeping the same end row and page total.
        Me.StatusLabel.Text = CStr(MetadataDataGridView.CurrentCell.RowIndex + 1 & StringTable.DecodeAt1820Len6() & IIf(Me.NextButton.Enabled = True, currentPageIndex + DEFAULT_PAGE_READ_COUNT, RecordCount) & StringTable.DecodeAt4990Len8() & recordcal)
    End Sub

    ''' <summary>
    ''' These signatures match Columns.Add(name, header text), Rows.Add(row) and Rows.Clear, so
    ''' those methods can be marshalled through Invoke.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub UiUpdateDelegate()
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Function AddRowDelegate(ByVal row As System.Windows.Forms.DataGridViewRow) As Integer

End Class
End Namespace
