' The contracts between the publish wizard's navigators (App\ExportTasks) and the ExportWizard pages that no file holds,
' written from those pages: the host's connected sites (WizardViews.IViewHost, which ActivityLogExport.IExportTaskHost
' inherits), the page interfaces the pages implement their button flags by (017's IWizardViewTransition under the
' pages' names), and the progress reporter's events and calls under the names these pages use (a run of WizardViews's
' StatusDialogController: the page's handler runs on the worker while the status dialog shows).
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    ''' <summary>The sites the wizard's connection pages open and hand to the host for the later pages.</summary>
    Public Interface IViewHost
        Property SourceWeb() As SiteConnection
        Property DestinationWeb() As SiteConnection
    End Interface

    Public Interface IValidator
        Inherits IWizardViewTransition
    End Interface

    Public Interface INavigableView
        Inherits IWizardViewTransition
    End Interface

    ''' <summary>Whether going back checks the page (SourceSitePage).</summary>
    Public Interface IWizardBackStatus
        ReadOnly Property ValidateOnBack() As Boolean
    End Interface

    ''' <summary>The status dialog's Cancel was clicked.</summary>
    Partial Public Class ProcessCancelEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The run has ended and its result is about to be reported.</summary>
    Public Class BeforeReportEventArgs
        Inherits EventArgs
    End Class

    Partial Public Class ProgressReporter

        Public Event OnUpdateProgress(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event ProcessStatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event StatusChange(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event ProcessStarted(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event ExecuteTask(ByVal sender As Object, ByVal e As StatusEventArgs)
        Public Event CancelRequested(ByVal sender As Object, ByVal e As ProcessCancelEventArgs)
        Public Event BeforeReport(ByVal sender As Object, ByVal e As BeforeReportEventArgs)

        Private Sub OnExportPageProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            Dim args As New StatusEventArgs(e.Key, e.Argument)
            RaiseEvent OnUpdateProgress(sender, args)
            RaiseEvent ProcessStatusChanged(sender, args)
            RaiseEvent StatusChange(sender, args)
            RaiseEvent ProcessStarted(sender, args)
            RaiseEvent ExecuteTask(sender, args)
        End Sub

        Private Sub OnExportPageCancelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CancelClicked
            RaiseEvent CancelRequested(sender, New ProcessCancelEventArgs())
        End Sub

        Private Sub OnExportPageFinished(ByVal sender As Object, ByVal e As FinishedEventArgs) Handles Me.Finished
            RaiseEvent BeforeReport(sender, New BeforeReportEventArgs())
        End Sub

        Public Sub Execute(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub Start(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub ShowProgressStatusBar(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        Public Sub ShowProgressCancel(ByVal enabled As Boolean)
            CancelEnabled = enabled
        End Sub

        Public Sub SetCancelEnabled(ByVal enabled As Boolean)
            CancelEnabled = enabled
        End Sub

        ''' <summary>A running bar while the work goes on (True), none when it is done.</summary>
        Public Sub SetInProgress(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        Public Sub ShowProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public ReadOnly Property CancelPending() As Boolean
            Get
                Return IsCancelRequested
            End Get
        End Property

        Public Function IsCancelled() As Boolean
            Return IsCancelRequested
        End Function

        ''' <summary>The page stops its work on a cancel: the request is taken, the next run starts anew.</summary>
        Public Sub AbortOperation()
            ResetCancel()
        End Sub

        Public Sub NotifyCancelled()
            ResetCancel()
        End Sub

    End Class

End Namespace
