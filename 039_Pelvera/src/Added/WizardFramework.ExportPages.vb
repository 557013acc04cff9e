' The wizard contracts of another version that the export wizard pages (App\Export\Ui, ExportWizard,
' ExportTemplateWizard, ReferenceSelection) implement and call, written from those pages: each page interface
' is part 017's button flags (IWizardViewTransition) under the name a page implements them by, and the
' page's lifecycle where the page implements it through the interface. BackgroundTask is 017's
' ProcessStatusUpdater under the names these pages call: a run opens the status dialog and raises DoWork
' with the name and argument the page passed.
Imports Pelvera.Windows.Application.UI

Namespace WizardFramework

    Public Interface IWizardPage
        Inherits IWizardViewTransition
    End Interface

    Public Interface INavigable
        Inherits IWizardViewTransition
    End Interface

    Public Interface IWizardStep
        Inherits IWizardViewTransition
    End Interface

    Public Interface __nd37c6febecba7c9bded4ecf5
        Inherits IWizardViewTransition
    End Interface

    Public Interface IDataTaskUIView
        Inherits IWizardViewTransition
    End Interface

    ''' <summary>The button flags with the page's Load and Save (CheckInOptionsPage).</summary>
    Public Interface INavigationView
        Inherits IWizardViewTransition
        Sub Load()
        Sub Save()
    End Interface

    ''' <summary>The name and argument of a run of a BackgroundTask.</summary>
    Public Class ProgressEventArgs
        Inherits ProcessStartEventArgs

        Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
            MyBase.New(processName, processStartInfo)
        End Sub
    End Class

    Public Class BackgroundTask
        Inherits ProcessStatusUpdater

        ''' <summary>The run: the page does its work in the handler while the status dialog shows.</summary>
        Public Event DoWork(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ''' <summary>Raised when the page sets the task busy or idle.</summary>
        Public Event BusyStateChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
        Public Event BusyState(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Private Sub OnProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            RaiseEvent DoWork(sender, New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub

        Public Sub Run(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        Public Sub Start(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        ''' <summary>A running bar while the work goes on (True), none when it is done.</summary>
        Public Sub SetBusy(ByVal busy As Boolean)
            MarqueeStyle = busy
            Dim args As New ProgressEventArgs(String.Empty, busy)
            RaiseEvent BusyStateChanged(Me, args)
            RaiseEvent BusyState(Me, args)
        End Sub

        Public Sub SetStatus(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub SetStatusText(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub ReportStatus(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub SetMessage(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Shadows Sub ShowProgressBar(ByVal show As Boolean)
            MyBase.ShowProgressBar = show
        End Sub

        ''' <summary>The status dialog, as the owner of a message shown during the run.</summary>
        Public Function PopupOwner() As System.Windows.Forms.IWin32Window
            Return UpdaterUI
        End Function

        Public Function GetOwnerWindow() As Object
            Return UpdaterUI
        End Function
    End Class

End Namespace

Namespace usynL

    ''' <summary>The button flags under the name the export template wizard's destination site page implements them by.</summary>
    Public Interface IConnectionPage
        Inherits IWizardViewTransition
    End Interface

End Namespace

Namespace usynL

    ''' <summary>The button flags under the name the export template wizard's template settings page implements them by, with its check.</summary>
    Public Interface IWizardViewBase
        Inherits IWizardViewTransition
        Function Validate() As Boolean
    End Interface

End Namespace
