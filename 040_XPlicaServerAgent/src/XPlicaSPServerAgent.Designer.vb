<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XPlicaSPServerAgent
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XPlicaSPServerAgent))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.statusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.stopBtn = New System.Windows.Forms.Button()
        Me.txtAppData = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.serviceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.notifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.openStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelloToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.StopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_start = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.proboxBG = New System.Windows.Forms.PictureBox()
        Me.ProBox = New System.Windows.Forms.PictureBox()
        Me.StatusPicBox = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.proboxBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(27, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Port Number:"
        '
        'txtPort
        '
        Me.txtPort.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtPort.Location = New System.Drawing.Point(114, 102)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(134, 20)
        Me.txtPort.TabIndex = 1
        '
        'statusLbl
        '
        Me.statusLbl.Name = "statusLbl"
        Me.statusLbl.Size = New System.Drawing.Size(99, 17)
        Me.statusLbl.Text = "Service stopped..."
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(66, 139)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(101, 13)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.Text = "Service stopped."
        '
        'stopBtn
        '
        Me.stopBtn.Location = New System.Drawing.Point(338, 134)
        Me.stopBtn.Name = "stopBtn"
        Me.stopBtn.Size = New System.Drawing.Size(71, 23)
        Me.stopBtn.TabIndex = 3
        Me.stopBtn.Text = "Sto&p"
        Me.stopBtn.UseVisualStyleBackColor = True
        '
        'txtAppData
        '
        Me.txtAppData.Location = New System.Drawing.Point(114, 72)
        Me.txtAppData.Name = "txtAppData"
        Me.txtAppData.ReadOnly = True
        Me.txtAppData.Size = New System.Drawing.Size(300, 20)
        Me.txtAppData.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Application Data:"
        '
        'notifyIcon
        '
        Me.notifyIcon.ContextMenuStrip = Me.ContextMenuStrip1
        Me.notifyIcon.Icon = CType(resources.GetObject("notifyIcon.Icon"), System.Drawing.Icon)
        Me.notifyIcon.Text = "XPlica Server Agent"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Menu
        Me.ContextMenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ContextMenuStrip1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openStripMenuItem1, Me.HiToolStripMenuItem, Me.ToolStripSeparator1, Me.HelloToolStripMenuItem, Me.ToolStripSeparator2, Me.StopToolStripMenuItem, Me.StartToolStripMenuItem})
        Me.ContextMenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.ShowItemToolTips = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(120, 126)
        '
        'openStripMenuItem1
        '
        Me.openStripMenuItem1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.openStripMenuItem1.Image = My.Resources.Resources.Restore
        Me.openStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.openStripMenuItem1.Name = "openStripMenuItem1"
        Me.openStripMenuItem1.Size = New System.Drawing.Size(119, 22)
        Me.openStripMenuItem1.Text = "&Restore"
        Me.openStripMenuItem1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HiToolStripMenuItem
        '
        Me.HiToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.HiToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HiToolStripMenuItem.Image = My.Resources.Resources.Delete
        Me.HiToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HiToolStripMenuItem.Name = "HiToolStripMenuItem"
        Me.HiToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.HiToolStripMenuItem.Text = "&Close"
        Me.HiToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HiToolStripMenuItem.ToolTipText = "Close the application."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(116, 6)
        '
        'HelloToolStripMenuItem
        '
        Me.HelloToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelloToolStripMenuItem.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.HelloToolStripMenuItem.ImageTransparentColor = System.Drawing.SystemColors.ControlText
        Me.HelloToolStripMenuItem.Name = "HelloToolStripMenuItem"
        Me.HelloToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.HelloToolStripMenuItem.Text = "&About..."
        Me.HelloToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HelloToolStripMenuItem.ToolTipText = "Details about the server agent."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(116, 6)
        '
        'StopToolStripMenuItem
        '
        Me.StopToolStripMenuItem.Enabled = False
        Me.StopToolStripMenuItem.Image = CType(resources.GetObject("StopToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StopToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StopToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopToolStripMenuItem.Name = "StopToolStripMenuItem"
        Me.StopToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.StopToolStripMenuItem.Text = "S&top"
        Me.StopToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StopToolStripMenuItem.ToolTipText = "Stop the service..."
        '
        'StartToolStripMenuItem
        '
        Me.StartToolStripMenuItem.Image = CType(resources.GetObject("StartToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StartToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StartToolStripMenuItem.Name = "StartToolStripMenuItem"
        Me.StartToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.StartToolStripMenuItem.Text = "&Start"
        Me.StartToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StartToolStripMenuItem.ToolTipText = "Start the Server Agent"
        '
        'btn_start
        '
        Me.btn_start.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_start.Location = New System.Drawing.Point(261, 134)
        Me.btn_start.Name = "btn_start"
        Me.btn_start.Size = New System.Drawing.Size(71, 23)
        Me.btn_start.TabIndex = 2
        Me.btn_start.Text = "&Start"
        Me.btn_start.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(418, 69)
        Me.Panel1.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(411, 52)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = My.Resources.Resources.WSRed
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(239, 172)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 52)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'proboxBG
        '
        Me.proboxBG.BackColor = System.Drawing.SystemColors.Control
        Me.proboxBG.BackgroundImage = CType(resources.GetObject("proboxBG.BackgroundImage"), System.Drawing.Image)
        Me.proboxBG.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.proboxBG.ErrorImage = Nothing
        Me.proboxBG.Location = New System.Drawing.Point(30, 183)
        Me.proboxBG.Name = "proboxBG"
        Me.proboxBG.Size = New System.Drawing.Size(32, 30)
        Me.proboxBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.proboxBG.TabIndex = 27
        Me.proboxBG.TabStop = False
        '
        'ProBox
        '
        Me.ProBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ProBox.ErrorImage = Nothing
        Me.ProBox.Image = CType(resources.GetObject("ProBox.Image"), System.Drawing.Image)
        Me.ProBox.Location = New System.Drawing.Point(30, 183)
        Me.ProBox.Name = "ProBox"
        Me.ProBox.Size = New System.Drawing.Size(32, 30)
        Me.ProBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ProBox.TabIndex = 20
        Me.ProBox.TabStop = False
        '
        'StatusPicBox
        '
        Me.StatusPicBox.Image = My.Resources.Resources.notavailable
        Me.StatusPicBox.Location = New System.Drawing.Point(28, 128)
        Me.StatusPicBox.Name = "StatusPicBox"
        Me.StatusPicBox.Size = New System.Drawing.Size(32, 30)
        Me.StatusPicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.StatusPicBox.TabIndex = 32
        Me.StatusPicBox.TabStop = False
        '
        'XPlicaSPServerAgent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(418, 164)
        Me.Controls.Add(Me.StatusPicBox)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtAppData)
        Me.Controls.Add(Me.proboxBG)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ProBox)
        Me.Controls.Add(Me.stopBtn)
        Me.Controls.Add(Me.btn_start)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "XPlicaSPServerAgent"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XPlica Server Agent"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.proboxBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents btn_start As System.Windows.Forms.Button
    Friend WithEvents statusLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ProBox As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents stopBtn As System.Windows.Forms.Button
    Friend WithEvents txtAppData As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents proboxBG As System.Windows.Forms.PictureBox
    Friend WithEvents serviceTimer As System.Windows.Forms.Timer
    Friend WithEvents notifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents HiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelloToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents openStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StatusPicBox As System.Windows.Forms.PictureBox

End Class
