' Gives callers a reusable front end to ProcessStatusDialog. Each StartProcess builds a fresh
' dialog, shows it modally until the job ends, and then disposes it. A single
' ProcessStatusUpdateEventSource lives as long as the updater and feeds every dialog, so status
' calls from the job reach the form only through its events. The dialog's ProcessStart and
' ProcessCancel events are re-raised from this object. The setters and CancelProcess forward to
' the current dialog only while a run is in progress and do nothing otherwise.
Namespace Pelvera.Windows.Application.UI

Public Class ProcessStatusUpdater

    Public Event ProcessStart As ProcessStatusDialog.ProcessStartEventHandler
    Public Event ProcessCancel As ProcessStatusDialog.ProcessCancelEventHandler


    Public Sub New(Optional ByVal supportsCancel As Boolean = False)
        _supportsCancel = supportsCancel
        _threadUsage = ProcessStartThreadUsage.CreateNewThreadEverytime
    End Sub

    Public Sub New(ByVal supportsCancel As Boolean, ByVal threadUsage As ProcessStartThreadUsage)
        _supportsCancel = supportsCancel
        _threadUsage = threadUsage
    End Sub

    Private Sub processStatusDialog_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusDialog.ProcessStart
        RaiseEvent ProcessStart(sender, e)
    End Sub

    Private Sub processStatusDialog_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles statusDialog.ProcessCancel
        RaiseEvent ProcessCancel(sender, e)
    End Sub
    Private WithEvents statusDialog As ProcessStatusDialog
    ''' <summary>
    ''' Shared across runs, so a text-only update early in a new run reports the percentage left
    ''' from the previous run.
    ''' </summary>
    Private eventSource As New ProcessStatusUpdateEventSource()
    Private _supportsCancel As Boolean
    Private _threadUsage As ProcessStartThreadUsage = ProcessStartThreadUsage.CreateNewThreadEverytime

    Public Sub StartProcess(ByVal parent As Object, ByVal processName As String, Optional ByVal processStartInfo As Object = Nothing)
        Try
            ' ReuseExistingThreadAlways selects the dialog's thread-pool mode, and any other value
            ' starts a dedicated thread for each run.
            statusDialog = New ProcessStatusDialog(eventSource, _supportsCancel, _threadUsage = ProcessStartThreadUsage.ReuseExistingThreadAlways)
            ' Blocks until the job running in the ProcessStart handlers has finished.
            statusDialog.StartProcess(parent, processName, processStartInfo)
        Catch ex As Exception
            Throw
        Finally
            ' Disposes the dialog after success and failure alike and clears the field, so the
            ' forwarding members do nothing between runs.
            If statusDialog IsNot Nothing Then
                statusDialog.Dispose()
                statusDialog = Nothing
            End If
        End Try

    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String)
        eventSource.OnProcessStatusUpdate(statusText)
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
        eventSource.OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub

    Public Sub CancelProcess()
        If (statusDialog IsNot Nothing) Then
            statusDialog.CancelProcess()
        End If
    End Sub



    ''' <summary>
    ''' Nothing outside a run.
    ''' </summary>
    Public ReadOnly Property UpdaterUI() As Form
        Get
            Return statusDialog
        End Get
    End Property

    Public WriteOnly Property CanCancel() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.CanCancel = value
            End If
        End Set
    End Property

    Public WriteOnly Property ShowProgressBar() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.ShowProgressBar = value
            End If
        End Set
    End Property

    Public WriteOnly Property MarqueeStyle() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.MarqueeStyle = value
            End If
        End Set
    End Property

    Public ReadOnly Property IsCancelRequested() As Boolean
        Get
            ' False when no run is active.
            Return statusDialog IsNot Nothing AndAlso statusDialog.IsCancelRequested
        End Get
    End Property

    Public Property ThreadUsage() As ProcessStartThreadUsage
        Get
            Return _threadUsage
        End Get
        Set(ByVal value As ProcessStartThreadUsage)
            _threadUsage = value
        End Set
    End Property

End Class
End Namespace
