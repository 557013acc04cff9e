' Missing contracts of the launcher and of the list-exporter task manager, written from their
' implementers (the main windows and the history form) and callers.

''' <summary>Navigation over the runs of a task's history and the values of the current run.</summary>
Public Interface IHistoryNavigator
    ReadOnly Property ActivityLogPath() As String
    ReadOnly Property StartTime() As String
    ReadOnly Property EndTime() As String
    ReadOnly Property ElapsedTime() As String
    ReadOnly Property Remarks() As String
    ReadOnly Property SourceDomainUserName() As String
    Property Unread() As Boolean
    Property Unlock() As Boolean
    ReadOnly Property UnreadItemCount() As Integer
    Function CanMoveNext() As Boolean
    Function CanMovePrevious() As Boolean
    Function DoNext() As Boolean
    Function DoPrevious() As Boolean
End Interface

''' <summary>The task shown, and the viewer dialog of its activity log.</summary>
Public Interface IMainFormActions
    ReadOnly Property TaskName() As String
    ReadOnly Property TaskType() As String
    Sub LoadActivityLogViewerDialog(ByVal controller As IActionHandler, ByVal viewer As IActivityLogViewer)
End Interface

''' <summary>What an activity-log viewer dialog asks of the window that opened it.</summary>
Public Interface IActionHandler
    Inherits IHistoryNavigator, IMainFormActions
    Sub SetFlagAsRead()
End Interface

''' <summary>Reads one activity log.</summary>
Public Interface IActivityLogViewer
End Interface

''' <summary>Marks a window that hosts the task components.</summary>
Public Interface IComponentHost
End Interface

Public Interface ITaskFormHost
End Interface

Public Interface IFormExtension
End Interface

Public Interface ISelfBrandable
End Interface

''' <summary>Status updates of a window, raised as ProcessStatusUpdate.</summary>
Public Interface IUpdatable
    Event ProcessStatusUpdate(ByVal sender As Object, ByVal args As StatusUpdateEventArgs)
    Sub OnProcessStatusUpdate(ByVal statusText As String)
    Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
End Interface

Public Interface IUpdatableObject
    Inherits IUpdatable
End Interface

Public Class StatusUpdateEventArgs
    Inherits EventArgs
    Public Sub New(ByVal statusText As String)
        Me.New(statusText, 0)
    End Sub
    Public Sub New(ByVal statusText As String, ByVal percentageCompleted As Integer)
        Me.StatusText = statusText
        Me.PercentageCompleted = percentageCompleted
    End Sub
    Public ReadOnly Property StatusText As String
    Public ReadOnly Property PercentageCompleted As Integer
    Public Function GetStatusText() As String
        Return StatusText
    End Function
    Public Function GetPercentageCompleted() As Integer
        Return PercentageCompleted
    End Function
End Class

' Launcher window (App.Forms.MainForm).

''' <summary>The selected task of the launcher and the values of its last run.</summary>
Public Interface IFormState
    ReadOnly Property TaskName() As String
    ReadOnly Property TaskType() As String
    ReadOnly Property ActivityLogPath() As String
    ReadOnly Property DomainUserName() As String
    ReadOnly Property SourceDomainUserName() As String
    ReadOnly Property StartTime() As String
    ReadOnly Property EndTime() As String
    ReadOnly Property ElapsedTime() As String
    ReadOnly Property Remarks() As String
    Property Unread() As Boolean
    Property Unlock() As Boolean
    ReadOnly Property UnreadItemCount() As Integer
End Interface

Public Interface IActivityLogController
    Function CanMoveNext() As Boolean
    Function CanMovePrevious() As Boolean
    Function DoNext() As Boolean
    Function DoPrevious() As Boolean
End Interface

Public Interface IFormHost
End Interface

Public Interface ITaskHost
End Interface

Public Interface ILanguageProvider
End Interface

Public Interface IMainFormView
End Interface

Public Interface IRefreshable
End Interface

Public Interface IWatcherClient
End Interface

''' <summary>Status updates of the launcher, raised as ProcessStatusUpdate.</summary>
Public Interface IProcessStatusNotifier
    Delegate Sub ProcessStatusUpdateEventHandler(ByVal sender As Object, ByVal e As ProcessStatusEventArgs)
    Event ProcessStatusUpdate As ProcessStatusUpdateEventHandler
    Sub OnProcessStatusUpdate(ByVal statusText As String)
    Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
End Interface

Public Class ProcessStatusEventArgs
    Inherits EventArgs
    Public Sub New(ByVal statusText As String)
        Me.StatusText = statusText
    End Sub
    Public ReadOnly Property StatusText As String
End Class
