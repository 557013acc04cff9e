' Missing status runner of the list-exporter task manager and of the history form, written from
' their callers: runs named work behind 017's process status dialog (ProcessStatusUpdater) and
' hands it back as ProcessStart / ProcessCancel.

''' <summary>The work that is started: its name and the object it works on.</summary>
Public Class ProcessStartEventArgs
    Inherits EventArgs
    Private ReadOnly _processName As String
    Private ReadOnly _content As Object
    Public Sub New(ByVal processName As String, ByVal content As Object)
        _processName = processName
        _content = content
    End Sub
    Public ReadOnly Property ProcessName As String
        Get
            Return _processName
        End Get
    End Property
    Public ReadOnly Property ProcessType As String
        Get
            Return _processName
        End Get
    End Property
    Public Function GetProcessContent() As String
        Return _processName
    End Function
    Public Function GetProcessSensitiveContent() As Object
        Return _content
    End Function
End Class

Public Class ProcessCancelEventArgs
    Inherits EventArgs
    Private ReadOnly _processName As String
    Private _cancel As Boolean = True
    Public Sub New(ByVal processName As String)
        _processName = processName
    End Sub
    Public Function GetProcessContent() As String
        Return _processName
    End Function
    ''' <summary>False keeps the work running.</summary>
    Public Sub SetCancel(ByVal cancel As Boolean)
        _cancel = cancel
    End Sub
    Public Function IsCancelled() As Boolean
        Return _cancel
    End Function
End Class

Public Class ProcessCancelledEventArgs
    Inherits ProcessCancelEventArgs
    Public Sub New(ByVal processName As String)
        MyBase.New(processName)
    End Sub
    Public Sub SetProcessCancelled(ByVal cancelled As Boolean)
        SetCancel(cancelled)
    End Sub
End Class

Public Class ProcessStatusReporter
    Private ReadOnly updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater

    Public Event ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)
    Public Event ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelledEventArgs)

    Public Sub New(ByVal supportsCancel As Boolean)
        updater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(supportsCancel)
        AddHandler updater.ProcessStart, AddressOf OnStart
        AddHandler updater.ProcessCancel, AddressOf OnCancel
    End Sub

    Private Sub OnStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs)
        RaiseEvent ProcessStart(sender, New ProcessStartEventArgs(e.ProcessName, e.ProcessStartInfo))
    End Sub

    Private Sub OnCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs)
        Dim args As New ProcessCancelledEventArgs(e.ProcessName)
        RaiseEvent ProcessCancel(sender, args)
        e.Cancel = args.IsCancelled()
        _cancelRequested = args.IsCancelled()
    End Sub

    ''' <summary>Runs the named work behind the status dialog.</summary>
    Public Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal content As Object)
        updater.StartProcess(parent, processName, content)
    End Sub

    Public Sub ReportStatus(ByVal parent As Object, ByVal processName As String, ByVal content As Object)
        StartProcess(parent, processName, content)
    End Sub

    Public Sub UpdateStatus(ByVal parent As Object, ByVal processName As String, ByVal content As Object)
        StartProcess(parent, processName, content)
    End Sub

    Public Sub UpdateProcessState(ByVal statusText As String)
        updater.OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub UpdateProcessState(ByVal statusText As String, ByVal percentageCompleted As Integer)
        updater.OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub

    Public Sub SetNoteText(ByVal statusText As String)
        updater.OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub SetMarqueeStatusText(ByVal statusText As String)
        updater.OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub SetMarqueeStatusText(ByVal statusText As String, ByVal percentageCompleted As Integer)
        updater.OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub

    ''' <summary>True shows a running marquee instead of a percentage.</summary>
    Public Sub ShowProcessStatus(ByVal visible As Boolean)
        updater.MarqueeStyle = visible
    End Sub

    Private _cancelRequested As Boolean

    ''' <summary>Prepares the status dialog for the next work; True lets it be cancelled.</summary>
    Public Sub CreateDialog(ByVal supportsCancel As Boolean)
        _cancelRequested = False
    End Sub

    Public Function IsCancellationRequested() As Boolean
        Return _cancelRequested
    End Function

    Public Sub ShowProgress(ByVal visible As Boolean)
        updater.MarqueeStyle = Not visible
    End Sub
End Class
