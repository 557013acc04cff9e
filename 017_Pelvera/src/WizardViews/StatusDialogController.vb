' Gives callers a reusable front end over StatusDialog: each Run builds a new dialog wired to one
' shared status notifier, shows it modally until the task finishes, then disposes it. The dialog's
' Processing and Finished events are re-raised here, so subscribers attach once to the controller
' instead of to each dialog. UpdateStatus feeds the notifier that the current dialog listens to,
' and the other members reach the dialog only while a Run is in progress.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews
    'Class which provides start progress events which can be observed by the UI classes
    Public Class StatusDialogController
        ''' <summary>
        ''' Re-raised from the dialog's worker thread, so subscribers run the task there, not on the
        ''' UI thread.
        ''' </summary>
        Public Event Processing As StatusDialog.ProcessingHandler
        Public Event Finished As StatusDialog.FinishedHandler
        Private WithEvents _statusDialog As StatusDialog
        ''' <summary>
        ''' One notifier for the controller's lifetime, passed to every dialog that Run creates.
        ''' </summary>
        Private statusPublisher As New StatusNotifier()
        Private _supportsCancel As Boolean
        Private _procStartThreadUse As ProcessStartThreadUsage = ProcessStartThreadUsage.CreateNewThreadEverytime

        Public Sub New(Optional ByVal bSupportsCancel As Boolean = False)
            _supportsCancel = bSupportsCancel
            _procStartThreadUse = ProcessStartThreadUsage.CreateNewThreadEverytime
        End Sub

        Public Sub New(ByVal bSupportsCancel As Boolean, ByVal usage As ProcessStartThreadUsage)
            _supportsCancel = bSupportsCancel
            _procStartThreadUse = usage
        End Sub

        Private Sub statusDialog_Processing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles _statusDialog.Processing
            RaiseEvent Processing(sender, e)
        End Sub

        Private Sub statusDialog_Finished(ByVal sender As Object, ByVal e As FinishedEventArgs) Handles _statusDialog.Finished
            RaiseEvent Finished(sender, e)
        End Sub

        Public Sub Run(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Try
                ' ReuseExistingThreadAlways puts the task on the thread pool, and every other
                ' usage value starts a new thread; _supportsCancel decides whether the cancel
                ' panel is shown.
                _statusDialog = New StatusDialog(statusPublisher, _supportsCancel, _procStartThreadUse = ProcessStartThreadUsage.ReuseExistingThreadAlways)
                ' Blocks until the dialog closes, that is, until the Processing handler has
                ' returned.
                _statusDialog.ShowStatus(sender, key, args)
            Catch ex As Exception
                ' Exceptions reach the caller unchanged, after the finally block has disposed the
                ' dialog.
                Throw
            Finally
                If (Not (_statusDialog) Is Nothing) Then
                    _statusDialog.Dispose()
                    ' Cleared, so the forwarding members below do nothing once Run has returned.
                    _statusDialog = Nothing
                End If
            End Try
        End Sub

        Public Sub UpdateStatus(ByVal statusText As String)
            ' When called from the Processing handler on the worker, the update reaches the
            ' dialog, which applies it on its UI thread.
            statusPublisher.OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub UpdateStatus(ByVal statusText As String, ByVal percent As Integer)
            statusPublisher.OnProcessStatusUpdate(statusText, percent)
        End Sub

        Public Sub ResetCancel()
            If Not (_statusDialog Is Nothing) Then
                _statusDialog.ResetCancel()
            End If
        End Sub

        Public ReadOnly Property Dialog() As Form
            Get
                Return _statusDialog
            End Get
        End Property

        Public WriteOnly Property CancelEnabled() As Boolean
            Set(ByVal value As Boolean)
                If Not (_statusDialog Is Nothing) Then
                    _statusDialog.CancelEnabled = value
                End If
            End Set
        End Property

        Public WriteOnly Property ProgressVisible() As Boolean
            Set(ByVal value As Boolean)
                If Not (_statusDialog Is Nothing) Then
                    _statusDialog.ProgressVisible = value
                End If
            End Set
        End Property

        Public WriteOnly Property ProgressMarquee() As Boolean
            Set(ByVal value As Boolean)
                If Not (_statusDialog Is Nothing) Then
                    _statusDialog.ProgressMarquee = value
                End If
            End Set
        End Property

        Public ReadOnly Property IsCancelRequested() As Boolean
            Get
                ' False whenever no Run is in progress, so a cancel request made during a run can
                ' no longer be read after Run returns.
                Return (_statusDialog IsNot Nothing AndAlso _statusDialog.CancelRequested)
            End Get
        End Property

        Public Property ThreadUsage() As ProcessStartThreadUsage
            Get
                Return _procStartThreadUse
            End Get
            Set(ByVal value As ProcessStartThreadUsage)
                ' Read by the next Run; a change made during a run does not affect the dialog
                ' already shown.
                _procStartThreadUse = value
            End Set
        End Property
    End Class
End Namespace
