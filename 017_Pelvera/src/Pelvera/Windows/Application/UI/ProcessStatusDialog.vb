' Runs a caller-supplied job on a background thread while a modal status window is shown, and
' closes the window when the job returns or throws an ordinary exception. StartProcess stores the
' name and the start object, then shows the dialog modally. OnShown starts StartProcessing on a
' new Thread or as a thread-pool item, and StartProcessing raises ProcessStart so that subscribers
' do the work on that thread. Status events from the IProcessStatusUpdatable object and the
' write-only properties are passed to the dialog's thread with Invoke. The Cancel button only sets
' a locked flag that the job reads, and closing is refused until CloseMe has run.
Imports System
Imports System.Threading
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.Windows.Application.UI

    Public Class ProcessStatusDialog
        Inherits Form

        ''' <summary>
        ''' Delegates used with Invoke, so a worker thread can change the Cancel button, the bar's
        ''' visibility and the bar's style on the dialog's thread.
        ''' </summary>
        Private Delegate Sub EnableCancelButtonCallBack(ByVal bEnabled As Boolean)
        Private Delegate Sub VisibleProgressBarCallBack(ByVal bVisible As Boolean)
        Private Delegate Sub StyleCallBack(ByVal style As Boolean)

        ''' <summary>
        ''' WithEvents binds updatableObject_ProcessStatusUpdate to this object, and assigning a new
        ''' one through ProcessStatusUpdatable moves that handler to it.
        ''' </summary>
        Private WithEvents updatableObject As IProcessStatusUpdatable
        Private processName As String
        Private processStartInfo As Object
        ''' <summary>
        ''' Last text written to the label. It lets repeated updates skip rewriting the same text,
        ''' and while it is still Nothing, UpdateUIControls may fill the label from resources.
        ''' </summary>
        Private previousStatusText As String

        Public Event ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)
        Public Event ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs)
        Private enableCancel As EnableCancelButtonCallBack
        Private visibleProgressBar As VisibleProgressBarCallBack
        Private progressBarStyle As StyleCallBack

        Private processThread As Thread
        ''' <summary>
        ''' OnClosing reads this flag and refuses every close, including the user's, until CloseMe
        ''' sets it.
        ''' </summary>
        Private CanCloseUpdater As Boolean = False
        Private processWaitCallBack As WaitCallback
        Private _useThreadPool As Boolean = False
        ''' <summary>
        ''' Set by the Cancel button and read by the job through IsCancelRequested, with writes made
        ''' under _suspendSyncLock.
        ''' </summary>
        Private _isCancelRequested As Boolean = False
        Private _suspendSyncLock As New Object
        ''' <summary>
        ''' Chooses the resource base name for localized text, My.m.д or My.m.е, from the product
        ''' language of the active error log writer.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Schedule.LanguageID.JAPANESE Then
                m_resourceManger = New System.Resources.ResourceManager(My.m.д, System.Reflection.Assembly.GetExecutingAssembly())
            Else
                m_resourceManger = New System.Resources.ResourceManager(My.m.е, System.Reflection.Assembly.GetExecutingAssembly())
            End If

        End Sub

        ''' <summary>
        ''' The three Invoke callbacks are created only in this constructor. useThreadPool makes
        ''' OnShown queue a pool work item instead of starting a dedicated Thread.
        ''' </summary>
        Public Sub New(ByVal processStatusUpdatable As IProcessStatusUpdatable, Optional ByVal supportsCancel As Boolean = False, Optional ByVal useThreadPool As Boolean = False)
            Me.New()
            updatableObject = processStatusUpdatable
            _useThreadPool = useThreadPool
            enableCancel = New EnableCancelButtonCallBack(AddressOf EnableCancelButton)
            visibleProgressBar = New VisibleProgressBarCallBack(AddressOf VisibleStatusProgress)
            progressBarStyle = New StyleCallBack(AddressOf SetProgressBarStyle)
            CancelPanel.Visible = supportsCancel
            If (supportsCancel) Then
                StatusProgress.Dock = DockStyle.Top
            End If
        End Sub

        Private m_resourceManger As System.Resources.ResourceManager = Nothing

        ''' <summary>
        ''' Invoke blocks the caller until the dialog's thread has applied the change, and it needs
        ''' the window handle, so these setters are meant to be used while the dialog is shown.
        ''' </summary>
        Public WriteOnly Property ShowProgressBar() As Boolean
            Set(ByVal value As Boolean)
                Me.Invoke(visibleProgressBar, value)
            End Set
        End Property
        Public WriteOnly Property MarqueeStyle() As Boolean
            Set(ByVal value As Boolean)
                Me.Invoke(progressBarStyle, value)
            End Set
        End Property


        Public ReadOnly Property SupportsCancel() As Boolean
            Get
                Return CancelPanel.Visible
            End Get
        End Property

        Public WriteOnly Property CanCancel() As Boolean
            Set(ByVal value As Boolean)
                Me.Invoke(enableCancel, value)
            End Set
        End Property

        Public Property ProcessStatusUpdatable() As IProcessStatusUpdatable
            Get
                Return updatableObject
            End Get
            Set(ByVal value As IProcessStatusUpdatable)
                updatableObject = value
            End Set
        End Property


        ''' <summary>
        ''' The job polls this to learn that Cancel was pressed, because the dialog itself stops
        ''' nothing.
        ''' </summary>
        Friend ReadOnly Property IsCancelRequested() As Boolean
            Get
                Return _isCancelRequested
            End Get
        End Property
        ''' <summary>
        ''' Runs on the worker thread. ProcessStart subscribers do the whole job synchronously
        ''' inside this raise, and the dialog is closed afterwards.
        ''' </summary>
        Private Sub StartProcessing()
            Dim closeForm As Boolean = False
            Try
                RaiseEvent ProcessStart(Me, New ProcessStartEventArgs(processName, processStartInfo))
            Catch tae As ThreadAbortException
                closeForm = True
                If (ErrorLog.ActiveErrorLogWriter IsNot Nothing) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.m.є, My.m.ѕ, processName, tae.Message)
                End If
            Catch ex As Exception
                If (ErrorLog.ActiveErrorLogWriter IsNot Nothing) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.m.є, My.m.і, processName, ex.Message)
                End If
            Finally
                ' Closing goes through CloseMe on the dialog's thread, so CanCloseUpdater is set
                ' before DialogResult ends the modal loop.
                If (closeForm = False) Then
                    If (Me.InvokeRequired) Then
                        Me.Invoke(New EventHandler(AddressOf CloseMe))
                    Else
                        CloseMe(Me, Nothing)
                    End If
                End If
            End Try
        End Sub

        ''' <summary>
        ''' WaitCallback form used for the thread pool. OnShown queues Nothing as the state.
        ''' </summary>
        Private Sub StartProcessing(ByVal info As Object)
            StartProcessing()
        End Sub

        ''' <summary>
        ''' Setting DialogResult on a modal form starts a close, which runs OnClosing. The flag must
        ''' be set first, or that close is cancelled.
        ''' </summary>
        Private Sub CloseMe(ByVal sender As Object, ByVal e As EventArgs)
            CanCloseUpdater = True
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub EnableCancelButton(ByVal bEnabled As Boolean)

            cmdCancel.Enabled = bEnabled
        End Sub

        Private Sub VisibleStatusProgress(ByVal bVisible As Boolean)

            StatusProgress.Visible = bVisible

        End Sub


        Private Sub SetProgressBarStyle(ByVal marquee As Boolean)
            If (marquee = True) Then
                StatusProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
            Else
                StatusProgress.Style = System.Windows.Forms.ProgressBarStyle.Blocks
            End If
        End Sub

        Private Sub SendCancelRequest()
            SyncLock (_suspendSyncLock)
                _isCancelRequested = True
            End SyncLock
        End Sub

        ''' <summary>
        ''' Clears the cancel flag and then raises ProcessCancel on the dialog's thread, with the
        ''' event's cancel value set to False.
        ''' </summary>
        Friend Sub CancelProcess()
            SyncLock (_suspendSyncLock)
                _isCancelRequested = False
            End SyncLock
            RaiseProcessCancelEvent()
        End Sub

        Private Sub RaiseProcessCancelEvent()
            ' When called off the dialog's thread, the method re-enters itself through Invoke, so
            ' ProcessCancel handlers run on the dialog's thread.
            If (Me.InvokeRequired) Then
                Me.Invoke(New MethodInvoker(AddressOf RaiseProcessCancelEvent))
                Return
            End If

            Dim args As ProcessCancelEventArgs = New ProcessCancelEventArgs(processName, False)
            RaiseEvent ProcessCancel(Me, args)

        End Sub

        Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
            ' Raised by the process on the worker: the label and bar are set on the dialog's thread (a dialog of an
            ' earlier run, disposed but still listening, has no handle).
            If Me.InvokeRequired AndAlso Me.IsHandleCreated Then
                Me.Invoke(New MethodInvoker(Sub() updatableObject_ProcessStatusUpdate(sender, e)))
                Return
            End If
            Try
                ' The label is rewritten only when the text changes, while the bar's value is set
                ' on every update.
                If (previousStatusText <> e.StatusText) Then
                    lblStatus.Text = e.StatusText
                    previousStatusText = e.StatusText
                End If
                ' ProgressBar throws for values outside its range. The event source only passes 0
                ' to 100, and the empty Catch stops any such failure from travelling back through
                ' Invoke to the worker.
                StatusProgress.Value = e.PercentageCompleted
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Only raises the flag, and the job decides when to stop.
        ''' </summary>
        Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            SendCancelRequest()
        End Sub

        ''' <summary>
        ''' ShowDialog blocks until the job ends and CloseMe sets DialogResult, because the worker
        ''' is started from OnShown. This overload passes an empty name to ProcessStart handlers.
        ''' </summary>
        Public Overloads Sub StartProcess(ByVal parent As Object, ByVal processStartInfo As Object)

            processName = ""
            Me.processStartInfo = processStartInfo

            ShowDialog(parent)


        End Sub

        Public Overloads Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)

            Me.processName = processName
            Me.processStartInfo = processStartInfo

            ShowDialog(parent)

        End Sub

        ''' <summary>
        ''' The window is refreshed before the job starts so that it is visible while the work runs.
        ''' If queuing or starting throws, notClose stays False and the Finally block closes the
        ''' dialog before the exception leaves OnShown.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Dim notClose As Boolean = False
            Me.Refresh()
            Me.Select()
            If (_useThreadPool) Then
                processWaitCallBack = New WaitCallback(AddressOf StartProcessing)
                Try
                    ThreadPool.QueueUserWorkItem(processWaitCallBack, Nothing)
                    notClose = True
                Finally
                    If (notClose = False) Then
                        Me.Invoke(New EventHandler(AddressOf CloseMe))
                    End If
                End Try
            Else

                ' A dedicated thread is created for each run, so every dialog has its own worker.
                processThread = New Thread(New ThreadStart(AddressOf StartProcessing))
                Try
                    processThread.Start()
                    notClose = True
                Finally
                    If (notClose = False) Then
                        Me.Invoke(New EventHandler(AddressOf CloseMe))
                    End If
                End Try
            End If
        End Sub

        Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
            ' Any close that CloseMe did not start is cancelled, so the window cannot be closed
            ' while the job runs.
            e.Cancel = Not CanCloseUpdater
            MyBase.OnClosing(e)

        End Sub


        ''' <summary>
        ''' Loads the label and button text from resources, using keys made of the form name, My.m.ѓ
        ''' and the control name. Any failure is shown to the user in a message box.
        ''' </summary>
        Private Sub UpdateUIControls()
            Try
                If (m_resourceManger IsNot Nothing) Then
                    If previousStatusText Is Nothing Then
                        lblStatus.Text = m_resourceManger.GetString(Me.Name + My.m.ѓ + lblStatus.Name)
                    End If
                    cmdCancel.Text = m_resourceManger.GetString(Me.Name + My.m.ѓ + cmdCancel.Name)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Showing the dialog raises VisibleChanged. The label keeps any status text already shown.
        ''' </summary>
        Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click, Me.EnabledChanged, Me.TextChanged, Me.VisibleChanged
            UpdateUIControls()
        End Sub

    End Class



    ''' <summary>
    ''' Carries the name and the opaque start object from StartProcess to the ProcessStart handlers.
    ''' </summary>
    Public Class ProcessStartEventArgs
        Inherits EventArgs
        Public ReadOnly Property ProcessName() As String
            Get
                Return _processName
            End Get
        End Property

        Public ReadOnly Property ProcessStartInfo() As Object
            Get
                Return _processStartInfo
            End Get
        End Property

        Private _processName As String
        Private _processStartInfo As Object

        ''' <summary>
        ''' Leaves the name Nothing. The dialog's one-argument StartProcess still uses the
        ''' two-argument constructor, passing an empty string as the name.
        ''' </summary>
        Public Sub New(ByVal processStartInfo As Object)
            _processName = Nothing
            _processStartInfo = processStartInfo
        End Sub

        Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
            _processName = processName
            _processStartInfo = processStartInfo
        End Sub

    End Class

    ''' <summary>
    ''' Handlers can only write Cancel, and the value is stored in the Friend field _cancel.
    ''' </summary>
    Public Class ProcessCancelEventArgs
        Inherits EventArgs

        Public ReadOnly Property ProcessName() As String
            Get
                Return _processName
            End Get
        End Property

        Public WriteOnly Property Cancel() As Boolean
            Set(ByVal value As Boolean)
                _cancel = value
            End Set
        End Property

        Friend _cancel As Boolean
        Friend _processName As String

        Friend Sub New(ByVal processName As String, ByVal cancel As Boolean)
            _processName = processName
            _cancel = cancel
        End Sub
    End Class

End Namespace
