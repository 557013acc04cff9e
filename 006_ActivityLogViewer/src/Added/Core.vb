' Missing contracts of the activity-log viewer, written from their implementers and callers.
Namespace Core

    ''' <summary>Navigation over the rows of an activity log and the values of the current row.</summary>
    Public Interface IActionHost
        ReadOnly Property StartTime() As String
        ReadOnly Property EndTime() As String
        ReadOnly Property ElapsedTime() As String
        ReadOnly Property Remarks() As String
        ReadOnly Property DomainUserName() As String
        Property Unread() As Boolean
        Property Unlock() As Boolean
        ReadOnly Property UnreadItemCount() As Integer
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
    End Interface

    ''' <summary>Opens the viewer dialog that fits a log viewer.</summary>
    Public Interface IActivityLogDialog
        ReadOnly Property ActivityLogPath() As String
        ReadOnly Property IsDataLoaded() As Boolean
        Sub LoadActivityLogViewerDialog(ByVal controller As IActionHost, ByVal viewer As ILogViewer)
    End Interface

    ''' <summary>The task whose activity log is shown.</summary>
    Public Interface IActivityLogView
        Inherits IActionHost, IActivityLogDialog
        ReadOnly Property TaskName() As String
        ReadOnly Property TaskType() As String
        ReadOnly Property IsManagementTaskType() As Boolean
        Sub SetFlagAsRead()
    End Interface

    ''' <summary>Marks a window that filters activity logs.</summary>
    Public Interface IActivityLogFilter
    End Interface

    ''' <summary>Reads one activity log.</summary>
    Public Interface ILogViewer
    End Interface

End Namespace
