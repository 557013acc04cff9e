Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointSettingsForm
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
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.SourcePortLabel = New System.Windows.Forms.Label()
        Me.SourceServerLabel = New System.Windows.Forms.Label()
        Me.SourcePortTextBox = New System.Windows.Forms.TextBox()
        Me.SourceServerTextBox = New System.Windows.Forms.TextBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SourceHeadingLabel = New System.Windows.Forms.Label()
        Me.TargetHeadingLabel = New System.Windows.Forms.Label()
        Me.TargetServerTextBox = New System.Windows.Forms.TextBox()
        Me.TargetPortTextBox = New System.Windows.Forms.TextBox()
        Me.TargetServerLabel = New System.Windows.Forms.Label()
        Me.TargetPortLabel = New System.Windows.Forms.Label()
        Me.SourceLink = New System.Windows.Forms.LinkLabel()
        Me.TargetLink = New System.Windows.Forms.LinkLabel()
        Me.TopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.SystemColors.Window
        Me.TopPanel.Controls.Add(Me.BannerLabel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = ExportWizard.Strings2.GetTopPanelName()
        Me.TopPanel.Size = New System.Drawing.Size(328, 64)
        Me.TopPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 7)
        Me.BannerLabel.Name = ExportWizard.Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(310, 55)
        Me.BannerLabel.TabIndex = 1
        Me.BannerLabel.Text = ExportWizard.Strings2.GetBannerText()
        '
        'SourcePortLabel
        '
        Me.SourcePortLabel.AutoSize = True
        Me.SourcePortLabel.Location = New System.Drawing.Point(6, 134)
        Me.SourcePortLabel.Name = ExportWizard.Strings2.GetUrlLabelName()
        Me.SourcePortLabel.Size = New System.Drawing.Size(29, 13)
        Me.SourcePortLabel.TabIndex = 1
        Me.SourcePortLabel.Text = ExportWizard.Strings2.GetPortLabelText()
        '
        'SourceServerLabel
        '
        Me.SourceServerLabel.AutoSize = True
        Me.SourceServerLabel.Location = New System.Drawing.Point(6, 108)
        Me.SourceServerLabel.Name = ExportWizard.Strings2.GetSourceServerLabelName()
        Me.SourceServerLabel.Size = New System.Drawing.Size(72, 13)
        Me.SourceServerLabel.TabIndex = 2
        Me.SourceServerLabel.Text = ExportWizard.Strings2.GetServerLabelText()
        '
        'SourcePortTextBox
        '
        Me.SourcePortTextBox.Location = New System.Drawing.Point(90, 131)
        Me.SourcePortTextBox.Name = ExportWizard.Strings2.GetSourcePortTextBoxName()
        Me.SourcePortTextBox.Size = New System.Drawing.Size(222, 20)
        Me.SourcePortTextBox.TabIndex = 2
        '
        'SourceServerTextBox
        '
        Me.SourceServerTextBox.Location = New System.Drawing.Point(90, 105)
        Me.SourceServerTextBox.Name = ExportWizard.Strings2.GetSourceServerTextBoxName()
        Me.SourceServerTextBox.Size = New System.Drawing.Size(222, 20)
        Me.SourceServerTextBox.TabIndex = 1
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(186, 317)
        Me.SaveButton.Name = ExportWizard.Strings2.GetSaveButtonName()
        Me.SaveButton.Size = New System.Drawing.Size(62, 27)
        Me.SaveButton.TabIndex = 3
        Me.SaveButton.Text = ExportWizard.Strings2.GetSaveButtonText()
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(254, 317)
        Me.CancelButton.Name = ExportWizard.Strings2.GetCancelButtonName()
        Me.CancelButton.Size = New System.Drawing.Size(62, 27)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = ExportWizard.Strings2.GetCancelButtonText()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SourceHeadingLabel
        '
        Me.SourceHeadingLabel.AutoSize = True
        Me.SourceHeadingLabel.Font = New System.Drawing.Font(ExportWizard.Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceHeadingLabel.Location = New System.Drawing.Point(6, 77)
        Me.SourceHeadingLabel.Name = ExportWizard.Strings2.GetSourceHeadingLabelName()
        Me.SourceHeadingLabel.Size = New System.Drawing.Size(88, 13)
        Me.SourceHeadingLabel.TabIndex = 8
        Me.SourceHeadingLabel.Text = ExportWizard.Strings2.GetSourceHeadingText()
        '
        'TargetHeadingLabel
        '
        Me.TargetHeadingLabel.AutoSize = True
        Me.TargetHeadingLabel.Font = New System.Drawing.Font(ExportWizard.Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetHeadingLabel.Location = New System.Drawing.Point(6, 194)
        Me.TargetHeadingLabel.Name = ExportWizard.Strings2.GetTargetHeadingLabelName()
        Me.TargetHeadingLabel.Size = New System.Drawing.Size(85, 13)
        Me.TargetHeadingLabel.TabIndex = 13
        Me.TargetHeadingLabel.Text = ExportWizard.Strings2.GetTargetHeadingText()
        '
        'TargetServerTextBox
        '
        Me.TargetServerTextBox.Location = New System.Drawing.Point(90, 222)
        Me.TargetServerTextBox.Name = ExportWizard.Strings2.GetTargetServerTextBoxName()
        Me.TargetServerTextBox.Size = New System.Drawing.Size(222, 20)
        Me.TargetServerTextBox.TabIndex = 9
        '
        'TargetPortTextBox
        '
        Me.TargetPortTextBox.Location = New System.Drawing.Point(90, 248)
        Me.TargetPortTextBox.Name = ExportWizard.Strings2.GetTargetPortTextBoxName()
        Me.TargetPortTextBox.Size = New System.Drawing.Size(222, 20)
        Me.TargetPortTextBox.TabIndex = 11
        '
        'TargetServerLabel
        '
        Me.TargetServerLabel.AutoSize = True
        Me.TargetServerLabel.Location = New System.Drawing.Point(6, 225)
        Me.TargetServerLabel.Name = ExportWizard.Strings2.GetTargetServerLabelName()
        Me.TargetServerLabel.Size = New System.Drawing.Size(72, 13)
        Me.TargetServerLabel.TabIndex = 12
        Me.TargetServerLabel.Text = ExportWizard.Strings2.GetServerLabelText()
        '
        'TargetPortLabel
        '
        Me.TargetPortLabel.AutoSize = True
        Me.TargetPortLabel.Location = New System.Drawing.Point(6, 251)
        Me.TargetPortLabel.Name = ExportWizard.Strings2.GetTargetPortLabelName()
        Me.TargetPortLabel.Size = New System.Drawing.Size(29, 13)
        Me.TargetPortLabel.TabIndex = 10
        Me.TargetPortLabel.Text = ExportWizard.Strings2.GetPortLabelText()
        '
        'SourceLink
        '
        Me.SourceLink.AutoSize = True
        Me.SourceLink.Location = New System.Drawing.Point(218, 154)
        Me.SourceLink.Name = ExportWizard.Strings2.GetSourceLinkName()
        Me.SourceLink.Size = New System.Drawing.Size(94, 13)
        Me.SourceLink.TabIndex = 14
        Me.SourceLink.TabStop = True
        Me.SourceLink.Text = ExportWizard.Strings2.GetConnectLinkText()
        '
        'TargetLink
        '
        Me.TargetLink.AutoSize = True
        Me.TargetLink.Location = New System.Drawing.Point(222, 271)
        Me.TargetLink.Name = ExportWizard.Strings2.GetTargetLinkName()
        Me.TargetLink.Size = New System.Drawing.Size(94, 13)
        Me.TargetLink.TabIndex = 15
        Me.TargetLink.TabStop = True
        Me.TargetLink.Text = ExportWizard.Strings2.GetConnectLinkText()
        '
        'SharePointSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 352)
        Me.Controls.Add(Me.TargetLink)
        Me.Controls.Add(Me.SourceLink)
        Me.Controls.Add(Me.TargetHeadingLabel)
        Me.Controls.Add(Me.TargetServerTextBox)
        Me.Controls.Add(Me.TargetPortTextBox)
        Me.Controls.Add(Me.TargetServerLabel)
        Me.Controls.Add(Me.TargetPortLabel)
        Me.Controls.Add(Me.SourceHeadingLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.SourceServerTextBox)
        Me.Controls.Add(Me.SourcePortTextBox)
        Me.Controls.Add(Me.SourceServerLabel)
        Me.Controls.Add(Me.SourcePortLabel)
        Me.Controls.Add(Me.TopPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ExportWizard.Strings2.GetFormName()
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ExportWizard.Strings2.GetFormTitle()
        Me.TopPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePortLabel As System.Windows.Forms.Label
    Friend WithEvents SourceServerLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents SourceHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents TargetHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents TargetServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TargetPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TargetServerLabel As System.Windows.Forms.Label
    Friend WithEvents TargetPortLabel As System.Windows.Forms.Label
    Friend WithEvents SourceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents TargetLink As System.Windows.Forms.LinkLabel
End Class
End Namespace
