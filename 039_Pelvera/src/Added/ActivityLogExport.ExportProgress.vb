' The in-process run of a task (ActivityLogExport.ExportProgressForm, opened by the publish wizard's run page
' ExportWizard.TaskRunView): what the form calls and no file of the first commit holds, written from its calls and from
' 042's ProgressForm, which runs a saved task through the same runner (part 018's Pelvera.XPlica.TaskRunner).
' - IExportEventSource: the form's four events, raised by ExportEventSource from 018's runner events; the progress args
'   are 018's (project alias MessageEventArgs, App.vbproj "ActivityLogExport"), their values under the form's names below
'   (ExportProgressValues).
' - TaskManager: the form's run of its task (018's TaskRunner).
' - ExportProgressForm.Initialize(task name, task type): TaskRunView calls it before showing the form.
Imports System.Net
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogExport

    ''' <summary>
    ''' The run that ExportProgressForm shows: one 018 TaskRunner for the form's task, created by the form's Initialize
    ''' (so that its events reach the form before the run) and run on the form's worker thread.
    ''' </summary>
    Friend NotInheritable Class TaskManager

        Private Shared runner As TaskRunner

        ''' <summary>Creates the runner of a task by its name and type, run as the given accounts; its events.</summary>
        Friend Shared Function CreateRunner(ByVal taskName As String, ByVal taskType As String, ByVal sourceCredentials As ICredentials, ByVal destinationCredentials As ICredentials) As IExportEventSource
            runner = New TaskRunner(taskName, taskType, sourceCredentials, destinationCredentials, SPAuthenticationMode.Windows, SPAuthenticationMode.Windows)
            Return New ExportEventSource(runner.TaskRunnerEventSource)
        End Function

        Public Shared Function CreateTaskActivityPersistance(ByVal activityLogPath As String) As Boolean
            Return runner.CreateTaskActivityPersistance(activityLogPath)
        End Function

        ''' <summary>Runs the task (the runner reads the saved task by its name, as 042 does).</summary>
        Public Shared Function ValidateTask(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings, ByVal taskName As String, ByVal taskType As String) As RunTaskResult
            Return runner.RunTask(False)
        End Function

        Public Shared Function CancelTask() As Boolean
            Return runner.CancelTask()
        End Function

        Public Shared Function CloseTaskActivityPersistance() As Boolean
            Return runner.CloseTaskActivityPersistance()
        End Function

    End Class

    ''' <summary>The events of a run that ExportProgressForm handles.</summary>
    Public Interface IExportEventSource
        ''' <summary>True when the progress is unknown (a marquee bar), False for blocks.</summary>
        Event ActionStarted As EventHandler(Of Boolean)
        Event MessageNotification As EventHandler(Of MessageEventArgs)
        ''' <summary>True when the run has started (the End button may stop it).</summary>
        Event ImportNotification As EventHandler(Of Boolean)
        Event RunTaskFinished As EventHandler(Of TaskStatusEventArgs)
    End Interface

    ''' <summary>The end of a run: the account it read its source as, the last source it processed and its status.</summary>
    Public Class TaskStatusEventArgs
        Inherits EventArgs

        Public Sub New(ByVal sourceDisplayName As String, ByVal sourceItemTitle As String, ByVal statusMessage As String)
            Me.SourceDisplayName = sourceDisplayName
            Me.SourceItemTitle = sourceItemTitle
            Me.StatusMessage = statusMessage
        End Sub

        Public ReadOnly Property SourceDisplayName As String
        Public ReadOnly Property SourceItemTitle As String
        Public ReadOnly Property StatusMessage As String
    End Class

    ''' <summary>
    ''' 018's runner events as the form's: the marquee switch (ProgressModeChanged), each progress change, the start of the
    ''' run (TaskStarted, which also gives the source account) and its end (TaskCompleted, cancelled or not).
    ''' </summary>
    Friend NotInheritable Class ExportEventSource
        Implements IExportEventSource

        Public Event ActionStarted As EventHandler(Of Boolean) Implements IExportEventSource.ActionStarted
        Public Event MessageNotification As EventHandler(Of MessageEventArgs) Implements IExportEventSource.MessageNotification
        Public Event ImportNotification As EventHandler(Of Boolean) Implements IExportEventSource.ImportNotification
        Public Event RunTaskFinished As EventHandler(Of TaskStatusEventArgs) Implements IExportEventSource.RunTaskFinished

        Private sourceUserName As String = String.Empty
        Private lastSource As String = String.Empty

        Friend Sub New(ByVal runnerEvents As ITaskRunnerEventSource)
            AddHandler runnerEvents.ProgressModeChanged, Sub(sender, isMarquee) RaiseEvent ActionStarted(Me, isMarquee)
            AddHandler runnerEvents.ProgressChanged, Sub(sender, e)
                                                         lastSource = e.SourceDescription
                                                         RaiseEvent MessageNotification(Me, e)
                                                     End Sub
            AddHandler runnerEvents.TaskStarted, Sub(sender, e)
                                                     sourceUserName = e.SourceUserName
                                                     RaiseEvent ImportNotification(Me, True)
                                                 End Sub
            AddHandler runnerEvents.TaskCompleted, Sub(sender, isCancelled) RaiseEvent RunTaskFinished(Me, New TaskStatusEventArgs(sourceUserName, lastSource, If(isCancelled, XplicaConstantStrings.ConstStringInCompletedByCancellation, XplicaConstantStrings.ConstStringCompleted)))
        End Sub

    End Class

    Partial Public Class ExportProgressForm

        ' The error log writer the form's own error logging sets up (InitErrorLogging); declared in no half of the form.
        Private errorLog As Pelvera.Windows.Application.Logging.IErrorLogWriter

        ''' <summary>
        ''' Prepares the run of the form's task (TaskRunView: the task's name and type): the start time, the run's activity
        ''' log folder under the task history folder, and the runner whose events the form shows. True when the form may be
        ''' shown.
        ''' </summary>
        Public Function Initialize(ByVal taskName As String, ByVal taskType As String) As Boolean
            Try
                _taskName = taskName
                _sourceRoot = taskType
                _startTime = DateTime.Now
                _persistenceFolder = IO.Path.Combine(TaskManagerBase.TaskHistoryFolderPath, taskName, _startTime.ToString("yyyyMMddHHmmss")) & IO.Path.DirectorySeparatorChar
                EventSourceProvider = TaskManager.CreateRunner(taskName, taskType, If(_sourceCredentials, CredentialCache.DefaultCredentials), If(_destinationCredentials, CredentialCache.DefaultCredentials))
                Return True
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.StartExecutionLogContext(), ex.Message)
                Return False
            End Try
        End Function

    End Class

    ''' <summary>
    ''' The runner's values under the names the progress form reads them by (018's TaskProgressChangedEventArgs; the rest in
    ''' ExportEventSource). Migrated is the size that 042's ProgressForm shows in the same label, failed the run's errors.
    ''' </summary>
    Friend Module ExportProgressValues

        <Runtime.CompilerServices.Extension>
        Friend Function CurrentAction(ByVal e As TaskProgressChangedEventArgs) As String
            Return e.ActionName
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function SourceDetails(ByVal e As TaskProgressChangedEventArgs) As String
            Return e.SourceDescription
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function DestinationDetails(ByVal e As TaskProgressChangedEventArgs) As String
            Return e.DestinationDescription
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function CurrentPercentage(ByVal e As TaskProgressChangedEventArgs) As Integer
            Return e.CurrentTaskProgress
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function OverallPercentage(ByVal e As TaskProgressChangedEventArgs) As Integer
            Return e.OverallTaskProgress
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function TotalItems(ByVal e As TaskProgressChangedEventArgs) As ULong
            Return e.TotalItemsToProcess
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function ItemsProcessed(ByVal e As TaskProgressChangedEventArgs) As ULong
            Return e.TotalItemsProcessed
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function ItemsMigrated(ByVal e As TaskProgressChangedEventArgs) As Double
            Return e.CompletedItemsProcessedSizeInKb
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function ItemsFailed(ByVal e As TaskProgressChangedEventArgs) As Integer
            Return e.TotalItemsFailed
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function DataProcessed(ByVal e As TaskProgressChangedEventArgs) As Double
            Return e.TotalDataSizeInKb
        End Function

    End Module

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>The folder of the error log (ExportProgressForm's own error logging): the configuration folder.</summary>
        Public Shared Function GetErrorLogPath() As String
            Return Pelvera.XPlica.TaskManagerBase.ConfigFolderPath
        End Function

    End Class

End Namespace

Namespace MessageResourcesNamespace

    ' The product's names the progress form gives its error log (placeholders: their own names).
    Partial Friend NotInheritable Class MessageResources

        Public Shared ReadOnly Property ProductName() As String
            Get
                Return NameOf(ProductName)
            End Get
        End Property

        Public Shared ReadOnly Property ProductLongName() As String
            Get
                Return NameOf(ProductLongName)
            End Get
        End Property

        Public Shared ReadOnly Property ProductVersion() As String
            Get
                Return NameOf(ProductVersion)
            End Get
        End Property

    End Class

End Namespace
