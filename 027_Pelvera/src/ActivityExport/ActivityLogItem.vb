' Wraps one task's log details in a single object that acts as the record, navigator and
' controller, and that opens the viewer dialog. The constructor copies every value in once. Apart
' from the Unread and Unlock flags, nothing changes afterwards. Because the object stands for a
' lone entry, the navigation members report no neighbours and the controller reports no unread
' items, so only the record properties carry data. LoadActivityLogViewerDialog passes the supplied
' controller and viewer to a modal dialog and releases that dialog once it closes.
Imports AppEnvironmentHost
Imports TaskWizard

Namespace ActivityExport
''' <summary>
''' This class represents an Activity Log object to the outside world.
''' </summary>
''' <remarks></remarks>
Friend Class ActivityLogItem
    Implements IActivityLogRecord
    Implements IActivityLogNavigator
    Implements IActivityLogController
    Implements IActivityLogEntry

    Private _taskName As String
    Private _taskType As String
    ''' <summary>
    ''' The start, end and elapsed times are kept as the strings the caller passed in. Nothing in
    ''' this class parses or checks them, so their format is whatever the creator of the item
    ''' supplied.
    ''' </summary>
    Private _startTime As String
    Private _endTime As String
    Private _elapsedTime As String
    Private _remarks As String
    Private _domainUserName As String
    Private _activityLogPath As String
    ''' <summary>
    ''' These two flags are the only fields that change after construction, and they change only
    ''' through the Unread and Unlock setters.
    ''' </summary>
    Private _unread As Boolean
    Private _unlock As Boolean

    Friend Sub New(ByVal taskName As String, _
                 ByVal taskType As String, _
                 ByVal startTime As String, _
                 ByVal endTime As String, _
                 ByVal elapsedTime As String, _
                 ByVal remarks As String, _
                 ByVal activityLogPath As String)

        _taskName = taskName
        _taskType = taskType
        _startTime = startTime
        _endTime = endTime
        _elapsedTime = elapsedTime
        _remarks = remarks
        _activityLogPath = activityLogPath
        ' New entries start unread and unlocked.
        _unread = True
        _unlock = True

    End Sub

    Public ReadOnly Property TaskName() As String Implements IActivityLogRecord.TaskName
        Get
            Return _taskName
        End Get
    End Property

    Public ReadOnly Property TaskType() As String Implements IActivityLogRecord.TaskType
        Get
            Return _taskType
        End Get
    End Property

    ''' <summary>
    ''' Contains matches the site-name text at any position, so a task type that merely starts or
    ''' ends with that text still counts as a management type.
    ''' </summary>
    Public ReadOnly Property IsManagementTaskType() As Boolean Implements IActivityLogRecord.IsManagementTaskType
        Get
            ' Contains is case-sensitive and ordinal. A task type of Nothing throws here.
            Return _taskType.Contains(UiText.IntegratedSiteName)
        End Get
    End Property

    Public ReadOnly Property ActivityLogPath() As String Implements IActivityLogRecord.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
    End Property

    Public ReadOnly Property EndTime() As String Implements IActivityLogRecord.EndTime
        Get
            Return _endTime
        End Get
    End Property

    Public ReadOnly Property ElapsedTime() As String Implements IActivityLogRecord.ElapsedTime
        Get
            Return _elapsedTime
        End Get
    End Property

    Public ReadOnly Property Remarks() As String Implements IActivityLogRecord.Remarks
        Get
            Return _remarks
        End Get
    End Property

    Public ReadOnly Property DomainUserName() As String Implements IActivityLogRecord.DomainUserName
        Get
            Return _domainUserName
        End Get
    End Property

    Public ReadOnly Property StartTime() As String Implements IActivityLogRecord.StartTime
        Get
            Return _startTime
        End Get
    End Property

    Public Property Unread() As Boolean Implements IActivityLogRecord.Unread
        Get
            Return _unread
        End Get
        Set(ByVal Value As Boolean)
            _unread = Value
        End Set
    End Property

    Public Property Unlock() As Boolean Implements IActivityLogRecord.Unlock
        Get
            Return _unlock
        End Get
        Set(ByVal Value As Boolean)
            _unlock = Value
        End Set
    End Property

    ''' <summary>
    ''' There is only one entry, so all navigation reports False and moves nowhere.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements IActivityLogNavigator.CanMoveNext
        ' A caller that loops while CanMoveNext returns True never enters its loop for this item.
        ' A caller that calls DoNext until it returns False stops after the first call.
        Return False
    End Function

    Public Function CanMovePrevious() As Boolean Implements IActivityLogNavigator.CanMovePrevious
        Return False
    End Function

    Public Function DoNext() As Boolean Implements IActivityLogNavigator.DoNext
        Return False
    End Function

    Public Function DoPrevious() As Boolean Implements IActivityLogNavigator.DoPrevious
        Return False
    End Function

    ''' <summary>
    ''' Empty body, so the Unread flag is unchanged; callers clear it through the Unread property.
    ''' </summary>
    Public Sub SetFlagAsRead() Implements IActivityLogController.SetFlagAsRead
    End Sub

    Public ReadOnly Property UnreadItemCount() As Integer Implements IActivityLogController.UnreadItemCount
        Get
            ' Always 0, even while Unread is True.
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The dialog receives the controller and viewer given here, not this item, so it sees the
    ''' entry only through whatever controller the caller supplies.
    ''' </summary>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As IActivityLogController, ByVal viewer As IActivityLogViewer) Implements IActivityLogEntry.LoadActivityLogViewerDialog
        ' ShowDialog is modal and blocks the caller until the viewer closes.
        Dim dlg As New SharePointConnection.ActivityLogDialog(controller, viewer)
        dlg.ShowDialog()
        ' Dispose runs only after ShowDialog returns. A form shown modally is not disposed when it
        ' closes, so this call is what releases the dialog's window resources.
        dlg.Dispose()
        dlg = Nothing
    End Sub

End Class
End Namespace
