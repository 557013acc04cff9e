' Runs a caller's long task on a background thread behind a modal progress dialog, and closes the
' dialog when the task ends. ShowStatus stores a key and an argument and opens the dialog modally.
' OnShown then starts taskExecutor on a new thread or on the thread pool; it raises Processing
' with those values and, once the handler returns or throws, marshals closeMovDble to the UI
' thread to close. Progress text and percent arrive through the status source's
' ProcessStatusUpdate event and are applied on the UI thread. The cancel button only sets a flag
' under _sync, which the task has to poll through CancelRequested; ResetCancel clears that flag
' and raises Finished.
Imports System.Threading
Imports System.Resources

Namespace WizardViews
    Public Class StatusDialog

        ''' <summary>
        ''' Declared WithEvents, so assigning a new source through UpdatableObject moves the
        ''' ProcessStatusUpdate subscription to that source.
        ''' </summary>
        Private WithEvents _updatableObject As IProcessStatusListener

        ''' <summary>
        ''' Raised on the worker thread, not the UI thread; the handler is the task itself, and the
        ''' dialog stays open until it returns.
        ''' </summary>
        Public Event Processing As ProcessingHandler

        ''' <summary>
        ''' Raised only from ProcessIfCancelAsked, on the UI thread, with cancel False.
        ''' </summary>
        Public Event Finished As FinishedHandler

        Private Delegate Sub ProgressStyleHandler(ByVal style As Boolean)
        Public Delegate Sub ProcessingHandler(ByVal sender As Object, ByVal e As ProcessingEventArgs)
        Private Delegate Sub VisibleHandler(ByVal bVisible As Boolean)
        Private Delegate Sub EnabledHandler(ByVal bEnabled As Boolean)
        Public Delegate Sub FinishedHandler(ByVal sender As Object, ByVal e As FinishedEventArgs)

        ''' <summary>
        ''' Set by ShowStatus before the dialog is shown, then read by the worker and by
        ''' ProcessIfCancelAsked.
        ''' </summary>
        Private currentKey As String
        Private param As Object
        Private lastStatus As String
        ''' <summary>
        ''' These three delegates are created only in the parameterized constructor, and the
        ''' ProgressVisible, ProgressMarquee and CancelEnabled setters invoke them.
        ''' </summary>
        Private setPanelVisible As EnabledHandler
        Private setProgressVisible As VisibleHandler
        Private setMarqueeProgressBar As ProgressStyleHandler
        Private myThread As Thread
        ''' <summary>
        ''' Stays False until closeMovDble runs, and OnClosing refuses every close before then, so
        ''' the user cannot close the dialog while the task is running.
        ''' </summary>
        Private st_needToConfirmClosing As Boolean = False
        Private poolThread As WaitCallback
        ''' <summary>
        ''' Holds the userThreadPool choice: True runs the task on the thread pool, False runs it on
        ''' a dedicated Thread.
        ''' </summary>
        Private remainOpen As Boolean = False
        ''' <summary>
        ''' Written under _sync by the cancel button and by ResetCancel; CancelRequested reads it
        ''' without taking the lock.
        ''' </summary>
        Private _operationCancelled As Boolean = False
        Private _sync As New Object
        Private data As System.Resources.ResourceManager = Nothing

        Public Sub New()
            InitializeComponent()
            ' Uses the Japanese resource set when the product language is Japanese, and the
            ' English set for every other language code.
            If Logging.AppLogger.Instance.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
                data = New ResourceManager("ApplicationDialogs.ja_JP", System.Reflection.Assembly.GetExecutingAssembly())
            Else
                data = New ResourceManager("ApplicationDialogs.en_US", System.Reflection.Assembly.GetExecutingAssembly())
            End If
        End Sub

        ''' <summary>
        ''' isTaskVisible shows the cancel panel and docks the progress bar to the top;
        ''' userThreadPool picks the pool over a new thread. Chains to New() so the resources are
        ''' loaded first.
        ''' </summary>
        Public Sub New(ByVal statusSource As IProcessStatusListener, Optional ByVal isTaskVisible As Boolean = False, Optional ByVal userThreadPool As Boolean = False)
            Me.New()
            _updatableObject = statusSource
            remainOpen = userThreadPool

            setPanelVisible = New EnabledHandler(AddressOf setPanelEnabled)
            setProgressVisible = New VisibleHandler(AddressOf setProgressStatus)
            setMarqueeProgressBar = New ProgressStyleHandler(AddressOf setMarqueeProgress)

            Me.CancelPanel.Visible = isTaskVisible

            If isTaskVisible Then
                StatusProgress.Dock = DockStyle.Top
            End If

        End Sub

        Public WriteOnly Property ProgressVisible() As Boolean
            Set(ByVal value As Boolean)
                ' Invoke blocks the calling worker until the UI thread has applied the change, and
                ' it needs the form's window handle to exist.
                Me.Invoke(setProgressVisible, New Object() {value})
            End Set
        End Property

        Public WriteOnly Property ProgressMarquee() As Boolean
            Set(ByVal value As Boolean)
                Me.Invoke(setMarqueeProgressBar, New Object() {value})
            End Set
        End Property

        Public ReadOnly Property CancelPanelVisible() As Boolean
            Get
                Return CancelPanel.Visible
            End Get
        End Property

        Public WriteOnly Property CancelEnabled() As Boolean
            Set(ByVal value As Boolean)
                Me.Invoke(setPanelVisible, New Object() {value})
            End Set
        End Property

        Public Property UpdatableObject() As IProcessStatusListener
            Get
                Return _updatableObject
            End Get
            Set(ByVal value As IProcessStatusListener)
                _updatableObject = value
            End Set
        End Property

        ''' <summary>
        ''' Polled by the task to learn that the user pressed Cancel; nothing else stops the worker.
        ''' </summary>
        Friend ReadOnly Property CancelRequested As Boolean
            Get
                Return _operationCancelled
            End Get
        End Property

        Private Sub taskExecutor()
            ' Marks an aborted thread, so the finally block leaves the dialog open instead of
            ' closing it.
            Dim _doneMov As Boolean = False
            Try
                ' Runs the caller's handler synchronously on this worker; the dialog closes only
                ' after it returns.
                RaiseEvent Processing(Me, New ProcessingEventArgs(currentKey, param))
            Catch tEx As ThreadAbortException
                _doneMov = True
                If (Logging.AppLogger.Instance IsNot Nothing) Then
                    Logging.AppLogger.Instance.WriteToLog("StatusDialog", "Text value updated in Status Dialog: {0} {1}", New Object() {currentKey, tEx.Message})
                End If
            Catch ex As Exception
                If (Logging.AppLogger.Instance IsNot Nothing) Then
                    Logging.AppLogger.Instance.WriteToLog("StatusDialog", "Exception: Text value updated in Status Dialog: {0} {1}", New Object() {currentKey, ex.Message})
                End If
            Finally
                If Not _doneMov Then
                    ' On the worker InvokeRequired is True, so the close is marshalled to the UI
                    ' thread and this call waits for it.
                    If (Me.InvokeRequired) Then
                        Me.Invoke(New EventHandler(AddressOf closeMovDble))
                    Else
                        closeMovDble(Me, Nothing)
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Matches the WaitCallback signature used for the thread pool; the state argument is
        ''' ignored.
        ''' </summary>
        Private Sub taskExecutor(ByVal state As Object)
            taskExecutor()
        End Sub

        Private Sub closeMovDble(ByVal sener As Object, ByVal e As EventArgs)
            ' The flag is set first, so that the closing raised by assigning DialogResult passes
            ' OnClosing and the modal dialog closes.
            st_needToConfirmClosing = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End Sub

        Private Sub setPanelEnabled(ByVal bEnabled As Boolean)
            cmdCancel.Enabled = bEnabled
        End Sub

        Private Sub setProgressStatus(ByVal bVisible As Boolean)
            StatusProgress.Visible = bVisible
        End Sub

        Private Sub setMarqueeProgress(ByVal style As Boolean)
            If style Then
                StatusProgress.Style = ProgressBarStyle.Marquee
            Else
                StatusProgress.Style = ProgressBarStyle.Blocks
            End If
        End Sub

        Private Sub cancelProcess()
            SyncLock _sync
                _operationCancelled = True
            End SyncLock
        End Sub

        Friend Sub ResetCancel()
            SyncLock _sync
                _operationCancelled = False
            End SyncLock
            ' After clearing the flag, raises Finished with cancel False on the UI thread.
            ProcessIfCancelAsked()
        End Sub

        Private Sub ProcessIfCancelAsked()
            ' Re-enters itself through Invoke when called from the worker, so Finished handlers
            ' always run on the UI thread.
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf ProcessIfCancelAsked))
            Else
                Dim cancellableEventArgs As New FinishedEventArgs(currentKey, False)
                RaiseEvent Finished(Me, cancellableEventArgs)
            End If
        End Sub

        Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Handles _updatableObject.ProcessStatusUpdate
            ' Raised by the task on the worker: the label and bar are set on the dialog's thread (a dialog of an earlier run,
            ' disposed but still listening, has no handle).
            If Me.InvokeRequired AndAlso Me.IsHandleCreated Then
                Me.Invoke(New MethodInvoker(Sub() updatableObject_ProcessStatusUpdate(sender, e)))
                Return
            End If
            ' The label is rewritten only when the text changes. The bar is set on every update,
            ' so an update built with text alone, such as UpdateStatus("Loading"), sets it back to
            ' 0.
            If lastStatus <> e.Text Then
                StatusLabel.Text = e.Text
                lastStatus = e.Text
            End If
            ' A percent outside the bar's Minimum..Maximum range makes the ProgressBar.Value
            ' setter throw.
            StatusProgress.Value = e.Percent
        End Sub

        ''' <summary>
        ''' Only sets the flag; the task decides when to stop, and the dialog still waits for it to
        ''' finish.
        ''' </summary>
        Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
            cancelProcess()
        End Sub

        ''' <summary>
        ''' Blocks until the task finishes and the dialog closes; the key passed to the task is an
        ''' empty string, not Nothing.
        ''' </summary>
        Public Overloads Sub ShowStatus(ByVal parentHandle As Object, ByVal args As Object)
            currentKey = ""
            param = args
            Me.ShowDialog(parentHandle)
        End Sub

        Public Overloads Sub ShowStatus(ByVal parentHandle As Object, ByVal key As String, ByVal args As Object)
            currentKey = key
            param = args
            Me.ShowDialog(parentHandle)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Dim activateTaskWithPool As Boolean = False
            ' Paints and focuses the dialog before the work starts.
            Me.Refresh()
            Me.Select()

            If (remainOpen) Then
                poolThread = New WaitCallback(AddressOf taskExecutor)
                Try
                    ThreadPool.QueueUserWorkItem(poolThread, Nothing)
                    ' Set only after the start call returns: if queueing throws, the finally block
                    ' closes the dialog and the exception still leaves OnShown.
                    activateTaskWithPool = True
                Finally
                    If Not activateTaskWithPool Then
                        Me.Invoke(New EventHandler(AddressOf closeMovDble))
                    End If
                End Try
            Else
                ' A new Thread is a foreground thread by default, so a running task keeps the
                ' process alive.
                myThread = New Thread(New ThreadStart(AddressOf taskExecutor))
                Try
                    myThread.Start()
                    activateTaskWithPool = True
                Finally
                    If Not activateTaskWithPool Then
                        Me.Invoke(New EventHandler(AddressOf closeMovDble))
                    End If
                End Try
            End If
        End Sub

        Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
            e.Cancel = Not st_needToConfirmClosing
            MyBase.OnClosing(e)
        End Sub

        Private Sub translateDialogText()
            Try
                If data IsNot Nothing Then
                    If lastStatus Is Nothing Then
                        ' The resource key is the form's Name, then the separator, then the
                        ' control's Name.
                        Me.StatusLabel.Text = data.GetString(Me.Name & stackTrackSeparator & Me.StatusLabel.Name)
                    End If
                    Me.cmdCancel.Text = data.GetString(Me.Name & stackTrackSeparator & Me.cmdCancel.Name)
                End If
            Catch ex As Exception
                ' Lookup failures are shown in a message box instead of being thrown out of the
                ' event handler.
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' This reloads the dialog text from resources on each of these events. The label keeps any
        ''' status text already shown.
        ''' </summary>
        Private Sub translateComponentText(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged, _
                Me.TextChanged, Me.EnabledChanged, Me.Click
            translateDialogText()
        End Sub
    End Class

    ''' <summary>
    ''' Carries the key and argument given to ShowStatus to the Processing handler.
    ''' </summary>
    Public Class ProcessingEventArgs
        Inherits EventArgs
        Private _key As String
        Private param As Object

        ''' <summary>
        ''' Key stays Nothing here, unlike ShowStatus without a key, which passes an empty string.
        ''' </summary>
        Public Sub New(ByVal parameters As Object)
            _key = Nothing
            param = parameters
        End Sub

        Public Sub New(ByVal statusKey As String, ByVal parameters As Object)
            _key = statusKey
            param = parameters
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Argument() As Object
            Get
                Return param
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Created only within the assembly; because _cancel is Friend and Cancel is write-only,
    ''' handlers outside the assembly can set the flag but cannot read it back.
    ''' </summary>
    Public Class FinishedEventArgs
        Inherits EventArgs
        Friend _cancel As Boolean
        Friend _key As String

        Friend Sub New(ByVal statusKey As String, ByVal cancel As Boolean)
            _key = statusKey
            _cancel = cancel
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public WriteOnly Property Cancel() As Boolean
            Set(ByVal value As Boolean)
                _cancel = value
            End Set
        End Property
    End Class

    Public Class StatusUpdateEventArgs
        Inherits EventArgs
        Private _status As String
        Private _loadedPercent As Integer

        ''' <summary>
        ''' The percent defaults to 0, which the dialog applies to the bar as is.
        ''' </summary>
        Public Sub New(ByVal status As String)
            _status = status
            _loadedPercent = 0
        End Sub

        Public Sub New(ByVal status As String, ByVal loadedPercent As Integer)
            _status = status
            _loadedPercent = loadedPercent
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property Percent() As Integer
            Get
                Return _loadedPercent
            End Get
        End Property
    End Class
End Namespace
