' Hosts a WCF SharePointAgent service over BasicHttpBinding at a localhost port the user enters,
' and gives a Windows Forms window and tray menu to start, stop and restart it. StartService
' builds the shared host, opens it and switches the controls to the running layout. The stop paths
' close that host and switch the controls back. The serviceRunning flag and the exact text of
' lblStatus carry the running state between handlers, and the closing handler reads that text.
' Minimizing hides the window behind a tray icon whose balloon reports the state.
Imports XPlicaServerAgent.SharePointAgent
Imports System.ServiceModel

Public Class XPlicaSPServerAgent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every instance of the form reads and replaces one host; it stays Nothing until
    ''' StartService gets past its port check.
    ''' </summary>
    Public Shared host As ServiceHost = Nothing
    ''' <summary>
    ''' Its signature matches StartService, so it can be passed to Invoke with the port as its
    ''' argument.
    ''' </summary>
    Private Delegate Sub StartProcess(ByVal port As String)
    Private Delegate Sub tick()
    ''' <summary>
    ''' Its signature matches stopRunning, the restart routine.
    ''' </summary>
    Public Delegate Sub StopHandlerCallBack(ByVal _host As ServiceHost, ByVal port As String)
    Public portNo As String = String.Empty
    ''' <summary>
    ''' Opens in the stopped layout: stop is disabled and the running indicator is hidden until a
    ''' start succeeds.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtPort.Focus()
        stopBtn.Enabled = False
        ProBox.Visible = False
    End Sub

    ''' <summary>
    ''' A non-empty port starts the service at once; appdataPath is only shown in its text box.
    ''' </summary>
    Public Sub New(ByVal port As String, ByVal appdataPath As String)
        Me.New()
        Me.txtAppData.Text = appdataPath
        Me.txtPort.Text = port
        If port.Equals(String.Empty) = False Then
            StartService(port)
        End If
    End Sub


    ''' <summary>
    ''' Exposes the shared host, which may be Nothing or already closed.
    ''' </summary>
    Public ReadOnly Property ServHost() As ServiceHost
        Get
            Return host
        End Get
    End Property
    ''' <summary>
    ''' Set True only after host.Open succeeds, and read when choosing the tray balloon text.
    ''' </summary>
    Dim serviceRunning As Boolean = False
    Private Sub StartService(ByVal port As String)
        Try

            Me.serviceTimer.Interval = 500

            If String.IsNullOrEmpty(port) = False Then
                ' The timer starts before the host is built, which is why every catch below stops
                ' it again.
                Me.serviceTimer.Start()
                host = New ServiceHost(GetType(SharePointAgent), New Uri("http://localhost:" & port))
                host.AddServiceEndpoint(GetType(ISharePointAgent), New BasicHttpBinding, "SPHost")
                host.Open()
                lblStatus.Text = "Service Started."
                ChangeControlsToStartState()
                serviceRunning = True
                PictureBox1.Image = My.Resources.WSYellow
                StatusPicBox.Image = My.Resources.Available
                ActionLogger.WriteToLog("XPlicaSPAgent", "StartService", "Service is started.")
            End If
        Catch ex As System.Net.HttpListenerException
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("XPlicaSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            serviceRunning = False
            StatusPicBox.Image = My.Resources.notavailable
        Catch ex As AddressAlreadyInUseException
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("XPlicaSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            serviceRunning = False
            StatusPicBox.Image = My.Resources.notavailable
        Catch ex As Exception
            serviceTimer.Stop()
            StartUp.errorLogWriter.WriteToLog("XPlicaSPServerAgent", "StartService", ex.Message)
            lblStatus.Text = "Service stopped."
            serviceRunning = False
            StatusPicBox.Image = My.Resources.notavailable
        End Try
    End Sub

    Private Sub btn_start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_start.Click
        If String.IsNullOrEmpty(txtPort.Text) = False Then
            ' Click handlers run on the UI thread, so the direct call is the usual path.
            If Me.InvokeRequired Then
                Me.Invoke(New StartProcess(AddressOf Me.StartService), txtPort.Text)
            Else
                StartService(txtPort.Text)
            End If

        Else
            MessageBox.Show("Please enter the port number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            txtPort.Focus()
        End If

    End Sub

    Private Sub stopBtn_Click(sender As Object, e As EventArgs) Handles stopBtn.Click
        stopRunningWithAlert()
    End Sub

    ''' <summary>
    ''' When the form is closing confirms with the user.
    ''' </summary>
    Private Sub XPlicaSPServerAgent_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim result As DialogResult = DialogResult.No
            If lblStatus.Text.Equals("Service stopped.") = False Then
                result = MessageBox.Show("Are you sure you want to close XPlica Server Agent?" & vbNewLine & vbNewLine & "This may result in terminating the migration process abruptly.", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Else
                result = MessageBox.Show("Are you sure you want to close XPlica Server Agent?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If
            If result = DialogResult.Yes Then
                If Not host Is Nothing Then
                    If host.State = CommunicationState.Opened Then
                        host.Close()
                        serviceTimer.Stop()
                    End If
                End If
                e.Cancel = False
                Exit Sub
            End If
            e.Cancel = True
        Catch ex As Exception
            ' Shows the inner exception if there is one, then puts the status back to running.
            MessageBox.Show(If(ex.InnerException, ex).ToString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            lblStatus.Text = "Service started"
            StatusPicBox.Image = My.Resources.Available
        End Try
    End Sub
    ''' <summary>
    ''' Stops only after the user confirms. If host is Nothing nothing happens, and if it exists but
    ''' is not Opened the method returns before the UI changes. If Close throws, the UI and flag
    ''' return to the running state.
    ''' </summary>
    Public Sub stopRunningWithAlert()
        Try
            Dim result As DialogResult = MessageBox.Show("Are you sure you want to stop XPlica Server Agent service?" & vbNewLine _
                                                         & vbNewLine & "This may result in terminating the migration process abruptly.", "Stop Migration", _
                                                         System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If result = Windows.Forms.DialogResult.Yes Then
                If host IsNot Nothing Then
                    If host.State = CommunicationState.Opened Then
                        host.Close()
                    Else
                        Exit Sub
                    End If
                    lblStatus.Text = "Service stopped."
                    ChangeControlStateToStopping()
                    serviceTimer.Stop()
                    serviceRunning = False
                    PictureBox1.Image = My.Resources.WSRed
                    StatusPicBox.Image = My.Resources.notavailable
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(If(ex.InnerException, ex).ToString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ActionLogger.WriteToLog("XPlicaServerAgent", "stopRunningWithoutAlert", ex.Message)
            lblStatus.Text = "Service started."
            StatusPicBox.Image = My.Resources.Available
            serviceRunning = True
        End Try
    End Sub

    ''' <summary>
    ''' Restarts the service. It closes the given host if it is opened and shows the stopped state.
    ''' The Finally block then always waits and calls StartService with port, which builds a new
    ''' host in the shared field. A Nothing _host raises an exception inside the Try, so the status
    ''' shows started and the restart still runs.
    ''' </summary>
    Public Sub stopRunning(ByVal _host As ServiceHost, ByVal port As String)
        Try
            If _host.State = CommunicationState.Opened Then
                _host.Close()
                lblStatus.Text = "Service stopped."
                ChangeControlStateToStopping()
                serviceTimer.Stop()
                serviceRunning = False
                ActionLogger.WriteToLog("XPlicaSPServerAgent", "StopRunning", "Service Stopped.")
            End If
        Catch ex As Exception
            lblStatus.Text = "Service started."
            StatusPicBox.Image = My.Resources.Available
            ActionLogger.WriteToLog("XPlicaSPServerAgent", "StopRunning", "Couldn't stop the service. " & ex.Message)
            serviceRunning = True
        Finally
            ' Blocks the calling thread for 5000 ms before reopening on the same port.
            System.Threading.Thread.Sleep(5000)
            StartService(port)
        End Try

    End Sub

    Private Sub serviceTimer_Tick(sender As System.Object, e As System.EventArgs) Handles serviceTimer.Tick
    End Sub

#Region "Changing the state of the form."

    ''' <summary>
    ''' This method and ChangeControlStateToStopping set the same controls to opposite states. As a
    ''' result, start and stop are never enabled together, and the port box is locked while the
    ''' service runs.
    ''' </summary>
    Private Sub ChangeControlsToStartState()
        stopBtn.Enabled = True
        btn_start.Enabled = False
        proboxBG.Visible = False
        ProBox.Visible = True
        txtPort.ReadOnly = True
        StartToolStripMenuItem.Enabled = False
        StopToolStripMenuItem.Enabled = True
    End Sub

    Private Sub ChangeControlStateToStopping()
        proboxBG.Visible = True
        ProBox.Visible = False
        txtPort.ReadOnly = False
        btn_start.Enabled = True
        StartToolStripMenuItem.Enabled = True
        StopToolStripMenuItem.Enabled = False
        stopBtn.Enabled = False
    End Sub
#End Region

    ''' <summary>
    ''' Only minimizing matters: the form is hidden and a 3000 ms balloon reports serviceRunning.
    ''' </summary>
    Private Sub XPlicaSPServerAgent_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
            notifyIcon.Visible = True
            notifyIcon.BalloonTipTitle = "XPlica Server Agent"
            If serviceRunning Then
                notifyIcon.BalloonTipText = "Service  started."
            Else
                notifyIcon.BalloonTipText = "Service stopped."

            End If
            notifyIcon.ShowBalloonTip(3000)
        End If
    End Sub

#Region "System Tray Options"

    ''' <summary>
    ''' Goes through Close, so the FormClosing confirmation still applies.
    ''' </summary>
    Private Sub HiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Left-click toggles between the restored window and hiding in the tray; other buttons are
    ''' ignored.
    ''' </summary>
    Private Sub notifyIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles notifyIcon.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Show()
                Me.WindowState = FormWindowState.Normal
                notifyIcon.Visible = False
            Else
                Me.WindowState = FormWindowState.Minimized
                Me.Hide()
                notifyIcon.Visible = True

            End If
        End If
    End Sub

    Private Sub openStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openStripMenuItem1.Click
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        notifyIcon.Visible = False
    End Sub

    ''' <summary>
    ''' Called on the UI thread, Invoke runs StartService synchronously, so serviceRunning already
    ''' holds the result below. With an empty port nothing starts and the window is restored so a
    ''' port can be entered.
    ''' </summary>
    Private Sub StartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItem.Click
        Me.Invoke(New StartProcess(AddressOf Me.StartService), txtPort.Text)
        If txtPort.Text.Equals(String.Empty) Then
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            notifyIcon.Visible = False
        Else
            notifyIcon.Visible = True
            notifyIcon.BalloonTipText = If(serviceRunning, "Service is started.", "Service is stopped.")
            notifyIcon.ShowBalloonTip(3000)
        End If
    End Sub

    ''' <summary>
    ''' The balloon appears only when the flag is False afterwards. That also happens when the user
    ''' declines while the service is already stopped.
    ''' </summary>
    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        Try
            stopRunningWithAlert()
            If serviceRunning = False Then
                notifyIcon.BalloonTipText = "Service is stopped."
                notifyIcon.ShowBalloonTip(3000)
            End If
        Catch ex As Exception
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "StopToolStripMenuItem", ex.Message)
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the about box modally, and any failure is only logged.
    ''' </summary>
    Private Sub HelloToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelloToolStripMenuItem.Click
        Try
            AboutDialog.ShowDialog()
        Catch ex As Exception
            ActionLogger.WriteToLog("XPlica Server Agent", "HelloToolStripMenuItem", ex.Message)
        End Try
    End Sub
#End Region
#Region "Schedule"
    ''' <summary>
    ''' Creates the scheduler COM object by ProgID with late binding, so its members are resolved at
    ''' run time. It sets its handle and starts the named task. Returns True only if no step throws;
    ''' a failure is logged and gives False.
    ''' </summary>
    Private Function OnAction(ByVal TaskName As String) As Boolean

        Dim FunctionName As String = "OnAction - RunNow"
        Dim XPlicaScheduleMgr As Object
        Dim bolSuccess As Boolean = False

        Try

            XPlicaScheduleMgr = CreateObject("XPlicaScheduleMgr.JobScheduler")

            XPlicaScheduleMgr.ScheduleHandle = "XPlicaScheduleMgrLIB_1286"

            XPlicaScheduleMgr.StartTask(TaskName)

            bolSuccess = True

        Catch oExx As Exception

            bolSuccess = False

            ActionLogger.WriteToLog("MainForm", FunctionName, oExx.Message)

        Finally

            ' Drops the reference whether or not the calls succeeded.
            XPlicaScheduleMgr = Nothing

        End Try

        Return bolSuccess

    End Function
#End Region
End Class
