' Previews a metadata or content source in a grid one page of 1000 records at a time, and can
' total the size of the files listed for migration. Showing the form starts the record-count
' process through processStatusUpdater, whose ProcessStart handler reads a page, builds the grid
' columns once, copies the visible column values row by row and then refreshes the Back/Next
' state. The Back, Next and Recalculate buttons start further named processes through the same
' updater, and its cancel event sets _stopLoading, which both loops check. PagewiseReader must be
' set before the form is shown, and RecordCount must be set for Next to move past the first page.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class ShowMetadataForm
    Inherits Form

#Region "Class Specific Member variables Declaration"
    ''' <summary>
    ''' Every page load and size calculation is started through this updater, and its ProcessStart
    ''' and ProcessCancel events are handled further down in this class.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.Inline)
    Private m_DataTable As DataTable
    ''' <summary>
    ''' Page size used three ways: as the row count asked of the reader, as the step for Back/Next,
    ''' and as the width of the range shown in StatusLabel.
    ''' </summary>
    Private Const PAGE_RECORD_COUNT As Integer = 1000
    Private _ismetadatafile As Boolean = False
    ''' <summary>
    ''' Only consulted when _ismetadatafile is True; metadata pages then come from FileInfoFetcher
    ''' instead of PagewiseReader.
    ''' </summary>
    Private _isExternalFile As Boolean = False
    Private _reader As IReadPage
    Private _tasksettings As TaskSettings
    ''' <summary>
    ''' Cleared whenever RecordCount is assigned; while True, a page load first posts the
    ''' record-count loading status.
    ''' </summary>
    Private _prepareRecordCountByItself As Boolean = False
    Private _itemsToImportMode As Boolean = False
    Private _taskName As String = String.Empty
    Private _totalRecorCount As Long = 0
    Private _showComputation As Boolean = True
    ''' <summary>
    ''' Used only by the size calculation to load the batch table; when Nothing, the calculation
    ''' runs over an empty table and the size label is left unchanged.
    ''' </summary>
    Public Property m_tasksettings() As TaskSettings
        Get
            Return _tasksettings
        End Get
        Set(ByVal value As TaskSettings)
            _tasksettings = value
        End Set
    End Property

    Public Property PagewiseReader() As IReadPage
        Get
            Return _reader
        End Get
        Set(ByVal value As IReadPage)
            _reader = value
        End Set
    End Property

    ''' <summary>
    ''' The setter shows or hides the recalculate button and both size labels together, so the three
    ''' controls are always in the same state after it runs.
    ''' </summary>
    Public Property ShowComputation() As Boolean
        Get
            Return _showComputation
        End Get
        Set(ByVal value As Boolean)
            _showComputation = value
            If _showComputation Then
                ButtonRecalculate.Visible = True
                lbTotal.Visible = True
                TotalSizeToMigrateLabel.Visible = True
            Else
                ButtonRecalculate.Visible = False
                lbTotal.Visible = False
                TotalSizeToMigrateLabel.Visible = False
            End If
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' For a metadata file the size-computation controls are hidden here; the title set here is
    ''' replaced when the form is shown.
    ''' </summary>
    Public Sub New(ByVal ismetadatafile As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        _ismetadatafile = ismetadatafile
        Me.Text = "Metadata File Preview"
        If _ismetadatafile Then
            ButtonRecalculate.Visible = False
            lbTotal.Visible = False
            TotalSizeToMigrateLabel.Visible = False
        End If
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Unlike the one-argument constructor, this one leaves the size controls visible even for a
    ''' metadata file; isExternalFile only changes where metadata pages are read from.
    ''' </summary>
    Public Sub New(ByVal ismetadatafile As Boolean, isExternalFile As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        _ismetadatafile = ismetadatafile
        _isExternalFile = isExternalFile
        Me.Text = "Metadata File Preview"
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Class Specific Property used by data panel"

    ''' <summary>
    ''' Zero-based offset of the first row on the current page; it moves in steps of
    ''' PAGE_RECORD_COUNT and bounds the range printed in StatusLabel.
    ''' </summary>
    Private _recordIndex As Integer = 0
    ''' <summary>
    ''' It used to set the cotinuation of record count and last migrated record
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PrepareRecordCountByItself() As Boolean
        Get
            Return _prepareRecordCountByItself
        End Get
        Set(ByVal value As Boolean)
            _prepareRecordCountByItself = value
        End Set
    End Property

    ''' <summary>
    ''' Total number of source rows, used for the paging bounds and the labels; it is only set
    ''' through RecordCount, so it stays 0 unless a caller assigns it.
    ''' </summary>
    Private _recordCount As Double = 0
    Public Property RecordCount() As Double
        Get
            Return _recordCount
        End Get
        Set(ByVal value As Double)
            PrepareRecordCountByItself = False
            _recordCount = value
        End Set
    End Property

    Private _columnCount As Integer = 0
    ''' <summary>
    ''' The setter resets paging to the first page and caches the column count; it throws a
    ''' NullReferenceException if given Nothing, and each page load replaces m_DataTable anyway.
    ''' </summary>
    Public Property DataTable() As DataTable
        Get
            Return m_DataTable
        End Get
        Set(ByVal value As DataTable)
            m_DataTable = value
            _recordIndex = 0
            _columnCount = m_DataTable.Columns.Count
        End Set
    End Property

    ''' <summary>
    ''' When True, the logo source column is left out of the grid, the batch page is hidden and the
    ''' window is retitled.
    ''' </summary>
    Public Property ItemsToImportMode() As Boolean
        Get
            Return _itemsToImportMode
        End Get
        Set(ByVal value As Boolean)
            _itemsToImportMode = value
        End Set
    End Property
    Public Property TaskName() As String
        Get
            Return _taskName
        End Get
        Set(ByVal value As String)
            _taskName = value
        End Set
    End Property
#End Region

#Region "Formload & Load Initial Data Methods"

    Private Sub ShowMetadataForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub


    ''' <summary>
    ''' To Initiate The Data Panel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' The title names the task when TaskName is set, otherwise it shows a generic preview
            ' title for the source kind.
            If String.IsNullOrEmpty(Me.TaskName) Then
                If _ismetadatafile Then
                    Me.Text = "Metadata File Preview"
                Else
                    Me.Text = "Content File Preview"
                End If
            Else
                If _ismetadatafile Then
                    Me.Text = "Metadata - " + Me.TaskName
                Else
                    Me.Text = "Content - " + Me.TaskName
                End If
            End If
            ' Label positions differ between the two modes so that the values line up with their
            ' captions; the sheet label shows dashes when no sheet name is set.
            If _ismetadatafile Then
                MetadataPanel.Visible = True
                FileNameLabel.Location = New System.Drawing.Point(128, 8)
                FileNameLabel.Text = PagewiseReader.MetadataFileName
                SheetNameLabel.Location = New System.Drawing.Point(130, 29)
                SheetNameLabel.Text = IIf(String.IsNullOrEmpty(PagewiseReader.MetadataSheetName), "------", PagewiseReader.MetadataSheetName)
            Else
                MetadataPanel.Visible = False
                FileNameLabel.Location = New System.Drawing.Point(113, 8)
                FileNameLabel.Text = PagewiseReader.ContentFileName
                SheetNameLabel.Location = New System.Drawing.Point(110, 29)
                SheetNameLabel.Text = IIf(String.IsNullOrEmpty(PagewiseReader.ContentSheetName), "------", PagewiseReader.ContentSheetName)
            End If
            ' Runs after the title is chosen above, so in items-to-import mode this title
            ' overrides it.
            If _itemsToImportMode Then
                Me.Text = "Content Item Migration"
                BatchPage.Visible = False
            End If
            ' Repaints the labels before the first page load starts.
            Me.Refresh()

            ' The first load uses PROCESS_RECORD_COUNT_UPDATE, which resets the page offset to 0
            ' in the ProcessStart handler.
            processStatusUpdater.StartProcess(Me, PROCESS_RECORD_COUNT_UPDATE, Nothing)
        Catch ex As Exception
            ' A failure is only logged, so the form stays open with whatever was set before the
            ' error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, "Loading", ex.Message)
        End Try

    End Sub


    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Checked before each grid row and each batch row, so a cancel stops the current loop at
        ' its next iteration.
        _stopLoading = True
    End Sub
#End Region

#Region "ProcessStart Event to Control Data Panel"


    Private _stopLoading As Boolean = False

    ''' <summary>
    ''' To Control the Data Panel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim lastSelectedFolder As String = String.Empty
        ' One handler serves two jobs: loading a page (first, previous, next) and totalling file
        ' sizes.
        Select Case e.ProcessName
            Case UIManagementConstants.PROCESS_RECORD_COUNT_UPDATE, PROCESS_PREVIOUS_PAGE, PROCESS_NEXT_PAGE
                Dim currentRecord As Integer = 0
                ' Replaced below by the number of rows the page actually returned.
                Dim toRecord As Double = PAGE_RECORD_COUNT
                Try
                    processStatusUpdater.MarqueeStyle = True
                    GridView.BeginUpdate(Me.MetadataDataGridView)

                    If PrepareRecordCountByItself Then
                        processStatusUpdater.OnProcessStatusUpdate(STATUS_LOADING_RECORD_COUNT, 0)
                    End If

                    processStatusUpdater.CanCancel = True
                    ' Reset here so a cancel from an earlier load does not stop this one at once.
                    _stopLoading = False

                    ' Only rows are cleared; columns are kept and are built only while the grid
                    ' has none.
                    ClearRows(MetadataDataGridView)
                    If e.ProcessName = PROCESS_NEXT_PAGE Then
                        ' Example with 2500 records: offset 1000 becomes 2000 and loads rows 2001
                        ' to 2500. An offset past the count is pulled back one page below the
                        ' count and floored at 0; with 600 records, 1000 becomes -400 and then 0.
                        _recordIndex += PAGE_RECORD_COUNT
                        If _recordIndex > _recordCount Then
                            _recordIndex = _recordCount - PAGE_RECORD_COUNT
                        End If
                        If _recordIndex < 0 Then
                            _recordIndex = 0
                        End If
                    ElseIf e.ProcessName = PROCESS_PREVIOUS_PAGE Then
                        ' Previous never goes below the first page.
                        _recordIndex -= PAGE_RECORD_COUNT
                        If _recordIndex < 0 Then
                            _recordIndex = 0
                        End If
                    Else
                        ' Any other process name here is the initial load, which always starts at
                        ' the first page.
                        _recordIndex = 0
                    End If
                    If _ismetadatafile Then
                        If _isExternalFile Then
                            FileInfoFetcher.ReadMetadataFileAsPage(_recordIndex, PAGE_RECORD_COUNT)
                            m_DataTable = FileInfoFetcher.ExtractedMetadataTable()
                        Else
                            PagewiseReader.ReadMetadataFileAsPage(_recordIndex, PAGE_RECORD_COUNT)
                            m_DataTable = PagewiseReader.MetadataTable
                        End If
                    Else
                        PagewiseReader.ReadAsPage(_recordIndex, PAGE_RECORD_COUNT)
                        m_DataTable = PagewiseReader.ContentTable
                    End If
                    ' Recached because m_DataTable now holds the page just read, and the values
                    ' array below is sized from it.
                    _columnCount = m_DataTable.Columns.Count
                    ' The last page may hold fewer than PAGE_RECORD_COUNT rows; an empty page
                    ' skips the row loop entirely.
                    toRecord = m_DataTable.Rows.Count

                    ' Columns are built from the first page only, so later pages must keep the
                    ' same column order for values to land under the right headers.
                    If MetadataDataGridView.ColumnCount = 0 Then
                        For Each column As DataColumn In m_DataTable.Columns
                            ' Hidden columns are left out of the grid, and in items-to-import mode
                            ' the logo source column is left out too.
                            If Not (column.ColumnMapping = MappingType.Hidden) AndAlso (Not ItemsToImportMode OrElse column.ColumnName <> DocumentConstants.COL_CONTENT_ITEM_LOGO_SRC) Then
                                Me.AddColumn(MetadataDataGridView, column.ColumnName, column.Caption)
                            End If
                        Next
                    End If

                    ' Run on the grid's thread; it leaves AutoSizeColumnsMode at None, which the
                    ' Resize handler later switches to Fill.
                    MetadataDataGridView.Invoke(New GeneralMethodCallBack(AddressOf ResizeGridview))
                    GridView.LockWindowUpdate(IntPtr.Zero)
                    MetadataDataGridView.Refresh()

                    processStatusUpdater.MarqueeStyle = False
                    processStatusUpdater.UpdaterUI.Refresh()
                    ' The counter is 1-based for the progress figure and shifted to a 0-based row
                    ' index inside the loop.
                    For currentRecord = 1 To CInt(toRecord)
                        If _stopLoading Then
                            Exit For
                        End If
                        Dim sourceRow As DataRow = m_DataTable.Rows(currentRecord - 1)
                        ' Sized to all columns but only filled for the visible ones, packed to the
                        ' front; with 5 columns and index 2 hidden, values(0) to values(3) are
                        ' filled and values(4) stays Nothing.
                        Dim values(_columnCount - 1) As Object
                        Dim count As Integer = 0
                        For index As Integer = 0 To _columnCount - 1 Step 1
                            ' The same test as the column filter above, so the packed values match
                            ' the grid columns one for one.
                            If _
                                Not m_DataTable.Columns(index).ColumnMapping =
                                MappingType.Hidden AndAlso
                                Not (ItemsToImportMode AndAlso m_DataTable.Columns(index).ColumnName = DocumentConstants.COL_CONTENT_ITEM_LOGO_SRC) Then
                                values(count) = sourceRow(index)
                                count += 1
                            End If
                        Next
                        AddRow(MetadataDataGridView, values)
                        Erase values
                        values = Nothing
                        ' Progress is the share of rows copied so far; row 250 of a 1000-row page
                        ' reports 25.
                        processStatusUpdater.OnProcessStatusUpdate(STATUS_LOADING_VALUES, CInt(currentRecord / toRecord * 100))
                    Next
                Catch ex As Exception
                    ' An error ends the row loop, but the Finally block still completes the
                    ' progress and refreshes navigation.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Migration", "FillToGridView", ex.Message)
                Finally
                    ' Runs on success, cancel or error, so the progress always reaches 100 and the
                    ' buttons always reflect the current offset.
                    GridView.LockWindowUpdate(IntPtr.Zero)
                    processStatusUpdater.OnProcessStatusUpdate(STATUS_LOADING_VALUES, 100)
                    ' Button state is changed through Invoke so it happens on the form's thread.
                    Me.Invoke(New GeneralMethodCallBack(AddressOf EnableNavigationButtons))
                End Try

            ' Sums the sizes of every source listed in the batch table and updates the total label
            ' after each row.
            Case PROCESS_CALCULATE_TOTAL_FILE_SIZE
                processStatusUpdater.MarqueeStyle = False
                Dim currentSource As Integer = 0
                processStatusUpdater.OnProcessStatusUpdate("Calculation total size for all files to migrate")
                ' Cancel is off while the batch table loads and turned back on before the loop
                ' over its rows.
                processStatusUpdater.CanCancel = False
                Dim ContentFileName As String = ""
                Dim ContentSheetName As String = ""
                ContentFileName = PagewiseReader.ContentFileName
                ContentSheetName = PagewiseReader.ContentSheetName
                Dim data As New DataTable
                If Not m_tasksettings Is Nothing Then
                    data = m_tasksettings.LoadBatchTable(ContentFileName, ContentSheetName)
                End If

                Dim totalSources As Double = data.Rows.Count
                processStatusUpdater.CanCancel = True
                Dim totalSize As Long = 0
                For Each row As DataRow In data.Rows
                    Try

                        ' Both cancel sources are checked with non-short-circuit And; either one
                        ' ends the loop.
                        If Not processStatusUpdater.IsCancelRequested And Not _stopLoading Then
                            Dim fileSize As Long = 0
                            Dim sourcePath As [String] = ""
                            Dim SourcePathFolder As String = ""
                            ' A source value is either a file path or a folder path carrying a
                            ' traversal suffix.
                            SourcePathFolder = row(DOC_FILE_SOURCE_COLUMN).ToString
                            ' Default mode, replaced below when the source is not an existing
                            ' file.
                            lastSelectedFolder = LoadSpecialConstants.FolderTraversalNone
                            If IO.File.Exists(SourcePathFolder) Then
                                fileSize = IO.File.GetFileLength(SourcePathFolder)
                            Else
                                ' FolderTraversal strips the suffix into sourcePath and returns
                                ' the traversal mode.
                                lastSelectedFolder = FolderTraversal(SourcePathFolder, sourcePath)
                                If IO.Directory.Exists(sourcePath) Then
                                    Dim Exfiles, Exfolders As Integer
                                    ' Only the size output is used here; the file and folder
                                    ' counts are discarded.
                                    GetAvailableExplorerValues(sourcePath, lastSelectedFolder, Exfiles, Exfolders, fileSize)
                                End If
                            End If
                            totalSize += fileSize
                        Else
                            Exit For
                        End If
                    Catch ex As Exception
                        ' A failing row is logged and skipped, and the loop goes on to the next
                        ' one.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, PROCESS_CALCULATE_TOTAL_FILE_SIZE, ex.Message)
                    Finally
                        ' Runs in Finally, so the label shows the running total after every row,
                        ' including rows that failed.
                        CalculateAndDisplay(totalSize)
                        currentSource += 1
                        ' Example: after 3 of 12 rows the progress is 25; with an empty table the
                        ' loop never runs, so there is no division by zero.
                        processStatusUpdater.OnProcessStatusUpdate("Calculation total size for all files to migrate", CInt(currentSource / totalSources * 100))
                    End Try
                Next
                processStatusUpdater.MarqueeStyle = True

        End Select
    End Sub

#End Region


#Region "SubMethods"
    ''' <summary>
    ''' All three outputs are zeroed first, so an unmatched mode or any exception returns zeros. The
    ''' mode decides the search: all files and folders below, a single file, files only, folder
    ''' count only with size 0, or top-level files only. contentSize is handed to IO.File.GetFiles
    ''' along with the search.
    ''' </summary>
    Private Sub GetAvailableExplorerValues(ByVal sourcePath As String, ByVal folderTraversal As String, ByRef files As Integer, ByRef folders As Integer, ByRef contentSize As Long)
        Try
            files = 0
            folders = 0
            contentSize = 0
            Select Case folderTraversal
                Case LoadSpecialConstants.FolderTraversalNone
                    files = IO.File.GetFiles(sourcePath, System.IO.SearchOption.AllDirectories, contentSize).Count
                    folders = IO.Directory.GetFolders(sourcePath, System.IO.SearchOption.AllDirectories).Count
                Case LoadSpecialConstants.FolderNone
                    contentSize = IO.File.GetFileLength(sourcePath)
                    files = 1
                    folders = 0
                Case LoadSpecialConstants.FolderFilesOnly
                    files = IO.File.GetFiles(sourcePath, System.IO.SearchOption.AllDirectories, contentSize).Count
                    folders = 0
                Case LoadSpecialConstants.FolderAndSubFolders
                    contentSize = 0
                    files = 0
                    folders = IO.Directory.GetFolders(sourcePath, System.IO.SearchOption.AllDirectories).Count
                Case LoadSpecialConstants.SubFoldersOnly
                    files = IO.File.GetFiles(sourcePath, System.IO.SearchOption.TopDirectoryOnly, contentSize).Count
                    folders = 0
                Case Else
                    files = 0
                    folders = 0
                    contentSize = 0
            End Select
        Catch ex As Exception
            files = 0
            folders = 0
            contentSize = 0
        End Try
    End Sub

    ''' <summary>
    ''' These delegates let Invoke run grid changes on the grid's own thread.
    ''' </summary>
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub GeneralMethodCallBack()
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
    ''' <summary>
    ''' CreateCells maps values to the grid's columns in order; each row's error is logged on its
    ''' own, so one bad row does not stop the page.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object)
        Try
            Dim row As New DataGridViewRow
            row.CreateCells(contentGridView, values)
            If contentGridView.InvokeRequired Then
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
            Else
                contentGridView.Rows.Add(row)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, "AddRow", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The index returned by Columns.Add locates the new column, which is then made not sortable.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
        Try
            Dim index As Integer
            If contentGridView.InvokeRequired Then
                index = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {columnName, caption})
            Else
                index = contentGridView.Columns.Add(columnName, caption)
            End If
            contentGridView.Columns(index).SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, "AddColumnsToGrid", ex.Message, columnName, caption)
        End Try
    End Sub


    ''' <summary>
    ''' Always goes through Invoke, which also works when already on the grid's thread.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        Try
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, "ClearGridValues", ex.Message)
        End Try
    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        processStatusUpdater.StartProcess(Me, PROCESS_PREVIOUS_PAGE, Nothing)
    End Sub
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.StartProcess(Me, PROCESS_NEXT_PAGE, Nothing)
    End Sub

    Private Sub Close_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click

    End Sub

    ''' <summary>
    ''' Suffixes are tested in order and the base path is cut at the last FolderNone marker. A plain
    ''' path is returned unchanged with the default mode, and so is a path ending in
    ''' TraversalFolderNone. If the marker is missing, LastIndexOf gives -1 and Substring throws,
    ''' which falls back to the whole path and the default mode.
    ''' </summary>
    Public Function FolderTraversal(ByVal sourcePath As String, ByRef OriginalSourcePath As String) As String
        Dim traversal As String = LoadSpecialConstants.FolderTraversalNone
        Try

            If sourcePath.EndsWith(LoadSpecialConstants.TraversalFolderNone) Then
                traversal = LoadSpecialConstants.FolderTraversalNone
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(LoadSpecialConstants.FolderNone))
            ElseIf sourcePath.EndsWith(LoadSpecialConstants.TraversalFolderAndSubFolders) Then
                traversal = LoadSpecialConstants.FolderAndSubFolders
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(LoadSpecialConstants.FolderNone))
            ElseIf sourcePath.EndsWith(LoadSpecialConstants.TraversalFolderFilesOnly) Then
                traversal = LoadSpecialConstants.FolderFilesOnly
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(LoadSpecialConstants.FolderNone))
            ElseIf sourcePath.EndsWith(LoadSpecialConstants.TraversalSubFoldersOnly) Then
                traversal = LoadSpecialConstants.SubFoldersOnly
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(LoadSpecialConstants.FolderNone))
            Else
                traversal = LoadSpecialConstants.FolderTraversalNone
                OriginalSourcePath = sourcePath
            End If
        Catch ex As Exception
            traversal = LoadSpecialConstants.FolderTraversalNone
            OriginalSourcePath = sourcePath
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ShowMetadataForm).Name, "FolderTraversal", ex.Message)
        End Try
        Return traversal
    End Function
    ''' <summary>
    ''' A zero size is shown as "Empty". Through Invoke, the record count is formatted with
    ''' thousands separators; on the form's thread it uses default formatting.
    ''' </summary>
    Private Sub CalculateAndDisplay(ByVal ContentSize As Long)
        If InvokeRequired Then
            Me.Invoke(Sub()
                          If Not ContentSize.Equals(0) Then
                              TotalSizeToMigrateLabel.Text =
                                  String.Format("Total Size : {0} ( {1} )",
                                                _recordCount.ToString("#,##0"), IO.File.StrFormatByteSize(ContentSize))
                          Else
                              TotalSizeToMigrateLabel.Text = String.Format("Total Size : {0} ( {1} )", _recordCount.ToString("#,##0"), "Empty")
                          End If
                      End Sub
            )
        Else
            If Not ContentSize.Equals(0) Then
                TotalSizeToMigrateLabel.Text =
                    String.Format("Total Size : {0} ( {1} )",
                                  _recordCount, IO.File.StrFormatByteSize(ContentSize))
            Else
                TotalSizeToMigrateLabel.Text = String.Format("Total Size : {0} ( {1} )", _recordCount, "Empty")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Example with 2500 records: at offset 1000 both buttons are enabled and the label reads
    ''' "1,001 - 2,000 of 2,500"; at offset 2000, Next is disabled and it reads "2,001 - 2,500 of
    ''' 2,500". With no count, both are disabled and it reads "0 - 0 of 0".
    ''' </summary>
    Private Sub EnableNavigationButtons()
        BackButton.Enabled = _recordIndex <> 0 OrElse _recordCount = 0
        NextButton.Enabled = _recordIndex + PAGE_RECORD_COUNT < _recordCount
        If _recordCount = 0 Then
            BackButton.Enabled = False
            StatusLabel.Text =
                (_recordIndex.ToString("#,##0") + " - " & IIf(NextButton.Enabled, (_recordIndex + PAGE_RECORD_COUNT).ToString("#,##0"), _recordCount.ToString("#,##0")) & " of " &
                 _recordCount.ToString("#,##0"))
        Else
            StatusLabel.Text =
                (((_recordIndex + 1)).ToString("#,##0") + " - " & IIf(NextButton.Enabled, (_recordIndex + PAGE_RECORD_COUNT).ToString("#,##0"), _recordCount.ToString("#,##0")) &
                 " of " &
                 _recordCount.ToString("#,##0"))
        End If
    End Sub
    ''' <summary>
    ''' Sets AutoSizeColumnsMode to None before GridView sizes the columns.
    ''' </summary>
    Private Sub ResizeGridview()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        GridView.ResizeGridView(MetadataDataGridView)
    End Sub
#End Region

#Region "Data Panel Events"
    Private Sub MetadataDataGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetadataDataGridView.CellContentClick
        ' A cell click recalculates the navigation buttons and the range label.
        Me.Invoke(New GeneralMethodCallBack(AddressOf EnableNavigationButtons))
    End Sub

    Private Sub ShowMetadataForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the dialog.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same updater as page loading, so a size total can be cancelled through the same
    ''' ProcessCancel path.
    ''' </summary>
    Private Sub ButtonRecalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRecalculate.Click
        processStatusUpdater.StartProcess(Me, PROCESS_CALCULATE_TOTAL_FILE_SIZE, Nothing)
    End Sub

    ''' <summary>
    ''' Ensures that, the resizing of window does not result in undesired resizing of columns in grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ShowMetadataForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the None state left by ResizeGridview is changed, so any other mode is kept as it
        ' is.
        If MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
            MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
    End Sub

#End Region
End Class
End Namespace
