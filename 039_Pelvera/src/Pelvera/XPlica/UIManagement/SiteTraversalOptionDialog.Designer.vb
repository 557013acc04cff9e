Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteTraversalOptionDialog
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.SiteTraversalOptionPanel = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.MigrateAllSiteStructureRadioButton = New System.Windows.Forms.RadioButton()
        Me.LoadTemplatesButton = New System.Windows.Forms.Button()
        Me.MigrateTopSiteStructureRadioButton = New System.Windows.Forms.RadioButton()
        Me.chkReplace = New System.Windows.Forms.CheckBox()
        Me.SiteTraversalOptionLabel = New System.Windows.Forms.Label()
        Me.MigrateAllSitesRadioButton = New System.Windows.Forms.RadioButton()
        Me.chkApplyAll = New System.Windows.Forms.CheckBox()
        Me.MigrateTopLevelSiteRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.siteTemplateCombo = New System.Windows.Forms.ComboBox()
        Me.TemplatePanel = New System.Windows.Forms.Panel()
        Me.TargetTemplateLabel = New System.Windows.Forms.Label()
        Me.UpdateTemplatePanel = New System.Windows.Forms.Panel()
        Me.DiffPictureBox = New System.Windows.Forms.PictureBox()
        Me.UpdateTemplateYesRadioButton = New System.Windows.Forms.RadioButton()
        Me.UpdateTemplateNoRadioButton = New System.Windows.Forms.RadioButton()
        Me.SourceTemplateLabel = New System.Windows.Forms.Label()
        Me.UpdateTemplateLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.createTopSiteYes = New System.Windows.Forms.RadioButton()
        Me.CreateTopSiteNo = New System.Windows.Forms.RadioButton()
        Me.imgSelectedSite = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SiteTraversalOptionPanel.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TemplatePanel.SuspendLayout()
        Me.UpdateTemplatePanel.SuspendLayout()
        CType(Me.DiffPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Panel1.Size = New System.Drawing.Size(496, 35)
        Me.Panel1.TabIndex = 1
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(496, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Please specify how to apply the selected Site Structure Option"
        '
        'SiteTraversalOptionPanel
        '
        Me.SiteTraversalOptionPanel.Controls.Add(Me.Panel6)
        Me.SiteTraversalOptionPanel.Controls.Add(Me.Panel5)
        Me.SiteTraversalOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SiteTraversalOptionPanel.Location = New System.Drawing.Point(0, 35)
        Me.SiteTraversalOptionPanel.Name = "SiteTraversalOptionPanel"
        Me.SiteTraversalOptionPanel.Size = New System.Drawing.Size(496, 335)
        Me.SiteTraversalOptionPanel.TabIndex = 9
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Controls.Add(Me.TemplatePanel)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 30)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(496, 305)
        Me.Panel6.TabIndex = 28
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 100)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(496, 205)
        Me.Panel7.TabIndex = 27
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.MigrateAllSiteStructureRadioButton)
        Me.Panel4.Controls.Add(Me.LoadTemplatesButton)
        Me.Panel4.Controls.Add(Me.MigrateTopSiteStructureRadioButton)
        Me.Panel4.Controls.Add(Me.chkReplace)
        Me.Panel4.Controls.Add(Me.SiteTraversalOptionLabel)
        Me.Panel4.Controls.Add(Me.MigrateAllSitesRadioButton)
        Me.Panel4.Controls.Add(Me.chkApplyAll)
        Me.Panel4.Controls.Add(Me.MigrateTopLevelSiteRadioButton)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.siteTemplateCombo)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(496, 205)
        Me.Panel4.TabIndex = 12
        '
        'MigrateAllSiteStructureRadioButton
        '
        Me.MigrateAllSiteStructureRadioButton.AutoSize = True
        Me.MigrateAllSiteStructureRadioButton.Location = New System.Drawing.Point(156, 75)
        Me.MigrateAllSiteStructureRadioButton.Name = "MigrateAllSiteStructureRadioButton"
        Me.MigrateAllSiteStructureRadioButton.Size = New System.Drawing.Size(305, 17)
        Me.MigrateAllSiteStructureRadioButton.TabIndex = 4
        Me.MigrateAllSiteStructureRadioButton.Text = "Migrate sites and site contents in the mapped site structure"
        Me.MigrateAllSiteStructureRadioButton.UseVisualStyleBackColor = True
        '
        'LoadTemplatesButton
        '
        Me.LoadTemplatesButton.Location = New System.Drawing.Point(405, 104)
        Me.LoadTemplatesButton.Name = "LoadTemplatesButton"
        Me.LoadTemplatesButton.Size = New System.Drawing.Size(75, 23)
        Me.LoadTemplatesButton.TabIndex = 24
        Me.LoadTemplatesButton.Text = "Refresh"
        Me.LoadTemplatesButton.UseVisualStyleBackColor = True
        '
        'MigrateTopSiteStructureRadioButton
        '
        Me.MigrateTopSiteStructureRadioButton.AutoSize = True
        Me.MigrateTopSiteStructureRadioButton.Location = New System.Drawing.Point(156, 52)
        Me.MigrateTopSiteStructureRadioButton.Name = "MigrateTopSiteStructureRadioButton"
        Me.MigrateTopSiteStructureRadioButton.Size = New System.Drawing.Size(313, 17)
        Me.MigrateTopSiteStructureRadioButton.TabIndex = 3
        Me.MigrateTopSiteStructureRadioButton.Text = "Migrate top-level sites and all others in the mapped site structure"
        Me.MigrateTopSiteStructureRadioButton.UseVisualStyleBackColor = True
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(6, 151)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(174, 17)
        Me.chkReplace.TabIndex = 23
        Me.chkReplace.Text = "Overwrite the existing content"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'SiteTraversalOptionLabel
        '
        Me.SiteTraversalOptionLabel.AutoSize = True
        Me.SiteTraversalOptionLabel.Location = New System.Drawing.Point(3, 6)
        Me.SiteTraversalOptionLabel.Name = "SiteTraversalOptionLabel"
        Me.SiteTraversalOptionLabel.Size = New System.Drawing.Size(75, 13)
        Me.SiteTraversalOptionLabel.TabIndex = 0
        Me.SiteTraversalOptionLabel.Text = "Mapping Rule:"
        '
        'MigrateAllSitesRadioButton
        '
        Me.MigrateAllSitesRadioButton.AutoSize = True
        Me.MigrateAllSitesRadioButton.Checked = True
        Me.MigrateAllSitesRadioButton.Location = New System.Drawing.Point(156, 6)
        Me.MigrateAllSitesRadioButton.Name = "MigrateAllSitesRadioButton"
        Me.MigrateAllSitesRadioButton.Size = New System.Drawing.Size(247, 17)
        Me.MigrateAllSitesRadioButton.TabIndex = 1
        Me.MigrateAllSitesRadioButton.TabStop = True
        Me.MigrateAllSitesRadioButton.Text = "Migrate all sites listed in the mapped site structure"
        Me.MigrateAllSitesRadioButton.UseVisualStyleBackColor = True
        '
        'chkApplyAll
        '
        Me.chkApplyAll.AutoSize = True
        Me.chkApplyAll.Location = New System.Drawing.Point(6, 174)
        Me.chkApplyAll.Name = "chkApplyAll"
        Me.chkApplyAll.Size = New System.Drawing.Size(266, 17)
        Me.chkApplyAll.TabIndex = 21
        Me.chkApplyAll.Text = "Apply these options for all sites in the Site Structure"
        Me.chkApplyAll.UseVisualStyleBackColor = True
        '
        'MigrateTopLevelSiteRadioButton
        '
        Me.MigrateTopLevelSiteRadioButton.AutoSize = True
        Me.MigrateTopLevelSiteRadioButton.Location = New System.Drawing.Point(156, 29)
        Me.MigrateTopLevelSiteRadioButton.Name = "MigrateTopLevelSiteRadioButton"
        Me.MigrateTopLevelSiteRadioButton.Size = New System.Drawing.Size(212, 17)
        Me.MigrateTopLevelSiteRadioButton.TabIndex = 2
        Me.MigrateTopLevelSiteRadioButton.Text = "Migrate all top-level sites in the Site Structure"
        Me.MigrateTopLevelSiteRadioButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Site Web Application"
        '
        'siteTemplateCombo
        '
        Me.siteTemplateCombo.FormattingEnabled = True
        Me.siteTemplateCombo.Location = New System.Drawing.Point(159, 106)
        Me.siteTemplateCombo.Name = "siteTemplateCombo"
        Me.siteTemplateCombo.Size = New System.Drawing.Size(240, 21)
        Me.siteTemplateCombo.TabIndex = 10
        '
        'TemplatePanel
        '
        Me.TemplatePanel.Controls.Add(Me.TargetTemplateLabel)
        Me.TemplatePanel.Controls.Add(Me.UpdateTemplatePanel)
        Me.TemplatePanel.Controls.Add(Me.SourceTemplateLabel)
        Me.TemplatePanel.Controls.Add(Me.UpdateTemplateLabel)
        Me.TemplatePanel.Controls.Add(Me.Label4)
        Me.TemplatePanel.Controls.Add(Me.Label3)
        Me.TemplatePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TemplatePanel.Location = New System.Drawing.Point(0, 0)
        Me.TemplatePanel.Name = "TemplatePanel"
        Me.TemplatePanel.Size = New System.Drawing.Size(496, 100)
        Me.TemplatePanel.TabIndex = 26
        '
        'TargetTemplateLabel
        '
        Me.TargetTemplateLabel.AutoSize = True
        Me.TargetTemplateLabel.Location = New System.Drawing.Point(146, 31)
        Me.TargetTemplateLabel.Name = "TargetTemplateLabel"
        Me.TargetTemplateLabel.Size = New System.Drawing.Size(55, 13)
        Me.TargetTemplateLabel.TabIndex = 4
        Me.TargetTemplateLabel.Text = "Unknown "
        '
        'UpdateTemplatePanel
        '
        Me.UpdateTemplatePanel.Controls.Add(Me.DiffPictureBox)
        Me.UpdateTemplatePanel.Controls.Add(Me.UpdateTemplateYesRadioButton)
        Me.UpdateTemplatePanel.Controls.Add(Me.UpdateTemplateNoRadioButton)
        Me.UpdateTemplatePanel.Location = New System.Drawing.Point(342, 61)
        Me.UpdateTemplatePanel.Name = "UpdateTemplatePanel"
        Me.UpdateTemplatePanel.Size = New System.Drawing.Size(137, 26)
        Me.UpdateTemplatePanel.TabIndex = 23
        '
        'DiffPictureBox
        '
        Me.DiffPictureBox.Location = New System.Drawing.Point(105, 4)
        Me.DiffPictureBox.Name = "DiffPictureBox"
        Me.DiffPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.DiffPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DiffPictureBox.TabIndex = 21
        Me.DiffPictureBox.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.DiffPictureBox, "Template defintion is different")
        '
        'UpdateTemplateYesRadioButton
        '
        Me.UpdateTemplateYesRadioButton.AutoSize = True
        Me.UpdateTemplateYesRadioButton.Location = New System.Drawing.Point(2, 3)
        Me.UpdateTemplateYesRadioButton.Name = "UpdateTemplateYesRadioButton"
        Me.UpdateTemplateYesRadioButton.Size = New System.Drawing.Size(43, 17)
        Me.UpdateTemplateYesRadioButton.TabIndex = 0
        Me.UpdateTemplateYesRadioButton.Text = "Yes"
        Me.UpdateTemplateYesRadioButton.UseVisualStyleBackColor = True
        '
        'UpdateTemplateNoRadioButton
        '
        Me.UpdateTemplateNoRadioButton.AutoSize = True
        Me.UpdateTemplateNoRadioButton.Checked = True
        Me.UpdateTemplateNoRadioButton.Location = New System.Drawing.Point(63, 2)
        Me.UpdateTemplateNoRadioButton.Name = "UpdateTemplateNoRadioButton"
        Me.UpdateTemplateNoRadioButton.Size = New System.Drawing.Size(39, 17)
        Me.UpdateTemplateNoRadioButton.TabIndex = 1
        Me.UpdateTemplateNoRadioButton.TabStop = True
        Me.UpdateTemplateNoRadioButton.Text = "No"
        Me.UpdateTemplateNoRadioButton.UseVisualStyleBackColor = True
        '
        'SourceTemplateLabel
        '
        Me.SourceTemplateLabel.AutoSize = True
        Me.SourceTemplateLabel.Location = New System.Drawing.Point(146, 7)
        Me.SourceTemplateLabel.Name = "SourceTemplateLabel"
        Me.SourceTemplateLabel.Size = New System.Drawing.Size(55, 13)
        Me.SourceTemplateLabel.TabIndex = 3
        Me.SourceTemplateLabel.Text = "Unknown "
        '
        'UpdateTemplateLabel
        '
        Me.UpdateTemplateLabel.Location = New System.Drawing.Point(5, 59)
        Me.UpdateTemplateLabel.Name = "UpdateTemplateLabel"
        Me.UpdateTemplateLabel.Size = New System.Drawing.Size(331, 28)
        Me.UpdateTemplateLabel.TabIndex = 25
        Me.UpdateTemplateLabel.Text = "Do you want to overwrite site template of new site?"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(134, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Target site template:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Source site template:"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(496, 30)
        Me.Panel5.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(321, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Create Top-level site in target site if it does not exist in the target"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.createTopSiteYes)
        Me.Panel2.Controls.Add(Me.CreateTopSiteNo)
        Me.Panel2.Controls.Add(Me.imgSelectedSite)
        Me.Panel2.Location = New System.Drawing.Point(340, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(137, 26)
        Me.Panel2.TabIndex = 22
        '
        'createTopSiteYes
        '
        Me.createTopSiteYes.AutoSize = True
        Me.createTopSiteYes.Checked = True
        Me.createTopSiteYes.Location = New System.Drawing.Point(2, 3)
        Me.createTopSiteYes.Name = "createTopSiteYes"
        Me.createTopSiteYes.Size = New System.Drawing.Size(43, 17)
        Me.createTopSiteYes.TabIndex = 0
        Me.createTopSiteYes.TabStop = True
        Me.createTopSiteYes.Text = "Yes"
        Me.createTopSiteYes.UseVisualStyleBackColor = True
        '
        'CreateTopSiteNo
        '
        Me.CreateTopSiteNo.AutoSize = True
        Me.CreateTopSiteNo.Location = New System.Drawing.Point(63, 2)
        Me.CreateTopSiteNo.Name = "CreateTopSiteNo"
        Me.CreateTopSiteNo.Size = New System.Drawing.Size(39, 17)
        Me.CreateTopSiteNo.TabIndex = 1
        Me.CreateTopSiteNo.Text = "No"
        Me.CreateTopSiteNo.UseVisualStyleBackColor = True
        '
        'imgSelectedSite
        '
        Me.imgSelectedSite.Location = New System.Drawing.Point(107, 2)
        Me.imgSelectedSite.Name = "imgSelectedSite"
        Me.imgSelectedSite.Size = New System.Drawing.Size(16, 16)
        Me.imgSelectedSite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSelectedSite.TabIndex = 20
        Me.imgSelectedSite.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.imgSelectedSite, "Select the site template")
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.CancelButton)
        Me.Panel3.Controls.Add(Me.OKButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 370)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(496, 30)
        Me.Panel3.TabIndex = 10
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(496, 2)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(396, 3)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(315, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.IsBalloon = True
        '
        'SiteTraversalOptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 400)
        Me.Controls.Add(Me.SiteTraversalOptionPanel)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SiteTraversalOptionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Site Structure Options"
        Me.Panel1.ResumeLayout(False)
        Me.SiteTraversalOptionPanel.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.TemplatePanel.ResumeLayout(False)
        Me.TemplatePanel.PerformLayout()
        Me.UpdateTemplatePanel.ResumeLayout(False)
        Me.UpdateTemplatePanel.PerformLayout()
        CType(Me.DiffPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents SiteTraversalOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SiteTraversalOptionLabel As System.Windows.Forms.Label
    Friend WithEvents MigrateTopLevelSiteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateAllSitesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents siteTemplateCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents MigrateAllSiteStructureRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateTopSiteStructureRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents chkApplyAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents createTopSiteYes As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopSiteNo As System.Windows.Forms.RadioButton
    Friend WithEvents imgSelectedSite As System.Windows.Forms.PictureBox
    Friend WithEvents chkReplace As System.Windows.Forms.CheckBox
    Friend WithEvents LoadTemplatesButton As System.Windows.Forms.Button
    Friend WithEvents UpdateTemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateTemplateYesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateTemplateNoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents TemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents TargetTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents SourceTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents DiffPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
