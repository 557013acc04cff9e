' Missing session of the task manager window, written from its callers: where the program keeps its
' data (import history, task data, temp and app-data folders) and the shared state of the window.
Imports System.IO
Imports System.Xml.Linq

Namespace Core

    Partial Public Class AppSession

        Private Shared ReadOnly statusUpdatables As New List(Of Pelvera.Windows.Application.UI.IProcessStatusUpdatable)
        Private ReadOnly _history As New DataTable()

        ''' <summary>Connection to the session's data; released by the callers when done.</summary>
        Public Function GetConnection() As IDisposable
            Return _history
        End Function

        ''' <summary>The statistics file that the importer's runner (010 TaskRunner.ConstructorsAndPhases) saves in the run's folder.</summary>
        Private Const RunStatisticsFileName As String = "TaskStatus.xml"

        ''' <summary>
        ''' Import history: one row per import run that the importer's runner recorded, that is per task folder of the
        ''' task history folder (GetTaskDataFolder) holding the run's statistics; the columns are named as the window
        ''' reads them. The folder keeps the task's last run: it begins with the oldest file the run left there and
        ''' ends when the statistics were saved; its status is the run's own result that the runner recorded there (010
        ''' TaskRunner.RunTask), failed when it failed or none was recorded.
        ''' </summary>
        Public Function GetImportHistory() As DataTable
            _history.Reset()
            _history.Columns.Add(Resources2.SourceColumnName(), GetType(String))
            _history.Columns.Add(Resources2.TaskTypeColumn(), GetType(String))
            _history.Columns.Add(Resources2.FolderNameColumn(), GetType(String))
            _history.Columns.Add(Resources2.ImportBeginColumn(), GetType(Date))
            _history.Columns.Add(Resources2.ImportEndColumn(), GetType(Date))
            _history.Columns.Add(Resources2.ImportSucceededColumn(), GetType(Boolean))
            _history.Columns.Add(Resources2.ImportStatusColumn(), GetType(String))
            ' The runs are listed in the order they began.
            _history.Columns.Add(Resources2.HistorySortOrder(), GetType(Date), "[" & Resources2.ImportBeginColumn() & "]")
            If Directory.Exists(GetTaskDataFolder()) Then
                For Each runFolder As String In Directory.GetDirectories(GetTaskDataFolder())
                    Dim statistics As String = Path.Combine(runFolder, RunStatisticsFileName)
                    If Not File.Exists(statistics) Then Continue For
                    Dim result As Pelvera.DocKIT.RunTaskResult
                    If Not [Enum].TryParse(CStr(XElement.Load(statistics).Attribute("Result")), result) Then result = Pelvera.DocKIT.RunTaskResult.Failed
                    Dim began As Date = Directory.GetFiles(runFolder).Min(Function(file) IO.File.GetLastWriteTime(file))
                    Dim name As String = Path.GetFileName(runFolder)
                    _history.Rows.Add(name, Resources2.PrimaryTaskPrefix(), name, began, IO.File.GetLastWriteTime(statistics), _
                        result <> Pelvera.DocKIT.RunTaskResult.Failed AndAlso result <> Pelvera.DocKIT.RunTaskResult.FailedBeforeStart, result.ToString())
                Next
            End If
            Return _history
        End Function

        ''' <summary>True while no licence renewal has been confirmed: the renewal action is offered.</summary>
        Public Function IsRenewalDue() As Boolean
            Return True
        End Function

        Public Shared Function GetAppDataFolder() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "")
        End Function

        Public Shared Function GetCommonAppDataPath() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "")
        End Function

        Public Shared Function GetProgramFilesPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetTaskDataFolder() As String
            Return Pelvera.DMS.TaskManager.TaskHistoryFolderPath
        End Function

        Public Shared Function GetTempFolder() As String
            Return Path.Combine(Path.GetTempPath(), Pelvera.Windows.Application.Usage.Product.ShortName & "")
        End Function

        Public Shared Function GetPipeName() As String
            Return Pelvera.Windows.Application.Usage.Product.ShortName & Environment.UserName
        End Function

        Public Shared Function GetSettings() As String
            Return Path.Combine(GetAppDataFolder(), Resources2.DataFileName())
        End Function

        ''' <summary>Reads a count kept as text in a file; False when the file is missing or holds no number.</summary>
        Public Shared Function TryReadRetryCount(ByVal countPath As String, ByRef count As Integer) As Boolean
            count = 0
            Return File.Exists(countPath) AndAlso Integer.TryParse(File.ReadAllText(countPath).Trim(), count)
        End Function

        Public Shared Function TryReadLogCount(ByVal countPath As String, ByRef count As Integer) As Boolean
            Return TryReadRetryCount(countPath, count)
        End Function

        Public Shared Sub RegisterStatusUpdatable(ByVal updatable As Pelvera.Windows.Application.UI.IProcessStatusUpdatable)
            If Not statusUpdatables.Contains(updatable) Then statusUpdatables.Add(updatable)
        End Sub

    End Class

    ''' <summary>Grid helpers that are safe to call from a worker thread.</summary>
    Partial Public NotInheritable Class GridUpdateHelper
        Private Sub New()
        End Sub

        Private Delegate Function AddRowCallback(ByVal row As DataGridViewRow) As Integer

        Public Shared Sub AddRow(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
            If grid.InvokeRequired Then
                grid.Invoke(New AddRowCallback(AddressOf grid.Rows.Add), row)
            Else
                grid.Rows.Add(row)
            End If
        End Sub

        Public Shared Sub ClearRowsInvoke(ByVal grid As DataGridView)
            grid.Invoke(New MethodInvoker(AddressOf grid.Rows.Clear))
        End Sub

        Public Shared Sub GridDelete(ByVal grid As DataGridView)
            If grid.InvokeRequired Then
                ClearRowsInvoke(grid)
            Else
                grid.Rows.Clear()
            End If
        End Sub

        Public Shared Sub EndControlCursor(ByVal grid As Control)
            If grid.InvokeRequired Then
                grid.Invoke(New MethodInvoker(Sub() grid.Cursor = Cursors.Default))
            Else
                grid.Cursor = Cursors.Default
            End If
        End Sub

        ''' <summary>The window that gets the wait cursor while rows load; IntPtr.Zero ends it.</summary>
        Public Shared Sub SetForegroundWindow(ByVal handle As IntPtr)
            If handle = IntPtr.Zero Then
                Cursor.Current = Cursors.Default
            Else
                Cursor.Current = Cursors.WaitCursor
            End If
        End Sub
    End Class

End Namespace
