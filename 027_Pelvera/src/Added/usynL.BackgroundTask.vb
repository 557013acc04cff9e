Imports Pelvera.Windows.Application.UI

Namespace usynL

    ''' <summary>
    ''' The other version's progress-window runner (Dialogs' account, connection, share and permission forms): 017's
    ''' ProcessStatusUpdater under the names these forms call. The forms start a named process on it with the
    ''' progress window shown; the process runs in the handler of its start event, reports its status and asks for
    ''' a cancel through it.
    ''' </summary>
    Public Class BackgroundTask
        Inherits ProcessStatusUpdater

        ''' <summary>The named process starts: each form handles it under its own name for it.</summary>
        Public Event UpdateStatus(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub New(Optional ByVal supportsCancel As Boolean = False)
            MyBase.New(supportsCancel)
        End Sub

        Public Sub New(ByVal supportsCancel As Boolean, ByVal threadUsage As ProcessStartThreadUsage)
            MyBase.New(supportsCancel, threadUsage)
        End Sub

        Private Sub OnProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            Dim args As New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo)
            RaiseEvent UpdateStatus(sender, args)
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
    End Class

    ''' <summary>The name and payload of a process started on a BackgroundTask.</summary>
    Public Class ProgressEventArgs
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
