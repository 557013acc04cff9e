' The fields of the task run's log entry (ActivityLogExport.ActivityLogEntry: ExportWizard.TaskRunView hands it to the
' activity viewer MetadataViewer.TaskActivityForm), which its file reads and sets and no half of the class declares; and
' the two members of its interfaces that its file writes under other names: the destination account the viewer reads
' through ITaskNavigationState, and the viewer dialog it opens as an IActivityLogNode (the task run page's loader).
Namespace ActivityLogExport

    Partial Friend Class ActivityLogEntry

        Private _taskName As String
        Private _taskType As String
        Private _startTime As String
        Private _endTime As String
        Private _elapsedTime As String
        Private _remarks As String
        Private _activityLogPath As String
        Private _sourceDomainUserName As String
        Private _destinationDomainUserName As String
        Private _unread As Boolean
        Private _unlock As Boolean

        Private ReadOnly Property NavigationDestinationDomainUserName As String Implements AppHost.ITaskNavigationState.DestinationDomainUserName
            Get
                Return DestinationDomainUserName
            End Get
        End Property

        Private Sub LoadViewerDialog(ByVal controller As AppHost.IActivityLogController, ByVal viewer As AppHost.IActivityLogViewer) Implements AppHost.IActivityLogNode.LoadActivityLogViewerDialog
            LoadActivityLogViewerDialog(controller, viewer)
        End Sub

    End Class

End Namespace
