Namespace TaskWizards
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
            'CLEAN UP 
            Dim temporaryfont As Font = If(disposing, Me.Font, Nothing)
            If temporaryfont IsNot Nothing Then
                Me.Font = Nothing
                If temporaryfont IsNot Me.Font Then temporaryfont.Dispose()
                temporaryfont = Nothing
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
        Me.BannerSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.BannerDescriptionLabel = New System.Windows.Forms.Label()
        Me.BannerTitleLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.TaskLogo2 = New System.Windows.Forms.PictureBox()
        Me.HelpLink = New System.Windows.Forms.LinkLabel()
        Me.TaskCancelButton = New System.Windows.Forms.Button()
        Me.FinishButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.NavigationPanel = New System.Windows.Forms.Panel()
        Me.BannerPanel.SuspendLayout()
        CType(Me.TaskLogo2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerSeperatorGroupBox
        '
        Me.BannerSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerSeperatorGroupBox.Location = New System.Drawing.Point(0, 60)
        Me.BannerSeperatorGroupBox.Name = "BannerSeperatorGroupBox"
        Me.BannerSeperatorGroupBox.Size = New System.Drawing.Size(709, 3)
        Me.BannerSeperatorGroupBox.TabIndex = 2
        Me.BannerSeperatorGroupBox.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 63)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(709, 399)
        Me.ContainerPanel.TabIndex = 9
        '
        'BannerDescriptionLabel
        '
        Me.BannerDescriptionLabel.Location = New System.Drawing.Point(21, 27)
        Me.BannerDescriptionLabel.Name = "BannerDescriptionLabel"
        Me.BannerDescriptionLabel.Size = New System.Drawing.Size(594, 29)
        Me.BannerDescriptionLabel.TabIndex = 1
        Me.BannerDescriptionLabel.Text = "Configure publishing options"
        '
        'BannerTitleLabel
        '
        Me.BannerTitleLabel.AutoSize = True
        Me.BannerTitleLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerTitleLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerTitleLabel.Name = "BannerTitleLabel"
        Me.BannerTitleLabel.Size = New System.Drawing.Size(220, 17)
        Me.BannerTitleLabel.TabIndex = 0
        Me.BannerTitleLabel.Text = "Welcome to Publishing Wizard."
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.TaskLogo2)
        Me.BannerPanel.Controls.Add(Me.BannerSeperatorGroupBox)
        Me.BannerPanel.Controls.Add(Me.BannerDescriptionLabel)
        Me.BannerPanel.Controls.Add(Me.BannerTitleLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(709, 63)
        Me.BannerPanel.TabIndex = 8
        '
        'TaskLogo
        '
        Me.TaskLogo2.Image = My.Resources.Resources.LibraryToLibrary
        Me.TaskLogo2.Location = New System.Drawing.Point(651, 8)
        Me.TaskLogo2.Name = "TaskLogo"
        Me.TaskLogo2.Size = New System.Drawing.Size(46, 46)
        Me.TaskLogo2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TaskLogo2.TabIndex = 4
        Me.TaskLogo2.TabStop = False
        '
        'linkLblHelp
        '
        Me.HelpLink.AutoSize = True
        Me.HelpLink.Location = New System.Drawing.Point(6, 14)
        Me.HelpLink.Name = "linkLblHelp"
        Me.HelpLink.Size = New System.Drawing.Size(28, 13)
        Me.HelpLink.TabIndex = 6
        Me.HelpLink.TabStop = True
        Me.HelpLink.Text = "Help"
        '
        'TaskCancelButton
        '
        Me.TaskCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TaskCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.TaskCancelButton.Location = New System.Drawing.Point(622, 9)
        Me.TaskCancelButton.Name = "TaskCancelButton"
        Me.TaskCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.TaskCancelButton.TabIndex = 4
        Me.TaskCancelButton.Text = "Cancel"
        Me.TaskCancelButton.UseVisualStyleBackColor = True
        '
        'FinishButton
        '
        Me.FinishButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FinishButton.Enabled = False
        Me.FinishButton.Location = New System.Drawing.Point(543, 9)
        Me.FinishButton.Name = "FinishButton"
        Me.FinishButton.Size = New System.Drawing.Size(75, 23)
        Me.FinishButton.TabIndex = 3
        Me.FinishButton.Text = "Finish"
        Me.FinishButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Location = New System.Drawing.Point(464, 9)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(75, 23)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = "Next >"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(709, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.Enabled = False
        Me.BackButton.Location = New System.Drawing.Point(389, 9)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(75, 23)
        Me.BackButton.TabIndex = 1
        Me.BackButton.Text = "< Back"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NavigationPanel
        '
        Me.NavigationPanel.Controls.Add(Me.HelpLink)
        Me.NavigationPanel.Controls.Add(Me.TaskCancelButton)
        Me.NavigationPanel.Controls.Add(Me.FinishButton)
        Me.NavigationPanel.Controls.Add(Me.NextButton)
        Me.NavigationPanel.Controls.Add(Me.BackButton)
        Me.NavigationPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavigationPanel.Location = New System.Drawing.Point(0, 462)
        Me.NavigationPanel.Name = "NavigationPanel"
        Me.NavigationPanel.Size = New System.Drawing.Size(709, 40)
        Me.NavigationPanel.TabIndex = 10
        '
        'WorkspaceExtractor
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.TaskCancelButton
        Me.ClientSize = New System.Drawing.Size(709, 502)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.NavigationPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WorkspaceExtractor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish To SharePoint"
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.TaskLogo2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationPanel.ResumeLayout(False)
        Me.NavigationPanel.PerformLayout()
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
    Friend WithEvents TaskLogo2 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
End Class
End Namespace
