Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointOptionsPage
    Inherits WizardViews.WizardPageBase

    'Control overrides dispose to clean up the component list.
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
        Me.WebPartsPanel = New System.Windows.Forms.Panel
        Me.WebPartsLabel = New System.Windows.Forms.Label
        Me.ListViewWebpartsCheck = New System.Windows.Forms.CheckBox
        Me.PageWebpartsCheck = New System.Windows.Forms.CheckBox
        Me.LandingPageCheck = New System.Windows.Forms.CheckBox
        Me.ReplaceWebpartsRadio = New System.Windows.Forms.RadioButton
        Me.FormWebpartsCheck = New System.Windows.Forms.CheckBox
        Me.KeepWebpartsRadio = New System.Windows.Forms.RadioButton
        Me.SkipWebpartsRadio = New System.Windows.Forms.RadioButton
        Me.WebPartActionLabel = New System.Windows.Forms.Label
        Me.MasterPageCheck = New System.Windows.Forms.CheckBox
        Me.HomePageCheck = New System.Windows.Forms.CheckBox
        Me.ThemeCheck = New System.Windows.Forms.CheckBox
        Me.ExportAlertsCheck = New System.Windows.Forms.CheckBox
        Me.AlertsPanel = New System.Windows.Forms.Panel
        Me.AlertsReplaceRadio = New System.Windows.Forms.RadioButton
        Me.AlertsSkipRadio = New System.Windows.Forms.RadioButton
        Me.AlertsKeepRadio = New System.Windows.Forms.RadioButton
        Me.AlertsLabel = New System.Windows.Forms.Label
        Me.WebPartsCheck = New System.Windows.Forms.CheckBox
        Me.WorkflowsCheck = New System.Windows.Forms.CheckBox
        Me.WorkflowsPanel = New System.Windows.Forms.Panel
        Me.WorkflowConflictPanel = New System.Windows.Forms.Panel
        Me.KeepWorkflowsRadio = New System.Windows.Forms.RadioButton
        Me.ReplaceWorkflowsRadio = New System.Windows.Forms.RadioButton
        Me.WorkflowConflictLabel = New System.Windows.Forms.Label
        Me.WorkflowTypeLabel = New System.Windows.Forms.Label
        Me.WorkflowTypeThirdRadio = New System.Windows.Forms.RadioButton
        Me.WorkflowTypeSecondRadio = New System.Windows.Forms.RadioButton
        Me.WorkflowTypeFirstRadio = New System.Windows.Forms.RadioButton
        Me.WebPageGroup = New System.Windows.Forms.GroupBox
        Me.AlertsGroup = New System.Windows.Forms.GroupBox
        Me.WebPartsGroup = New System.Windows.Forms.GroupBox
        Me.WorkflowsGroup = New System.Windows.Forms.GroupBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WebPartsPanel.SuspendLayout()
        Me.AlertsPanel.SuspendLayout()
        Me.WorkflowsPanel.SuspendLayout()
        Me.WorkflowConflictPanel.SuspendLayout()
        Me.WebPageGroup.SuspendLayout()
        Me.AlertsGroup.SuspendLayout()
        Me.WebPartsGroup.SuspendLayout()
        Me.WorkflowsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebPartsPanel
        '
        Me.WebPartsPanel.Controls.Add(Me.WebPartsLabel)
        Me.WebPartsPanel.Controls.Add(Me.ListViewWebpartsCheck)
        Me.WebPartsPanel.Controls.Add(Me.PageWebpartsCheck)
        Me.WebPartsPanel.Controls.Add(Me.LandingPageCheck)
        Me.WebPartsPanel.Controls.Add(Me.ReplaceWebpartsRadio)
        Me.WebPartsPanel.Controls.Add(Me.FormWebpartsCheck)
        Me.WebPartsPanel.Controls.Add(Me.KeepWebpartsRadio)
        Me.WebPartsPanel.Controls.Add(Me.SkipWebpartsRadio)
        Me.WebPartsPanel.Controls.Add(Me.WebPartActionLabel)
        Me.WebPartsPanel.Enabled = False
        Me.WebPartsPanel.Location = New System.Drawing.Point(14, 38)
        Me.WebPartsPanel.Name = Strings2.ªμ
        Me.WebPartsPanel.Size = New System.Drawing.Size(256, 212)
        Me.WebPartsPanel.TabIndex = 27
        '
        'WebPartsLabel
        '
        Me.WebPartsLabel.AutoSize = True
        Me.WebPartsLabel.Font = New System.Drawing.Font(Strings2.ffq, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebPartsLabel.Location = New System.Drawing.Point(22, 9)
        Me.WebPartsLabel.Name = Strings2.djx
        Me.WebPartsLabel.Size = New System.Drawing.Size(121, 13)
        Me.WebPartsLabel.TabIndex = 27
        Me.WebPartsLabel.Text = Strings2.ªν
        '
        'ListViewWebpartsCheck
        '
        Me.ListViewWebpartsCheck.AutoSize = True
        Me.ListViewWebpartsCheck.Location = New System.Drawing.Point(47, 54)
        Me.ListViewWebpartsCheck.Name = Strings2.ªξ
        Me.ListViewWebpartsCheck.Size = New System.Drawing.Size(72, 17)
        Me.ListViewWebpartsCheck.TabIndex = 23
        Me.ListViewWebpartsCheck.Text = Strings2.ªο
        Me.ListViewWebpartsCheck.UseVisualStyleBackColor = True
        '
        'PageWebpartsCheck
        '
        Me.PageWebpartsCheck.AutoSize = True
        Me.PageWebpartsCheck.Location = New System.Drawing.Point(47, 100)
        Me.PageWebpartsCheck.Name = Strings2.ªπ
        Me.PageWebpartsCheck.Size = New System.Drawing.Size(206, 17)
        Me.PageWebpartsCheck.TabIndex = 25
        Me.PageWebpartsCheck.Text = Strings2.ªρ
        Me.PageWebpartsCheck.UseVisualStyleBackColor = True
        '
        'LandingPageCheck
        '
        Me.LandingPageCheck.AutoSize = True
        Me.LandingPageCheck.Location = New System.Drawing.Point(47, 31)
        Me.LandingPageCheck.Name = Strings2.ªς
        Me.LandingPageCheck.Size = New System.Drawing.Size(96, 17)
        Me.LandingPageCheck.TabIndex = 22
        Me.LandingPageCheck.Text = Strings2.ªσ
        Me.LandingPageCheck.UseVisualStyleBackColor = True
        '
        'ReplaceWebpartsRadio
        '
        Me.ReplaceWebpartsRadio.AutoSize = True
        Me.ReplaceWebpartsRadio.Checked = True
        Me.ReplaceWebpartsRadio.Location = New System.Drawing.Point(47, 149)
        Me.ReplaceWebpartsRadio.Name = Strings2.ªτ
        Me.ReplaceWebpartsRadio.Size = New System.Drawing.Size(177, 17)
        Me.ReplaceWebpartsRadio.TabIndex = 21
        Me.ReplaceWebpartsRadio.TabStop = True
        Me.ReplaceWebpartsRadio.Text = Strings2.ªυ
        Me.ReplaceWebpartsRadio.UseVisualStyleBackColor = True
        '
        'FormWebpartsCheck
        '
        Me.FormWebpartsCheck.AutoSize = True
        Me.FormWebpartsCheck.Location = New System.Drawing.Point(47, 77)
        Me.FormWebpartsCheck.Name = Strings2.ªφ
        Me.FormWebpartsCheck.Size = New System.Drawing.Size(81, 17)
        Me.FormWebpartsCheck.TabIndex = 24
        Me.FormWebpartsCheck.Text = Strings2.ªχ
        Me.FormWebpartsCheck.UseVisualStyleBackColor = True
        '
        'KeepWebpartsRadio
        '
        Me.KeepWebpartsRadio.AutoSize = True
        Me.KeepWebpartsRadio.Location = New System.Drawing.Point(47, 195)
        Me.KeepWebpartsRadio.Name = Strings2.ªψ
        Me.KeepWebpartsRadio.Size = New System.Drawing.Size(163, 17)
        Me.KeepWebpartsRadio.TabIndex = 20
        Me.KeepWebpartsRadio.Text = Strings2.ªω
        Me.KeepWebpartsRadio.UseVisualStyleBackColor = True
        '
        'SkipWebpartsRadio
        '
        Me.SkipWebpartsRadio.AutoSize = True
        Me.SkipWebpartsRadio.Location = New System.Drawing.Point(47, 172)
        Me.SkipWebpartsRadio.Name = Strings2.ªϊ
        Me.SkipWebpartsRadio.Size = New System.Drawing.Size(168, 17)
        Me.SkipWebpartsRadio.TabIndex = 19
        Me.SkipWebpartsRadio.Text = Strings2.ªϋ
        Me.SkipWebpartsRadio.UseVisualStyleBackColor = True
        '
        'WebPartActionLabel
        '
        Me.WebPartActionLabel.AutoSize = True
        Me.WebPartActionLabel.Font = New System.Drawing.Font(Strings2.ffq, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebPartActionLabel.Location = New System.Drawing.Point(22, 127)
        Me.WebPartActionLabel.Name = Strings2.dkf
        Me.WebPartActionLabel.Size = New System.Drawing.Size(153, 13)
        Me.WebPartActionLabel.TabIndex = 18
        Me.WebPartActionLabel.Text = Strings2.ªό
        '
        'MasterPageCheck
        '
        Me.MasterPageCheck.AutoSize = True
        Me.MasterPageCheck.Location = New System.Drawing.Point(19, 19)
        Me.MasterPageCheck.Name = Strings2.ªύ
        Me.MasterPageCheck.Size = New System.Drawing.Size(233, 17)
        Me.MasterPageCheck.TabIndex = 3
        Me.MasterPageCheck.Text = Strings2.ªώ
        Me.MasterPageCheck.UseVisualStyleBackColor = True
        '
        'HomePageCheck
        '
        Me.HomePageCheck.AutoSize = True
        Me.HomePageCheck.Location = New System.Drawing.Point(19, 46)
        Me.HomePageCheck.Name = Strings2.ªЁ
        Me.HomePageCheck.Size = New System.Drawing.Size(284, 17)
        Me.HomePageCheck.TabIndex = 4
        Me.HomePageCheck.Text = Strings2.ªЂ
        Me.HomePageCheck.UseVisualStyleBackColor = True
        '
        'ThemeCheck
        '
        Me.ThemeCheck.AutoSize = True
        Me.ThemeCheck.Location = New System.Drawing.Point(19, 73)
        Me.ThemeCheck.Name = Strings2.ªЃ
        Me.ThemeCheck.Size = New System.Drawing.Size(206, 17)
        Me.ThemeCheck.TabIndex = 5
        Me.ThemeCheck.Text = Strings2.ªЄ
        Me.ThemeCheck.UseVisualStyleBackColor = True
        '
        'ExportAlertsCheck
        '
        Me.ExportAlertsCheck.AutoSize = True
        Me.ExportAlertsCheck.Location = New System.Drawing.Point(19, 19)
        Me.ExportAlertsCheck.Name = Strings2.ªЅ
        Me.ExportAlertsCheck.Size = New System.Drawing.Size(115, 17)
        Me.ExportAlertsCheck.TabIndex = 6
        Me.ExportAlertsCheck.Text = Strings2.ªІ
        Me.ExportAlertsCheck.UseVisualStyleBackColor = True
        '
        'AlertsPanel
        '
        Me.AlertsPanel.Controls.Add(Me.AlertsReplaceRadio)
        Me.AlertsPanel.Controls.Add(Me.AlertsSkipRadio)
        Me.AlertsPanel.Controls.Add(Me.AlertsKeepRadio)
        Me.AlertsPanel.Controls.Add(Me.AlertsLabel)
        Me.AlertsPanel.Enabled = False
        Me.AlertsPanel.Location = New System.Drawing.Point(14, 38)
        Me.AlertsPanel.Name = Strings2.ªЇ
        Me.AlertsPanel.Size = New System.Drawing.Size(360, 77)
        Me.AlertsPanel.TabIndex = 7
        '
        'AlertsReplaceRadio
        '
        Me.AlertsReplaceRadio.AutoSize = True
        Me.AlertsReplaceRadio.Location = New System.Drawing.Point(157, 53)
        Me.AlertsReplaceRadio.Name = Strings2.ªЈ
        Me.AlertsReplaceRadio.Size = New System.Drawing.Size(200, 17)
        Me.AlertsReplaceRadio.TabIndex = 25
        Me.AlertsReplaceRadio.TabStop = True
        Me.AlertsReplaceRadio.Text = Strings2.ªЉ
        Me.AlertsReplaceRadio.UseVisualStyleBackColor = True
        '
        'AlertsSkipRadio
        '
        Me.AlertsSkipRadio.AutoSize = True
        Me.AlertsSkipRadio.Location = New System.Drawing.Point(157, 7)
        Me.AlertsSkipRadio.Name = Strings2.ªЊ
        Me.AlertsSkipRadio.Size = New System.Drawing.Size(169, 17)
        Me.AlertsSkipRadio.TabIndex = 24
        Me.AlertsSkipRadio.TabStop = True
        Me.AlertsSkipRadio.Text = Strings2.ªЋ
        Me.AlertsSkipRadio.UseVisualStyleBackColor = True
        '
        'AlertsKeepRadio
        '
        Me.AlertsKeepRadio.AutoSize = True
        Me.AlertsKeepRadio.Checked = True
        Me.AlertsKeepRadio.Location = New System.Drawing.Point(157, 30)
        Me.AlertsKeepRadio.Name = Strings2.ªЌ
        Me.AlertsKeepRadio.Size = New System.Drawing.Size(199, 17)
        Me.AlertsKeepRadio.TabIndex = 23
        Me.AlertsKeepRadio.TabStop = True
        Me.AlertsKeepRadio.Text = Strings2.ªЎ
        Me.AlertsKeepRadio.UseVisualStyleBackColor = True
        '
        'AlertsLabel
        '
        Me.AlertsLabel.AutoSize = True
        Me.AlertsLabel.Location = New System.Drawing.Point(22, 9)
        Me.AlertsLabel.Name = Strings2.ф
        Me.AlertsLabel.Size = New System.Drawing.Size(124, 13)
        Me.AlertsLabel.TabIndex = 22
        Me.AlertsLabel.Text = Strings2.ªЏ
        '
        'WebPartsCheck
        '
        Me.WebPartsCheck.AutoSize = True
        Me.WebPartsCheck.Location = New System.Drawing.Point(19, 19)
        Me.WebPartsCheck.Name = Strings2.ªА
        Me.WebPartsCheck.Size = New System.Drawing.Size(125, 17)
        Me.WebPartsCheck.TabIndex = 8
        Me.WebPartsCheck.Text = Strings2.ªБ
        Me.WebPartsCheck.UseVisualStyleBackColor = True
        '
        'WorkflowsCheck
        '
        Me.WorkflowsCheck.AutoSize = True
        Me.WorkflowsCheck.Location = New System.Drawing.Point(19, 19)
        Me.WorkflowsCheck.Name = Strings2.ªВ
        Me.WorkflowsCheck.Size = New System.Drawing.Size(114, 17)
        Me.WorkflowsCheck.TabIndex = 28
        Me.WorkflowsCheck.Text = Strings2.ªГ
        Me.WorkflowsCheck.UseVisualStyleBackColor = True
        '
        'WorkflowsPanel
        '
        Me.WorkflowsPanel.Controls.Add(Me.WorkflowConflictPanel)
        Me.WorkflowsPanel.Controls.Add(Me.WorkflowTypeLabel)
        Me.WorkflowsPanel.Controls.Add(Me.WorkflowTypeThirdRadio)
        Me.WorkflowsPanel.Controls.Add(Me.WorkflowTypeSecondRadio)
        Me.WorkflowsPanel.Controls.Add(Me.WorkflowTypeFirstRadio)
        Me.WorkflowsPanel.Enabled = False
        Me.WorkflowsPanel.Location = New System.Drawing.Point(14, 38)
        Me.WorkflowsPanel.Name = Strings2.ªД
        Me.WorkflowsPanel.Size = New System.Drawing.Size(360, 212)
        Me.WorkflowsPanel.TabIndex = 29
        '
        'WorkflowConflictPanel
        '
        Me.WorkflowConflictPanel.Controls.Add(Me.KeepWorkflowsRadio)
        Me.WorkflowConflictPanel.Controls.Add(Me.ReplaceWorkflowsRadio)
        Me.WorkflowConflictPanel.Controls.Add(Me.WorkflowConflictLabel)
        Me.WorkflowConflictPanel.Location = New System.Drawing.Point(0, 118)
        Me.WorkflowConflictPanel.Name = Strings2.ώ
        Me.WorkflowConflictPanel.Size = New System.Drawing.Size(349, 80)
        Me.WorkflowConflictPanel.TabIndex = 23
        '
        'KeepWorkflowsRadio
        '
        Me.KeepWorkflowsRadio.AutoSize = True
        Me.KeepWorkflowsRadio.Checked = True
        Me.KeepWorkflowsRadio.Location = New System.Drawing.Point(47, 54)
        Me.KeepWorkflowsRadio.Name = Strings2.ªЕ
        Me.KeepWorkflowsRadio.Size = New System.Drawing.Size(262, 17)
        Me.KeepWorkflowsRadio.TabIndex = 20
        Me.KeepWorkflowsRadio.TabStop = True
        Me.KeepWorkflowsRadio.Text = Strings2.ªЖ
        Me.KeepWorkflowsRadio.UseVisualStyleBackColor = True
        '
        'ReplaceWorkflowsRadio
        '
        Me.ReplaceWorkflowsRadio.AutoSize = True
        Me.ReplaceWorkflowsRadio.Location = New System.Drawing.Point(47, 31)
        Me.ReplaceWorkflowsRadio.Name = Strings2.ªЗ
        Me.ReplaceWorkflowsRadio.Size = New System.Drawing.Size(267, 17)
        Me.ReplaceWorkflowsRadio.TabIndex = 21
        Me.ReplaceWorkflowsRadio.TabStop = True
        Me.ReplaceWorkflowsRadio.Text = Strings2.ªИ
        Me.ReplaceWorkflowsRadio.UseVisualStyleBackColor = True
        '
        'WorkflowConflictLabel
        '
        Me.WorkflowConflictLabel.AutoSize = True
        Me.WorkflowConflictLabel.Location = New System.Drawing.Point(22, 9)
        Me.WorkflowConflictLabel.Name = Strings2.ªЙ
        Me.WorkflowConflictLabel.Size = New System.Drawing.Size(224, 13)
        Me.WorkflowConflictLabel.TabIndex = 21
        Me.WorkflowConflictLabel.Text = Strings2.ªК
        '
        'WorkflowTypeLabel
        '
        Me.WorkflowTypeLabel.AutoSize = True
        Me.WorkflowTypeLabel.Location = New System.Drawing.Point(22, 9)
        Me.WorkflowTypeLabel.Name = Strings2.deu
        Me.WorkflowTypeLabel.Size = New System.Drawing.Size(118, 13)
        Me.WorkflowTypeLabel.TabIndex = 22
        Me.WorkflowTypeLabel.Text = Strings2.ªЛ
        '
        'WorkflowTypeThirdRadio
        '
        Me.WorkflowTypeThirdRadio.AutoSize = True
        Me.WorkflowTypeThirdRadio.Checked = True
        Me.WorkflowTypeThirdRadio.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WorkflowTypeThirdRadio.Location = New System.Drawing.Point(47, 76)
        Me.WorkflowTypeThirdRadio.Name = Strings2.ªМ
        Me.WorkflowTypeThirdRadio.Size = New System.Drawing.Size(161, 17)
        Me.WorkflowTypeThirdRadio.TabIndex = 4
        Me.WorkflowTypeThirdRadio.TabStop = True
        Me.WorkflowTypeThirdRadio.Text = Strings2.ªН
        Me.WorkflowTypeThirdRadio.UseVisualStyleBackColor = True
        '
        'WorkflowTypeSecondRadio
        '
        Me.WorkflowTypeSecondRadio.AutoSize = True
        Me.WorkflowTypeSecondRadio.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WorkflowTypeSecondRadio.Location = New System.Drawing.Point(47, 53)
        Me.WorkflowTypeSecondRadio.Name = Strings2.ªО
        Me.WorkflowTypeSecondRadio.Size = New System.Drawing.Size(290, 17)
        Me.WorkflowTypeSecondRadio.TabIndex = 3
        Me.WorkflowTypeSecondRadio.Text = Strings2.ªП
        Me.WorkflowTypeSecondRadio.UseVisualStyleBackColor = True
        '
        'WorkflowTypeFirstRadio
        '
        Me.WorkflowTypeFirstRadio.AutoSize = True
        Me.WorkflowTypeFirstRadio.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WorkflowTypeFirstRadio.Location = New System.Drawing.Point(47, 30)
        Me.WorkflowTypeFirstRadio.Name = Strings2.ªР
        Me.WorkflowTypeFirstRadio.Size = New System.Drawing.Size(302, 17)
        Me.WorkflowTypeFirstRadio.TabIndex = 2
        Me.WorkflowTypeFirstRadio.Text = Strings2.ªС
        Me.WorkflowTypeFirstRadio.UseVisualStyleBackColor = True
        '
        'WebPageGroup
        '
        Me.WebPageGroup.Controls.Add(Me.MasterPageCheck)
        Me.WebPageGroup.Controls.Add(Me.HomePageCheck)
        Me.WebPageGroup.Controls.Add(Me.ThemeCheck)
        Me.WebPageGroup.Location = New System.Drawing.Point(3, 3)
        Me.WebPageGroup.Name = Strings2.ªТ
        Me.WebPageGroup.Size = New System.Drawing.Size(306, 122)
        Me.WebPageGroup.TabIndex = 30
        Me.WebPageGroup.TabStop = False
        Me.WebPageGroup.Text = Strings2.ªУ
        '
        'AlertsGroup
        '
        Me.AlertsGroup.Controls.Add(Me.ExportAlertsCheck)
        Me.AlertsGroup.Controls.Add(Me.AlertsPanel)
        Me.AlertsGroup.Location = New System.Drawing.Point(315, 3)
        Me.AlertsGroup.Name = Strings2.ªФ
        Me.AlertsGroup.Size = New System.Drawing.Size(379, 122)
        Me.AlertsGroup.TabIndex = 31
        Me.AlertsGroup.TabStop = False
        Me.AlertsGroup.Text = Strings2.ªЧ
        '
        'WebPartsGroup
        '
        Me.WebPartsGroup.Controls.Add(Me.WebPartsCheck)
        Me.WebPartsGroup.Controls.Add(Me.WebPartsPanel)
        Me.WebPartsGroup.Location = New System.Drawing.Point(3, 131)
        Me.WebPartsGroup.Name = Strings2.ªЦ
        Me.WebPartsGroup.Size = New System.Drawing.Size(306, 255)
        Me.WebPartsGroup.TabIndex = 32
        Me.WebPartsGroup.TabStop = False
        Me.WebPartsGroup.Text = Strings2.jpk
        '
        'WorkflowsGroup
        '
        Me.WorkflowsGroup.Controls.Add(Me.WorkflowsCheck)
        Me.WorkflowsGroup.Controls.Add(Me.WorkflowsPanel)
        Me.WorkflowsGroup.Location = New System.Drawing.Point(315, 131)
        Me.WorkflowsGroup.Name = Strings2.ªШ
        Me.WorkflowsGroup.Size = New System.Drawing.Size(379, 255)
        Me.WorkflowsGroup.TabIndex = 33
        Me.WorkflowsGroup.TabStop = False
        Me.WorkflowsGroup.Text = Strings2.ªЩ
        '
        'SharePointOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WorkflowsGroup)
        Me.Controls.Add(Me.WebPartsGroup)
        Me.Controls.Add(Me.AlertsGroup)
        Me.Controls.Add(Me.WebPageGroup)
        Me.myFieldName = Strings2.ªЪ
        Me.Name = Strings2.ªλ
        Me.Size = New System.Drawing.Size(697, 388)
        Me.Title = Strings2.ªЫ
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WebPartsPanel.ResumeLayout(False)
        Me.WebPartsPanel.PerformLayout()
        Me.AlertsPanel.ResumeLayout(False)
        Me.AlertsPanel.PerformLayout()
        Me.WorkflowsPanel.ResumeLayout(False)
        Me.WorkflowsPanel.PerformLayout()
        Me.WorkflowConflictPanel.ResumeLayout(False)
        Me.WorkflowConflictPanel.PerformLayout()
        Me.WebPageGroup.ResumeLayout(False)
        Me.WebPageGroup.PerformLayout()
        Me.AlertsGroup.ResumeLayout(False)
        Me.AlertsGroup.PerformLayout()
        Me.WebPartsGroup.ResumeLayout(False)
        Me.WebPartsGroup.PerformLayout()
        Me.WorkflowsGroup.ResumeLayout(False)
        Me.WorkflowsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebPartsPanel As System.Windows.Forms.Panel
    Friend WithEvents WebPartsLabel As System.Windows.Forms.Label
    Friend WithEvents ListViewWebpartsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PageWebpartsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LandingPageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ReplaceWebpartsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FormWebpartsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents KeepWebpartsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SkipWebpartsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WebPartActionLabel As System.Windows.Forms.Label
    Friend WithEvents MasterPageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents HomePageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ThemeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ExportAlertsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AlertsPanel As System.Windows.Forms.Panel
    Friend WithEvents AlertsReplaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AlertsSkipRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AlertsKeepRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AlertsLabel As System.Windows.Forms.Label
    Friend WithEvents WebPartsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents WorkflowsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents WorkflowsPanel As System.Windows.Forms.Panel
    Friend WithEvents WorkflowConflictPanel As System.Windows.Forms.Panel
    Friend WithEvents KeepWorkflowsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceWorkflowsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WorkflowConflictLabel As System.Windows.Forms.Label
    Friend WithEvents WorkflowTypeLabel As System.Windows.Forms.Label
    Friend WithEvents WorkflowTypeThirdRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WorkflowTypeSecondRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WorkflowTypeFirstRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WebPageGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AlertsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WebPartsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WorkflowsGroup As System.Windows.Forms.GroupBox

End Class
End Namespace
