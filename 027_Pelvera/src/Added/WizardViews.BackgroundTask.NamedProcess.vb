' What 039's reference dialogs (ReferenceSelection: ReferenceSettingsDialog, ReferenceSelectionForm) call on the one
' BackgroundTask (WizardViews.BackgroundTask.vb): they start a named process and do its work in their BusyState /
' BusyStateChanged handlers, which run with the process's name while the status dialog shows (SetBusy raises the two
' with no name); the status dialog is the owner of the messages shown during the run.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    Partial Public Class BackgroundTask

        Private Sub OnProcessStartBusyState(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            Dim args As New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo)
            RaiseEvent BusyState(sender, args)
            RaiseEvent BusyStateChanged(sender, args)
        End Sub

        Public Sub StartTask(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        Public Function StatusWindow() As System.Windows.Forms.IWin32Window
            Return UpdaterUI
        End Function

    End Class

    Partial Public Class ProgressEventArgs

        Public Function GetTaskName() As String
            Return ProcessName
        End Function

    End Class

End Namespace
