' The migrator UI's progress reporter and the activity-log contracts that no file holds (written from their callers in
' 039's MetadataViewer, ActivityLogExport and ActivityLogReports folders). ProgressReporter is usynL's
' StatusDialogController (017) under the name these screens use: a run opens the status dialog and raises the screen's
' event on the worker, with the command key and argument the screen passed.
Imports Pelvera.Windows.Application.UI

Namespace usynL

    Public Class StatusEventArgs
        Inherits ProcessingEventArgs

        Public Sub New(ByVal statusKey As String, ByVal parameters As Object)
            MyBase.New(statusKey, parameters)
        End Sub

        Public Function GetStateString() As String
            Return Key
        End Function
    End Class

    Public Class ProgressReporter
        Inherits StatusDialogController

        Public Event StatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Public Sub New(ByVal supportsCancel As Boolean, ByVal usage As ProcessStartThreadUsage)
            MyBase.New(supportsCancel, usage)
        End Sub

        Private Sub OnProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent StatusChanged(sender, New StatusEventArgs(e.Key, e.Argument))
        End Sub

        Public Sub SetProcessStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub
    End Class

End Namespace
