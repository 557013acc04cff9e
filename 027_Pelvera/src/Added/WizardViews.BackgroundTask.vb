Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    ''' <summary>
    ''' The other version's progress-window runner (Dialogs' account, connection, share and permission forms): 017's
    ''' ProcessStatusUpdater under the names these forms call. The forms start a named process on it with the
    ''' progress window shown; the process runs in the handler of its start event, reports its status and asks for
    ''' a cancel through it. Partial: the other folders' forms name more of its members and events.
    ''' </summary>
    Partial Public Class BackgroundTask
        Inherits ProcessStatusUpdater

        ''' <summary>The named process starts: each form handles it under its own name for it.</summary>
        Public Event UpdateStatus(ByVal sender As Object, ByVal e As ProgressEventArgs)
        Public Event BackgroundTaskCompleted(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub New(Optional ByVal supportsCancel As Boolean = False)
            MyBase.New(supportsCancel)
        End Sub

        Public Sub New(ByVal supportsCancel As Boolean, ByVal threadUsage As ProcessStartThreadUsage)
            MyBase.New(supportsCancel, threadUsage)
        End Sub

        Private Sub OnProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            Dim args As New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo)
            RaiseEvent UpdateStatus(sender, args)
            RaiseEvent BackgroundTaskCompleted(sender, args)
        End Sub

        ''' <summary>Shows the progress window and runs the named process.</summary>
        Public Sub Start(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        ''' <summary>Shows a status line in the progress window (AccountPickerForm: one per account read).</summary>
        Public Sub UpdateCount(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        ''' <summary>The progress window shows a running bar while a read of unknown length goes on.</summary>
        Public Sub IsStartConversion(ByVal started As Boolean)
            MarqueeStyle = started
        End Sub

        ''' <summary>Shows a status line in the progress window.</summary>
        Public Sub ShowStatusText(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        ''' <summary>Shows a status line and the percentage done.</summary>
        Public Sub ShowStatusText(ByVal statusText As String, ByVal percentageCompleted As Integer)
            OnProcessStatusUpdate(statusText, percentageCompleted)
        End Sub

        ''' <summary>Shows or hides the progress bar (shown while a counted loop reports its percentage).</summary>
        Public Sub __nf0af8cc65dc0498c2851cd99(ByVal show As Boolean)
            MyBase.ShowProgressBar = show
        End Sub

        ''' <summary>Shows the progress window and runs the named process.</summary>
        Public Sub RunProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        ''' <summary>A running bar (True) while a step of unknown length goes on; False before a counted loop.</summary>
        Public Sub SetMarqueeStyle(ByVal running As Boolean)
            MarqueeStyle = running
        End Sub

        ''' <summary>True once the user has asked the progress window to cancel.</summary>
        Public Function CancelRequested() As Boolean
            Return IsCancelRequested
        End Function
    End Class

    ''' <summary>The name and payload of a process started on a BackgroundTask.</summary>
    Partial Public Class ProgressEventArgs
        Inherits ProcessStartEventArgs

        Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
            MyBase.New(processName, processStartInfo)
        End Sub

        ''' <summary>The name of the process that starts.</summary>
        Public ReadOnly Property StatusMessage() As String
            Get
                Return ProcessName
            End Get
        End Property
    End Class
End Namespace
