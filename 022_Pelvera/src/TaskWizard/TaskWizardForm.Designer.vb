Namespace TaskWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskWizardForm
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
        Me.NextButton = New System.Windows.Forms.Button
        Me.FinishButton = New System.Windows.Forms.Button
        Me.TaskLogo = New System.Windows.Forms.PictureBox
        Me.BackButton = New System.Windows.Forms.Button
        Me.NavigationPanel = New System.Windows.Forms.Panel
        Me.TaskCancelButton = New System.Windows.Forms.Button
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.BannerSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.BannerDescriptionLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerTitleLabel = New System.Windows.Forms.Label
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Location = New System.Drawing.Point(399, 9)
        Me.NextButton.Name = Global.AllListUpdatingWizard.ResourceStrings.caa()
        Me.NextButton.Size = New System.Drawing.Size(75, 23)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = Global.AllListUpdatingWizard.ResourceStrings.drz()
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'FinishButton
        '
        Me.FinishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FinishButton.Enabled = False
        Me.FinishButton.Location = New System.Drawing.Point(478, 9)
        Me.FinishButton.Name = Global.AllListUpdatingWizard.ResourceStrings.cab()
        Me.FinishButton.Size = New System.Drawing.Size(75, 23)
        Me.FinishButton.TabIndex = 1
        Me.FinishButton.Text = Global.AllListUpdatingWizard.ResourceStrings.cac()
        Me.FinishButton.UseVisualStyleBackColor = True
        '
        'TaskLogo
        '
        Me.TaskLogo.Image = Global.My.Resources.Resources.BasicMode
        Me.TaskLogo.Location = New System.Drawing.Point(584, 12)
        Me.TaskLogo.Name = Global.AllListUpdatingWizard.ResourceStrings.cad()
        Me.TaskLogo.Size = New System.Drawing.Size(48, 48)
        Me.TaskLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TaskLogo.TabIndex = 4
        Me.TaskLogo.TabStop = False
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.Enabled = False
        Me.BackButton.Location = New System.Drawing.Point(324, 9)
        Me.BackButton.Name = Global.AllListUpdatingWizard.ResourceStrings.cae()
        Me.BackButton.Size = New System.Drawing.Size(75, 23)
        Me.BackButton.TabIndex = 3
        Me.BackButton.Text = Global.AllListUpdatingWizard.ResourceStrings.caf()
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NavigationPanel
        '
        Me.NavigationPanel.Controls.Add(Me.TaskCancelButton)
        Me.NavigationPanel.Controls.Add(Me.FinishButton)
        Me.NavigationPanel.Controls.Add(Me.NextButton)
        Me.NavigationPanel.Controls.Add(Me.BackButton)
        Me.NavigationPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavigationPanel.Location = New System.Drawing.Point(0, 388)
        Me.NavigationPanel.Name = Global.AllListUpdatingWizard.ResourceStrings.cag()
        Me.NavigationPanel.Size = New System.Drawing.Size(644, 40)
        Me.NavigationPanel.TabIndex = 13
        '
        'TaskCancelButton
        '
        Me.TaskCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TaskCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.TaskCancelButton.Location = New System.Drawing.Point(557, 9)
        Me.TaskCancelButton.Name = Global.AllListUpdatingWizard.ResourceStrings.cah()
        Me.TaskCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.TaskCancelButton.TabIndex = 4
        Me.TaskCancelButton.Text = Global.AllListUpdatingWizard.ResourceStrings.cai()
        Me.TaskCancelButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeperatorGroupBox.Name = Global.AllListUpdatingWizard.ResourceStrings.bjn()
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(644, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 69)
        Me.ContainerPanel.Name = Global.AllListUpdatingWizard.ResourceStrings.caj()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(644, 319)
        Me.ContainerPanel.TabIndex = 12
        '
        'BannerSeperatorGroupBox
        '
        Me.BannerSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerSeperatorGroupBox.Location = New System.Drawing.Point(0, 66)
        Me.BannerSeperatorGroupBox.Name = Global.AllListUpdatingWizard.ResourceStrings.cak()
        Me.BannerSeperatorGroupBox.Size = New System.Drawing.Size(644, 3)
        Me.BannerSeperatorGroupBox.TabIndex = 2
        Me.BannerSeperatorGroupBox.TabStop = False
        '
        'BannerDescriptionLabel
        '
        Me.BannerDescriptionLabel.Location = New System.Drawing.Point(21, 27)
        Me.BannerDescriptionLabel.Name = Global.AllListUpdatingWizard.ResourceStrings.cal()
        Me.BannerDescriptionLabel.Size = New System.Drawing.Size(532, 33)
        Me.BannerDescriptionLabel.TabIndex = 1
        Me.BannerDescriptionLabel.Text = Global.AllListUpdatingWizard.ResourceStrings.cam()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.TaskLogo)
        Me.BannerPanel.Controls.Add(Me.BannerSeperatorGroupBox)
        Me.BannerPanel.Controls.Add(Me.BannerDescriptionLabel)
        Me.BannerPanel.Controls.Add(Me.BannerTitleLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Global.AllListUpdatingWizard.ResourceStrings.can()
        Me.BannerPanel.Size = New System.Drawing.Size(644, 69)
        Me.BannerPanel.TabIndex = 11
        '
        'BannerTitleLabel
        '
        Me.BannerTitleLabel.AutoSize = True
        Me.BannerTitleLabel.Font = New System.Drawing.Font(Global.AllListUpdatingWizard.ResourceStrings.Л(), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerTitleLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerTitleLabel.Name = Global.AllListUpdatingWizard.ResourceStrings.cao()
        Me.BannerTitleLabel.Size = New System.Drawing.Size(232, 17)
        Me.BannerTitleLabel.TabIndex = 0
        Me.BannerTitleLabel.Text = Global.AllListUpdatingWizard.ResourceStrings.bdg()
        '
        'TaskWizardForm
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.TaskCancelButton
        Me.ClientSize = New System.Drawing.Size(644, 428)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.NavigationPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font(Global.AllListUpdatingWizard.ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.AllListUpdatingWizard.ResourceStrings.cap()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.AllListUpdatingWizard.ResourceStrings.σ()
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents NextButton As System.Windows.Forms.Button
    Private WithEvents FinishButton As System.Windows.Forms.Button
    Friend WithEvents TaskLogo As System.Windows.Forms.PictureBox
    Private WithEvents BackButton As System.Windows.Forms.Button
    Private WithEvents NavigationPanel As System.Windows.Forms.Panel
    Private WithEvents TaskCancelButton As System.Windows.Forms.Button
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents ContainerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents BannerDescriptionLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerTitleLabel As System.Windows.Forms.Label
End Class
End Namespace
