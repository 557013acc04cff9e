' The migrator UI's progress reporter and the activity-log contracts that no file holds (written from their callers in
' 039's MetadataViewer, ActivityLogExport and ActivityLogReports folders). ProgressReporter is WizardViews's
' StatusDialogController (017) under the name these screens use: a run opens the status dialog and raises the screen's
' event on the worker, with the command key and argument the screen passed.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    Public Class StatusEventArgs
        Inherits ProcessingEventArgs

        Public Sub New(ByVal statusKey As String, ByVal parameters As Object)
            MyBase.New(statusKey, parameters)
        End Sub

        Public Function GetStateString() As String
            Return Key
        End Function

        Public Function GetTaskName() As String
            Return Key
        End Function

        Public Function GetStatus() As String
            Return Key
        End Function

        Public ReadOnly Property CommandName() As String
            Get
                Return Key
            End Get
        End Property

        Public ReadOnly Property Data() As Object
            Get
                Return Argument
            End Get
        End Property
    End Class

    Public Class ProgressReporter
        Inherits StatusDialogController

        Public Event StatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event RunTask(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event StatusUpdated(ByVal sender As Object, ByVal e As StatusEventArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Public Sub New(ByVal supportsCancel As Boolean, ByVal usage As ProcessStartThreadUsage)
            MyBase.New(supportsCancel, usage)
        End Sub

        Private Sub OnProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent StatusChanged(sender, New StatusEventArgs(e.Key, e.Argument))
            RaiseEvent RunTask(sender, New StatusEventArgs(e.Key, e.Argument))
            RaiseEvent StatusUpdated(sender, New StatusEventArgs(e.Key, e.Argument))
        End Sub

        Public Sub SetProcessStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub PerformTask(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub RequestStatusUpdate(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub SetVisiiblity(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        Public Sub RaiseStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        ''' <summary>Shows the status dialog's progress as busy (a marquee) or not.</summary>
        Public Sub SetBusy(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        Public Sub SetStatusMessage(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub SetDisplayMarquee(ByVal marquee As Boolean)
            ProgressMarquee = marquee
        End Sub

        Public Sub ChangeText(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub
    End Class

End Namespace

' The activity-log contracts of the migrator's task views: the task run page (ExportWizard.TaskRunView) opens the
' activity viewer (MetadataViewer.TaskActivityForm) with a log entry (ActivityLogExport.ActivityLogEntry) and a log
' table (ActivityLogExport.ActivityLogReport2). They are part 012's App.Core activity-log contracts under the names
' these screens use, with the members the screens add.
Namespace AppHost

    ''' <summary>The task a log belongs to (012's ITaskInfo).</summary>
    Public Interface ITaskIdentity
        Inherits App.Core.ITaskInfo
    End Interface

    ''' <summary>The values of the run whose log is shown (012's IActivityLogEntry), with the destination account.</summary>
    Public Interface ITaskNavigationState
        Inherits App.Core.IActivityLogEntry
        ReadOnly Property DestinationDomainUserName() As String
    End Interface

    ''' <summary>Navigation over a task's runs (012's IActivityLogNavigator), with the destination account and the
    ''' parent node of the entry.</summary>
    Public Interface IActivityLogController
        Inherits App.Core.IActivityLogNavigator
        ReadOnly Property DestinationDomainUserName() As String
        Property ParentNode() As String
    End Interface

    ''' <summary>The log pages of a task (012's IActivityLogViewer).</summary>
    Public Interface IActivityLogViewer
        Inherits App.Core.IActivityLogViewer
    End Interface

    ''' <summary>What opens the activity viewer for a log entry and its pages (012's IActivityDialogLoader), and the
    ''' run's values that the entry gives as a node of the task's history.</summary>
    Public Interface IActivityLogNode
        Sub LoadActivityLogViewerDialog(ByVal controller As IActivityLogController, ByVal viewer As IActivityLogViewer)
        ReadOnly Property ActivityLogPath() As String
        ReadOnly Property DestinationDomainUserName() As String
        ReadOnly Property ElapsedTime() As String
        ReadOnly Property EndTime() As String
        ReadOnly Property Remarks() As String
        ReadOnly Property SourceDomainUserName() As String
        ReadOnly Property StartTime() As String
    End Interface

End Namespace
