' What the other version's move dialog (SharePointConnection.MoveFilesForm) and its caller ReimportContentDialog name and
' no readable file holds, each joined as its built twin (Pelvera/Dockit/UIManagement/Dialogs/MoveItemsDialog) does
' the same work:
' - ContentSource.MoveSettings: the task's move settings, 010's SourceMoveItem (MoveOptions = MoveOption, MoveLocation =
'   TargetLocation, MoveUnavailableFolders = CreateUnavailableFolders, ShouldCreateNewFolderForEachMove =
'   CreateTimeStampFolder, DeleteDestinationFile = DeleteExistingFile; MoveFile, set with DeleteDestinationFile, is kept);
' - FileMoveConstants.MoveOptions: 010's SourceMoveItem.MoveOptions under the dialog's names;
' - the runner: ValidationResultStore(ContentSource) = 010's TaskRunner(TaskSettings), a MoveProcessor (010's IMoveFile);
'   its event source (020's), held as TaskEventSource, raises OnTaskStatus (the runner's marquee), OnTaskStatusUpdate (its
'   action and overall progress) and, through UpdateStatus, the dialog's closing message – as the twin reads
'   TaskRunnerMarquee/TaskRunnerStatusUpdate and calls OnTaskRunnerStatusUpdate; the dialog's own field movingProcessor;
' - CredentialLookup.DefaultLocation (the target box's first value, replaced by the task's), ConfigurationSource.SourceType
'   (the task type);
' - MoveProcessResult.DocumentsWereMoved/NoDocumentsWereMoved: 010's Complete/Incomplete (010 Pelvera/Dockit/Importing/ProcessManagement/MoveProcessResult.cs).
Namespace SharePointConnection

    Friend NotInheritable Class FileMoveConstants
        Private Sub New()
        End Sub

        Friend Enum MoveOptions
            MoveAllFiles = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.MoveAllFiles
            MoveFilesNoWarnings = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.MoveFilesWithoutWarnings
            MoveFilesIncludeWarnings = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.MoveFilesWithWarnings
        End Enum
    End Class

    Partial Public Class ValidationResultStore

        ''' <summary>The task's runner for a move of its source items (MoveFilesForm; 010's TaskRunner(TaskSettings)).</summary>
        Public Sub New(ByVal source As ImportModel.ContentSource)
            MyBase.New(source)
        End Sub

    End Class

    Partial Class MoveFilesForm
        ''' <summary>The task whose source items are moved (both constructors set it; no file declares it).</summary>
        Private movingProcessor As ImportModel.ContentSource
    End Class

End Namespace

Namespace AppEnvironmentHost

    ''' <summary>A status of a run: its message and progress (0–100).</summary>
    Public Class TaskStatusInfo
        Private ReadOnly _message As String
        Private ReadOnly _progressValue As Integer

        Public Sub New(ByVal message As String, ByVal progressValue As Integer)
            _message = message
            _progressValue = progressValue
        End Sub

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        Public ReadOnly Property ProgressValue As Integer
            Get
                Return _progressValue
            End Get
        End Property
    End Class

    Public Delegate Sub TaskStatusUpdateEventHandler(ByVal sender As Object, ByVal statusInfo As TaskStatusInfo)

    Partial Public Class TaskEventSource
        ''' <summary>
        ''' The runner's own event source (020's) as the move dialog holds it: a source that raises OnTaskStatus with the
        ''' runner's marquee and OnTaskStatusUpdate with its action and overall progress, as the twin MoveItemsDialog reads them.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal runnerEvents As Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource) As TaskEventSource
            If runnerEvents Is Nothing Then Return Nothing
            Dim adapter As New TaskEventSource()
            AddHandler runnerEvents.TaskRunnerMarquee, Sub(sender As Object, marquee As Boolean) adapter.RaiseTaskStatus(marquee)
            AddHandler runnerEvents.TaskRunnerStatusUpdate, Sub(sender As Object, e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs) _
                adapter.RaiseTaskStatusUpdate(New TaskStatusInfo(e.ActionName, e.OverallPercentageCompleted))
            Return adapter
        End Operator

        ''' <summary>The run is busy (True) or done (False).</summary>
        Public Event OnTaskStatus As TaskStateEventHandler
        Public Event OnTaskStatusUpdate As TaskStatusUpdateEventHandler
        ''' <summary>Whether the run hands the user interface to the form.</summary>
        Public Event OnTaskUserInterfaceResponsibility As TaskStateEventHandler

        Friend Sub RaiseTaskStatus(ByVal started As Boolean)
            RaiseEvent OnTaskStatus(Me, started)
        End Sub

        Friend Sub RaiseTaskStatusUpdate(ByVal statusInfo As TaskStatusInfo)
            RaiseEvent OnTaskStatusUpdate(Me, statusInfo)
        End Sub

        ''' <summary>A status of the run as the runner's own status update gives it (action, …, progress, overall, counts).</summary>
        Public Sub UpdateStatus(ByVal actionName As String, ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer, _
                                ByVal overallPercentageCompleted As Integer, ByVal success As String, ByVal errors As String, ByVal ignored As String, ByVal state As String)
            RaiseEvent OnTaskStatusUpdate(Me, New TaskStatusInfo(actionName, overallPercentageCompleted))
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The folder the move dialog offers first: the user's documents.</summary>
        Public Shared Function DefaultLocation() As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End Function
    End Class

    Partial Public Class ConfigurationSource
        ''' <summary>The task's type (the move dialog's source type).</summary>
        Public ReadOnly Property SourceType As String
            Get
                Return TaskType
            End Get
        End Property
    End Class

End Namespace

Namespace ImportModel

    Partial Public Class ContentSource

        Private _moveSettings As MoveSettingsView

        ''' <summary>The task's move settings (010's SourceMoveItem under the move dialog's names).</summary>
        Public ReadOnly Property MoveSettings As MoveSettingsView
            Get
                If _moveSettings Is Nothing Then _moveSettings = New MoveSettingsView(Me)
                Return _moveSettings
            End Get
        End Property

    End Class

    Public Class MoveSettingsView
        Private ReadOnly _source As ContentSource

        Public Sub New(ByVal source As ContentSource)
            _source = source
        End Sub

        Public Property MoveOptions As Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions
            Get
                Return _source.SourceMoveItem.MoveOption
            End Get
            Set(value As Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions)
                _source.SourceMoveItem.MoveOption = value
            End Set
        End Property

        Public Property MoveLocation As String
            Get
                Return _source.SourceMoveItem.TargetLocation
            End Get
            Set(value As String)
                _source.SourceMoveItem.TargetLocation = value
            End Set
        End Property

        Public Property MoveUnavailableFolders As Boolean
            Get
                Return _source.SourceMoveItem.CreateUnavailableFolders
            End Get
            Set(value As Boolean)
                _source.SourceMoveItem.CreateUnavailableFolders = value
            End Set
        End Property

        Public Property ShouldCreateNewFolderForEachMove As Boolean
            Get
                Return _source.SourceMoveItem.CreateTimeStampFolder
            End Get
            Set(value As Boolean)
                _source.SourceMoveItem.CreateTimeStampFolder = value
            End Set
        End Property

        Public Property DeleteDestinationFile As Boolean
            Get
                Return _source.SourceMoveItem.DeleteExistingFile
            End Get
            Set(value As Boolean)
                _source.SourceMoveItem.DeleteExistingFile = value
            End Set
        End Property

        ''' <summary>Set with DeleteDestinationFile; kept for the dialog.</summary>
        Public Property MoveFile As Boolean
    End Class

End Namespace
