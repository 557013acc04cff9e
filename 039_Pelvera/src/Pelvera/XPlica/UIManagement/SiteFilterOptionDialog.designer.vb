Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteFilterOptionDialog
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
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.SiteTraversalOptionPanel = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.MigrateAllSiteStructureRadioButton = New System.Windows.Forms.RadioButton
        Me.MigrateTopSiteStructureRadioButton = New System.Windows.Forms.RadioButton
        Me.SiteTraversalOptionLabel = New System.Windows.Forms.Label
        Me.MigrateAllSitesRadioButton = New System.Windows.Forms.RadioButton
        Me.chkApplyAll = New System.Windows.Forms.CheckBox
        Me.MigrateTopLevelSiteRadioButton = New System.Windows.Forms.RadioButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SiteTraversalOptionPanel.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(512, 35)
        Me.Panel1.TabIndex = 1
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(512, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Site Traversal Options"
        '
        'SiteTraversalOptionPanel
        '
        Me.SiteTraversalOptionPanel.Controls.Add(Me.Panel6)
        Me.SiteTraversalOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SiteTraversalOptionPanel.Location = New System.Drawing.Point(0, 35)
        Me.SiteTraversalOptionPanel.Name = "SiteTraversalOptionPanel"
        Me.SiteTraversalOptionPanel.Size = New System.Drawing.Size(512, 141)
        Me.SiteTraversalOptionPanel.TabIndex = 9
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(512, 141)
        Me.Panel6.TabIndex = 28
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(512, 141)
        Me.Panel7.TabIndex = 27
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.MigrateAllSiteStructureRadioButton)
        Me.Panel4.Controls.Add(Me.MigrateTopSiteStructureRadioButton)
        Me.Panel4.Controls.Add(Me.SiteTraversalOptionLabel)
        Me.Panel4.Controls.Add(Me.MigrateAllSitesRadioButton)
        Me.Panel4.Controls.Add(Me.chkApplyAll)
        Me.Panel4.Controls.Add(Me.MigrateTopLevelSiteRadioButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(512, 141)
        Me.Panel4.TabIndex = 12
        '
        'MigrateAllSiteStructureRadioButton
        '
        Me.MigrateAllSiteStructureRadioButton.AutoSize = True
        Me.MigrateAllSiteStructureRadioButton.Location = New System.Drawing.Point(156, 79)
        Me.MigrateAllSiteStructureRadioButton.Name = "MigrateAllSiteStructureRadioButton"
        Me.MigrateAllSiteStructureRadioButton.Size = New System.Drawing.Size(305, 17)
        Me.MigrateAllSiteStructureRadioButton.TabIndex = 4
        Me.MigrateAllSiteStructureRadioButton.Text = "All sites only as sites (content of source site not migrated)"
        Me.MigrateAllSiteStructureRadioButton.UseVisualStyleBackColor = True
        '
        'MigrateTopSiteStructureRadioButton
        '
        Me.MigrateTopSiteStructureRadioButton.AutoSize = True
        Me.MigrateTopSiteStructureRadioButton.Location = New System.Drawing.Point(156, 56)
        Me.MigrateTopSiteStructureRadioButton.Name = "MigrateTopSiteStructureRadioButton"
        Me.MigrateTopSiteStructureRadioButton.Size = New System.Drawing.Size(313, 17)
        Me.MigrateTopSiteStructureRadioButton.TabIndex = 3
        Me.MigrateTopSiteStructureRadioButton.Text = "Top level site only as a site (content of source site not migrated)"
        Me.MigrateTopSiteStructureRadioButton.UseVisualStyleBackColor = True
        '
        'SiteTraversalOptionLabel
        '
        Me.SiteTraversalOptionLabel.AutoSize = True
        Me.SiteTraversalOptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteTraversalOptionLabel.Location = New System.Drawing.Point(3, 10)
        Me.SiteTraversalOptionLabel.Name = "SiteTraversalOptionLabel"
        Me.SiteTraversalOptionLabel.Size = New System.Drawing.Size(90, 13)
        Me.SiteTraversalOptionLabel.TabIndex = 0
        Me.SiteTraversalOptionLabel.Text = "Traversal Option:"
        '
        'MigrateAllSitesRadioButton
        '
        Me.MigrateAllSitesRadioButton.AutoSize = True
        Me.MigrateAllSitesRadioButton.Checked = True
        Me.MigrateAllSitesRadioButton.Location = New System.Drawing.Point(156, 10)
        Me.MigrateAllSitesRadioButton.Name = "MigrateAllSitesRadioButton"
        Me.MigrateAllSitesRadioButton.Size = New System.Drawing.Size(247, 17)
        Me.MigrateAllSitesRadioButton.TabIndex = 1
        Me.MigrateAllSitesRadioButton.TabStop = True
        Me.MigrateAllSitesRadioButton.Text = "All sites and its contents (content of source site migrated)"
        Me.MigrateAllSitesRadioButton.UseVisualStyleBackColor = True
        '
        'chkApplyAll
        '
        Me.chkApplyAll.AutoSize = True
        Me.chkApplyAll.Location = New System.Drawing.Point(3, 113)
        Me.chkApplyAll.Name = "chkApplyAll"
        Me.chkApplyAll.Size = New System.Drawing.Size(266, 17)
        Me.chkApplyAll.TabIndex = 21
        Me.chkApplyAll.Text = "Apply these settings for all listed sites (listed folders)"
        Me.chkApplyAll.UseVisualStyleBackColor = True
        '
        'MigrateTopLevelSiteRadioButton
        '
        Me.MigrateTopLevelSiteRadioButton.AutoSize = True
        Me.MigrateTopLevelSiteRadioButton.Location = New System.Drawing.Point(156, 33)
        Me.MigrateTopLevelSiteRadioButton.Name = "MigrateTopLevelSiteRadioButton"
        Me.MigrateTopLevelSiteRadioButton.Size = New System.Drawing.Size(212, 17)
        Me.MigrateTopLevelSiteRadioButton.TabIndex = 2
        Me.MigrateTopLevelSiteRadioButton.Text = "Top level site and its contents only"
        Me.MigrateTopLevelSiteRadioButton.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.CancelButton)
        Me.Panel3.Controls.Add(Me.OKButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 176)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(512, 30)
        Me.Panel3.TabIndex = 10
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(512, 2)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(425, 3)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(344, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.AutoPopDelay = 32767
        Me.TemplateToolTip.InitialDelay = 500
        Me.TemplateToolTip.IsBalloon = True
        Me.TemplateToolTip.ReshowDelay = 100
        '
        'SiteTraversalOptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(512, 206)
        Me.Controls.Add(Me.SiteTraversalOptionPanel)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SiteTraversalOptionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Site Traversal Options"
        Me.Panel1.ResumeLayout(False)
        Me.SiteTraversalOptionPanel.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents SiteTraversalOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteTraversalOptionLabel As System.Windows.Forms.Label
    Friend WithEvents MigrateTopLevelSiteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateAllSitesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents MigrateAllSiteStructureRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateTopSiteStructureRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents chkApplyAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel7 As Panel
End Class
End Namespace
