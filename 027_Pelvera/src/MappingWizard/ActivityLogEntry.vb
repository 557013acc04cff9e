Imports System.Windows.Forms
Imports Pelvera.DocKIT.AllList.ui.BatchProcessTasks
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Management.ScheduleTask
Imports Pelvera.Windows.Management.SchTasksKi
Imports Pelvera.Windows.Settings
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports Pelvera.Windows.Management
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.Importing
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT

Namespace MappingWizard
Partial Friend Class ActivityLogEntry
    Implements Contracts.IUnreadActivityLogItem, Contracts.IUnreadActivityLogItemController, Contracts.ITaskController, Contracts.IActivityViewHost

#Region "New constructor"

    ''' <summary>
    ''' Initializes new item with preloaded values of task properties.(New constructor in the class -UnreadActivityLogItem)
    ''' </summary>
    ''' <param name="taskName"></param>
    ''' <param name="taskType"></param>
    ''' <param name="startTime"></param>
    ''' <param name="finishTime"></param>
    ''' <param name="elapsedTime"></param>
    ''' <param name="remarks"></param>
    ''' <param name="activitylogPath"></param>
    ''' <remarks>Initializes new item with preloaded values of task properties.(New constructor in the class-UnreadActivityLogItem)</remarks>
    Friend Sub New(ByVal taskName As String, ByVal taskType As String, ByVal startTime As String, ByVal finishTime As String, ByVal elapsedTime As String, ByVal remarks As String, ByVal activitylogPath As String)

        ' Values are stored as given, without checks; times stay strings and are never parsed
        ' here. This constructor does not assign _domainUserName.
        _taskName = taskName

        _taskType = taskType
        _startTime = startTime
        _endTime = finishTime
        _elapsedTime = elapsedTime
        _remarks = remarks
        _activityLogPath = activitylogPath

        ' Every entry built here begins unread and unlocked.
        _unread = True
        _unlock = True
    End Sub


#End Region


#Region " IUnreadActivityLogItem Implementation "
    ''' <summary>
    ''' Gets the name of the schedule task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TaskName() As String Implements Contracts.IUnreadActivityLogItem.TaskName
        Get
            Return _taskName
        End Get
    End Property

    ''' <summary>
    ''' Gets the Schedule task type.
    ''' </summary>
    ''' <value>Schedule task type.</value>
    ''' <returns>Returns schedule task type.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TaskType() As String Implements Contracts.IUnreadActivityLogItemController.TaskType
        Get
            Return _taskType
        End Get
    End Property
    Public ReadOnly Property IsManagementTaskType() As Boolean Implements Contracts.IUnreadActivityLogItemController.IsManagementTaskType
        Get
            ' Contains is case-sensitive and ordinal, and throws when the entry was built with a
            ' Nothing taskType. A type containing PRODUCT_MANAGEMENT anywhere counts as a
            ' management type.
            Return _taskType.Contains(RepositoryUtility.PRODUCT_MANAGEMENT)
        End Get
    End Property
    ''' <summary>
    ''' Gets the folder path of the corresponding schedule task's log file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActivityLogPath() As String Implements Contracts.IUnreadActivityLogItem.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
    End Property

    ''' <summary>
    ''' Gets the end time of the schedule task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EndTime() As String Implements Contracts.IUnreadActivityLogItem.EndTime
        Get
            Return _endTime
        End Get
    End Property

    ''' <summary>
    ''' Gets the total elapsed time for the execution of the schedule task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ElapsedTime() As String Implements Contracts.IUnreadActivityLogItem.ElapsedTime
        Get
            Return _elapsedTime
        End Get
    End Property

    ''' <summary>
    ''' Gets the remarks for the schedule task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Remarks() As String Implements Contracts.IUnreadActivityLogItem.Remarks
        Get
            Return _remarks
        End Get
    End Property

    ''' <summary>
    ''' Gets the domain user name which is used to schedule the task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DomainUserName() As String Implements Contracts.IUnreadActivityLogItem.DomainUserName
        Get
            Return _domainUserName
        End Get
    End Property

    ''' <summary>
    ''' Gets the start time of the schedule.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StartTime() As String Implements Contracts.IUnreadActivityLogItem.StartTime
        Get
            Return _startTime
        End Get
    End Property



    ''' <summary>
    ''' Gets or sets a value indicating whether the particular task log file record is read or unread.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>If true, then the schedule task is marked, then the specific log file record is unread,
    ''' otherwise it would have been read already and marked.</remarks>
    Public Property Unread() As Boolean Implements Contracts.IUnreadActivityLogItem.Unread
        Get
            Return _unread
        End Get
        Set(ByVal Value As Boolean)
            _unread = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether the particular log file is locked or unlocked.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Unlock() As Boolean Implements Contracts.IUnreadActivityLogItem.Unlock
        Get
            Return _unlock
        End Get
        Set(ByVal Value As Boolean)
            _unlock = Value
        End Set
    End Property

#End Region



#Region " IUnreadActivityLogItemController Implementation "

    ''' <summary>
    ''' Determines whether can be moved to the next log file in the group of task log files.
    ''' </summary>
    ''' <returns>If true, then next log file exists, otherwise not.</returns>
    ''' <remarks></remarks>
    Public Function CanMoveNext() As Boolean Implements Contracts.IUnreadActivityLogItemController.CanMoveNext
        ' This entry stands alone, so there is never a next log file to move to.
        Return False
    End Function

    ''' <summary>
    ''' Determines whether can be moved to the previous log file in the group of task log files.
    ''' </summary>
    ''' <returns>If true, then there is previous log file in the group, otherwise not.</returns>
    ''' <remarks></remarks>
    Public Function CanMovePrevious() As Boolean Implements Contracts.IUnreadActivityLogItemController.CanMovePrevious
        ' Likewise there is never a previous log file.
        Return False
    End Function

    ''' <summary>
    ''' Moves to the next log file in the group of task log files.
    ''' </summary>
    ''' <returns>If true, then successfully moved to the next log fie, otherwise operation failed.</returns>
    ''' <remarks></remarks>
    Public Function DoNext() As Boolean Implements Contracts.IUnreadActivityLogItemController.DoNext
        ' Always reports failure, since there is nothing to move to.
        Return False
    End Function

    ''' <summary>
    ''' Moves to the previous log file in the group of task log files.
    ''' </summary>
    ''' <returns>If true, then successfully moved to the previous log file, otherwise operation failed. </returns>
    ''' <remarks></remarks>
    Public Function DoPrevious() As Boolean Implements Contracts.IUnreadActivityLogItemController.DoPrevious
        ' Always reports failure, for the same reason as DoNext.
        Return False
    End Function


    ''' <summary>
    ''' Marks the particular task log file as 'Read'.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFlagAsRead() Implements Contracts.IUnreadActivityLogItemController.SetFlagAsRead
    End Sub

    ''' <summary>
    ''' Gets the total number of unread log files in the particular group of log files of a particular schedule task.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UnreadItemCount() As Integer Implements Contracts.IUnreadActivityLogItemController.UnreadItemCount
        Get
            ' Reports no unread items in a group, even while Unread is True.
            Return 0
        End Get
    End Property

#End Region


#Region " IActivityLogViewerLoader Implementation "
    ''' <summary>
    ''' Displays the activity log viewer dialog.
    ''' </summary>
    ''' <param name="controller">ITaskFilesController .</param>
    ''' <param name="viewer">viewer.</param>
    ''' <remarks>Displays the activity log viewer dialog.</remarks>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As Contracts.ITaskController, ByVal viewer As Contracts.IActivityViewer) Implements Contracts.IUnreadActivityLogItemController.LoadActivityLogViewerDialog
        ' The dialog receives the caller's controller and viewer, not this entry.
        Dim dlgLogFileViewDialog As New ActivityDialogs.ActivityLogDialog(controller, viewer)
        ' ShowDialog is modal, so this call blocks until the dialog closes; this entry is passed
        ' as the owner.
        dlgLogFileViewDialog.ShowDialog(Me)
        dlgLogFileViewDialog.Dispose()
        dlgLogFileViewDialog = Nothing
    End Sub

#End Region

End Class
End Namespace
