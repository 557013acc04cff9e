' The list updater's start, written: the window that hosts the updater's screens and lists its tasks is not in the
' first commit. It runs part 022's licence check (Licensing.LicenseChecker) and opens, for the named task, what that
' host opens:
'     ListUpdater.exe <task> <task type> [<action>]              the task's wizard (022 Wizards.TaskWizardManager, which
'                                                                picks the wizard by the task type); a name that no saved
'                                                                task has opens the wizard for a new task, whose action
'                                                                (its sub task type, e.g. Update) the third argument names
'     ListUpdater.exe <task> <task type> copy <new task name>    the task copier (022 ActivityLogExport.TaskCopier)
'     ListUpdater.exe <task> <task type> results <log folder>    a run's results viewer (Startup.Results.vb)
' The task types of 022's other-version wizard open that wizard (Startup.OtherVersion.vb).
' A saved task runs through 002 (AppText.exe <task>).
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage

Partial Module Startup

    <STAThread()> Public Sub Main()
        Environment.CurrentDirectory = Application.StartupPath
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        Application.EnableVisualStyles()

        Dim log As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        log.ErrorLogPath = Pelvera.DMS.TaskManager.CommonAppDataPath
        ' The user data folders that the updater's and the migrator's pages return to after a file dialog (the missing host
        ' made them).
        IO.Directory.CreateDirectory(Pelvera.DMS.TaskManager.CommonUserDataPath)
        IO.Directory.CreateDirectory(Pelvera.XPlica.TaskManagerBase.CommonUserDataPath)

        If Not IsLicensed() Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(Startup), NameOf(Main), NameOf(IsLicensed))
            Exit Sub
        End If

        Dim arguments As New List(Of String)(Environment.GetCommandLineArgs())
        arguments.RemoveAt(0)
        Run(arguments.ToArray())
    End Sub

    ''' <summary>
    ''' The updater's licence check: the licensing component must report a product that is licensed or in an
    ''' evaluation that has not expired (CheckLicense gives False when the component can't be reached).
    ''' </summary>
    Friend Function IsLicensed() As Boolean
        Return Licensing.LicenseChecker.CheckLicense() AndAlso Not Product.IsEvalPeriodExpired
    End Function

    ''' <summary>Opens what the arguments name for the task; False when they name nothing.</summary>
    Friend Function Run(ByVal arguments() As String) As Boolean
        If IsMigratorVerb(arguments) Then Return RunMigrator(arguments)
        If arguments.Length < 2 Then Return False
        Dim taskName As String = arguments(0)
        Dim taskType As String = arguments(1)
        If arguments.Length = 4 AndAlso String.Equals(arguments(2), "copy", StringComparison.OrdinalIgnoreCase) Then
            Return CopyTask(taskName, taskType, arguments(3))
        End If
        If IsResultsVerb(arguments) Then Return ShowTaskResults(taskName, taskType, arguments(3))
        If arguments.Length <= 3 AndAlso IsOtherVersionTaskType(taskType, If(arguments.Length = 3, arguments(2), String.Empty)) Then
            Return ShowOtherVersionWizard(taskName, taskType, If(arguments.Length = 3, arguments(2), String.Empty))
        End If
        If arguments.Length <= 3 Then
            Return ShowTaskWizard(taskName, taskType, If(arguments.Length = 3, arguments(2), String.Empty))
        End If
        Return False
    End Function

    ''' <summary>Opens the task's wizard; True when it was finished (the task saved).</summary>
    Friend Function ShowTaskWizard(ByVal taskName As String, ByVal taskType As String, ByVal action As String) As Boolean
        Dim manager As New Pelvera.Dockit.AllList.UIManagement.Wizards.TaskWizardManager()
        manager.ApplicationPath = Application.StartupPath
        manager.IsNewTask = Not Pelvera.DMS.TaskManager.IsTaskExists(taskName)
        manager.TaskName = If(manager.IsNewTask, String.Empty, taskName)
        manager.TaskType = taskType
        manager.SubTaskType = action
        Return manager.ShowWizard() = DialogResult.OK
    End Function

    ''' <summary>
    ''' Copies the task under a new name with the task copier, keeping the account its schedule runs as
    ''' (as the list exporter's task manager copies a task).
    ''' </summary>
    Friend Function CopyTask(ByVal taskName As String, ByVal taskType As String, ByVal newTaskName As String) As Boolean
        If Not Pelvera.DMS.TaskManager.IsTaskExists(taskName) OrElse Pelvera.DMS.TaskManager.IsTaskExists(newTaskName) Then Return False
        Dim schedule As Pelvera.Windows.Application.Schedule.ScheduleTaskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings.CreateInstance(taskName, taskType).ScheduleSettings
        Dim copier As New ActivityLogExport.TaskCopier()
        copier.CopyTask(taskName, newTaskName, schedule.UserName, schedule.Password)
        Return Pelvera.DMS.TaskManager.IsTaskExists(newTaskName)
    End Function

    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        If ErrorLog.ActiveErrorLogWriter IsNot Nothing Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(Startup), NameOf(Application_ThreadException), e.Exception.Message)
        End If
    End Sub

End Module
