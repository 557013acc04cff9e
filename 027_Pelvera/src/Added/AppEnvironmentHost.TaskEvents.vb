' The run's progress events as the other version's TaskProgressForm handles them (AppEnvironmentHost.TaskEventSource,
' TaskProgressEventArgs), missing from the first commit, and its runner ValidationResultStore: part 010's TaskRunner
' (Pelvera.Dockit.Importing.ProcessManagement) under the form's name, as 002's MigrationRunners.MigrationTaskRunner gives
' it to MigrationProgressForm. The runner's status updates (TaskRunnerStatusUpdate) reach the form as TaskProgressInfo and
' its cancel state as ProcessExecutionEnded (the form enables Stop with it); the end of the run as TaskExecutionEnded.
Imports System.Net

Namespace AppEnvironmentHost

    Public Delegate Sub TaskProgressInfoEventHandler(ByVal sender As Object, ByVal e As TaskProgressEventArgs)
    Public Delegate Sub TaskStateEventHandler(ByVal sender As Object, ByVal state As Boolean)

    ''' <summary>The progress of a run: its status, its counts, the cycle (0 preparation, 1 and 2 checking) and its percentage.</summary>
    Public Class TaskProgressEventArgs
        Inherits EventArgs

        Private ReadOnly _status As String
        Private ReadOnly _itemsToPrepare As String
        Private ReadOnly _itemsProcessed As String
        Private ReadOnly _errors As String
        Private ReadOnly _itemsIgnored As String
        Private ReadOnly _remaining As String
        Private ReadOnly _cycle As Integer
        Private ReadOnly _percentage As Integer

        Public Sub New(ByVal status As String, ByVal itemsToPrepare As String, ByVal itemsProcessed As String, ByVal errors As String, _
                       ByVal itemsIgnored As String, ByVal remaining As String, ByVal cycle As Integer, ByVal percentage As Integer)
            _status = status
            _itemsToPrepare = itemsToPrepare
            _itemsProcessed = itemsProcessed
            _errors = errors
            _itemsIgnored = itemsIgnored
            _remaining = remaining
            _cycle = cycle
            _percentage = percentage
        End Sub

        Public Function Status() As String
            Return _status
        End Function

        Public Function ItemsToPrepare() As String
            Return _itemsToPrepare
        End Function

        Public Function ItemsProcessed() As String
            Return _itemsProcessed
        End Function

        Public Function Errors() As String
            Return _errors
        End Function

        Public Function ItemsIgnored() As String
            Return _itemsIgnored
        End Function

        Public Function Remaining() As String
            Return _remaining
        End Function

        Public Function Cycle() As Integer
            Return _cycle
        End Function

        Public Function Percentage() As Integer
            Return _percentage
        End Function
    End Class

    ''' <summary>
    ''' Raises the events of a run that TaskProgressForm handles. The run goes on the form's worker thread and the form's
    ''' progress handler sets its controls directly, so each event is raised on the thread that created the source (the
    ''' form's: StartTask creates the runner), and waits for its handlers, as a window message sent across threads does.
    ''' </summary>
    Public Class TaskEventSource
        Public Event TaskExecutionEnded As TaskStateEventHandler
        Public Event TaskProgressInfo As TaskProgressInfoEventHandler
        Public Event ProcessExecutionEnded As TaskStateEventHandler

        Private ReadOnly _context As Threading.SynchronizationContext = If(Threading.SynchronizationContext.Current, New Threading.SynchronizationContext())

        Public Sub OnTaskExecutionEnded(ByVal status As Boolean)
            _context.Send(Sub(state) RaiseEvent TaskExecutionEnded(Me, status), Nothing)
        End Sub

        Public Sub OnTaskProgressInfo(ByVal e As TaskProgressEventArgs)
            _context.Send(Sub(state) RaiseEvent TaskProgressInfo(Me, e), Nothing)
        End Sub

        Public Sub OnProcessExecutionEnded(ByVal canEnd As Boolean)
            _context.Send(Sub(state) RaiseEvent ProcessExecutionEnded(Me, canEnd), Nothing)
        End Sub
    End Class

End Namespace

Namespace SharePointConnection

    ''' <summary>
    ''' The importer's runner under the name TaskProgressForm creates it by. The form hands its connection flag as the
    ''' runner's validation-run flag, and the task's re-import flag and settings path (ContentSource.GetTaskOptions,
    ''' GetConfiguration) as 010's TaskRunner(TaskSettings) hands them.
    ''' </summary>
    Public Class ValidationResultStore
        Inherits Global.Pelvera.Dockit.Importing.ProcessManagement.TaskRunner

        Private ReadOnly _events As New AppEnvironmentHost.TaskEventSource

        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal userName As String, ByVal authenticationType As Integer, _
                       ByVal credentials As ICredentials, ByVal isTaskValidationRun As Boolean, ByVal isTaskReimport As Boolean, ByVal reimportTaskPath As String)
            MyBase.New(taskName, taskType, userName, authenticationType, credentials, isTaskValidationRun, isTaskReimport, reimportTaskPath, Nothing)
            AddHandler MyBase.TaskRunnerEventSource.TaskRunnerStatusUpdate, AddressOf OnStatusUpdate
            AddHandler MyBase.TaskRunnerEventSource.TaskRunnerCancel, AddressOf OnCancelStateChanged
        End Sub

        ''' <summary>
        ''' The runner's event arguments carry its action and the overall progress, not its counts or cycle: the form
        ''' shows them in its checking cycle (1).
        ''' </summary>
        Private Sub OnStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs)
            _events.OnTaskProgressInfo(New AppEnvironmentHost.TaskProgressEventArgs(e.ActionName, String.Empty, String.Empty, String.Empty, _
                                                                                    String.Empty, String.Empty, 1, e.OverallPercentageCompleted))
        End Sub

        Private Sub OnCancelStateChanged(ByVal sender As Object, ByVal canAllowCancel As Boolean)
            _events.OnProcessExecutionEnded(canAllowCancel)
        End Sub

        Public Shadows ReadOnly Property TaskRunnerEventSource() As AppEnvironmentHost.TaskEventSource
            Get
                Return _events
            End Get
        End Property

        ''' <summary>Checks the task (010's ValidateTaskSettings) and tells the form that the run has ended.</summary>
        Public Overloads Function ValidateTaskSettings(ByVal source As AppEnvironmentHost.ConfigurationSource) As Pelvera.DocKIT.RunTaskResult
            Dim result As Pelvera.DocKIT.RunTaskResult = MyBase.ValidateTaskSettings(CType(source, Pelvera.DocKIT.TaskBase))
            _events.OnTaskExecutionEnded(result = Pelvera.DocKIT.RunTaskResult.Completed)
            Return result
        End Function

    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The program's folder, the working directory of a run (TaskProgressForm).</summary>
        Public Shared Function GetApplicationPath() As String
            Return DirectoryPath()
        End Function

        ''' <summary>The root of the runs' activity folders: the task history folder of part 016's TaskManager.</summary>
        Public Shared Function GetActivityRoot() As String
            Return Pelvera.DMS.TaskManager.TaskHistoryFolderPath
        End Function

        ''' <summary>The scheduler the program's tasks are registered with (as 020's TaskBase associates it).</summary>
        Public Shared Function GetProductHandle() As String
            Return Pelvera.DMS.TaskManager.JobSchedulerProgID
        End Function

        Public Shared Function GetScheduleHandle() As String
            Return Pelvera.DMS.TaskManager.JobSchedulerHandle
        End Function

        ''' <summary>Accepts the certificates of the sites a run connects to (as the task monitor's run does).</summary>
        Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, _
                                                         ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
                                                         ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return True
        End Function
    End Class

End Namespace

Namespace SharePointConnection.LoginDialogs

    ''' <summary>
    ''' The "customized LoginForm" that TaskProgressForm shows for a site behind a MOSS security token service: the
    ''' built LoginForm, captioned by its caller, for the authentication the task uses.
    ''' </summary>
    Public Class MossLoginForm
        Inherits LoginForm

        Public Sub New(ByVal authenticationUsed As String)
            MyBase.New(False)
        End Sub

        Public Sub SetCaption(ByVal caption As String)
            Me.Text = caption
        End Sub
    End Class

End Namespace
