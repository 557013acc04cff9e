' The progress reporter under the vocabulary of the export template wizard pages (WizardViews.IStatusUpdater, a class
' they create with New), declared nowhere: WizardViews.ProgressReporter (017's status dialog controller) with the names
' these pages call. A run (Run/Start/StartProgress/ShowMessageAtStartup/SetEvent) opens the status dialog and raises
' the page's event on the worker with the name and argument the page passed.
Namespace WizardViews

    Public Class IStatusUpdater
        Inherits ProgressReporter

        Public Event LoadProcess(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event Execute(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event ProgressStart(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event OnBackgroundProcessStatusUpdate(ByVal sender As Object, ByVal e As StatusEventArgs)

        ''' <summary>Set by a page while its work runs.</summary>
        Public Property IsStarted() As Boolean

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Private Sub OnStatusUpdated(ByVal sender As Object, ByVal e As StatusEventArgs) Handles Me.StatusUpdated
            RaiseEvent LoadProcess(sender, e)
            RaiseEvent Execute(sender, e)
            RaiseEvent ProgressStart(sender, e)
            RaiseEvent OnBackgroundProcessStatusUpdate(sender, e)
        End Sub

        Public Sub Start(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub StartProgress(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub ShowMessageAtStartup(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub SetEvent(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        ''' <summary>A new operation begins: an earlier cancel request no longer counts.</summary>
        Public Sub StartNewOperation(ByVal operationName As String)
            ResetCancel()
        End Sub

        Public Sub ChangeStatusMessage(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Shadows Sub Update(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        ''' <summary>The running image (a marquee bar) while the work goes on.</summary>
        Public Sub ChangeStatusImage(ByVal running As Boolean)
            ProgressMarquee = running
        End Sub

        Public Sub Lock(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        ''' <summary>The status dialog, as the owner of a message shown during the run.</summary>
        Public Function GetTargetControl() As System.Windows.Forms.IWin32Window
            Return Dialog
        End Function

    End Class

End Namespace
