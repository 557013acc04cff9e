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
            If Not Me.Navigator Is Nothing Then
                Me.Navigator.Dispose()
                Me.Navigator = Nothing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskWizardForm))
        Me.BannerSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.BannerDescriptionLabel = New System.Windows.Forms.Label()
        Me.BannerTitleLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.TaskLogo = New System.Windows.Forms.PictureBox()
        Me.TaskCancelButton = New System.Windows.Forms.Button()
        Me.FinishButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.NavigationPanel = New System.Windows.Forms.Panel()
        Me.BannerPanel.SuspendLayout()
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerSeperatorGroupBox
        '
        Me.BannerSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerSeperatorGroupBox.Location = New System.Drawing.Point(0, 79)
        Me.BannerSeperatorGroupBox.Name = App.Strings.StringTable.GetTableText407()
        Me.BannerSeperatorGroupBox.Size = New System.Drawing.Size(669, 3)
        Me.BannerSeperatorGroupBox.TabIndex = 2
        Me.BannerSeperatorGroupBox.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 82)
        Me.ContainerPanel.Name = App.Strings.StringTable.DecodeAt109512Len28()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(669, 405)
        Me.ContainerPanel.TabIndex = 9
        '
        'BannerDescriptionLabel
        '
        Me.BannerDescriptionLabel.Location = New System.Drawing.Point(21, 27)
        Me.BannerDescriptionLabel.Name = App.Strings.StringTable.EncodedText29()
        Me.BannerDescriptionLabel.Size = New System.Drawing.Size(532, 49)
        Me.BannerDescriptionLabel.TabIndex = 1
        Me.BannerDescriptionLabel.Text = App.Strings.StringTable.EncodedText30()
        '
        'BannerTitleLabel
        '
        Me.BannerTitleLabel.AutoSize = True
        Me.BannerTitleLabel.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerTitleLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerTitleLabel.Name = App.Strings.StringTable.BannerTitleLabelName()
        Me.BannerTitleLabel.Size = New System.Drawing.Size(232, 17)
        Me.BannerTitleLabel.TabIndex = 0
        Me.BannerTitleLabel.Text = App.Strings.StringTable.DecodeString301()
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
        Me.BannerPanel.Name = App.Strings.StringTable.DecodeAt118934Len22()
        Me.BannerPanel.Size = New System.Drawing.Size(669, 82)
        Me.BannerPanel.TabIndex = 8
        '
        'TaskLogo
        '
        Me.TaskLogo.Image = CType(resources.GetObject(App.Strings.StringTable.EncodedText31()), System.Drawing.Image)
        Me.TaskLogo.Location = New System.Drawing.Point(611, 12)
        Me.TaskLogo.Name = App.Strings.StringTable.EncodedText32()
        Me.TaskLogo.Size = New System.Drawing.Size(46, 46)
        Me.TaskLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TaskLogo.TabIndex = 4
        Me.TaskLogo.TabStop = False
        '
        'TaskCancelButton
        '
        Me.TaskCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TaskCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.TaskCancelButton.Location = New System.Drawing.Point(582, 9)
        Me.TaskCancelButton.Name = App.Strings.StringTable.EncodedText33()
        Me.TaskCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.TaskCancelButton.TabIndex = 4
        Me.TaskCancelButton.Text = App.Strings.StringTable.DecodeAt42184Len14()
        Me.TaskCancelButton.UseVisualStyleBackColor = True
        '
        'FinishButton
        '
        Me.FinishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FinishButton.Enabled = False
        Me.FinishButton.Location = New System.Drawing.Point(503, 9)
        Me.FinishButton.Name = App.Strings.StringTable.EncodedText34()
        Me.FinishButton.Size = New System.Drawing.Size(75, 23)
        Me.FinishButton.TabIndex = 3
        Me.FinishButton.Text = App.Strings.StringTable.EncodedText35()
        Me.FinishButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Location = New System.Drawing.Point(424, 9)
        Me.NextButton.Name = App.Strings.StringTable.DecodeAt25680Len20()
        Me.NextButton.Size = New System.Drawing.Size(75, 23)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = App.Strings.StringTable.EncodedText36()
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeperatorGroupBox.Name = App.Strings.StringTable.NavigatorSeparatorName()
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(669, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.Enabled = False
        Me.BackButton.Location = New System.Drawing.Point(346, 9)
        Me.BackButton.Name = App.Strings.StringTable.DecodeAt23998Len20()
        Me.BackButton.Size = New System.Drawing.Size(75, 23)
        Me.BackButton.TabIndex = 1
        Me.BackButton.Text = App.Strings.StringTable.EncodedText37()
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
        Me.NavigationPanel.Location = New System.Drawing.Point(0, 487)
        Me.NavigationPanel.Name = App.Strings.StringTable.EncodedText38()
        Me.NavigationPanel.Size = New System.Drawing.Size(669, 40)
        Me.NavigationPanel.TabIndex = 10
        '
        'TaskWizardForm
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.TaskCancelButton
        Me.ClientSize = New System.Drawing.Size(669, 527)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.NavigationPanel)
        Me.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = App.Strings.StringTable.EncodedText25()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = App.Strings.StringTable.WizardCaption()
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.TaskLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents ContainerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerDescriptionLabel As System.Windows.Forms.Label
    Private WithEvents BannerTitleLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents TaskCancelButton As System.Windows.Forms.Button
    Private WithEvents FinishButton As System.Windows.Forms.Button
    Private WithEvents NextButton As System.Windows.Forms.Button
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents BackButton As System.Windows.Forms.Button
    Private WithEvents NavigationPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Navigator As WizardViews.FormViewBase
End Class
End Namespace
