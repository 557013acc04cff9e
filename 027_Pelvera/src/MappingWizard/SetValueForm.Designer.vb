Namespace MappingWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetValueForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetValueForm))
        Me.SetValueButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtDestination = New System.Windows.Forms.TextBox()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.GCBSource = New Global.Controls2.MappingComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlDefault = New System.Windows.Forms.Panel()
        Me.txtDefault = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.pnlDefault.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SetValueButton
        '
        Me.SetValueButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SetValueButton.Location = New System.Drawing.Point(322, 131)
        Me.SetValueButton.Name = Global.TaskWizard.ResourceStrings.emc()
        Me.SetValueButton.Size = New System.Drawing.Size(75, 23)
        Me.SetValueButton.TabIndex = 36
        Me.SetValueButton.Text = Global.TaskWizard.ResourceStrings.end()
        Me.SetValueButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtDestination)
        Me.Panel1.Controls.Add(Me.cmdPrevious)
        Me.Panel1.Controls.Add(Me.cmdNext)
        Me.Panel1.Controls.Add(Me.GCBSource)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.pnlDefault)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.TaskWizard.ResourceStrings.м()
        Me.Panel1.Size = New System.Drawing.Size(491, 123)
        Me.Panel1.TabIndex = 23
        '
        'txtDestination
        '
        Me.txtDestination.Location = New System.Drawing.Point(115, 48)
        Me.txtDestination.Name = Global.TaskWizard.ResourceStrings.eck()
        Me.txtDestination.ReadOnly = True
        Me.txtDestination.Size = New System.Drawing.Size(197, 21)
        Me.txtDestination.TabIndex = 41
        Me.txtDestination.TabStop = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.ImageIndex = 10
        Me.cmdPrevious.ImageList = Me.imgButtons
        Me.cmdPrevious.Location = New System.Drawing.Point(348, 44)
        Me.cmdPrevious.Name = Global.TaskWizard.ResourceStrings.ene()
        Me.cmdPrevious.Size = New System.Drawing.Size(26, 26)
        Me.cmdPrevious.TabIndex = 40
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject(Global.TaskWizard.ResourceStrings.dzq()), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, Global.TaskWizard.ResourceStrings.dzr())
        Me.imgButtons.Images.SetKeyName(5, Global.TaskWizard.ResourceStrings.dzs())
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        Me.imgButtons.Images.SetKeyName(8, Global.TaskWizard.ResourceStrings.enf())
        Me.imgButtons.Images.SetKeyName(9, Global.TaskWizard.ResourceStrings.eng())
        Me.imgButtons.Images.SetKeyName(10, Global.TaskWizard.ResourceStrings.enh())
        Me.imgButtons.Images.SetKeyName(11, Global.TaskWizard.ResourceStrings.eni())
        '
        'cmdNext
        '
        Me.cmdNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdNext.ImageIndex = 11
        Me.cmdNext.ImageList = Me.imgButtons
        Me.cmdNext.Location = New System.Drawing.Point(318, 44)
        Me.cmdNext.Name = Global.TaskWizard.ResourceStrings.enj()
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(26, 26)
        Me.cmdNext.TabIndex = 39
        '
        'GCBSource
        '
        Me.GCBSource.SetDrawMode(System.Windows.Forms.DrawMode.OwnerDrawVariable)
        Me.GCBSource.FormattingEnabled = True
        Me.GCBSource.SetGroupMember("")
        Me.GCBSource.SetIndex(0)
        Me.GCBSource.Location = New System.Drawing.Point(115, 16)
        Me.GCBSource.Name = Global.TaskWizard.ResourceStrings.emd()
        Me.GCBSource.Size = New System.Drawing.Size(197, 22)
        Me.GCBSource.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 51)
        Me.Label2.Name = Global.TaskWizard.ResourceStrings.dpq()
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = Global.TaskWizard.ResourceStrings.ijz()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 21)
        Me.Label3.Name = Global.TaskWizard.ResourceStrings.dpo()
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = Global.TaskWizard.ResourceStrings.emf()
        '
        'pnlDefault
        '
        Me.pnlDefault.Controls.Add(Me.txtDefault)
        Me.pnlDefault.Controls.Add(Me.Label5)
        Me.pnlDefault.Location = New System.Drawing.Point(4, 78)
        Me.pnlDefault.Name = Global.TaskWizard.ResourceStrings.emg()
        Me.pnlDefault.Size = New System.Drawing.Size(426, 30)
        Me.pnlDefault.TabIndex = 32
        '
        'txtDefault
        '
        Me.txtDefault.Location = New System.Drawing.Point(111, 4)
        Me.txtDefault.Name = Global.TaskWizard.ResourceStrings.emh()
        Me.txtDefault.Size = New System.Drawing.Size(197, 21)
        Me.txtDefault.TabIndex = 35
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 7)
        Me.Label5.Name = Global.TaskWizard.ResourceStrings.т()
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = Global.TaskWizard.ResourceStrings.emi()
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 124)
        Me.GroupBox3.Name = Global.TaskWizard.ResourceStrings.emk()
        Me.GroupBox3.Size = New System.Drawing.Size(490, 2)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        '
        'closeButton
        '
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.closeButton.Location = New System.Drawing.Point(404, 131)
        Me.closeButton.Name = Global.TaskWizard.ResourceStrings.eml()
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 37
        Me.closeButton.Text = Global.TaskWizard.ResourceStrings.φ()
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(12, 136)
        Me.statusLabel.Name = Global.TaskWizard.ResourceStrings.enk()
        Me.statusLabel.Size = New System.Drawing.Size(256, 13)
        Me.statusLabel.TabIndex = 38
        Me.statusLabel.Text = Global.TaskWizard.ResourceStrings.enl()
        Me.statusLabel.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = Global.TaskWizard.ResourceStrings.enm()
        '
        'SetValueForm
        '
        Me.AcceptButton = Me.SetValueButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(491, 158)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SetValueButton)
        Me.Font = New System.Drawing.Font(Global.TaskWizard.ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.TaskWizard.ResourceStrings.enn()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.TaskWizard.ResourceStrings.eno()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlDefault.ResumeLayout(False)
        Me.pnlDefault.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SetValueButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlDefault As System.Windows.Forms.Panel
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents GCBSource As Global.Controls2.MappingComboBox
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
