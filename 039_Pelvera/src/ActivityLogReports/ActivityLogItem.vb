' Holds the display values of one activity log entry and exposes them through three roles:
' read-only controller properties, a navigator that never moves, and a view that opens the viewer
' dialog. The constructor stores every value as it is passed, and the property getters return
' those stored values unchanged. The flags set in the constructor change only when a caller uses
' the Unread and Unlock setters. The dialog works with whatever controller and viewer the caller
' supplies, which need not be this item.
Imports Contracts
Imports CollectRequests

Namespace ActivityLogReports

    ''' <summary>
    ''' One activity log entry as shown in the list. All values except Unread and Unlock are fixed
    ''' at construction.
    ''' </summary>
    Friend Class ActivityLogItem
        Inherits ActivityLogItemBase
        Implements ILogNavigator, IActivityLogController, IActivityLogView

        ''' <summary>
        ''' Times and elapsed time arrive as ready-made strings. This class does no date parsing or
        ''' arithmetic, so each getter returns exactly the text the constructor received.
        ''' </summary>
        Private _taskName As String
        Private _taskType As String
        Private _startTime As String
        Private _endTime As String
        Private _elapsedTime As String
        Private _destinationDomainUserName As String
        Private _sourceDomainUserName As String
        Private _remarks As String
        ''' <summary>
        ''' This is stored as given. Nothing in this class checks that the path exists or is well
        ''' formed.
        ''' </summary>
        Private _activityLogPath As String
        ''' <summary>
        ''' No code in this class clears these flags. Any change after construction comes from a
        ''' caller through the Unread or Unlock setter.
        ''' </summary>
        Private _unread As Boolean
        Private _unlock As Boolean

        Public ReadOnly Property TaskName As String Implements IActivityLogController.TaskName
            Get
                Return _taskName
            End Get
        End Property

        Public ReadOnly Property TaskType As String Implements IActivityLogController.TaskType
            Get
                Return _taskType
            End Get
        End Property

        Public ReadOnly Property ActivityLogPath As String Implements IActivityLogController.ActivityLogPath
            Get
                Return _activityLogPath
            End Get
        End Property

        Public ReadOnly Property DestinationDomainUserName As String Implements IActivityLogController.DestinationDomainUserName
            Get
                Return _destinationDomainUserName
            End Get
        End Property

        Public ReadOnly Property ElapsedTime As String Implements IActivityLogController.ElapsedTime
            Get
                Return _elapsedTime
            End Get
        End Property

        Public ReadOnly Property EndTime As String Implements IActivityLogController.EndTime
            Get
                Return _endTime
            End Get
        End Property

        Public Property ParentNode As String Implements IActivityLogController.ParentNode
            Get

            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Public ReadOnly Property Remarks As String Implements IActivityLogController.Remarks
            Get
                Return _remarks
            End Get
        End Property

        Public ReadOnly Property SourceDomainUserName As String Implements IActivityLogController.SourceDomainUserName
            Get
                Return _sourceDomainUserName
            End Get
        End Property

        Public ReadOnly Property StartTime As String Implements IActivityLogController.StartTime
            Get
                Return _startTime
            End Get
        End Property

        ''' <summary>
        ''' The setter stores the value without any check or side effect. Only the Unlock getter
        ''' reads it back.
        ''' </summary>
        Public Property Unlock As Boolean Implements IActivityLogController.Unlock
            Get
                Return _unlock
            End Get
            Set(value As Boolean)
                _unlock = value
            End Set
        End Property

#Region "Mark As Read"
        ''' <summary>
        ''' Setting Unread affects only this property. UnreadItemCount does not read this flag.
        ''' </summary>
        Public Property Unread As Boolean Implements ILogNavigator.Unread
            Get
                Return _unread
            End Get
            Set(ByVal value As Boolean)
                _unread = value
            End Set
        End Property

        ''' <summary>
        ''' A single entry has nothing to step through, so every navigation call reports False and
        ''' the unread count is 0.
        ''' </summary>
        Public Function CanMoveNext() As Boolean Implements ILogNavigator.CanMoveNext
            Return False
        End Function

        Public Function CanMovePrevious() As Boolean Implements ILogNavigator.CanMovePrevious
            Return False
        End Function

        Public Function DoNext() As Boolean Implements ILogNavigator.DoNext
            Return False
        End Function

        Public Function DoPrevious() As Boolean Implements ILogNavigator.DoPrevious
            Return False
        End Function

        ''' <summary>
        ''' This stays 0 even while Unread is True. A caller that totals unread entries must read
        ''' Unread itself rather than this count.
        ''' </summary>
        Public ReadOnly Property UnreadItemCount As Integer Implements ILogNavigator.UnreadItemCount
            Get
                Return 0
            End Get
        End Property

        Public Sub SetFlagAsRead() Implements ILogNavigator.SetFlagAsRead

        End Sub
#End Region

        ''' <summary>
        ''' ShowDialog blocks until the viewer closes. Passing Me makes this item the owner, so the
        ''' dialog stays above it.
        ''' </summary>
        Public Sub LoadActivityLogViewerDialog(ByVal controller As IActivityLogController, ByVal viewer As IActivityLogViewer) Implements IActivityLogView.LoadActivityLogViewerDialog
            ' The controller and viewer are passed straight through. The dialog shows this item's
            ' data only if the caller passed this item as the controller.
            Dim winActivity As New ActivityLogViewerDialog(controller, viewer)
            winActivity.ShowDialog(Me)
            ' Dispose runs after ShowDialog returns, once the dialog has closed, and releases its
            ' resources. The instance is never reused, so the local reference is cleared
            ' afterwards.
            winActivity.Dispose()
            winActivity = Nothing
        End Sub

        ''' <summary>
        ''' The domain user names are not set here and stay Nothing. New items start unread and
        ''' unlocked.
        ''' </summary>
        Friend Sub New(ByVal taskName As String, ByVal taskType As String, ByVal startTime As String, ByVal endTime As String, ByVal elapsedTime As String, ByVal remarks As String, ByVal activityLogPath As String)
            ' None of the arguments is checked for Nothing or for its format. An argument passed
            ' as Nothing comes back as Nothing from its matching property, for example StartTime.
            _taskName = taskName
            _taskType = taskType
            _startTime = startTime
            _endTime = endTime
            _elapsedTime = elapsedTime
            _remarks = remarks
            _activityLogPath = activityLogPath
            _unread = True
            _unlock = True
        End Sub

    End Class
End Namespace
