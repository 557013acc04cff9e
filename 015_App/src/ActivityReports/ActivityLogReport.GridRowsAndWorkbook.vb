' Fills the activity report's grid and tree controls and writes the exported workbook. Child rows
' are loaded only when needed: a row's Tag holds the folder path to load, and the Tag is cleared
' once the load has run. AddSearchRow and AddMatchedRow share the fields currentPath, currentSite,
' matchedRowLocation, lastChildRow and listRowCount. The first call only records the reference
' path, and each later call adds a row only when the parent path it derives matches that
' reference. The column and row helpers pass their collection changes through Control.Invoke so
' they run on the grid's own thread. ExportReport first creates an empty spreadsheet package, then
' lets each selected sheet writer reopen the same file by name, and last writes the optional
' template copy and HTML export.
Imports Pelvera.SPListX.Exporting.Model
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports App.Export.Forms

Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase

    ''' <summary>
    ''' Only a row whose Tag is set gets loaded, because the Tag carries the folder path handed to
    ''' RowDataSource.GetChildRows.
    ''' </summary>
    Private Sub LoadChildRows(ByVal row As ExportControls.GridRow)
        If row.Tag IsNot Nothing Then
            Dim childrow As ExportControls.GridRow = Nothing
            Try
                ' A single bold font, built from the row's own font, is shared by every child row
                ' that has a positive count.
                Dim customFont As New System.Drawing.Font(row.DefaultCellStyle.Font, FontStyle.Bold)
                Dim folderpath As String = row.Tag.ToString()
                ' Existing children, such as a placeholder added by an earlier load, are removed
                ' first, so loading again replaces the children rather than duplicating them.
                row.ChildRows().Clear()
                For Each values As String() In RowDataSource.GetChildRows(folderpath)
                    ' values(11) goes through Convert.ToInt32, so a non-numeric value throws and
                    ' ends the loop in the Catch below, keeping the children added so far.
                    If Convert.ToInt32(values(11)) > 0 Then
                        childrow = row.ChildRows.Add(values)
                        childrow.Tag = values(12)
                        childrow.DefaultCellStyle.Font = customFont
                        ' For a folder item, one placeholder child is added under the new row. The
                        ' row's own children are loaded later from the path stored in its Tag.
                        If String.Equals(ReportStrings.FolderItemType(), values(13), StringComparison.InvariantCultureIgnoreCase) Then
                            childrow.ChildRows.Add(ReportStrings.PlaceholderRowText())
                        End If
                    ElseIf IsKnownPathPrefix(values(8)) Then
                        ' A row with a zero count is added, with no Tag, only when its path in
                        ' column 8 has a known prefix; every other such row is dropped.
                        CType(row.ChildRows.Add(values), DataGridViewRow).Tag = Nothing
                    End If
                Next
            Catch ex As Exception
                ' Errors are only logged here, and the row still has its Tag cleared below.
                Logging.LogManager.Instance().WriteToLog(ReportStrings.LoadChildRowsLogSource(), ReportStrings.LoadChildRowsLogMethod(), ex.Message)
            End Try
        End If
        ' The Tag is cleared whether or not the load succeeded, so the Tag check at the top stops
        ' a later call from loading this row again.
        row.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Callers depend on the order of calls: the first call, made while currentPath is empty, only
    ''' sets currentPath and previousLocation, and later calls add rows relative to that path.
    ''' </summary>
    Private Sub AddSearchRow(ByVal row As ExportControls.GridRow, ByVal values As Object(), ByVal searchTypeLibrary As Boolean, _
                    ByVal addAtPos As Integer, ByVal searchColumn As Boolean, ByVal searchColumnValue As Int16)
        ' The prefix is removed and trailing whitespace trimmed, and the result is written back
        ' into values(0), so the caller's array holds the cleaned location.
        values.SetValue(values.GetValue(0).ToString.Replace(ReportStrings.LocationPrefix(), "").TrimEnd, 0)
        Dim strCurTitle As String = String.Empty
        If Not String.IsNullOrEmpty(currentPath) Then
            strCurTitle = values(0).ToString
            Dim inxPos As Integer = 0
            ' With searchColumnValue 1 the whole location is compared. Otherwise the last segment
            ' is removed, so "/s/l/f" becomes "/s/l". A location with no "/" makes LastIndexOf
            ' return -1, and Substring then throws.
            If searchColumnValue = 1 Then
                strCurTitle = values(0).ToString
            Else
                inxPos = strCurTitle.LastIndexOf("/"c)
                strCurTitle = strCurTitle.Substring(0, inxPos)
            End If
            ' At the site marker, when the paths still differ, one more segment is removed, or two
            ' for searchColumnValue 0. For example "/s/l/f/i" becomes "/s/l/f", then "/s/l", then
            ' "/s".
            If String.Equals(currentSite, ReportStrings.SiteMarker()) AndAlso _
                Not String.Equals(currentPath, strCurTitle) Then
                inxPos = strCurTitle.LastIndexOf("/"c)
                strCurTitle = strCurTitle.Substring(0, inxPos)
                If searchColumnValue = 0 Then
                    inxPos = strCurTitle.LastIndexOf("/"c)
                    strCurTitle = strCurTitle.Substring(0, inxPos)
                End If

            End If
            If String.Equals(currentPath, strCurTitle) Then
                inxPos = values(0).ToString.LastIndexOf("/"c)
                If searchColumnValue = 0 Then
                    ' In mode 0 a row is kept only if column 5 contains the search text. With no
                    ' matchedRowLocation it becomes a new level-5 child and is counted; otherwise
                    ' it is nested under the last such child and not counted.
                    If values(5).ToString.Contains(searchColumnText.ToString) Then
                        If String.IsNullOrEmpty(matchedRowLocation) Then
                            lastChildRow = row.ChildRows.Add(values)
                            lastChildRow.HierarchyLevel = 5
                            listRowCount = listRowCount + 1
                        ElseIf lastChildRow IsNot Nothing AndAlso searchColumnValue = 0 Then
                            lastChildRow.ChildRows.Add(values)
                        End If
                    End If
                ElseIf searchColumnValue = 1 Then
                    ' Mode 1 needs both the search text and matchedRowLocation to be non-empty.
                    ' Trailing slashes are stripped before the bold level-5 row is added and
                    ' counted.
                    If Not String.IsNullOrEmpty(searchColumnText) AndAlso Not String.IsNullOrEmpty(matchedRowLocation) Then
                        values.SetValue(values.GetValue(0).ToString.TrimEnd("/"c), 0)
                        lastChildRow = row.ChildRows.Add(values)
                        Dim CFont As New System.Drawing.Font(row.DefaultCellStyle.Font, FontStyle.Bold)
                        lastChildRow.DefaultCellStyle.Font = CFont
                        lastChildRow.HierarchyLevel = 5
                        listRowCount = listRowCount + 1
                    End If
                End If
            End If
        Else
            ' On the first call the reference path is stored with trailing slashes removed, so
            ' "/s/l/" becomes "/s/l", and no row is added.
            currentPath = values(0).ToString.TrimEnd("/"c)
        End If
        ' Set on every call, including the first, from the cleaned location.
        previousLocation = CStr(values(0))
    End Sub

    ''' <summary>
    ''' Derives the parent path the same way as AddSearchRow, except that the last segment is always
    ''' removed first and no search text is checked. Mode 0 adds a counted plain row. Any other mode
    ''' adds an uncounted bold row and nests a copy of the same values under it.
    ''' </summary>
    Private Sub AddMatchedRow(ByVal row As ExportControls.GridRow, ByVal values As Object(), ByVal searchTypeLibrary As Boolean, _
                    ByVal addAtPos As Integer, ByVal searchColumn As Boolean, ByVal searchColumnValue As Int16)
        Dim strCurTitle As String
        values.SetValue(values.GetValue(0).ToString.Replace(ReportStrings.LocationPrefix(), "").TrimEnd, 0)
        If Not String.IsNullOrEmpty(currentPath) Then

            Dim inxPos As Integer = 0
            strCurTitle = CStr(values.GetValue(0))
            inxPos = strCurTitle.LastIndexOf("/"c)
            strCurTitle = strCurTitle.Substring(0, inxPos)
            If String.Equals(currentSite, ReportStrings.SiteMarker()) AndAlso _
                Not String.Equals(currentPath, strCurTitle) Then
                inxPos = strCurTitle.LastIndexOf("/"c)
                strCurTitle = strCurTitle.Substring(0, inxPos)
                If searchColumnValue = 0 Then
                    inxPos = strCurTitle.LastIndexOf("/"c)
                    strCurTitle = strCurTitle.Substring(0, inxPos)
                End If
            End If
            If String.Equals(currentPath, strCurTitle) Then
                If searchColumnValue = 0 Then
                    row.ChildRows.Add(values)
                    listRowCount = listRowCount + 1
                Else
                    Dim childrow As ExportControls.GridRow = row.ChildRows.Add(values)
                    Dim CFont As New System.Drawing.Font(row.DefaultCellStyle.Font, FontStyle.Bold)
                    childrow.DefaultCellStyle.Font = CFont
                    ' The same values array is added again as a child of the bold row, so the data
                    ' appears at both levels.
                    childrow.ChildRows.Add(values)
                End If
            End If
        Else
            currentPath = values.GetValue(0).ToString().TrimEnd("/"c)
        End If
    End Sub

    ''' <summary>
    ''' The row is built here but only attached inside Invoke. With 3 existing rows, insertPosition
    ''' 1 inserts it second, while insertPosition 5 appends it as the fourth row. The default 0 puts
    ''' it at the top of a grid that is not empty.
    ''' </summary>
    Private Sub AddGridRow(ByVal dataGrid As DataGridView, ByVal itemArray As Object(), _
                    Optional ByVal insertPosition As Integer = 0, _
                    Optional ByVal setBold As Boolean = False, _
                    Optional ByVal sourceColumnAlignment As System.Windows.Forms.DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft _
                    )
        Dim row As New DataGridViewRow
        ' CreateCells shapes the cells from the grid's current columns, so the columns must
        ' already exist.
        row.CreateCells(dataGrid, itemArray)
        If setBold Then
            row.DefaultCellStyle.Font = New System.Drawing.Font(dataGrid.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        row.DefaultCellStyle.Alignment = sourceColumnAlignment
        If insertPosition < dataGrid.Rows.Count Then
            dataGrid.Invoke(New InsertRowDelegate(AddressOf dataGrid.Rows.Insert), insertPosition, row)
        Else
            dataGrid.Invoke(New AddRowDelegate(AddressOf dataGrid.Rows.Add), row)
        End If
    End Sub

    Private Sub ClearGridRows(ByVal dataGrid As DataGridView)
        dataGrid.Invoke(New ClearRowsDelegate(AddressOf dataGrid.Rows.Clear))
    End Sub

    'this sub procedure for clear the row
    Private Sub ClearTreeRows(ByVal dataGrid As ExportControls.ContentTree)
        ' The tree's own TreeRows collection is cleared on the control's thread.
        dataGrid.Invoke(New ClearRowsDelegate(AddressOf dataGrid.TreeRows.Clear))
    End Sub

    Private Sub ClearChildRows(ByVal gridRow As ExportControls.GridRow)
        ' Unlike the other helpers, this runs on the calling thread without Invoke.
        gridRow.ChildRows.Clear()
    End Sub

    'optimize autosize columns
    Private Sub AutoSizeGridColumns(ByVal dgvview As DataGridView)
        ' Setting Fill and then None sizes the columns once to the grid's width and then stops
        ' automatic sizing before the native resize.
        dgvview.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvview.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppEnvironment.NativeHandles.ResizeColumns(dgvview)
    End Sub

    Private Sub AddTreeColumn(ByVal dataView As ExportControls.ContentTree, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type, Optional ByVal visibility As Boolean = True)
        ' Columns.Add(name, header) returns the new column's index, which is then used to set the
        ' value type and visibility outside Invoke.
        Dim intColumnIndex As Integer = CInt(dataView.Invoke(New AddColumnDelegate(AddressOf dataView.Columns.Add), columnName, columnHeader))
        dataView.Columns.Item(intColumnIndex).ValueType = type
        dataView.Columns.Item(intColumnIndex).Visible = visibility
    End Sub

    Private Sub AddGridColumn(ByVal dataGrid As DataGridView, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type)
        Dim index As Integer = CInt(dataGrid.Invoke(New AddColumnDelegate(AddressOf dataGrid.Columns.Add), columnName, columnHeader))
        dataGrid.Columns.Item(index).ValueType = type
    End Sub

    Private Sub AddLinkColumn(ByVal dataGrid As DataGridView, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type)
        Dim linkColumn As New DataGridViewLinkColumn
        linkColumn.Name = columnName
        linkColumn.HeaderText = columnHeader
        ' A prebuilt link column goes through the single-argument Columns.Add overload, which also
        ' returns its index.
        Dim index As Integer = CInt(dataGrid.Invoke(New AddLinkColumnDelegate(AddressOf dataGrid.Columns.Add), linkColumn))
        dataGrid.Columns.Item(index).ValueType = type
    End Sub

    ''' <summary>
    ''' Each branch matches one of two paths against the URL, cancels the navigation and opens a
    ''' dialog instead. Any other URL navigates normally, and exceptions are only logged.
    ''' </summary>
    Private Sub ReportBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)

        Dim newsettings As TaskSettings = Nothing
        Try

            If e.Url.AbsolutePath = ReportStrings.ItemsToExportPath() OrElse e.Url.AbsolutePath = ReportStrings.ItemsToExportPathAlt() Then
                e.Cancel = True
                Using searchForm As New ItemImport.PagedExportForm()
                ' This branch reads settings from the activity log folder, while the metadata and
                ' batch branches read them from the protocol log folder.
                newsettings = TaskSettings.Open(Me.TaskName, Me.TaskType, ActivityLogPath + ReportStrings.TaskSettingsFileName())
                newsettings.LoadSettings(True)
                ' The SQL reader is used only when both the task type and the search mode are SQL.
                ' Because And does not short-circuit, both conditions are evaluated.
                If newsettings.GetTaskType() = ReportStrings.SqlTaskType() And newsettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.SQL Then
                    searchForm.PagewiseReader = newsettings.GetSqlReader()
                Else
                    searchForm.PagewiseReader = newsettings.GetExcelReader()
                End If
                searchForm.PrepareRecordCountByItself = True
                searchForm.TaskType = newsettings.GetTaskType()
                searchForm.settingname = newsettings.GetSettingName()
                searchForm.ItemsToExportMode = True
                ' The dialog owner is read by a late-bound property get on HostView.View, using
                ' the member name from ReportStrings.
                searchForm.ShowDialog(CallByName(Me.HostView.View, ReportStrings.ViewOwnerMemberName(), CallType.Get))
                End Using

            ElseIf e.Url.AbsolutePath = ReportStrings.MetadataPath() OrElse _
            e.Url.AbsolutePath = ReportStrings.MetadataPathAlt() Then
                e.Cancel = True
                Using searchForm As New ItemImport.PagedExportForm()
                newsettings = TaskSettings.Open(Me.TaskName, Me.TaskType, AppEnvironment.AppPaths.GetProtocolLogFolder())
                newsettings.LoadSettings(True)
                ' The export folder is opened only if it exists; otherwise the click does nothing.
                If Directory.Exists(newsettings.Metadata.MetadataFileExportPath) Then
                    Process.Start(newsettings.Metadata.MetadataFileExportPath)
                End If
                End Using
            ElseIf e.Url.AbsolutePath = ReportStrings.BatchFilePath() OrElse _
            e.Url.AbsolutePath = ReportStrings.BatchFilePathAlt() Then
                e.Cancel = True
                Using searchForm As New ItemImport.PagedExportForm()
                newsettings = TaskSettings.Open(Me.TaskName, Me.TaskType, AppEnvironment.AppPaths.GetProtocolLogFolder())
                newsettings.LoadSettings(True)
                ' The batch workbook must exist. The reader is given its file and sheet before the
                ' paged form opens; otherwise a warning naming the file is shown.
                If IO.File.Exists(newsettings.BatchOptions.BatchFileName) Then
                    newsettings.GetExcelReader().FileName = newsettings.BatchOptions.BatchFileName
                    newsettings.GetExcelReader().SheetName = newsettings.BatchOptions.BatchSheetName
                    searchForm.PagewiseReader = newsettings.GetExcelReader()
                    searchForm.PrepareRecordCountByItself = True
                    searchForm.ItemsToExportMode = True
                    searchForm.TaskType = newsettings.GetTaskType()
                    searchForm.ShowDialog(Me.HostView)
                Else
                    MessageBox.Show(String.Format(ReportStrings.BatchFileNotFoundMessage(), newsettings.BatchOptions.BatchFileName), ReportStrings.BatchFileNotFoundCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                End Using
            ElseIf e.Url.AbsolutePath = ReportStrings.SessionPath() OrElse _
            e.Url.AbsolutePath = ReportStrings.SessionPathAlt() Then
                e.Cancel = True
                ' Shows a PreviewDialog built from an empty string, owned by HostView.
                Using targetFile As New ItemImport.PreviewDialog(String.Empty)
                    targetFile.ShowDialog(Me.HostView)
                End Using
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.NavigatingLogSource(), ReportStrings.NavigatingLogMethod(), ex.Message)
        Finally
            newsettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies an embedded resource into the given file, replacing any existing file
    ''' (FileMode.Create), after making sure the report folder exists. Unlike the other methods
    ''' here, it logs errors and then rethrows them.
    ''' </summary>
    Private Sub WriteTemplateWorkbook(ByVal file As String)
        Dim fs As FileStream = Nothing
        Dim Stream As Stream = Nothing

        Try

            If Not Directory.Exists(AppEnvironment.AppPaths.GetReportFolder()) Then
                Directory.CreateDirectory(AppEnvironment.AppPaths.GetReportFolder())
            End If
            ' A resource name that is not found yields Nothing. The Read below then throws, which
            ' is logged and passed on to the caller.
            Stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ReportStrings.TemplateResourceName())
            fs = New FileStream(file, FileMode.Create, FileAccess.ReadWrite)

            Dim bw As New BinaryWriter(fs)
            If (bw IsNot Nothing) Then
                ' In VB the bound is inclusive, so the buffer holds 4097 bytes.
                Dim b(4096) As Byte
                Dim r As Integer = Stream.Read(b, 0, b.Length)
                ' Read returns 0 only at the end of the stream; each pass writes just the r bytes
                ' read.
                Do While (r > 0)
                    bw.Write(b, 0, r)
                    Array.Clear(b, 0, b.Length)
                    r = Stream.Read(b, 0, b.Length)
                Loop
            End If
            If (bw IsNot Nothing) Then
                bw.Flush()
                ' Closing the BinaryWriter also closes fs. The Finally block closes fs again to
                ' cover an exception thrown before this point.
                bw.Close()
                bw = Nothing
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.TemplateLogSource(), ReportStrings.TemplateLogMethod(), ex.Message)
            Throw
        Finally
            If fs IsNot Nothing Then
                fs.Close() 'does flush as well
                fs = Nothing
            End If
            If Stream IsNot Nothing Then
                Stream.Flush()
                Stream.Close()
                Stream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Every key looked up in dict must be present. A missing key throws KeyNotFoundException,
    ''' which is caught below and shown to the user.
    ''' </summary>
    Private Sub ExportReport(ByVal fileName As String, ByVal dict As Dictionary(Of String, Boolean))
        Try
            processStatusUpdater1.UpdateStatus(ReportStrings.ExportProgressText(), 0)
            If IO.File.Exists(fileName) Then
                IO.File.Delete(fileName)
            End If
            Dim wbPartR As WorkbookPart
            ' The Using block closes the package after the styles, the shared string table and an
            ' empty Sheets element are saved, so each writer below can open the file.
            Using docR As SpreadsheetDocument = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook)
                wbPartR = docR.AddWorkbookPart()
                wbPartR.Workbook = New Spreadsheet.Workbook
                ' Add a SharedStringTablePart and a CellStyleSheetPart.
                docR.WorkbookPart.AddNewPart(Of SharedStringTablePart)()
                docR.WorkbookPart.AddNewPart(Of WorkbookStylesPart)()
                Dim stylePartR As WorkbookStylesPart = _
                docR.WorkbookPart.GetPartsOfType(Of WorkbookStylesPart).First
                stylePartR.Stylesheet = BuildStylesheet()
                Dim SheetsR As Spreadsheet.Sheets = New Spreadsheet.Sheets()
                docR.WorkbookPart.Workbook.AppendChild(SheetsR)
                ' Save out the WorkbookPart XML.
                wbPartR.Workbook.Save()
            End Using

            ' Sheets are written in the order of these checks, and each writer is disposed in
            ' Finally even when its step throws, before the outer Catch runs.
            If dict(ReportStrings.ReportBodySheetKey()) Then
                Dim sheetWriter As New ExcelSheetWriter(Me, fileName)
                Try
                    WriteReportBody(sheetWriter)
                Finally
                    sheetWriter.Dispose()
                End Try
            End If
            If dict(ReportStrings.ListItemsWithViewsSheetKey()) Then
                Dim headerWriter As New ExcelHeaderSheetWriter(Me, fileName)
                Try
                    ExportListItemsWithViews(headerWriter)
                Finally
                    headerWriter.Dispose()
                End Try
            End If
            If dict(ReportStrings.ListItemsSheetKey()) Then
                Dim summaryWriter As New ExcelSummaryWriter(Me, fileName)
                Try
                    ExportListItems(summaryWriter)
                Finally
                    summaryWriter.Dispose()
                End Try
            End If
            If dict(ReportStrings.DetailsSheetKey()) Then
                Dim detailTask As New DetailExportTask(Me, fileName)
                Try
                    ExportItemDetails(detailTask, True, True)
                Finally
                    detailTask.Dispose()
                End Try
            End If
            If dict(ReportStrings.CatalogSheetKey()) Then
                Dim catalogTask As New CatalogExportTask(Me, fileName)
                Try
                    RunExport(catalogTask)
                Finally
                    catalogTask.Dispose()
                End Try
            End If
            If dict(ReportStrings.ReportRowsSheetKey()) Then
                Dim pagedWriter As New PagedReportWriter(Me, fileName)
                Try
                    FillReportRows(pagedWriter, True, True, True, True)
                Finally
                    pagedWriter.Dispose()
                End Try
            End If
            If dict(ReportStrings.SummarySheetKey()) Then
                Dim sheetWriter2 As New ExcelSheetWriter2(Me, fileName)
                Try
                    ExportSummarySheet(sheetWriter2, True, True)
                Finally
                    sheetWriter2.Dispose()
                End Try
            End If
            Dim baseName As String = fileName
            ' The extension is removed without regard to case. A name without it is kept whole, so
            ' the suffixes are appended after its existing ending.
            If baseName.EndsWith(ReportStrings.ExcelFileExtension(), StringComparison.OrdinalIgnoreCase) Then baseName = baseName.Substring(0, baseName.Length - ReportStrings.ExcelFileExtension().Length)
            If dict(ReportStrings.OriginalFileKey()) Then
                Dim targetFile As String = baseName & ReportStrings.OriginalFileSuffix()
                ' The template copy goes next to the workbook. If it fails, its rethrown exception
                ' skips the HTML export and the final progress update.
                WriteTemplateWorkbook(targetFile)
            End If
            If dict(ReportStrings.HtmlReportKey()) Then
                processStatusUpdater1.UpdateStatus(ReportStrings.HtmlExportProgressText(), 0)
                ' DirectCast needs HostView.ContentView to be a WebBrowser; any other type throws
                ' here.
                Dim htmlExporter As New App.ImportOptions.ExportReport(Me.TaskName, Me.TaskType, DirectCast(Me.HostView.ContentView, WebBrowser), Me.ActivityLogPath + ReportStrings.TaskSettingsFileName(), True)
                htmlExporter.FileName = baseName & ReportStrings.HtmlFileExtension()
                htmlExporter.Export()
            End If
            ' Progress reaches 100 only after every selected output has been written.
            processStatusUpdater1.UpdateStatus(ReportStrings.ExportProgressText(), 100)
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.ExportLogSource(), ReportStrings.ExportLogMethod(), ReportStrings.ExportLogMessage(), ex.Message)
            ' The error is shown in a dialog owned by the status updater's window after being
            ' logged.
            MessageBox.Show(processStatusUpdater1.GetOwnerWindow(), ex.Message, ReportStrings.ExportErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub

End Class
End Namespace
