' The results viewer's (Pelvera/Dockit/UIManagement/TaskActivityViewer) page loaders, missing from the first commit,
' written from their callers (Load, the filter buttons' handlers, the link rows' handlers) on what the importer's run
' leaves (part 010's TaskRunner): the run's statistics TaskStatus.xml in the task's history folder (TaskStatisticsManager),
' the activity log TaskActivity.jet and the error activity log TaskErrorActivity.jet in the run's activity log folder
' (CreateTaskActivityPersistance, TrackProcess: delimited text, header row first), read through the program's own reader
' of delimited files (020's DocumentTools.MetadataFileHelper), and the task's settings.
Imports System.IO
Imports System.Xml.Linq
Imports DocumentTools
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.Windows.Application.Logging
Imports TaskManager = Pelvera.DMS.TaskManager

Namespace Pelvera.Dockit.UIManagement

    Partial Public Class TaskActivityViewer

        ''' <summary>The run's logs in its activity log folder and its statistics in the task's history folder (TaskRunner).</summary>
        Private Const ActivityLogFileName As String = "TaskActivity.jet"
        Private Const ErrorActivityLogFileName As String = "TaskErrorActivity.jet"
        Private Const TaskStatisticsFileName As String = "TaskStatus.xml"

        ''' <summary>The result kinds of the statistics: the runner's counters of files and folders for each (TaskRunner.Added).</summary>
        Private Shared ReadOnly StatisticsCounters As String()() = {
            New String() {"Imported", "FilesImported", "FoldersImported"},
            New String() {"Errors", "FileErrors", "FolderErrors"},
            New String() {"Ignored", "FilesIgnored", "FoldersIgnored"}}

        ''' <summary>The run's statistics: the task's history folder keeps the last run's TaskStatus.xml.</summary>
        Private Function LoadRunStatistics() As XElement
            Dim statisticsPath As String = Path.Combine(TaskManager.TaskHistoryFolderPath, TaskName, TaskStatisticsFileName)
            If Not File.Exists(statisticsPath) Then Return Nothing
            Return XElement.Load(statisticsPath)
        End Function

        Private Shared Function Counter(ByVal library As XElement, ByVal name As String) As Double
            Dim value As XAttribute = library.Attribute(name)
            If value Is Nothing Then Return 0
            Return Double.Parse(value.Value, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The statistics page: a row for each result kind (objects = files and folders, the files, the libraries that
        ''' hold any), then the sources' totals.
        ''' </summary>
        Private Sub LoadTaskStatistics()
            Dim contentGridView As DataGridView = CType(_taskStatisticsView.ContentView, DataGridView)
            Try
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constTaskStatistics, 0)
                Dim statistics As XElement = LoadRunStatistics()
                If statistics Is Nothing Then Return
                Dim libraries As List(Of XElement) = statistics.Elements("Library").ToList()
                For Each kind As String() In StatisticsCounters
                    If _cancelLoad Then Exit For
                    Dim files As Double = libraries.Sum(Function(library) Counter(library, kind(1)))
                    Dim folders As Double = libraries.Sum(Function(library) Counter(library, kind(2)))
                    Dim locations As Integer = libraries.Where(Function(library) Counter(library, kind(1)) + Counter(library, kind(2)) > 0).Count()
                    AddRow(contentGridView, StatisticsRow(contentGridView, kind(0), files + folders, files, locations))
                Next
                Dim totalFiles As Double = libraries.Sum(Function(library) Counter(library, "TotalFile"))
                Dim totalFolders As Double = libraries.Sum(Function(library) Counter(library, "TotalFolder"))
                AddRow(contentGridView, StatisticsRow(contentGridView, "Total", totalFiles + totalFolders, totalFiles, libraries.Count), True)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskActivityViewer), NameOf(LoadTaskStatistics), ex.Message)
            Finally
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constTaskStatistics, 100)
            End Try
        End Sub

        ''' <summary>One statistics row in the grid's columns (Initialize leaves Objects out for some task types).</summary>
        Private Shared Function StatisticsRow(ByVal contentGridView As DataGridView, ByVal status As String, ByVal objects As Double, ByVal files As Double, ByVal locations As Integer) As Object()
            Dim values As New List(Of Object)
            For Each column As DataGridViewColumn In contentGridView.Columns
                Select Case column.Name
                    Case Dialogs.constStatus : values.Add(status)
                    Case Dialogs.constObjects : values.Add(objects)
                    Case Dialogs.constFiles, Dialogs.constPermissions : values.Add(files)
                    Case Dialogs.constLocations : values.Add(locations)
                    Case Else : values.Add(String.Empty)
                End Select
            Next
            Return values.ToArray()
        End Function

        ''' <summary>The results page: the site collection, web and library of each library the run went into.</summary>
        Private Sub LoadTaskResults()
            Dim contentGridView As DataGridView = CType(_summaryActivityView.ContentView, DataGridView)
            Try
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constSummary, 0)
                Dim statistics As XElement = LoadRunStatistics()
                If statistics Is Nothing Then Return
                For Each library As XElement In statistics.Elements("Library")
                    If _cancelLoad Then Exit For
                    Dim libraryUrl As New Uri(CStr(library.Attribute("Url")))
                    Dim webUrl As String = libraryUrl.AbsoluteUri.Substring(0, libraryUrl.AbsoluteUri.TrimEnd("/"c).LastIndexOf("/"c))
                    AddRow(contentGridView, New Object() {libraryUrl.GetLeftPart(UriPartial.Authority), Uri.UnescapeDataString(webUrl), Uri.UnescapeDataString(libraryUrl.Segments.Last().TrimEnd("/"c))})
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskActivityViewer), NameOf(LoadTaskResults), ex.Message)
            Finally
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constSummary, 100)
            End Try
        End Sub

        ''' <summary>The detailed page: every row of the run's activity log of the checked kinds.</summary>
        Private Sub LoadDetailedActivityLog(ByVal showErrorItems As Boolean, ByVal showWarningItems As Boolean, ByVal showIgnoredItems As Boolean, ByVal showSuccessItems As Boolean)
            LoadActivityRows(CType(_detailedActivityView.ContentView, DataGridView), ActivityLogFileName, Dialogs.constConflict,
                             New Boolean() {showErrorItems, showWarningItems, showIgnoredItems, showSuccessItems})
        End Sub

        ''' <summary>The errors page: the run's error activity log, its warnings and errors as checked.</summary>
        Private Sub LoadErrorsActivityLog(ByVal showWarningItems As Boolean, ByVal showErrorItems As Boolean)
            LoadActivityRows(CType(_errorActivityView.ContentView, DataGridView), ErrorActivityLogFileName, Dialogs.constErrored,
                             New Boolean() {showErrorItems, showWarningItems, False, False})
        End Sub

        ''' <summary>
        ''' The kind of a log row by its result (TaskRunner.TrackProcess): a negative result is an error (the runner copies
        ''' these to the error log), ActivityResult.Warning a warning, ActionResult.MetadataImportSkipped an item left out;
        ''' 0 error, 1 warning, 2 ignored, 3 success.
        ''' </summary>
        Private Shared Function RowKind(ByVal result As String) As Integer
            Dim code As Integer
            If Not Integer.TryParse(result, code) Then Return 3
            If code < 0 Then Return 0
            If code = CInt(ActivityResult.Warning) Then Return 1
            If code = CInt(ActionResult.MetadataImportSkipped) Then Return 2
            Return 3
        End Function

        ''' <summary>Fills a log page (the columns Initialize added) from one of the run's logs, keeping the kinds shown.</summary>
        Private Sub LoadActivityRows(ByVal contentGridView As DataGridView, ByVal logFileName As String, ByVal pageViewName As String, ByVal shownKinds As Boolean())
            Try
                processStatusUpdater.OnProcessStatusUpdate(pageViewName, 0)
                ClearRows(contentGridView)
                Dim logPath As String = ActivityLogPath & logFileName
                If Not File.Exists(logPath) Then Return
                MetadataFileHelper.LoadMetadataTable(logPath, String.Empty, True)
                Dim total As Long = MetadataFileHelper.RowCount
                MetadataFileHelper.LoadMetadataPage(0, CInt(total))
                Dim log As DataTable = MetadataFileHelper.GetMetadataTable()
                Dim done As Integer = 0
                For Each logRow As DataRow In log.Rows
                    If _cancelLoad Then Exit For
                    done += 1
                    If Not shownKinds(RowKind(Convert.ToString(logRow("Result")))) Then Continue For
                    Dim destination As String = Convert.ToString(logRow("DestinationPath"))
                    Dim remarks As String = Convert.ToString(logRow("Remarks"))
                    Dim values As New List(Of Object)
                    For Each column As DataGridViewColumn In contentGridView.Columns
                        Select Case column.Name
                            Case Dialogs.constSite
                                Dim destinationUrl As Uri = Nothing
                                values.Add(If(Uri.TryCreate(destination, UriKind.Absolute, destinationUrl), destinationUrl.GetLeftPart(UriPartial.Authority), String.Empty))
                            Case Dialogs.constObjects : values.Add(logRow("Status"))
                            Case Dialogs.constList : values.Add(destination.Substring(0, Math.Max(0, destination.LastIndexOf("/"c))))
                            Case Dialogs.constElementSourcePath : values.Add(logRow("SourcePath"))
                            Case Dialogs.constFileSize
                                Dim size As Double
                                values.Add(If(Double.TryParse(Convert.ToString(logRow("Size")), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, size), CObj(size), Nothing))
                            Case Dialogs.constFileName : values.Add(Path.GetFileName(Convert.ToString(logRow("SourcePath")).TrimEnd("\"c, "/"c)))
                            Case Dialogs.constLibrary : values.Add(destination)
                            Case Dialogs.constNoteIconColumn : values.Add(If(String.IsNullOrEmpty(remarks), Nothing, _infoIcon))
                            Case Dialogs.constNoteColumn
                                Dim loggedAt As Date
                                values.Add(If(Date.TryParse(Convert.ToString(logRow("LoggingTime")), loggedAt), CObj(loggedAt), Nothing))
                            Case Else : values.Add(Nothing)
                        End Select
                    Next
                    AddRow(contentGridView, values.ToArray())
                    ' The remarks are the note icon's tooltip (GridView_Icon_ToolTip reads the cell's tag).
                    If contentGridView.Columns.Contains(Dialogs.constNoteIconColumn) Then
                        contentGridView.Invoke(New GeneralMethodCallBack(Sub() contentGridView.Rows(contentGridView.Rows.Count - 1).Cells(Dialogs.constNoteIconColumn).Tag = remarks))
                    End If
                    processStatusUpdater.OnProcessStatusUpdate(pageViewName, CInt(done / Math.Max(1, log.Rows.Count) * 100))
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskActivityViewer), logFileName, ex.Message)
            Finally
                processStatusUpdater.OnProcessStatusUpdate(pageViewName, 100)
            End Try
        End Sub

        ''' <summary>
        ''' The settings page: the task's settings, with the links that the page's Navigating handler opens (the task's
        ''' entries, its metadata file, its last validation run).
        ''' </summary>
        Private Sub LoadTaskSettings()
            Dim taskDetailsBrowser As WebBrowser = CType(_settingsActivityView.ContentView, WebBrowser)
            Try
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constTaskSettings, 0)
                Dim task As New TaskSettings(TaskName, TaskType, TaskManager.TasksFolderPath)
                Dim html As New Text.StringBuilder("<html><body><table>")
                Dim addRow = Sub(caption As String, value As String, link As String)
                                 Dim text As String = System.Web.HttpUtility.HtmlEncode(value)
                                 If Not String.IsNullOrEmpty(link) Then text = "<a href=""about:" & link & """>" & text & "</a>"
                                 html.Append("<tr><td>").Append(System.Web.HttpUtility.HtmlEncode(caption)).Append("</td><td>").Append(text).Append("</td></tr>")
                             End Sub
                addRow("TaskName", task.TaskName, Nothing)
                addRow("TaskType", task.TaskType, Nothing)
                addRow("SiteUrl", task.Site.URL, Nothing)
                addRow("EntriesFile", task.TaskSettingsCSVFile, BrowserConstants.NAVIGATE_SIMPLE_COMPARISONS)
                If Not String.IsNullOrEmpty(task.MappingMetadata.MetadataFile) Then
                    addRow("MetadataFile", task.MappingMetadata.MetadataFile, BrowserConstants.NAVIGATE_PROPERTIES_METADATA_FILE)
                End If
                If Not String.IsNullOrEmpty(task.ValidationLastRun) Then
                    addRow("ValidationLastRun", task.ValidationLastRun, BrowserConstants.NAVIGATE_PREVALIDATE_VIEW)
                End If
                taskDetailsBrowser.DocumentText = html.Append("</table></body></html>").ToString()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskActivityViewer), NameOf(LoadTaskSettings), ex.Message)
            Finally
                processStatusUpdater.OnProcessStatusUpdate(Dialogs.constTaskSettings, 100)
            End Try
        End Sub

        ''' <summary>The resolution tips page: the program's tips (its resource).</summary>
        Private Sub LoadResolutionTips()
            CType(_resolutionActivityView.ContentView, WebBrowser).DocumentText = My.Resources.ResolutionTips
        End Sub

        ''' <summary>A link row's file (the cell at the index its tag holds) opens in its program.</summary>
        Private Sub LoadLinkRowFile(ByVal sender As Object)
            Try
                Dim row As DataGridViewRow = CType(sender, DataGridView).CurrentRow
                If row Is Nothing OrElse row.Tag Is Nothing Then Return
                Dim linkPath As String = CStr(row.Cells(CInt(row.Tag)).Value)
                If File.Exists(linkPath) Then
                    Process.Start(linkPath)
                Else
                    MessageBox.Show(String.Format("File '{0}' not found", linkPath), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskActivityViewer), NameOf(LoadLinkRowFile), ex.Message)
            End Try
        End Sub

    End Class

End Namespace
