' Creates a new ProgressDialog for each ShowStatus call, wires it to one shared
' ProcessStatusNotifier, and relays the dialog's ProcessRequested and Completed events to its own
' subscribers. ShowStatus blocks until the dialog closes and then disposes it. The setters,
' FinishStatus and IsRunning therefore only take effect while a call is in progress; otherwise
' they do nothing or return False. UpdateStatus reaches the dialog through the notifier, which the
' dialog listens to.
Namespace MacroDialogs
Public Class StatusDialogHost

    Public Event ProcessRequested As ProgressDialog.ProcessEventHandler
    Public Event Completed As ProgressDialog.CompletedEventHandler

    Private WithEvents statusDialog As ProgressDialog
    ''' <summary>
    ''' One notifier lives as long as the host and is handed to every new dialog.
    ''' </summary>
    Private statusNotifier As New ProcessStatusNotifier()
    Private blnCancellable As Boolean
    Private m_threadUsage As Pelvera.Office.Application.UI.ProcessStartThreadUsage = Pelvera.Office.Application.UI.ProcessStartThreadUsage.CreateNewThreadEverytime

    Public Sub New(Optional ByVal cancellable As Boolean = False)

        blnCancellable = cancellable
        m_threadUsage = Pelvera.Office.Application.UI.ProcessStartThreadUsage.CreateNewThreadEverytime

    End Sub

    Public Sub New(ByVal cancellable As Boolean, ByVal usage As Pelvera.Office.Application.UI.ProcessStartThreadUsage)

        blnCancellable = cancellable
        m_threadUsage = usage

    End Sub

    ''' <summary>
    ''' Handlers run on the dialog's worker thread, because ProcessFunction raises the event there.
    ''' </summary>
    Private Sub passThroughProcessRequested(ByVal sender As Object, ByVal e As ProcessEventArgs) Handles statusDialog.ProcessRequested
        RaiseEvent ProcessRequested(sender, e)
    End Sub

    ''' <summary>
    ''' Handlers run on the UI thread, because RaiseCancelEvent marshals itself there.
    ''' </summary>
    Private Sub passThroughCompleted(ByVal sender As Object, ByVal e As CompletedEventArgs) Handles statusDialog.Completed
        RaiseEvent Completed(sender, e)
    End Sub

    Public Sub ShowStatus(ByVal parentControl As Object, ByVal strText As String, ByVal data As Object)
        Try

            ' Only ReuseExistingThreadAlways selects the thread pool; every other value gives a
            ' dedicated thread per run.
            statusDialog = New ProgressDialog(Me.statusNotifier, Me.blnCancellable, Me.m_threadUsage = Pelvera.Office.Application.UI.ProcessStartThreadUsage.ReuseExistingThreadAlways)
            statusDialog.ShowStatus(parentControl, strText, data)
        Catch ex As Exception
            Throw
        Finally
            ' Runs after ShowDialog returns or throws, so each dialog is disposed and the field
            ' cleared before the next call.
            If (statusDialog IsNot Nothing) Then
                statusDialog.Dispose()
                statusDialog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Callable from the worker thread, since the dialog marshals the resulting update to the UI
    ''' thread.
    ''' </summary>
    Public Sub UpdateStatus(ByVal text As String)
        Me.statusNotifier.OnProcessStatusUpdate(text)

    End Sub
    Public Sub UpdateStatus(ByVal text As String, ByVal progress As Integer)
        Me.statusNotifier.OnProcessStatusUpdate(text, progress)

    End Sub

    ''' <summary>
    ''' Does nothing when no dialog is showing; otherwise clears the cancel flag and raises
    ''' Completed.
    ''' </summary>
    Public Sub FinishStatus()
        If (statusDialog IsNot Nothing) Then
            statusDialog.ClearRunning()
        End If
    End Sub

    ''' <summary>
    ''' Nothing outside a ShowStatus call.
    ''' </summary>
    Public ReadOnly Property Dialog() As Form

        Get
            Return Me.statusDialog
        End Get
    End Property

    Public WriteOnly Property CancelEnabled() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.CancelEnabled = value
            End If
        End Set
    End Property

    Public WriteOnly Property ProgressVisible() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.ProgressVisible = value
            End If
        End Set
    End Property


    Public WriteOnly Property ProgressMarquee() As Boolean
        Set(ByVal value As Boolean)
            If (statusDialog IsNot Nothing) Then
                statusDialog.ProgressMarquee = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' False when no dialog exists; otherwise reports the dialog's cancel flag.
    ''' </summary>
    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return statusDialog IsNot Nothing AndAlso statusDialog.IsRunning
        End Get
    End Property

    Public Property ThreadUsage() As Pelvera.Office.Application.UI.ProcessStartThreadUsage
        Get
            Return Me.m_threadUsage
        End Get
        Set(ByVal value As Pelvera.Office.Application.UI.ProcessStartThreadUsage)
            Me.m_threadUsage = value
        End Set
    End Property

End Class


End Namespace
