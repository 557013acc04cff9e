' The status reporter that the list exporter's dialogs start their work through, written from its
' callers (ProfileManagerForm, CredentialManagerForm, AdCredentialForm, FavoritesForm): it shows the status dialog
' and raises the keyed work on the dialog's worker, then reports a text and a percentage. It is the
' WizardViews status dialog controller under the names these dialogs call; the dialogs of the other versions
' name the same members differently (AskForStatus/UpdateProcessStatus/QueueTask,
' UpdateStatusOrRefresh/StatusChanged/ThreadedTaskStarted, UpdateStatus/SetProcessTime/SetIsPrimaryMessage,
' UpdateSubStatus/UpdateProcessStatus/SetStatus), so each name is here.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

''' <summary>Runs a keyed piece of work behind the status dialog and reports its progress.</summary>
Public Class ProcessStatusReporter
    Inherits StatusDialogController

    Public Event UpdateStatusOrRefresh(ByVal sender As Object, ByVal e As ActionEventArgs)
    Public Event StatusChanged(ByVal sender As Object, ByVal e As ActionEventArgs)
    Public Event ThreadedTaskStarted(ByVal sender As Object, ByVal e As ActionEventArgs)

    Public Sub New(ByVal supportsCancel As Boolean)
        MyBase.New(supportsCancel)
    End Sub

    ''' <summary>Shows the status dialog over the owner and runs the work registered under the key.</summary>
    Public Sub AskForStatus(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
        Run(owner, key, argument)
    End Sub

    Public Sub UpdateProcessStatus(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
        Run(owner, key, argument)
    End Sub

    Public Sub QueueTask(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
        Run(owner, key, argument)
    End Sub

    ''' <summary>Shows or hides the dialog's progress bar.</summary>
    Public Overloads Sub UpdateStatus(ByVal showProgress As Boolean)
        ProgressVisible = showProgress
    End Sub

    Public Sub SetProcessTime(ByVal showProgress As Boolean)
        ProgressVisible = showProgress
    End Sub

    Public Sub SetIsPrimaryMessage(ByVal showProgress As Boolean)
        ProgressVisible = showProgress
    End Sub

    Public Sub UpdateSubStatus(ByVal statusText As String, ByVal percentage As Integer)
        MyBase.UpdateStatus(statusText, percentage)
    End Sub

    Public Sub UpdateProcessStatus(ByVal statusText As String, ByVal percentage As Integer)
        MyBase.UpdateStatus(statusText, percentage)
    End Sub

    Public Sub SetStatus(ByVal statusText As String, ByVal percentage As Integer)
        MyBase.UpdateStatus(statusText, percentage)
    End Sub

    Private Sub OnProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
        Dim args As New ActionEventArgs(e.Key)
        RaiseEvent UpdateStatusOrRefresh(sender, args)
        RaiseEvent StatusChanged(sender, args)
        RaiseEvent ThreadedTaskStarted(sender, args)
    End Sub

End Class

''' <summary>The key of the work that the status dialog runs.</summary>
Public Class ActionEventArgs
    Inherits EventArgs

    Private ReadOnly statusKey As String

    Public Sub New(ByVal key As String)
        statusKey = key
    End Sub

    Public Function GetStatusKey() As String
        Return statusKey
    End Function

    Public Function GetMessage() As String
        Return statusKey
    End Function

End Class

End Namespace
