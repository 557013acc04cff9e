' Written from the callers in ActivityLogViewer/ActivityLogViewerForm.vb (the history window of the runs): the
' members it calls under the other version's names, joined to the session, grid helper and viewers that stand here.
Imports System.IO
Imports Core

Namespace Core

    Partial Public Class AppSession

        Private _silentMode As Boolean = True

        ''' <summary>File that keeps the history window's SilentMode setting between runs of the program.</summary>
        Private Shared Function SilentModeFile() As String
            Return Path.Combine(GetAppDataFolder(), "SilentMode")
        End Function

        ''' <summary>The stored SilentMode setting (True when none is stored).</summary>
        Public Function GetSilentMode() As Boolean
            Dim text As String = If(File.Exists(SilentModeFile()), File.ReadAllText(SilentModeFile()).Trim(), "")
            If Not Boolean.TryParse(text, _silentMode) Then _silentMode = True
            Return _silentMode
        End Function

        ''' <summary>Sets the SilentMode setting; Persist stores it.</summary>
        Public Sub SetSilentMode(ByVal silentMode As Boolean)
            _silentMode = silentMode
        End Sub

        Public Sub Persist()
            Directory.CreateDirectory(GetAppDataFolder())
            File.WriteAllText(SilentModeFile(), _silentMode.ToString())
        End Sub

        ''' <summary>The session's connection (GetConnection).</summary>
        Public Function SessionConnection() As IDisposable
            Return GetConnection()
        End Function

        ''' <summary>The import history (GetImportHistory).</summary>
        Public Function ReadImportHistory() As DataTable
            Return GetImportHistory()
        End Function

        ''' <summary>The folder that holds the runs' activity logs (GetTaskDataFolder).</summary>
        Public Shared Function GetActivityLogFolder() As String
            Return GetTaskDataFolder()
        End Function

        ''' <summary>
        ''' Removes a run's activity log (a file or a folder). True when it is gone afterwards; a failure
        ''' returns False, or is thrown when throwOnError is True.
        ''' </summary>
        Public Shared Function DeleteActivityLog(ByVal logPath As String, ByVal throwOnError As Boolean) As Boolean
            Try
                If Directory.Exists(logPath) Then Directory.Delete(logPath, True)
                If File.Exists(logPath) Then File.Delete(logPath)
                Return Not (Directory.Exists(logPath) OrElse File.Exists(logPath))
            Catch ex As Exception
                If throwOnError Then Throw
                Return False
            End Try
        End Function

        ''' <summary>Removes the run's entry from the import history and writes the history back.</summary>
        Public Shared Sub RemoveHistoryEntry(ByVal taskName As String, ByVal startedAt As Date, ByVal table As DataTable, ByVal row As DataRow)
            row.Delete()
            table.AcceptChanges()
            If table.DataSet IsNot Nothing Then
                Directory.CreateDirectory(GetAppDataFolder())
                table.DataSet.WriteXml(Path.Combine(GetAppDataFolder(), Resources2.DataFileName()), XmlWriteMode.WriteSchema)
            End If
        End Sub

    End Class

    Partial Public NotInheritable Class GridUpdateHelper

        Public Shared Sub ClearRows(ByVal grid As DataGridView)
            DocumentTools.DataGridHelper.ClearRows(grid)
        End Sub

        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            SetForegroundWindow(handle)
        End Sub

        Public Shared Sub AppendRow(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
            DocumentTools.DataGridHelper.AppendRow(grid, row)
        End Sub

        Public Shared Sub AppendRow(ByVal grid As DataGridView, ByVal text As String)
            DocumentTools.DataGridHelper.AppendRow(grid, New Object() {text})
        End Sub

        Public Shared Sub FitGridColumns(ByVal grid As DataGridView)
            DocumentTools.DataGridHelper.EnsureMinimumColumnWidth(grid)
        End Sub

    End Class

End Namespace

Namespace ActivityLogViewer

    Partial Public Class ActivityLogViewerForm

        Private Delegate Sub RemoveRowCallback(ByVal row As DataGridViewRow)

        ''' <summary>Views the selected run's activity log.</summary>
        Private Sub ViewSelectedRunLog()
            UpdateTaskInfo()
            UpdateRowDetails()
            If _activityLogPath <> "" Then
                LoadActivityLogViewerDialog(Me, New Loaders.LoaderLogViewer())
            End If
        End Sub

        ''' <summary>Views the selected run's history.</summary>
        Private Sub ViewSelectedRunHistory()
            UpdateTaskInfo()
            UpdateRowDetails()
            If _activityLogPath <> "" Then
                LoadActivityLogViewerDialog(Me, New Legacy.LegacyLogViewer())
            End If
        End Sub

        ''' <summary>Removes the selected run (one row).</summary>
        Private Sub RemoveCurrentRun()
            If LogGrid.CurrentRow IsNot Nothing Then RemoveRuns(New DataGridViewRow() {LogGrid.CurrentRow})
        End Sub

        ''' <summary>Removes the selected runs, started through the status updater.</summary>
        Private Sub RemoveSelectedRuns()
            Dim rows As New List(Of DataGridViewRow)
            For Each row As DataGridViewRow In LogGrid.SelectedRows
                rows.Add(row)
            Next
            RemoveRuns(rows.ToArray())
        End Sub

        ''' <summary>
        ''' Removes each run's activity log and its history entry (matched by task name and start time), then its row.
        ''' </summary>
        Private Sub RemoveRuns(ByVal gridRows As DataGridViewRow())
            Dim session As New AppSession
            Dim table As DataTable = Nothing
            Try
                table = session.ReadImportHistory()
                For Each gridRow As DataGridViewRow In gridRows
                    If gridRow.Tag Is Nothing Then Continue For
                    Dim taskNameValue As String = CStr(gridRow.Cells("TaskNameColumn").Value)
                    Dim startedAt As Date = CDate(gridRow.Cells("StartTimeColumn").Value)
                    If AppSession.DeleteActivityLog(gridRow.Tag.ToString(), False) Then
                        For Each logRow As DataRow In table.Select()
                            If CStr(logRow(Resources2.alm())) = taskNameValue AndAlso CDate(logRow(Resources2.agx())) = startedAt Then
                                AppSession.RemoveHistoryEntry(taskNameValue, startedAt, table, logRow)
                            End If
                        Next
                        If LogGrid.InvokeRequired Then
                            LogGrid.Invoke(New RemoveRowCallback(AddressOf LogGrid.Rows.Remove), gridRow)
                        Else
                            LogGrid.Rows.Remove(gridRow)
                        End If
                        rowCount -= 1
                    End If
                Next
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ActivityLogViewerForm", Resources2.aap(), ex.Message)
            Finally
                session.SessionConnection().Dispose()
                If table IsNot Nothing Then table.Dispose()
            End Try
        End Sub

        ''' <summary>Enables the commands for the rows listed and selected, and shows the count in the status line.</summary>
        Private Sub UpdateCommandsAndCount()
            Dim hasRows As Boolean = LogGrid.Rows.Count > 0 AndAlso LogGrid.Rows(0).Tag IsNot Nothing
            Dim hasSelection As Boolean = hasRows AndAlso LogGrid.SelectedRows.Count > 0
            SearchButton.Enabled = DaysTextBox.Text.Trim() <> ""
            ViewLogButton.Enabled = hasSelection AndAlso LogGrid.SelectedRows.Count = 1
            ViewHistoryButton.Enabled = ViewLogButton.Enabled
            DeleteButton.Enabled = hasSelection
            ClearAllButton.Enabled = hasRows
            StatusLabel.Text = If(hasRows, LogGrid.Rows.Count, 0).ToString()
        End Sub

    End Class

End Namespace
