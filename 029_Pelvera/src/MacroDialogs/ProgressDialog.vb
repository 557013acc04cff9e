' Modal progress form that runs caller-supplied work on a background thread while showing status
' sent by a listener. ShowStatus stores the key text and data, then blocks in ShowDialog; OnShown
' starts ProcessFunction on a new thread or the thread pool, and ProcessFunction raises
' ProcessRequested there. When the handler returns or throws, releaseWaits marks completion and
' sets DialogResult, which closes the form; OnClosing refuses any close before that. Listener
' updates and the public setters are marshalled to the UI thread through Invoke, and the Cancel
' button only raises a locked flag that ClearRunning resets.
Imports App.Logging

Namespace MacroDialogs
Public Class ProgressDialog

    ''' <summary>
    ''' WithEvents lets processingUpdate receive its ProcessStatusUpdate events; assigning a new
    ''' object through StatusSource moves that handler to it.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusListener

    Dim statusText As String
    Dim userData As Object
    ''' <summary>
    ''' Last text written to the label, so the label is only reassigned when the status text
    ''' changes.
    ''' </summary>
    Dim m_strLabelStatusBuffer As String

    Public Event ProcessRequested As ProcessEventHandler
    Public Event Completed As CompletedEventHandler

    Private showCancelDel As SetEnabledHandler
    Private showProgressDel As SetVisibleHandler
    Private setStyleDel As SetStyleHandler

    Private processingThread As System.Threading.Thread
    ''' <summary>
    ''' Set only by releaseWaits; until then OnClosing cancels every close attempt.
    ''' </summary>
    Private threadCompleted As Boolean = False
    Private waitCallbackDel As System.Threading.WaitCallback
    Private usingThreadPool As Boolean = False
    ''' <summary>
    ''' Set by the Cancel button and cleared by ClearRunning, always under isCancelledLock.
    ''' </summary>
    Private isCancelled As Boolean = False
    Private isCancelledLock As New Object()

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Ensure that reverse method calls to the UI thread are allowed.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' cancellable shows the cancel panel and docks the bar to the top; useThreadPool makes OnShown
    ''' queue the work on the pool instead of starting a dedicated thread.
    ''' </summary>
    Public Sub New(ByVal updatableObject As IProcessStatusListener, Optional ByVal cancellable As Boolean = False, Optional ByVal useThreadPool As Boolean = False)

        Me.New() 'Call default initialisation

        Me.updatableObject = updatableObject
        Me.usingThreadPool = useThreadPool

        'We need some delegates
        showCancelDel = New SetEnabledHandler(AddressOf SetEnableCancel)
        showProgressDel = New SetVisibleHandler(AddressOf SetVisible)
        setStyleDel = New SetStyleHandler(AddressOf SetObjectWait)

        'We start off by showing the cancel status
        Me.CancelPanel.Visible = cancellable

        If cancellable = True Then
            Me.StatusProgress.Dock = DockStyle.Top
        End If
    End Sub

#End Region

    ''' <summary>
    ''' These setters pass their value through Invoke so the worker thread can call them; Invoke
    ''' needs the form's handle, so they throw if called before the form has one.
    ''' </summary>
    Public WriteOnly Property ProgressVisible() As Boolean
        Set(ByVal bVisible As Boolean)
            Dim Args() As Object = {bVisible}
            Invoke(Me.showProgressDel, Args)
        End Set
    End Property

    Public WriteOnly Property ProgressMarquee() As Boolean
        Set(ByVal style As Boolean)
            Dim Args() As Object = {style}
            Invoke(Me.setStyleDel, Args)
        End Set
    End Property

    Public ReadOnly Property CancelPanelVisible() As Boolean
        Get
            Return Me.CancelPanel.Visible
        End Get
    End Property

    Public WriteOnly Property CancelEnabled() As Boolean
        Set(ByVal bEnabled As Boolean)
            Dim Args() As Object = {bEnabled}
            Invoke(Me.showCancelDel, Args)
        End Set
    End Property

    Public Property StatusSource() As IProcessStatusListener
        Get
            Return Me.updatableObject
        End Get
        Set(ByVal Value As IProcessStatusListener)
            Me.updatableObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns isCancelled, which is true only between a Cancel click and the next ClearRunning.
    ''' </summary>
    Friend ReadOnly Property IsRunning() As Boolean
        Get
            Return Me.isCancelled
        End Get
    End Property

    ''' <summary>
    ''' Runs on the worker thread. Exceptions from the handler are logged with the key text and not
    ''' rethrown. After a normal return or any exception other than ThreadAbortException, the
    ''' finally block runs releaseWaits; an abort sets bCompleted, which skips releaseWaits and
    ''' leaves threadCompleted false.
    ''' </summary>
    Private Sub ProcessFunction()

        Dim bCompleted As Boolean = False

        Try
            RaiseEvent ProcessRequested(Me, New ProcessEventArgs(Me.statusText, Me.userData))
        Catch ex As System.Threading.ThreadAbortException
            bCompleted = True
            If LogManager.ActiveLogger IsNot Nothing Then
                LogManager.ActiveLogger.WriteToLog("StatusDialog", "", New Object() {Me.statusText, ex.Message})
            End If
        Catch ex As Exception
            If LogManager.ActiveLogger IsNot Nothing Then
                LogManager.ActiveLogger.WriteToLog("StatusDialog", "", New Object() {Me.statusText, ex.Message})
            End If
        Finally
            If bCompleted = False Then
                If (Me.InvokeRequired) Then
                    ' Invoke blocks the worker until releaseWaits has finished on the UI thread.
                    Me.Invoke(New EventHandler(AddressOf releaseWaits))
                Else
                    releaseWaits(Me, Nothing)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Matches the WaitCallback signature for the thread-pool path; the state argument is ignored.
    ''' </summary>
    Private Sub ProcessFunctionObject(ByVal obj As Object)
        ProcessFunction()
    End Sub

    ''' <summary>
    ''' threadCompleted must be set before DialogResult: setting DialogResult on a modal form starts
    ''' a close, and OnClosing cancels it while the flag is still false.
    ''' </summary>
    Private Sub releaseWaits(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.threadCompleted = True
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub SetEnableCancel(ByVal bEnabled As Boolean)
        Me.cmdCancel.Enabled = bEnabled
    End Sub

    Private Sub SetVisible(ByVal bVisible As Boolean)

        Me.StatusProgress.Visible = bVisible
    End Sub

    ''' <summary>
    ''' True switches the bar to a marquee animation, False back to blocks.
    ''' </summary>
    Private Sub SetObjectWait(ByVal style As Boolean)
        If style = True Then
            Me.StatusProgress.Style = ProgressBarStyle.Marquee
        Else
            Me.StatusProgress.Style = ProgressBarStyle.Blocks
        End If

    End Sub

    ''' <summary>
    ''' Does not stop the worker; the request is only visible through IsRunning.
    ''' </summary>
    Private Sub RaiseCancel()
        SyncLock Me.isCancelledLock
            Me.isCancelled = True
        End SyncLock

    End Sub

#Region "CancelProperty"

    ''' <summary>
    ''' Resets the cancel flag, then raises Completed with the key text and Successful set to False.
    ''' </summary>
    Friend Sub ClearRunning()
        SyncLock isCancelledLock
            isCancelled = False
        End SyncLock
        RaiseCancelEvent()
    End Sub

    Private Sub RaiseCancelEvent()
        If (Me.InvokeRequired) Then
            ' From another thread it re-enters itself through Invoke, so Completed handlers run on
            ' the UI thread.
            Invoke(New MethodInvoker(AddressOf RaiseCancelEvent))
        Else
            Dim eArgs As New CompletedEventArgs(Me.statusText, False)
            RaiseEvent Completed(Me, eArgs)
        End If
    End Sub

#End Region

#Region " Text Report Code "
    ''' <summary>
    ''' A call from another thread re-enters itself through Invoke, so the controls are written on
    ''' the UI thread (a dialog of an earlier run, disposed but still listening, has no handle).
    ''' A ProgressValue outside the bar's range (0 to
    ''' 100 by default) makes the Value setter throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub processingUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate

        If (Me.InvokeRequired AndAlso Me.IsHandleCreated) Then
            Me.Invoke(New Action(Of Object, StatusUpdateEventArgs)(AddressOf processingUpdate), sender, e)
            Return
        End If

        ' Example: two updates both carrying the same text set the label once; on the second only
        ' the bar value changes.
        If m_strLabelStatusBuffer <> e.StatusText Then
            StatusLabel.Text = e.StatusText
            m_strLabelStatusBuffer = e.StatusText
        End If

        Me.StatusProgress.Value = e.ProgressValue

    End Sub
#End Region

#Region " Button Clicks "
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.RaiseCancel()
    End Sub
#End Region

#Region " Inter-Thread Code "

    ''' <summary>
    ''' Uses empty key text; ShowDialog blocks until releaseWaits closes the form.
    ''' </summary>
    Public Overloads Sub ShowStatus(ByVal parentControl As Object, ByVal data As Object)
        Me.statusText = ""

        Me.userData = data

        Me.ShowDialog(parentControl)
    End Sub
    Public Overloads Sub ShowStatus(ByVal parentControl As Object, ByVal text As String, ByVal data As Object)
        Me.statusText = text
        Me.userData = data


        Me.ShowDialog(parentControl)
    End Sub

    ''' <summary>
    ''' The work starts only after the form is shown and repainted, so the first frame appears
    ''' before any handler runs. If starting the thread or queuing the work throws, the finally
    ''' block runs releaseWaits so the form can close while the exception propagates.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)

        Dim launched As Boolean = False

        Me.Refresh()

        Me.Select()

        ' Example: useThreadPool True queues ProcessFunctionObject on the pool; False starts a new
        ' Thread on ProcessFunction.
        If Me.usingThreadPool = True Then
            Me.waitCallbackDel = New System.Threading.WaitCallback(AddressOf ProcessFunctionObject)
            Try
                System.Threading.ThreadPool.QueueUserWorkItem(Me.waitCallbackDel, Nothing)
                launched = True
            Finally
                If launched = False Then
                    Invoke(New EventHandler(AddressOf releaseWaits))
                End If
            End Try
        Else
            Me.processingThread = New System.Threading.Thread(AddressOf ProcessFunction)
            Try
                Me.processingThread.Start()
                launched = True
            Finally
                If launched = False Then
                    Invoke(New EventHandler(AddressOf releaseWaits))
                End If
            End Try
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Blocks every close, the title-bar button included, until the worker has finished.
        e.Cancel = Not Me.threadCompleted
        MyBase.OnClosing(e)
    End Sub

#End Region

    ''' <summary>
    ''' The private delegates back the fields used with Invoke; the public ones type the two events.
    ''' </summary>
    Private Delegate Sub SetStyleHandler(ByVal style As Boolean)
    Public Delegate Sub ProcessEventHandler(ByVal sender As Object, ByVal e As ProcessEventArgs)
    Private Delegate Sub SetVisibleHandler(ByVal bVisible As Boolean)
    Private Delegate Sub SetEnabledHandler(ByVal bEnabled As Boolean)
    Public Delegate Sub CompletedEventHandler(ByVal sender As Object, ByVal e As CompletedEventArgs)

End Class

End Namespace
