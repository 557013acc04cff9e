' The fields of the task run's log entry (ActivityLogExport.ActivityLogEntry: ExportWizard.TaskRunView hands it to the
' activity viewer MetadataViewer.TaskActivityForm), which its file reads and sets and no half of the class declares.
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

    End Class

End Namespace
