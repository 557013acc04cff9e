' Missing status runner of the launcher window, written from its callers: runs a named piece of
' work behind 017's process status dialog (ProcessStatusUpdater) and hands it back to the window
' as WatcherEvent / WatcherMessage.
Imports Pelvera.Windows.Application.UI

Public Class WatcherMessageEventArgs
    Inherits EventArgs
    Private ReadOnly _message As String
    Private ReadOnly _item As Object
    Public Sub New(ByVal message As String, ByVal item As Object)
        _message = message
        _item = item
    End Sub
    Public Function Message() As String
        Return _message
    End Function
    Public Function Item() As Object
        Return _item
    End Function
End Class

Public Class WatcherCommandEventArgs
    Inherits WatcherMessageEventArgs
    Private _handled As Boolean
    Public Sub New(ByVal message As String, ByVal item As Object)
        MyBase.New(message, item)
    End Sub
    Public Sub SetHandled(ByVal handled As Boolean)
        _handled = handled
    End Sub
    Public Function IsHandled() As Boolean
        Return _handled
    End Function
End Class

Public Class IWatcher
    Inherits ProcessStatusUpdater

    Public Event WatcherEvent(ByVal sender As Object, ByVal e As WatcherMessageEventArgs)
    Public Event WatcherMessage(ByVal sender As Object, ByVal e As WatcherCommandEventArgs)

    Private _cancelRequested As Boolean
    Private _cancelEnabled As Boolean
    Private _paused As Boolean

    Public Sub New(ByVal supportsCancel As Boolean)
        MyBase.New(supportsCancel)
        _cancelEnabled = supportsCancel
        AddHandler ProcessStart, AddressOf OnStart
        AddHandler ProcessCancel, AddressOf OnCancel
    End Sub

    Private Sub OnStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs)
        _cancelRequested = False
        RaiseEvent WatcherEvent(sender, New WatcherMessageEventArgs(e.ProcessName, e.ProcessStartInfo))
        RaiseEvent WatcherMessage(sender, New WatcherCommandEventArgs(e.ProcessName, e.ProcessStartInfo))
    End Sub

    Private Sub OnCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs)
        If _cancelEnabled Then _cancelRequested = True
    End Sub

    ''' <summary>Runs the named work behind the status dialog.</summary>
    Public Sub UpdateStatus(ByVal parent As Object, ByVal processName As String, ByVal item As Object)
        StartProcess(parent, processName, item)
    End Sub

    Public Sub ShowContextMenu(ByVal parent As Object, ByVal processName As String, ByVal item As Object)
        StartProcess(parent, processName, item)
    End Sub

    Public Sub UpdateStatus(ByVal statusText As String)
        OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub WriteStatus(ByVal statusText As String)
        OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub WriteStatus(ByVal statusText As String, ByVal percentageCompleted As Integer)
        OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub

    Public Sub SetCancelEnabled(ByVal enabled As Boolean)
        _cancelEnabled = enabled
    End Sub

    Public Function CancelRequested() As Boolean
        Return _cancelRequested
    End Function

    Public Sub SetPaused(ByVal paused As Boolean)
        _paused = paused
        MarqueeStyle = paused
    End Sub
End Class
