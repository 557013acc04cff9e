Imports System.IO
Imports System.Xml.Linq
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Tasks
    ' Members of the task manager window that its files call, or its interfaces require, and that
    ' no file holds.
    Partial Public Class MainForm

        Public Sub SetFlagAsRead() Implements Core.IActivityLogView.SetFlagAsRead
            Unread = False
            If lastSelectedRowIndex >= 0 AndAlso lastSelectedRowIndex < LogGrid.Rows.Count Then
                LogGrid.Rows(lastSelectedRowIndex).DefaultCellStyle.Font = New Font(LogGrid.Font, FontStyle.Regular)
            End If
        End Sub

        Public ReadOnly Property IsDataLoaded() As Boolean Implements Core.IActivityLogDialog.IsDataLoaded
            Get
                Return LogGrid.Rows.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Lists the task sources of the import history as rows of the task grid; the log grid
        ''' then shows the runs of the first one, and of the row chosen after (OnStatusProcessStart).
        ''' </summary>
        Public Sub LoadAllCategories(ByVal doesReloadRequired As Boolean) Implements RibbonLibrary.IActions.LoadAllCategories
            If Not doesReloadRequired AndAlso TaskGrid.Rows.Count > 0 Then Return
            ClearTasks()
            Dim session As New Core.AppSession()
            Try
                Dim sources As New List(Of String)
                For Each row As DataRow In session.GetImportHistory().Rows
                    Dim source As String = row(Resources2.SourceColumnName()).ToString()
                    If Not sources.Contains(source) Then sources.Add(source)
                Next
                For Each source As String In sources
                    Dim item As New GridEvents.ExportItem()
                    Dim icon As New Bitmap(16, 16)
                    icon.Tag = False
                    item.CreateCells(TaskGrid, icon, source, "", Nothing)
                    TaskGrid.Rows.Add(item)
                Next
                If sources.Count > 0 Then
                    _taskName = sources(0)
                    LoadTaskRows(sources(0))
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.LoadTaskRowsContext(), ex.Message)
            Finally
                session.GetConnection().Dispose()
            End Try
            RefreshStatus(_taskName)
        End Sub

        Public Sub LoadSelectedCategory(ByVal colorInfo As RibbonLibrary.ColorInfo, ByVal sortingColumn As String) Implements RibbonLibrary.IActions.LoadSelectedCategory
            LoadAllCategories(True)
        End Sub

        Public Sub MoveTasksTo(ByVal sourceCategoryName As String, ByVal targetCategoryName As String) Implements RibbonLibrary.IActions.MoveTasksTo
            LoadAllCategories(True)
        End Sub

        ''' <summary>
        ''' Runs a command of the window: refresh, help and the viewing of the selected log entry
        ''' are handled here; the other commands belong to the wizards of the importer: their name
        ''' goes to the window's ProcessStatusUpdate event, which the window itself does not show.
        ''' </summary>
        Public Sub DoAction(ByVal actionName As String, Optional ByVal actionDetails As String = "", Optional ByVal runType As Integer = 0, Optional ByVal IsReImportChangeRequired As Boolean = False) Implements RibbonLibrary.IActions.DoAction
            Try
                If actionName = Resources2.RefreshAction() Then
                    LoadAllCategories(True)
                ElseIf actionName = Resources2.HelpAction() Then
                    Help.ShowHelp(Me, Path.Combine(Core.AppSession.GetProgramFilesPath(), Resources2.HelpTopic()), actionDetails)
                ElseIf actionName = Resources2.Action06() OrElse actionName = Resources2.ViewDetailsAction() Then
                    LoadSelectedEntry()
                    If _activityLogPath <> "" Then
                        LoadActivityLogViewerDialog(Me, New Loaders.LoaderLogViewer())
                    End If
                Else
                    OnProcessStatusUpdate(actionName)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), actionName, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The status updaters' work, raised on their dialog's worker: expanding or choosing a task row
        ''' (OnRowSelectionChanged) lists that task's runs, on the window's thread, as LoadAllCategories lists the first's.
        ''' </summary>
        Private Sub OnStatusProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles PrimaryStatusUpdater.ProcessStart, SecondaryStatusUpdater.ProcessStart
            If e.ProcessName <> Resources2.ExpandProcess() Then Return
            Dim node As GridEvents.ExportItem = CType(CType(e.ProcessStartInfo, Object())(0), GridEvents.ExportItem)
            Invoke(New MethodInvoker(Sub()
                                         _taskName = CStr(node.Cells(Resources2.NameColumn()).Value)
                                         Try
                                             LoadTaskRows(_taskName)
                                         Catch ex As Exception
                                             ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.LoadTaskRowsContext(), ex.Message)
                                         End Try
                                         RefreshStatus(_taskName)
                                     End Sub))
        End Sub

        ''' <summary>
        ''' Mono's row style takes its font from the row's own style only, not from the grid's: each run's row gets the
        ''' grid's row font, from which LoadSelectedEntry reads whether the run is unread.
        ''' </summary>
        Private Sub OnLogRowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs)
            For index As Integer = e.RowIndex To e.RowIndex + e.RowCount - 1
                Dim row As DataGridViewRow = LogGrid.Rows(index)
                If row.DefaultCellStyle.Font Is Nothing Then row.DefaultCellStyle.Font = LogGrid.RowsDefaultCellStyle.Font
            Next
        End Sub

        Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.RefreshAction(), "", False)
        End Sub

        ''' <summary>Status-bar text: the number of runs listed for the task.</summary>
        Private Sub RefreshStatusBar()
            StatusLabel.Text = String.Concat(_taskName, " ", LogGrid.Rows.Count)
        End Sub

        ''' <summary>The entry commands are enabled only while a log row is selected.</summary>
        Private Sub UpdateToolbarState()
            Dim hasEntry As Boolean = LogGrid.CurrentRow IsNot Nothing
            CloseButton.Enabled = True
            PrintButton.Enabled = hasEntry
            ExportButton.Enabled = hasEntry
        End Sub

        ''' <summary>Log columns fill the grid; the task grid stays read-only.</summary>
        Private Sub ApplyGridColumns()
            MakeColumnsReadOnly()
            For Each column As DataGridViewColumn In LogGrid.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End Sub

        ''' <summary>
        ''' Totals of an importer run, from the statistics that the run saved in its folder (010 TaskStatisticsManager:
        ''' per library the source's files and folders and what became of them): the same four columns as
        ''' BuildExportSummary – source files and folders, files imported, items failed, items ignored.
        ''' </summary>
        Private Function BuildFileSummary(ByVal sourceFile As String, ByRef totalCounts As Core.ExportSummary) As String()
            Dim statistics As String = Path.Combine(sourceFile, "TaskStatus.xml")
            If Not File.Exists(statistics) Then
                Return New String(3) {Resources2.NotAvailableText(), Resources2.NotAvailableText(), Resources2.ZeroCountText(), Resources2.ZeroCountText()}
            End If
            Dim libraries As List(Of XElement) = XElement.Load(statistics).Elements("Library").ToList()
            Dim total = Function(counter As String) libraries.Sum(Function(library) If(library.Attribute(counter) Is Nothing, 0, Double.Parse(library.Attribute(counter).Value, Globalization.CultureInfo.InvariantCulture)))
            Dim files As Integer = CInt(total("TotalFile"))
            Dim folders As Integer = CInt(total("TotalFolder"))
            Dim imported As Integer = CInt(total("FilesImported"))
            Dim failed As Integer = CInt(total("FileErrors") + total("FolderErrors"))
            Dim ignored As Integer = CInt(total("FilesIgnored") + total("FoldersIgnored"))
            totalCounts = New Core.ExportSummary(imported, CInt(total("FoldersImported")), ignored, 0, failed, 0, False, 0, 0, total("FilesImportedSize"), total("TotalSize"), files, folders)
            Return New String(3) {files.ToString() & Resources2.CountSeparator() & folders.ToString(), imported.ToString(), failed.ToString(), ignored.ToString()}
        End Function

    End Class
End Namespace
