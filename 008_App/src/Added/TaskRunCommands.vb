' The two windows' Run command (task manager RunNowMenuItem/RunNowButton, launcher RunMenuItem/pasteButton): the saved
' task runs in a task runner process of its own, which the window tracks under the task's name until it exits (the
' windows' process tracking: TrackProcessStart/IsTaskRunning, TrackProcess/IsScheduledTask). The list exporter's task
' runner program is not in the first commit: its work is this program's verb "run <task>" (Program.vb), which hands
' the saved task to the list exporter's engine, 013's ListExport.ListExporter.RunTask, as 042's runner does for the
' migrator (CreateTaskActivityPersistance on the run's folder, RunTask, CloseTaskActivityPersistance, the run's row in
' the task's history).
Imports System.IO
Imports Pelvera.SPListX.Exporting.Model

Friend NotInheritable Class TaskRunCommand

    Friend Const Verb As String = "run"

    Private Sub New()
    End Sub

    ''' <summary>Starts the task runner on the saved task; exited is called when the run ends.</summary>
    Friend Shared Function Start(ByVal taskName As String, ByVal exited As EventHandler) As Process
        Dim runner As New Process()
        ' The program's own file (CodeBase: not a shadow copy of it, which has no assemblies beside it).
        runner.StartInfo = New ProcessStartInfo(New Uri(GetType(TaskRunCommand).Assembly.CodeBase).LocalPath, Verb & " """ & taskName & """")
        runner.StartInfo.UseShellExecute = False
        runner.EnableRaisingEvents = True
        AddHandler runner.Exited, exited
        runner.Start()
        Return runner
    End Function

    ''' <summary>
    ''' The runner's work: the saved task through the engine, with the source site's stored credentials, in the run's
    ''' folder under the task's history folder (012's history root, one folder a run, named for its start); the run is
    ''' recorded there in the task's history (012's Pelvera.SPListX.TaskHistoryBase, which merges the runs' files). The
    ''' result is the process's exit code.
    ''' </summary>
    Friend Shared Function Run(ByVal taskName As String) As Pelvera.SPListX.RunTaskResult
        Dim settings As TaskSettings = TaskSettings.Load(taskName, TaskTree.ResourceStrings.AllTasks)
        If settings Is Nothing Then Return Pelvera.SPListX.RunTaskResult.Failed
        Dim site As SiteDetails = settings.SourceSite
        Dim credentials As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials
        If Not String.IsNullOrEmpty(site.DomainUserName) Then credentials = ExportHostModel.CredentialProvider.GetCredentials(site.DomainUserName)
        Dim engine As Global.App.Core.ITaskRunner = New ListExport.ListExporter(site.URL, site.URL, String.Empty, credentials, site.AuthenticationMode, False, False, String.Empty)
        ' The runner has no window: the engine's status and activity messages go to the product's log.
        AddHandler engine.TaskRunnerEventSource.MessageReceived, Sub(sender, e) Log(e.Category, e.Name, e.Value)
        AddHandler engine.TaskRunnerEventSource.PairReceived, Sub(sender, e) Log(taskName, e.Key, e.Text)
        AddHandler engine.TaskRunnerEventSource.FlagChanged, Sub(sender, canCancel) Return
        AddHandler engine.TaskRunnerEventSource.LoadedChanged, Sub(sender, marquee) Return
        Dim startTime As DateTime = DateTime.Now
        Dim runFolder As String = Path.Combine(Global.App.Core.AppDirectories.lt, taskName, startTime.ToString("yyyyMMdd-HHmmss"))
        Dim result As Pelvera.SPListX.RunTaskResult = Pelvera.SPListX.RunTaskResult.Failed
        Try
            Directory.CreateDirectory(runFolder)
            If engine.CreateTaskActivityPersistance(runFolder) Then
                Dim isScheduledRun As Boolean = False
                result = engine.RunTask(taskName, isScheduledRun)
            End If
        Finally
            engine.CloseTaskActivityPersistance()
            RecordHistory(settings, startTime, result, runFolder)
        End Try
        Return result
    End Function

    ''' <summary>The run's row in the task's history: task, type, start, end, result, user, not yet read, a manual run, its folder.</summary>
    Private Shared Sub RecordHistory(ByVal settings As TaskSettings, ByVal startTime As DateTime, ByVal result As Pelvera.SPListX.RunTaskResult, ByVal runFolder As String)
        Try
            Using history As New Pelvera.SPListX.TaskHistoryBase(settings.TaskName, settings.GetExportMode(), Path.Combine(runFolder, Global.App.Core.StringTable.ο()))
                history.TaskHistoryTable.Rows.Add(settings.TaskName, settings.GetExportMode(), startTime, DateTime.Now, result.ToString(), settings.SourceSite.DomainUserName, False, True, runFolder)
                history.SaveHistory()
            End Using
        Catch ex As Exception
            Log(settings.TaskName, NameOf(RecordHistory), ex.Message)
        End Try
    End Sub

    Private Shared Sub Log(ByVal category As String, ByVal name As String, ByVal value As String)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        If writer IsNot Nothing Then writer.WriteToLog(category, name, value)
    End Sub

End Class
