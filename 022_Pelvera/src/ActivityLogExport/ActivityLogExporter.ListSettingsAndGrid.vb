' Builds a per-library settings report from saved process-result and library-settings XML, and
' drives the error and skip grids, the help browser links and the icon used in grid cells.
' BuildReportRows reads both XML files from ActivityLogPath into a fresh SharePointSession, then
' streams rows through the ReportWriter between OnPrepare and OnEnd. The two sort handlers flip
' which sort column is visible and re-sort whenever a sort option changes. The grid helpers build
' rows and columns on the calling thread but hand every Add, Insert and Clear to GridView.Invoke,
' so they may be called from a worker thread. The navigation handler cancels known help links and
' opens preview dialogs over the task's log, metadata or batch files instead.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports App.CredentialPrompts
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.Updating.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace ActivityLogExport

    Partial Public Class ActivityLogExporter
        Inherits AppUtilities.ExportJobBase

#Region " Report "

        ''' <summary>
        ''' Write the library settings of the last process result to the report
        ''' </summary>
        ''' <param name="Writer"></param>
        ''' <remarks></remarks>
        Private Sub BuildReportRows(ByVal Writer As ReportWriter)
            ' Stays False when the process-result file is missing or its load throws, which sends
            ' the report down the no-result branch.
            Dim HasProcessResult As Boolean = False
            Dim Session As SharePointSession = Nothing
            Try
                Writer.OnPrepare()
                Try
                    ' The session is used only as a holder for the two datasets filled from XML
                    ' below.
                    Session = New SharePointSession("", "", Nothing, CType(4, SPAuthenticationMode))
                    Dim ResultFile As String = String.Concat(ActivityLogPath, ResourceStrings.ProcessResultFileName)
                    If File.Exists(ResultFile) Then
                        ' The result file is read before the settings file, so a failure here also
                        ' skips loading the settings.
                        Session.GetProcessResult().ReadXml(ResultFile)
                        HasProcessResult = True
                    End If
                    Dim SettingsFile As String = String.Concat(ActivityLogPath, ResourceStrings.LibrarySettingsFileName)
                    If File.Exists(SettingsFile) Then
                        Session.GetLibrarySettings().ReadXml(SettingsFile)
                    End If
                Catch excep As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadProcessResultSource, excep.Message)
                    Writer.AddRow(New Object() {excep.Message}, True, False, False, "")
                End Try
                If HasProcessResult Then
                    ' The statistics table is the only part of the process result that the rows
                    ' below read. It is filtered once per library by title.
                    Dim ListStatistics As ExportProcessResult.ListProcessStatisticsDataTable = Session.GetProcessResult().ListProcessStatistics
                    Dim TaskDetails As ExportProcessResult.TaskProcessDetailsDataTable = Session.GetProcessResult().TaskProcessDetails
                    Dim TaskDetailsRow As ExportProcessResult.TaskProcessDetailsRow = Nothing
                    If TaskDetails.Rows.Count = 1 Then
                        TaskDetailsRow = TaskDetails.Rows(0)
                        If TaskDetailsRow IsNot Nothing Then
                            Dim ContainsExtractionError As Boolean = TaskDetailsRow.DoesContainExtractionError
                            Dim TotalTaskErrorCount As Integer = TaskDetailsRow.TotalTaskErrorCount
                        End If
                    End If
                    ' Every library row makes one bold title row carrying its status, a header row
                    ' and four or five setting rows. Then come optional content-type and column
                    ' sections and a blank separator row.
                    If Session.GetLibrarySettings() IsNot Nothing Then
                        Dim LibraryTable As LibrarySettings.LibraryDataTable = Session.GetLibrarySettings().Library
                        Dim ContentTypeTable As LibrarySettings.ContentTypeDataTable = Session.GetLibrarySettings().ContentType
                        Dim ColumnTable As LibrarySettings.LibraryColumnDataTable = Session.GetLibrarySettings().LibraryColumn
                        ' LibraryIndex numbers the libraries from 1 in table order, so the third
                        ' library's title row starts with 3, then the separator, then its title.
                        Dim LibraryIndex As Integer = 1
                        For Each LibraryRow As DataRow In LibraryTable.Rows
                            ' The title is passed through StringFormat.Quotes before it is
                            ' appended to the filter prefix, so a title with spaces still forms
                            ' one literal in the DataTable.Select expression. The rows come back
                            ' in the StatisticsSortOrder order.
                            Dim StatisticsRows() As DataRow = ListStatistics.Select(String.Concat(ResourceStrings.ListTitleFilter, Pelvera.Windows.Application.Text.StringFormat.Quotes(LibraryRow(ResourceStrings.TitleColumn))), ResourceStrings.StatisticsSortOrder)
                            Dim LastStatus As String = String.Empty
                            Dim BaseTemplate As Integer = 0
                            For Each StatisticsRow As DataRow In StatisticsRows
                                ' The first statistics row always sets LastStatus, because it
                                ' starts empty. After that, only rows whose status code is not 1
                                ' overwrite it. For example, codes 1, 2, 1 with texts A, B, C give
                                ' B, while codes 1, 1 give A. With no matching rows, the status
                                ' cell stays empty.
                                If LastStatus = String.Empty Or StatisticsRow(ResourceStrings.StatusCodeColumn) <> 1 Then
                                    LastStatus = CStr(StatisticsRow(ResourceStrings.StatusTextColumn))
                                End If
                            Next
                            ' The base template decides which middle settings are shown. Value 1
                            ' gives the second, third and fourth settings. Any other value gives
                            ' the third setting under its alternate label, plus the fifth setting.
                            BaseTemplate = CInt(LibraryRow(ResourceStrings.BaseTemplateColumn))
                            Writer.AddRow(New Object() {LibraryIndex & ResourceStrings.IndexSeparator & LibraryRow(ResourceStrings.TitleColumn), "", LastStatus}, True, False, False, "")
                            LibraryIndex += 1
                            Writer.AddRow(New Object() {ResourceStrings.SettingsHeader, ResourceStrings.PropertyHeader, ResourceStrings.ValueHeader}, True, False, False, "")
                            ' The setting columns are cast with CBool, so a DBNull in any of them
                            ' throws. The outer handler then logs it and ends the report early.
                            Writer.AddRow(New Object() {"", ResourceStrings.FirstSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.FirstSettingColumn)))}, False, False, False, "")
                            If BaseTemplate = 1 Then
                                Writer.AddRow(New Object() {"", ResourceStrings.SecondSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.SecondSettingColumn)))}, False, False, False, "")
                                Writer.AddRow(New Object() {"", ResourceStrings.ThirdSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.ThirdSettingColumn)))}, False, False, False, "")
                                Writer.AddRow(New Object() {"", ResourceStrings.FourthSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.FourthSettingColumn)))}, False, False, False, "")
                            Else
                                Writer.AddRow(New Object() {"", ResourceStrings.AlternateThirdSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.ThirdSettingColumn)))}, False, False, False, "")
                                Writer.AddRow(New Object() {"", ResourceStrings.FifthSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.FifthSettingColumn)))}, False, False, False, "")
                            End If
                            Writer.AddRow(New Object() {"", ResourceStrings.LastSettingLabel, GetStatusLabel(CBool(LibraryRow(ResourceStrings.LastSettingColumn)))}, False, False, False, "")
                            ' Content types and columns are matched to the library by the same
                            ' quoted-title filter. A section and its header row are written only
                            ' when at least one row matches.
                            Dim ContentTypeRows() As DataRow = ContentTypeTable.Select(String.Concat(ResourceStrings.LibraryTitleFilter, Pelvera.Windows.Application.Text.StringFormat.Quotes(LibraryRow(ResourceStrings.TitleColumn))))
                            If ContentTypeRows.Length > 0 Then
                                Writer.AddRow(New Object() {ResourceStrings.ContentTypeHeader, ResourceStrings.ContentTypeNameHeader}, True, False, False, "")
                                ' The default marker is appended only to the first content type in
                                ' Select order and is cleared after it is used. With types X, Y
                                ' and Z, only X carries the marker.
                                Dim DefaultMarker As String = ResourceStrings.DefaultContentTypeMarker
                                For Each ContentTypeRow As DataRow In ContentTypeRows
                                    Writer.AddRow(New Object() {"", ContentTypeRow(ResourceStrings.TitleColumn) & DefaultMarker}, False, False, False, "")
                                    DefaultMarker = ""
                                Next
                            End If
                            Dim ColumnRows() As DataRow = ColumnTable.Select(String.Concat(ResourceStrings.LibraryTitleFilter, Pelvera.Windows.Application.Text.StringFormat.Quotes(LibraryRow(ResourceStrings.TitleColumn))))
                            If ColumnRows.Length > 0 Then
                                Writer.AddRow(New Object() {ResourceStrings.ColumnsHeader, ResourceStrings.ColumnNameHeader}, True, False, False, "")
                                Dim IsRequired As Boolean = False
                                For Each ColumnRow As DataRow In ColumnRows
                                    ' A DBNull in the required field counts as not required, so
                                    ' such a column gets the optional marker instead of throwing
                                    ' in the conversion.
                                    If Not TypeOf ColumnRow(ResourceStrings.RequiredColumn) Is DBNull Then
                                        IsRequired = Convert.ToBoolean(ColumnRow(ResourceStrings.RequiredColumn))
                                    Else
                                        IsRequired = False
                                    End If
                                    ' Each column row reads as its title, then the required or
                                    ' optional marker, then its column type and the closing
                                    ' suffix, all in one cell.
                                    Writer.AddRow(New Object() {"", ColumnRow(ResourceStrings.TitleColumn) & IIf(IsRequired, ResourceStrings.RequiredMarker, ResourceStrings.OptionalMarker) & ColumnRow(ResourceStrings.ColumnTypeColumn) & ResourceStrings.ColumnTypeSuffix}, False, False, False, "")
                                Next
                            End If
                            ' The blank one-cell row separates one library's block from the next.
                            Writer.AddRow(New Object() {""}, False, False, False, "")
                        Next
                    End If
                Else
                    ' This message is written when no process result was loaded. After a load
                    ' failure it follows the error row.
                    Writer.AddRow(New Object() {ResourceStrings.NoProcessResultMessage}, True, False, False, "")
                End If
                ' OnEndPage and the 100 percent status update run only when no exception reaches
                ' the outer handler. OnEnd in the Finally block runs on every path.
                Writer.OnEndPage()
                UpdateHost.OnProcessStatusUpdate(Writer.ProcessText, 100)
            Catch excep As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.BuildReportSource, excep.Message)
            Finally
                Session = Nothing
                Writer.OnEnd()
            End Try
        End Sub

#End Region

#Region " Sorting "

        ''' <summary>
        ''' Error grid sort based on selected sorting option
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnSortModeChanged(ByVal Sender As Object, ByVal e As EventArgs)
            Try
                ' The error grid and the error sort option control are used together. This mirrors
                ' OnSortOptionChanged, which does the same for the skip grid.
                Dim GridView As DataGridView = ErrorGridHost.ContentView
                ' For the two no-sort task types, the handler leaves the grid's columns and order
                ' untouched.
                If TaskType <> ResourceStrings.NoSortTaskType And TaskType <> ResourceStrings.NoSortTaskTypeAlternate Then
                    ' Index 0 keeps the default display column visible and sorts by the default
                    ' sort column. Any other index shows the alternate column instead and sorts by
                    ' it. Only one of the two displayed columns is visible at a time.
                    Dim SheetSorting As Boolean = ErrorSortOption.SelectedIndex = 0
                    ' An empty column set means the grid has not been built yet, so the named
                    ' column lookups below are skipped rather than attempted.
                    If GridView.Columns.Count > 0 Then
                        If SheetSorting Then
                            GridView.Columns(ResourceStrings.AlternateSortColumn).Visible = False
                            GridView.Columns(ResourceStrings.DefaultDisplayColumn).Visible = True
                            GridView.Sort(GridView.Columns(ResourceStrings.DefaultSortColumn), System.ComponentModel.ListSortDirection.Ascending)
                        Else
                            GridView.Columns(ResourceStrings.AlternateSortColumn).Visible = True
                            GridView.Columns(ResourceStrings.DefaultDisplayColumn).Visible = False
                            GridView.Sort(GridView.Columns(ResourceStrings.AlternateSortColumn), System.ComponentModel.ListSortDirection.Ascending)
                        End If
                    End If
                End If
            Catch excep As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.ErrorSortSource, excep.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Skip grid sort based on selected sorting option
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnSortOptionChanged(ByVal Sender As Object, ByVal e As EventArgs)
            Try
                ' The skip grid uses the same column names and visibility toggle as the error
                ' grid, with its own sort option control.
                Dim GridView As DataGridView = SkipGridHost.ContentView
                If TaskType <> ResourceStrings.NoSortTaskType And TaskType <> ResourceStrings.NoSortTaskTypeAlternate Then
                    Dim SheetSorting As Boolean = SkipSortOption.SelectedIndex = 0
                    If GridView.Columns.Count > 0 Then
                        If SheetSorting Then
                            GridView.Columns(ResourceStrings.AlternateSortColumn).Visible = False
                            GridView.Columns(ResourceStrings.DefaultDisplayColumn).Visible = True
                            GridView.Sort(GridView.Columns(ResourceStrings.DefaultSortColumn), System.ComponentModel.ListSortDirection.Ascending)
                        Else
                            GridView.Columns(ResourceStrings.AlternateSortColumn).Visible = True
                            GridView.Columns(ResourceStrings.DefaultDisplayColumn).Visible = False
                            GridView.Sort(GridView.Columns(ResourceStrings.AlternateSortColumn), System.ComponentModel.ListSortDirection.Ascending)
                        End If
                    End If
                End If
            Catch excep As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.SkipSortSource, excep.Message)
            End Try
        End Sub

#End Region

#Region " Grid Export And Formatting "

        ''' <summary>
        ''' Export the error grid with the selected options
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnFirstFilterClicked(ByVal Sender As Object, ByVal e As EventArgs)
            ' The error grid is wrapped in a GridLoader with its export title, and the four error
            ' option checkboxes are passed to WriteDataRows in order.
            Dim ErrorGridLoader As New GridLoader(Me, ErrorGridHost.ContentView, ResourceStrings.ErrorExportTitle)
            WriteDataRows(ErrorGridLoader, ErrorOptionCheck1.Checked, ErrorOptionCheck2.Checked, ErrorOptionCheck3.Checked, ErrorOptionCheck4.Checked)
        End Sub

        ''' <summary>
        ''' Export the skip grid with the selected options
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnSecondFilterClicked(ByVal Sender As Object, ByVal e As EventArgs)
            ' The skip grid export passes only its two checkboxes, and goes through
            ' FillFilteredReport instead of WriteDataRows.
            Dim SkipGridLoader As New GridLoader(Me, SkipGridHost.ContentView, ResourceStrings.SkipExportTitle)
            FillFilteredReport(SkipGridLoader, SkipOptionCheck1.Checked, SkipOptionCheck2.Checked)
        End Sub

        ''' <summary>
        ''' Add a formatted row to the grid
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <param name="ItemArray"></param>
        ''' <param name="IsBold"></param>
        ''' <param name="HeaderAlignment"></param>
        ''' <param name="RowHeaderAlignment"></param>
        ''' <param name="CellTag"></param>
        ''' <remarks></remarks>
        Private Sub AddStyledRow(ByVal GridView As DataGridView, ByVal ItemArray() As Object, Optional ByVal IsBold As Boolean = False, Optional ByVal HeaderAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal RowHeaderAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal CellTag As String = "")
            ' CreateCells makes one cell per grid column and fills it from ItemArray by position.
            ' The grid must therefore already have its columns before any row is built.
            Dim FormatedRow1 As New DataGridViewRow
            FormatedRow1.CreateCells(GridView, ItemArray)
            If IsBold Then
                ' The bold font is derived from the grid's default cell font, so it keeps that
                ' font's family and size.
                FormatedRow1.DefaultCellStyle.Font = New Font(GridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            ' The alignment applies to the whole row first. The first cell is then overridden, so
            ' a row can have a differently aligned leading cell.
            FormatedRow1.DefaultCellStyle.Alignment = HeaderAlignment
            FormatedRow1.Cells(0).Style.Alignment = RowHeaderAlignment
            ' The tag is set only when the info column exists and a non-empty tag is given.
            ' Otherwise the row is added without any info-cell setup.
            If GridView.Columns.Contains(ResourceStrings.InfoColumn) AndAlso _
                        Not String.IsNullOrEmpty(CellTag) Then
                Dim InfoColumnIndex As Integer = GridView.Columns(ResourceStrings.InfoColumn).Index
                FormatedRow1.Cells(InfoColumnIndex).Tag = CellTag
                FormatedRow1.Cells(InfoColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
            ' Invoke runs Rows.Add on the thread that owns the grid and waits for it to finish.
            ' Rows are therefore added in call order even from a background thread.
            GridView.Invoke(New AddRowDelegate(AddressOf GridView.Rows.Add), New Object() {FormatedRow1})
        End Sub

        ''' <summary>
        ''' Add a row to the grid with an optional link styled cell
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <param name="ItemArray"></param>
        ''' <param name="IsUnderline"></param>
        ''' <param name="ColumnIndex"></param>
        ''' <remarks></remarks>
        Private Sub AddLinkRow(ByVal GridView As DataGridView, ByVal ItemArray() As Object, ByVal IsUnderline As Boolean, ByVal ColumnIndex As Integer)
            Dim FormatedRow1 As New DataGridViewRow
            FormatedRow1.CreateCells(GridView, ItemArray)
            FormatedRow1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' The row's Tag records which cell holds the link-styled value, so that index can be
            ' read back from the row later.
            FormatedRow1.Tag = ColumnIndex
            ' Only the cell at ColumnIndex is restyled, with an underline on the grid's default
            ' font and a blue foreground. Other cells keep the row's top-left default alignment.
            If IsUnderline Then
                FormatedRow1.Cells(ColumnIndex).Style.Font = New Font(GridView.DefaultCellStyle.Font, System.Drawing.FontStyle.Underline)
                FormatedRow1.Cells(ColumnIndex).Style.ForeColor = Color.Blue
            End If
            GridView.Invoke(New AddRowDelegate(AddressOf GridView.Rows.Add), New Object() {FormatedRow1})
        End Sub

        ''' <summary>
        ''' Insert a formatted row into the grid at the given position
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <param name="ItemArray"></param>
        ''' <param name="InsertAt"></param>
        ''' <param name="IsBold"></param>
        ''' <param name="HeaderAlignment"></param>
        ''' <remarks></remarks>
        Private Sub InsertGridRow(ByVal GridView As DataGridView, ByVal ItemArray() As Object, Optional ByVal InsertAt As Integer = 0, Optional ByVal IsBold As Boolean = False, Optional ByVal HeaderAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim FormatedRow1 As New DataGridViewRow
            FormatedRow1.CreateCells(GridView, ItemArray)
            If IsBold Then
                FormatedRow1.DefaultCellStyle.Font = New Font(GridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            FormatedRow1.DefaultCellStyle.Alignment = HeaderAlignment
            ' A position at or past the current row count falls back to Add. For example, InsertAt
            ' 5 on a 3-row grid appends the row as the fourth row. The default of 0 puts the row
            ' at the top of a non-empty grid.
            If InsertAt < GridView.Rows.Count Then
                GridView.Invoke(New InsertRowDelegate(AddressOf GridView.Rows.Insert), New Object() {InsertAt, FormatedRow1})
            Else
                GridView.Invoke(New AddRowDelegate(AddressOf GridView.Rows.Add), New Object() {FormatedRow1})
            End If
        End Sub

        ''' <summary>
        ''' Clear the grid's rows
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <remarks></remarks>
        Private Sub ClearGridRows(ByVal GridView As DataGridView)
            ' Clearing also goes through Invoke, so it is ordered with row adds that are queued
            ' from the same thread.
            GridView.Invoke(New ClearRowsDelegate(AddressOf GridView.Rows.Clear))
        End Sub

        ''' <summary>
        ''' Format grid columns width
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <remarks></remarks>
        Private Sub ResetColumnSizing(ByVal GridView As DataGridView)
            ' Switching to Fill first stretches the columns to the grid's width. Switching back to
            ' None then frees those widths for AppUtilities.ComHandles.AutoFitColumns and for the
            ' user to resize.
            GridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            GridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            AppUtilities.ComHandles.AutoFitColumns(GridView)
        End Sub

        ''' <summary>
        ''' Add a new text or image column to the grid
        ''' </summary>
        ''' <param name="GridView"></param>
        ''' <param name="columnName"></param>
        ''' <param name="ColumnHeader"></param>
        ''' <param name="columnDataType"></param>
        ''' <param name="IsImageColumn"></param>
        ''' <remarks></remarks>
        Private Sub AddGridColumn(ByVal GridView As DataGridView, ByVal columnName As String, ByVal ColumnHeader As String, ByVal columnDataType As Type, Optional ByVal IsImageColumn As Boolean = False)
            ' The columnDataType argument is used only for text columns. Image columns ignore it.
            If IsImageColumn Then
                Dim ImageColumn As New System.Windows.Forms.DataGridViewImageColumn
                ImageColumn.Name = columnName
                ImageColumn.HeaderText = ColumnHeader
                ImageColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                ' Image columns get a fixed 70-pixel width and are excluded from auto-sizing, so
                ' they are not widened by the fitting step in ResetColumnSizing.
                ImageColumn.Width = 70
                ' With ValuesAreIcons set, the cells expect Icon values such as the one
                ' CreateInformationIcon returns. A null NullValue makes empty cells draw nothing
                ' instead of the default missing-image glyph.
                ImageColumn.ValuesAreIcons = True
                ImageColumn.DefaultCellStyle.NullValue = Nothing
                ImageColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Dim NewImageColumnIndex As Integer = CInt(GridView.Invoke(New AddColumnDelegate(AddressOf GridView.Columns.Add), New Object() {ImageColumn}))
            Else
                Dim column As New System.Windows.Forms.DataGridViewTextBoxColumn
                column.Name = columnName
                column.HeaderText = ColumnHeader
                ' Columns.Add returns the new column's index, and that index is used to set
                ' ValueType. ValueType then governs how the cells format and sort their values.
                Dim NewColumnIndex As Integer = CInt(GridView.Invoke(New AddColumnDelegate(AddressOf GridView.Columns.Add), New Object() {column}))
                GridView.Columns(NewColumnIndex).ValueType = columnDataType
            End If
        End Sub

        ''' <summary>
        ''' Display web content of the header help link 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnBrowserNavigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
            Dim TaskSettingsFile As TaskSettings = Nothing
            Try
                ' Only the listed help paths are intercepted. Each one cancels the browser
                ' navigation and opens a dialog instead, while any other URL navigates normally.
                If e.Url.AbsolutePath = ResourceStrings.ErrorItemsPath OrElse e.Url.AbsolutePath = ResourceStrings.ErrorItemsAlternatePath Then
                    e.Cancel = True
                    Dim LookupView As New DataPreviewDialog
                    ' Each intercepted link reopens and loads the task settings file from the
                    ' activity log folder. A dialog therefore reflects the settings on disk at
                    ' click time.
                    TaskSettingsFile = TaskSettings.Open(TaskName, TaskType, String.Concat(ActivityLogPath, ResourceStrings.TaskSettingsFileName))
                    TaskSettingsFile.Load(True)
                    ' The error and skipped links share the same activity log reader and field
                    ' list. They differ only in the filter string and in IsUpdateMode, which is
                    ' True for errors and False for skipped items.
                    TaskSettingsFile.GetActivityLogReader().FilterString = ResourceStrings.ErrorFilterString
                    TaskSettingsFile.GetActivityLogReader().Fields = ResourceStrings.LogFields
                    LookupView.DataFilePageReader = TaskSettingsFile.GetActivityLogReader()
                    LookupView.PrepareRowCountByItself = True
                    LookupView.UpdateItemsMode = True
                    LookupView.IsUpdateMode = True
                    ' The dialog owner is read late-bound from the help host's view, through the
                    ' property named by ViewOwnerProperty.
                    LookupView.ShowDialog(CallByName(HelpContentHost.View, ResourceStrings.ViewOwnerProperty, CallType.Get))
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' disposed explicitly here.
                    LookupView.Dispose()
                ElseIf e.Url.AbsolutePath = ResourceStrings.SkippedItemsPath OrElse e.Url.AbsolutePath = ResourceStrings.SkippedItemsAlternatePath Then
                    e.Cancel = True
                    Dim LookupView As New DataPreviewDialog
                    TaskSettingsFile = TaskSettings.Open(TaskName, TaskType, String.Concat(ActivityLogPath, ResourceStrings.TaskSettingsFileName))
                    TaskSettingsFile.Load(True)
                    TaskSettingsFile.GetActivityLogReader().FilterString = ResourceStrings.SkippedFilterString
                    TaskSettingsFile.GetActivityLogReader().Fields = ResourceStrings.LogFields
                    LookupView.DataFilePageReader = TaskSettingsFile.GetActivityLogReader()
                    LookupView.PrepareRowCountByItself = True
                    LookupView.UpdateItemsMode = True
                    LookupView.IsUpdateMode = False
                    LookupView.ShowDialog(CallByName(HelpContentHost.View, ResourceStrings.ViewOwnerProperty, CallType.Get))
                    LookupView.Dispose()
                ElseIf e.Url.AbsolutePath = ResourceStrings.MetadataPath OrElse e.Url.AbsolutePath = ResourceStrings.MetadataAlternatePath Then
                    e.Cancel = True
                    Dim MetadataView As New DataPreviewDialog
                    TaskSettingsFile = TaskSettings.Open(TaskName, TaskType, String.Concat(ActivityLogPath, ResourceStrings.TaskSettingsFileName))
                    TaskSettingsFile.Load(True)
                    ' The metadata and batch links both reuse the Lookup reader. They repoint its
                    ' file and sheet at the metadata or batch workbook before handing it to the
                    ' dialog.
                    If File.Exists(TaskSettingsFile.Lookup.MetadataFile) Then
                        TaskSettingsFile.Lookup.FileName = TaskSettingsFile.Lookup.MetadataFile
                        TaskSettingsFile.Lookup.SheetName = TaskSettingsFile.Lookup.MetadataSheet
                        MetadataView.DataFilePageReader = TaskSettingsFile.Lookup
                        MetadataView.PrepareRowCountByItself = True
                        MetadataView.UpdateItemsMode = False
                        MetadataView.IsUpdateMode = True
                        MetadataView.ShowDialog(CallByName(HelpContentHost.View, ResourceStrings.ViewOwnerProperty, CallType.Get))
                    Else
                        ' A missing file is reported in a warning box that names the path. The
                        ' dialog is never shown but is still disposed below.
                        MessageBox.Show(String.Format(ResourceStrings.FileNotFoundFormat, TaskSettingsFile.Lookup.MetadataFile), ResourceStrings.MetadataCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    MetadataView.Dispose()
                ElseIf e.Url.AbsolutePath = ResourceStrings.BatchPath OrElse e.Url.AbsolutePath = ResourceStrings.BatchAlternatePath Then
                    e.Cancel = True
                    Dim BatchView As New DataPreviewDialog
                    TaskSettingsFile = TaskSettings.Open(TaskName, TaskType, String.Concat(ActivityLogPath, ResourceStrings.TaskSettingsFileName))
                    TaskSettingsFile.Load(True)
                    If File.Exists(TaskSettingsFile.BatchOptions.BatchFileName) Then
                        TaskSettingsFile.Lookup.FileName = TaskSettingsFile.BatchOptions.BatchFileName
                        TaskSettingsFile.Lookup.SheetName = TaskSettingsFile.BatchOptions.BatchSheetName
                        BatchView.DataFilePageReader = TaskSettingsFile.Lookup
                        BatchView.PrepareRowCountByItself = True
                        BatchView.UpdateItemsMode = False
                        BatchView.IsUpdateMode = True
                        BatchView.ShowDialog(CallByName(HelpContentHost.View, ResourceStrings.ViewOwnerProperty, CallType.Get))
                    Else
                        MessageBox.Show(String.Format(ResourceStrings.FileNotFoundFormat, TaskSettingsFile.BatchOptions.BatchFileName), ResourceStrings.BatchCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    BatchView.Dispose()
                ElseIf e.Url.AbsolutePath = ResourceStrings.InfoPath Then
                    e.Cancel = True
                    ' InfoDialog.Initialize is called before the dialog is constructed. The Using
                    ' block disposes the info dialog when it closes, even if ShowDialog throws.
                    InfoDialog.Initialize()
                    Using InfoView As New InfoDialog(String.Empty)
                        InfoView.ShowDialog()
                    End Using
                End If
            Catch excep As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.NavigationModuleName, ResourceStrings.NavigatingSource, excep.Message)
            Finally
                TaskSettingsFile = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' DestroyIcon releases the unmanaged icon handle that Bitmap.GetHicon creates, which the
        ''' Icon class does not free by itself.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

        ''' <summary>
        ''' Create a small information icon
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CreateInformationIcon() As Icon
            ' The target size is the system small-icon size, for example 16 by 16 at standard DPI.
            ' The stock information icon is scaled down into it.
            Dim iconSizeOfBitMap As Size = SystemInformation.SmallIconSize
            Dim NewBitmap As New Bitmap(iconSizeOfBitMap.Width, iconSizeOfBitMap.Height)
            Using bitmapGraphics As Graphics = Graphics.FromImage(NewBitmap), InfoBitmap As Bitmap = SystemIcons.Information.ToBitmap()
                ' High-quality bicubic interpolation keeps the downscaled icon smooth instead of
                ' blocky.
                bitmapGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                bitmapGraphics.DrawImage(InfoBitmap, New Rectangle(Point.Empty, iconSizeOfBitMap))
            End Using
            ' GetHicon allocates a native icon handle. Icon.FromHandle does not take ownership of
            ' that handle.
            Dim IconHandle As IntPtr = NewBitmap.GetHicon()
            ' Cloning gives an Icon that no longer depends on the handle, so the handle can be
            ' destroyed on the next line without invalidating the returned icon. The caller owns
            ' the returned Icon.
            Dim GetIcon As Icon = CType(Icon.FromHandle(IconHandle).Clone(), Icon)
            DestroyIcon(IconHandle)
            ' The intermediate bitmap is needed only to produce the handle and is disposed once
            ' the icon has been cloned.
            NewBitmap.Dispose()
            Return GetIcon
        End Function

#End Region

    End Class
End Namespace
