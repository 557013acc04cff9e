' Builds the activity report views and writes the activity log summary. Load maps a view name to
' one of the report's content forms, wraps that form's grid or tree in a GridExporter with a
' title, and passes it to the routine that fills it. WriteReportBody reads two XML data sets saved
' under ActivityLogPath and matches each row of a per-folder activity table to its rows in a file
' statistics table. It then writes a report-wide summary and a numbered section for each matched
' row. The writer is driven through OnPrepare, OnBeginPage, AddRow, OnEndPage and OnEnd in that
' order, and processStatusUpdater1 shows progress.
Imports System.IO
Imports Pelvera.Windows.Management
Imports System.Drawing.Printing
Imports Pelvera.Windows.Application

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting
Imports App.Export.Forms

Imports System.Xml

Imports System.Runtime.InteropServices

Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase

    ''' <summary>
    ''' Dispatches on the view name by comparing it with ReportStrings values in order; the first
    ''' matching case wins, and a name that matches no case builds nothing.
    ''' </summary>
    Public Overrides Sub Load(ByVal pageViewName As String)
        ' IsLoaded is cleared before any view is built, so it reads False while the routine runs
        ' or if no case matches.
        Me.IsLoaded = False
        Select Case pageViewName
            Case ReportStrings.crx()
                ' Each grid case casts the form to Views.ContentTreeForm and its ContentView to
                ' DataGridView; if a form is not of that type the cast throws here, before any
                ' writer is created.
                Dim pageView As New GridExporter(Me, CType(CType(activityView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.ddd())
                WriteReportBody(pageView)
            Case ReportStrings.crv()
                Dim pageView As New GridExporter(Me, CType(CType(userView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.dbq())
                ExportListItemsWithViews(pageView)
            Case ReportStrings.crt()
                ' This case exports the folder form's tree control rather than its grid, passing
                ' an extra True to the exporter, while the next case exports the same form's grid
                ' under the same title.
                Dim pageView As New GridExporter(Me, CType(CType(folderView, Views.ContentTreeForm).ContentTreeView, ExportControls.ContentTree), ReportStrings.cwg(), True)
                ShowActivitySummary(pageView, folderIdMenuItem.Checked, folderPathMenuItem.Checked, folderPathMenuItem.Checked, folderNameMenuItem.Checked)
            Case ReportStrings.deo()
                Dim pageView As New GridExporter(Me, CType(CType(folderView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.cwg())
                FillReportRows(pageView, folderIdMenuItem.Checked, folderPathMenuItem.Checked, folderPathMenuItem.Checked, folderNameMenuItem.Checked)
            Case ReportStrings.crr()
                Dim pageView As New GridExporter(Me, CType(CType(groupView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.cwl())
                ExportGroups(pageView, groupIdMenuItem.Checked, groupNameMenuItem.Checked)
            Case ReportStrings.cul()
                Dim pageView As New GridExporter(Me, CType(CType(siteView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.dep())
                RunExport(pageView)
            Case ReportStrings.crh()
                Dim pageView As New GridExporter(Me, CType(CType(contentTypeView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.deq())
                ExportListItems(pageView)
            Case ReportStrings.cum()
                Dim pageView As New GridExporter(Me, CType(CType(listView, Views.ContentTreeForm).ContentView, DataGridView), ReportStrings.der())
                ShowLists(pageView, True, True)
            ' These two cases build no GridExporter; the called routines produce their own output.
            Case ReportStrings.cup()
                ShowSyntexAnalytics()
            Case ReportStrings.cun()
                ShowListUpdateAnalytics()

        End Select
    End Sub

    ''' <summary>
    ''' Saves through the base implementation first, then hands the same file name and task
    ''' selection to SaveSelectedTasks, so both parts are written for one save.
    ''' </summary>
    Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String, ByVal selectedTasks As System.Collections.Generic.Dictionary(Of String, Boolean))
        MyBase.Serialize(pageViewName, fileName, selectedTasks)
        SaveSelectedTasks(fileName, selectedTasks)
    End Sub

    ''' <summary>
    ''' Maps a flag to one of two fixed display strings: True gives ghp, False gives Ш.
    ''' </summary>
    Private Function ResolveViewLabel(ByVal val As Boolean) As String
        If val = True Then
            Return ReportStrings.ghp()
        Else
            Return ReportStrings.Ш()
        End If
    End Function

    ''' <summary>
    ''' Only the ReportWriter members are used, so any writer passed by Load works here; OnEnd is
    ''' called in Finally on every path, including failures.
    ''' </summary>
    Private Sub WriteReportBody(ByVal pageView As ReportWriter)
        ' Running totals are declared at method scope and reset per activity row inside the loops;
        ' the overall figures live in the loaded-data block below.
        Dim api As ListExport.ListExporter = Nothing
        Dim siteActivitiesLoaded As Boolean = False
        Dim totalUniqueUserCount As Integer = 0
        Dim totalCount As Integer = 0
        Dim totalFileSize As Double = 0
        Dim totalFileCount As Integer = 0
        Dim totalSharedFilesCount As Integer = 0
        Dim totalSharedFoldersCount As Integer = 0
        Dim totalPhysicalFileCount As Integer = 0
        Dim totalItemCount As Integer = 0
        Dim totalListItemCount As Integer = 0
        Dim totalVersionFileSize As Double = 0
        Dim fileSizeInText As String = ""
        Dim totalFilesInFolder As Integer = 0
        Dim totalFoldersInFolder As Integer = 0
        Dim totalItemsInFolder As Integer = 0
        Dim totalPhysicalFoldersInFolder As Integer = 0
        Dim librarySizeInFolder As Double = 0
        Dim fileSizeInFolder As Double = 0
        Dim totalUniqueViewers As Integer = 0
        Dim totalUniqueEditors As Integer = 0
        Dim totalUniqueDeleters As Integer = 0
        Try
            ' OnPrepare comes before any data is read, so the error row added in the catch below
            ' has a prepared writer to go into.
            pageView.OnPrepare()
            Try
                ' The exporter is created with empty connection values and is used only as a
                ' holder for the two data sets read from disk.
                api = New ListExport.ListExporter("", "", "", Nothing, SPAuthenticationMode.Claims, True, False, "")
                Dim siteActivitiesDataSetFilePath As String = String.Concat(ActivityLogPath, ReportStrings.cwh())
                Dim folderStatsDataSetFilePath As String = String.Concat(ActivityLogPath, ReportStrings.dab())
                ' A missing file is not an error: without the site activities file the flag stays
                ' False and a single message row is written instead of the report.
                If File.Exists(siteActivitiesDataSetFilePath) Then
                    api.GlobalDictionaryState().ReadXml(siteActivitiesDataSetFilePath)
                    siteActivitiesLoaded = True
                End If
                If File.Exists(folderStatsDataSetFilePath) Then
                    api.FolderStatisticsDataSet().ReadXml(folderStatsDataSetFilePath)
                End If

            Catch ex As Exception
                ' A failure while creating the exporter or reading XML is logged and shown as a
                ' one-cell row; if it happens before the flag is set, the not-loaded branch runs.
                Logging.LogManager.Instance().WriteToLog(ReportStrings.csc(), ReportStrings.dcp(), ex.Message)
                pageView.AddRow(New Object() {ex.Message}, True, False, False, 2, False)
            End Try
            ' Both tables are fetched by name; if a table is absent, the first use of its Rows
            ' throws and is caught by the outer handler, which skips OnEndPage and the final
            ' progress update.
            If siteActivitiesLoaded Then
                Dim fileStatsDataTable As DataTable = api.GlobalDictionaryState().Tables(ReportStrings.dad())
                Dim siteActivitiesDataTable As DataTable = api.GlobalDictionaryState().Tables(ReportStrings.cwi())
                Dim siteActivitiesDataRow As DataRow = Nothing
                Dim overallFolderCount As Integer = 0
                Dim overallUniqueUserCount As Integer = 0
                Dim overallUniqueEditors As Integer = 0
                Dim overallUniqueViewers As Integer = 0
                Dim overallFileSize As Double = 0
                Dim totalUniqueUsers As Integer = 0
                Dim overallCount As Integer = 0
                Dim overallFilesCount As Integer = 0
                Dim overallPhysicalFoldersCount As Integer = 0
                Dim overallFoldersCount As Integer = 0
                Dim overallItemsCount As Integer = 0
                Dim overallLibrarySize As Double = 0
                Dim overallListItemCount As Integer = 0
                Dim overallUniqueDeleters As Integer = 0


                ' The report-wide user total is read only when the site activities table has
                ' exactly one row; zero or several rows leave it at 0.
                If siteActivitiesDataTable.Rows.Count = 1 Then
                    siteActivitiesDataRow = siteActivitiesDataTable.Rows(0)
                    If Not siteActivitiesDataRow Is Nothing Then
                        totalUniqueUsers = siteActivitiesDataRow(ReportStrings.dcq())
                    End If
                End If
                pageView.OnBeginPage()
                ' First pass: totals every matched statistics row into the overall figures for the
                ' summary, which is written before the per-row sections.
                If Not api.FolderStatisticsDataSet() Is Nothing Then
                    Dim fileActivitiesDataTable As DataTable = api.FolderStatisticsDataSet().Tables(ReportStrings.dao())

                    Dim rowIndex As Integer = 0
                    ' rowCount is the total number of activity rows, so progress counts every row,
                    ' matched or not.
                    Dim rowCount As Integer = fileActivitiesDataTable.Rows.Count
                    Dim isFolderRow As Integer = 0
                    Dim liststatsRow As DataRow
                    Try
                        ' A failure outside the per-row Try, such as a bad filter expression, ends
                        ' the whole pass; the summary is still written from the totals gathered so
                        ' far.
                        For Each fileactivitiesRow As DataRow In fileActivitiesDataTable.Rows

                            ' Selects the statistics rows that belong to this activity row by
                            ' appending the formatted key value to a filter prefix; the result can
                            ' be empty or hold several rows.
                            Dim filteredFileStatsRows As DataRow() = fileStatsDataTable.Select(ReportStrings.das() & Formatting.ValueFormatter.FormatValue(fileactivitiesRow(ReportStrings.dat())))
                            ' The flag is taken from the activity row, not the statistics rows,
                            ' and decides which column feeds the file count below.
                            isFolderRow = fileactivitiesRow(ReportStrings.dbt())
                            ' Per-row totals are zeroed here so one activity row's figures never
                            ' carry into the next.
                            totalUniqueUserCount = 0
                            totalUniqueEditors = 0
                            totalUniqueViewers = 0
                            fileSizeInFolder = 0
                            totalSharedFilesCount = 0
                            totalCount = 0
                            totalFilesInFolder = 0
                            totalFoldersInFolder = 0
                            totalListItemCount = 0
                            totalItemsInFolder = 0
                            librarySizeInFolder = 0
                            totalPhysicalFoldersInFolder = 0

                            For Each liststatsRow In filteredFileStatsRows
                                ' A column that fails to convert is logged and skips only the rest
                                ' of that statistics row; additions already made for that row stay
                                ' in the totals.
                                Try
                                    totalUniqueUserCount += liststatsRow(ReportStrings.dcr())
                                    totalUniqueEditors += liststatsRow(ReportStrings.dcs())
                                    overallUniqueDeleters += liststatsRow(ReportStrings.dct())
                                    totalUniqueViewers += liststatsRow(ReportStrings.dcu())
                                    fileSizeInFolder += liststatsRow(ReportStrings.czl())
                                    totalSharedFilesCount += liststatsRow(ReportStrings.dcv())
                                    totalCount += liststatsRow(ReportStrings.dcw())
                                    ' When the flag is 1, the file count uses column dcx; any
                                    ' other value uses dcy.
                                    If isFolderRow = 1 Then
                                        totalFilesInFolder += liststatsRow(ReportStrings.dcx())
                                    Else
                                        totalFilesInFolder += liststatsRow(ReportStrings.dcy())
                                    End If
                                    totalFoldersInFolder += liststatsRow(ReportStrings.dcz())
                                    totalItemsInFolder += liststatsRow(ReportStrings.dda())
                                    totalListItemCount += liststatsRow(ReportStrings.ddb())
                                    librarySizeInFolder += liststatsRow(ReportStrings.czm())
                                Catch ex As Exception
                                    Logging.LogManager.Instance().WriteToLog(ReportStrings.csc(), ReportStrings.dcp(), ReportStrings.ddc(), ex.Message)
                                End Try
                            Next
                            ' Only activity rows with at least one matching statistics row count
                            ' toward the overall totals and the folder count.
                            If filteredFileStatsRows.Length > 0 Then
                                overallFolderCount += 1
                                overallUniqueUserCount += totalUniqueUserCount
                                overallUniqueEditors += totalUniqueEditors
                                overallUniqueViewers += totalUniqueViewers
                                overallFileSize += fileSizeInFolder
                                overallCount += totalCount
                                overallFilesCount += totalFilesInFolder
                                overallPhysicalFoldersCount += totalPhysicalFoldersInFolder
                                overallFoldersCount += totalFoldersInFolder
                                overallItemsCount += totalItemsInFolder
                                overallListItemCount += totalListItemCount
                                overallLibrarySize += librarySizeInFolder
                            End If
                            rowIndex += 1
                            ' Progress uses floating division before CInt, which rounds to even:
                            ' with 3 rows, after row 1 it shows 33 and after row 2 it shows 67. An
                            ' empty table never reaches this line, so there is no division by
                            ' zero.
                            processStatusUpdater1.UpdateStatus(ReportStrings.ddd(), CInt(rowIndex / rowCount * 100))
                        Next

                    Catch ex As Exception
                        ' Logged only; the summary below still uses whatever totals were gathered
                        ' before the failure.
                        Logging.LogManager.Instance().WriteToLog(ReportStrings.csc(), ReportStrings.dcp(), ReportStrings.dde(), ex.Message)
                    End Try
                    ' Both sizes are first formatted with the Δ format and the ddf suffix. The
                    ' checks below replace that text when the value reaches 1024.
                    Dim librarySizeinMB As String = String.Concat(overallFileSize.ToString(ReportStrings.Δ()), ReportStrings.ddf())
                    Dim filestatssize As String = String.Concat(overallLibrarySize.ToString(ReportStrings.Δ()), ReportStrings.ddf())
                    ' At 1024 or more, the size is divided by 1024 and rounded to one decimal with
                    ' the ddh suffix: 2560 becomes 2.5, and 1000 stays as 1000 with the ddf
                    ' suffix.
                    If overallFileSize >= 1024 Then
                        Dim totalFileSizeInGB As Double = Math.Round((overallFileSize / 1024), 1)
                        librarySizeinMB = String.Concat(totalFileSizeInGB.ToString(ReportStrings.ddg()), ReportStrings.ddh())
                    End If
                    If overallLibrarySize >= 1024 Then
                        Dim totalVersionfileSizeInGB As Double = Math.Round((overallLibrarySize / 1024), 1)
                        filestatssize = String.Concat(totalVersionfileSizeInGB.ToString(ReportStrings.ddg()), ReportStrings.ddh())
                    End If

                    ' Single-cell rows with the first flag set head the summary; label/value pairs
                    ' follow with that flag cleared.
                    pageView.AddRow(New Object() {ReportStrings.ddi()}, True, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddj()}, True, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddk(), overallFolderCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddl(), overallUniqueUserCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddm(), overallUniqueEditors.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddn(), overallUniqueViewers.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddo(), librarySizeinMB}, False, False, False, 2, False)
                    pageView.AddRow(New Object() {ReportStrings.ddp(), totalUniqueUsers.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                    ' Empty two-cell rows separate the report's blocks here and below.
                    pageView.AddRow(New Object() {"", ""}, False, False, False, 2, False)

                    ' The physical-file summary block is written only when the task's file options
                    ' export physical files.
                    If Configuration.FileOptions.ExportPhysicalFile Then
                        pageView.AddRow(New Object() {ReportStrings.ddq()}, True, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.ddr(), overallCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.dds(), (overallFilesCount + overallPhysicalFoldersCount).ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.ddt(), overallFoldersCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.ddu(), overallItemsCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.ddv(), overallListItemCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                        pageView.AddRow(New Object() {ReportStrings.ddw(), filestatssize}, False, False, False, 2, False)
                    End If
                    If Configuration.FileOptions.ExportPhysicalFile Then
                        pageView.AddRow(New Object() {"", ""}, False, False, False, 2, False)
                    Else
                        pageView.AddRow(New Object() {"", ""}, False, False, False, 2, False)

                    End If

                    ' The heading for the per-row sections is written only when the activity table
                    ' has rows.
                    If rowCount > 0 Then
                        pageView.AddRow(New Object() {ReportStrings.ddx()}, True, False, False, 2, False)
                    End If

                    ' Second pass: writes one section per activity row, recomputing the per-row
                    ' totals from the same filter. rowIndex now numbers the written sections
                    ' rather than tracking progress.
                    rowIndex = 0
                    Dim versionsizeMB As String
                    Dim statssizeMB As String
                    For Each fileactivitiesRow As DataRow In fileActivitiesDataTable.Rows
                        Dim filteredFileStatsRows() As DataRow = fileStatsDataTable.Select(ReportStrings.das() & Formatting.ValueFormatter.FormatValue(fileactivitiesRow(ReportStrings.dat())))
                        isFolderRow = fileactivitiesRow(ReportStrings.dbt())
                        totalUniqueUserCount = 0
                        totalUniqueEditors = 0
                        totalUniqueDeleters = 0
                        totalFileSize = 0
                        totalUniqueViewers = 0
                        ' The text accumulator starts empty and is concatenated across all matched
                        ' rows, so it compares equal to a single value only when one row matched
                        ' or the pieces happen to join into it.
                        fileSizeInText = String.Empty
                        totalFileCount = 0
                        totalFilesInFolder = 0
                        totalPhysicalFileCount = 0
                        totalFoldersInFolder = 0
                        totalItemCount = 0
                        totalSharedFoldersCount = 0
                        totalSharedFilesCount = 0
                        totalVersionFileSize = 0
                        ' These additions use their own column mapping; totals here are
                        ' independent of the first pass except for using the same filter.
                        For Each liststatsRow In filteredFileStatsRows
                            Try
                                totalUniqueUserCount += liststatsRow(ReportStrings.dcr())
                                totalUniqueEditors += liststatsRow(ReportStrings.dcs())
                                totalUniqueDeleters += liststatsRow(ReportStrings.dcu())
                                totalFileSize += liststatsRow(ReportStrings.czl())
                                totalUniqueViewers += liststatsRow(ReportStrings.dcv())
                                totalFileCount += liststatsRow(ReportStrings.dcw())
                                totalFilesInFolder += liststatsRow(ReportStrings.dcx())
                                totalPhysicalFileCount += liststatsRow(ReportStrings.czg())
                                totalFoldersInFolder += liststatsRow(ReportStrings.dcy())
                                totalItemCount += liststatsRow(ReportStrings.dcz())
                                totalSharedFilesCount += liststatsRow(ReportStrings.dda())
                                totalSharedFoldersCount += liststatsRow(ReportStrings.ddb())
                                totalVersionFileSize += liststatsRow(ReportStrings.czm())
                                fileSizeInText += liststatsRow(ReportStrings.ddy())

                            Catch ex As Exception
                                Logging.LogManager.Instance().WriteToLog(ReportStrings.csc(), ReportStrings.dcp(), ReportStrings.ddc(), ex.Message)
                            End Try
                        Next
                        ' Rows without matching statistics produce no section and do not advance
                        ' the numbering: with three activity rows where the second has no match,
                        ' the sections are numbered 1 and 2.
                        If filteredFileStatsRows.Length > 0 Then
                            Dim fileStatsRow As DataRow = filteredFileStatsRows(0)
                            ' Sizes use the same rule as the summary: below 1024 they keep the ddf
                            ' suffix; at 1024 or more they are divided by 1024, rounded to one
                            ' decimal and given the ddh suffix.
                            statssizeMB = String.Concat(totalFileSize.ToString(ReportStrings.Δ()), ReportStrings.ddf())
                            versionsizeMB = String.Concat(totalVersionFileSize.ToString(ReportStrings.Δ()), ReportStrings.ddf())
                            If totalFileSize >= 1024 Then
                                Dim totalFileSizeInGB As Double = Math.Round((totalFileSize / 1024), 1)
                                statssizeMB = String.Concat(totalFileSizeInGB.ToString(ReportStrings.ddg()), ReportStrings.ddh())
                            End If
                            If totalVersionFileSize >= 1024 Then
                                Dim totalVersionfileSizeInGB As Double = Math.Round((totalVersionFileSize / 1024), 1)
                                versionsizeMB = String.Concat(totalVersionfileSizeInGB.ToString(ReportStrings.ddg()), ReportStrings.ddh())
                            End If
                            ' The section title pairs the running number plus a suffix with the
                            ' activity row's key value, written with the first two flags set and
                            ' level 1.
                            rowIndex = rowIndex + 1
                            pageView.AddRow(New Object() {String.Concat(CStr(rowIndex), ReportStrings.ddz()), fileactivitiesRow(ReportStrings.dat())}, True, True, False, 1, False)
                            Dim islFolder As Integer
                            ' islFolder is 0 when the combined text equals either of two fixed
                            ' strings and 1 otherwise, including when the text is empty.
                            If String.Equals(fileSizeInText, ReportStrings.dea()) OrElse String.Equals(fileSizeInText, ReportStrings.deb()) Then
                                islFolder = 0
                            Else
                                islFolder = 1
                            End If
                            ' The extra notice row is written only when islFolder is 1, the text
                            ' is not blank, and the configured scope type is neither ω nor Љ. The
                            ' first part uses And, so the Integer is combined bitwise with the
                            ' Boolean (1 And -1 gives 1) before AndAlso checks the last condition.
                            If (islFolder And Not String.IsNullOrWhiteSpace(fileSizeInText) And Not CType(Configuration, TaskBase).GetScopeType() = ReportStrings.ω()) AndAlso CType(Configuration, TaskBase).GetScopeType() <> ReportStrings.Љ() Then
                                pageView.AddRow(New Object() {ReportStrings.dec(), ReportStrings.ded()}, True, False, False, 2, False)

                            End If

                            ' The first four counters under this heading are written for every
                            ' section; the size row is written only for rows whose flag is 1.
                            pageView.AddRow(New Object() {ReportStrings.ddj()}, True, False, False, 2, False)

                            pageView.AddRow(New Object() {ReportStrings.ddl(), totalUniqueUserCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                            pageView.AddRow(New Object() {ReportStrings.ddm(), totalUniqueEditors.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                            pageView.AddRow(New Object() {ReportStrings.ddn(), totalUniqueDeleters.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                            If isFolderRow = 1 Then
                                pageView.AddRow(New Object() {ReportStrings.dee(), statssizeMB}, False, False, False, 2, False)
                            End If
                            pageView.AddRow(New Object() {ReportStrings.def(), totalUniqueViewers.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                            pageView.AddRow(New Object() {"", ""}, False, False, False, 2, False)
                            ' The physical-file block per section follows the same option as the
                            ' summary block, so both appear or neither does.
                            If Configuration.FileOptions.ExportPhysicalFile Then
                                pageView.AddRow(New Object() {ReportStrings.ddq()}, True, False, False, 2, False)

                                pageView.AddRow(New Object() {ReportStrings.deg(), totalFileCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                ' The count from column czg is shown only when the metadata file
                                ' option is on.
                                If Configuration.Metadata.CreateMetadataFile Then
                                    pageView.AddRow(New Object() {ReportStrings.deh(), totalPhysicalFileCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                End If
                                ' Rows flagged 1 show the count summed from dcx; other rows show
                                ' the count summed from dcy under a different label.
                                If isFolderRow = 1 Then
                                    pageView.AddRow(New Object() {ReportStrings.dei(), totalFilesInFolder.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                Else
                                    pageView.AddRow(New Object() {ReportStrings.dej(), totalFoldersInFolder.ToString(ReportStrings.Δ())}, False, False, False, 2, False)

                                End If
                                pageView.AddRow(New Object() {ReportStrings.dek(), totalItemCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                pageView.AddRow(New Object() {ReportStrings.del(), totalSharedFilesCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                pageView.AddRow(New Object() {ReportStrings.dem(), totalSharedFoldersCount.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                pageView.AddRow(New Object() {ReportStrings.den(), versionsizeMB}, False, False, False, 2, False)
                                pageView.AddRow(New Object() {ReportStrings.ddp(), totalUniqueViewers.ToString(ReportStrings.Δ())}, False, False, False, 2, False)
                                pageView.AddRow(New Object() {"", ""}, False, False, False, 2, False)

                            End If
                        End If
                    Next
                End If
            Else

                ' Written when the site activities file was missing or failed to load; no summary
                ' or sections follow.
                pageView.AddRow(New Object() {ReportStrings.dbr()}, True, False, False, 2, False)
            End If
            ' Reached only if nothing above threw outside the inner handlers; then progress is
            ' forced to 100 even if the first pass stopped early.
            pageView.OnEndPage()
            processStatusUpdater1.UpdateStatus(ReportStrings.ddd(), 100)
        Catch ex As Exception
            ' Any failure that escapes the inner handlers is only logged; no error row is added at
            ' this level.
            Logging.LogManager.Instance().WriteToLog(ReportStrings.csc(), ReportStrings.dcp(), ex.Message)
        Finally
            ' Finally drops the exporter reference and always calls OnEnd, so the writer is
            ' finished even when OnEndPage was skipped by an exception.
            api = Nothing
            pageView.OnEnd()

        End Try

    End Sub

End Class
End Namespace
