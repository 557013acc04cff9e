' Missing contracts of the activity-log viewer, written from their implementers and callers. The entry and the
' viewer are the importer's activity-log contracts (027's AppEnvironmentHost.*), which its dialog
' SharePointConnection.ActivityLogDialog takes.
Namespace Core

    ''' <summary>Navigation over the rows of an activity log and the values of the current row.</summary>
    Public Interface IActionHost
        Inherits AppEnvironmentHost.IActivityLogController
    End Interface

    ''' <summary>Opens the viewer dialog that fits a log viewer.</summary>
    Public Interface IActivityLogDialog
        Inherits AppEnvironmentHost.IActivityLogRecord
        ReadOnly Property IsDataLoaded() As Boolean
        Sub LoadActivityLogViewerDialog(ByVal controller As IActionHost, ByVal viewer As ILogViewer)
    End Interface

    ''' <summary>The task whose activity log is shown.</summary>
    Public Interface IActivityLogView
        Inherits IActionHost, IActivityLogDialog
    End Interface

    ''' <summary>Marks a window that filters activity logs.</summary>
    Public Interface IActivityLogFilter
    End Interface

    ''' <summary>Reads one activity log into the pages of the activity-log dialog.</summary>
    Public Interface ILogViewer
        Inherits AppEnvironmentHost.IActivityLogViewer
    End Interface

End Namespace
