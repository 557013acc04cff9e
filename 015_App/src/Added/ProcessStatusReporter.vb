' The status reporter that the list exporter's dialogs start their work through, written from its
' callers (ProfileManagerForm): AskForStatus shows the status dialog and raises UpdateStatusOrRefresh
' with the key on the dialog's worker; UpdateSubStatus reports a text and a percentage. It is the
' usynL status dialog controller under the names these dialogs call.
Imports Pelvera.Windows.Application.UI

''' <summary>Runs a keyed piece of work behind the status dialog and reports its progress.</summary>
Public Class ProcessStatusReporter
    Inherits usynL.StatusDialogController

    Public Event UpdateStatusOrRefresh(ByVal sender As Object, ByVal e As ActionEventArgs)

    Public Sub New(ByVal supportsCancel As Boolean)
        MyBase.New(supportsCancel)
    End Sub

    ''' <summary>Shows the status dialog over the owner and runs the work registered under the key.</summary>
    Public Sub AskForStatus(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
        Run(owner, key, argument)
    End Sub

    ''' <summary>Shows or hides the dialog's progress bar.</summary>
    Public Sub UpdateStatus(ByVal showProgress As Boolean)
        ProgressVisible = showProgress
    End Sub

    Public Sub UpdateSubStatus(ByVal statusText As String, ByVal percentage As Integer)
        MyBase.UpdateStatus(statusText, percentage)
    End Sub

    Private Sub OnProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
        RaiseEvent UpdateStatusOrRefresh(sender, New ActionEventArgs(e.Key, e.Argument))
    End Sub

End Class

''' <summary>The key and argument of the work that the status dialog runs.</summary>
Public Class ActionEventArgs
    Inherits EventArgs

    Private ReadOnly statusKey As String

    Public Sub New(ByVal key As String, ByVal argument As Object)
        statusKey = key
    End Sub

    Public Function GetStatusKey() As String
        Return statusKey
    End Function

End Class
