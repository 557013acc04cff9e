' Missing contracts of the launcher and of the list-exporter task manager, written from their
' implementers (the main windows and the history form) and callers.

''' <summary>Navigation over the runs of a task's history and the values of the current run: 012's run navigator,
''' which the per-run activity dialog (015's ItemImport.TaskActivityForm) takes.</summary>
Public Interface IHistoryNavigator
    Inherits Global.App.Core.IActivityLogNavigator
End Interface

''' <summary>The task shown, and the viewer dialog of its activity log (IActivityLogViewer is 012's, a project import).</summary>
Public Interface IMainFormActions
    Inherits Global.App.Core.ITaskInfo
    Sub LoadActivityLogViewerDialog(ByVal controller As IActionHandler, ByVal viewer As IActivityLogViewer)
End Interface

''' <summary>What an activity-log viewer dialog asks of the window that opened it.</summary>
Public Interface IActionHandler
    Inherits IHistoryNavigator, IMainFormActions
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

''' <summary>The selected task of the launcher and the values of its last run (012's run navigator).</summary>
Public Interface IFormState
    Inherits Global.App.Core.IActivityLogNavigator
    ReadOnly Property DomainUserName() As String
End Interface

Public Interface IActivityLogController
    Inherits Global.App.Core.IActivityLogNavigator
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
