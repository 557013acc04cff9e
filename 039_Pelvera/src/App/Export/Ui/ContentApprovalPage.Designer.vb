Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContentApprovalPage

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents BrowseDialog As System.Windows.Forms.FolderBrowserDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BrowseDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderGroupPanel = New System.Windows.Forms.Panel
        Me.FolderStatusLabel = New System.Windows.Forms.Label
        Me.FolderCommentLabel = New System.Windows.Forms.Label
        Me.FolderColumnPanel = New System.Windows.Forms.Panel
        Me.FolderColumnComboBox = New System.Windows.Forms.ComboBox
        Me.FolderCommentTextBox = New System.Windows.Forms.TextBox
        Me.FolderCustomRadio = New System.Windows.Forms.RadioButton
        Me.FolderNoneRadio = New System.Windows.Forms.RadioButton
        Me.FolderValuePanel = New System.Windows.Forms.Panel
        Me.FolderStatusComboBox = New System.Windows.Forms.ComboBox
        Me.FolderApprovalColumnComboBox = New System.Windows.Forms.ComboBox
        Me.FolderApprovalCommentTextBox = New System.Windows.Forms.TextBox
        Me.FolderModeComboBox = New System.Windows.Forms.ComboBox
        Me.FolderHeadingLabel = New System.Windows.Forms.Label
        Me.FileGroupPanel = New System.Windows.Forms.Panel
        Me.FileStatusLabel = New System.Windows.Forms.Label
        Me.FileCommentLabel = New System.Windows.Forms.Label
        Me.FileColumnPanel = New System.Windows.Forms.Panel
        Me.FileColumnComboBox = New System.Windows.Forms.ComboBox
        Me.FileCommentTextBox = New System.Windows.Forms.TextBox
        Me.FileValuePanel = New System.Windows.Forms.Panel
        Me.FileStatusComboBox = New System.Windows.Forms.ComboBox
        Me.FileApprovalColumnComboBox = New System.Windows.Forms.ComboBox
        Me.FileApprovalCommentTextBox = New System.Windows.Forms.TextBox
        Me.FileCustomRadio = New System.Windows.Forms.RadioButton
        Me.FileNoneRadio = New System.Windows.Forms.RadioButton
        Me.FileHeadingLabel = New System.Windows.Forms.Label
        Me.FileModeComboBox = New System.Windows.Forms.ComboBox
        Me.FolderGroupPanel.SuspendLayout()
        Me.FolderColumnPanel.SuspendLayout()
        Me.FolderValuePanel.SuspendLayout()
        Me.FileGroupPanel.SuspendLayout()
        Me.FileColumnPanel.SuspendLayout()
        Me.FileValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderGroupPanel
        '
        Me.FolderGroupPanel.Controls.Add(Me.FolderStatusLabel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCommentLabel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderColumnPanel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderCustomRadio)
        Me.FolderGroupPanel.Controls.Add(Me.FolderNoneRadio)
        Me.FolderGroupPanel.Controls.Add(Me.FolderValuePanel)
        Me.FolderGroupPanel.Controls.Add(Me.FolderModeComboBox)
        Me.FolderGroupPanel.Controls.Add(Me.FolderHeadingLabel)
        Me.FolderGroupPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderGroupPanel.Name = "FolderGroupPanel"
        Me.FolderGroupPanel.Size = New System.Drawing.Size(624, 114)
        Me.FolderGroupPanel.TabIndex = 0
        '
        'FolderStatusLabel
        '
        Me.FolderStatusLabel.Location = New System.Drawing.Point(46, 85)
        Me.FolderStatusLabel.Name = "FolderStatusLabel"
        Me.FolderStatusLabel.Size = New System.Drawing.Size(87, 18)
        Me.FolderStatusLabel.TabIndex = 4
        Me.FolderStatusLabel.Text = "<data file>"
        Me.FolderStatusLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCommentLabel
        '
        Me.FolderCommentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderCommentLabel.Location = New System.Drawing.Point(302, 85)
        Me.FolderCommentLabel.Name = "FolderCommentLabel"
        Me.FolderCommentLabel.Size = New System.Drawing.Size(108, 13)
        Me.FolderCommentLabel.TabIndex = 6
        Me.FolderCommentLabel.Text = "Comment Column:"
        Me.FolderCommentLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderColumnPanel
        '
        Me.FolderColumnPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderColumnPanel.Controls.Add(Me.FolderColumnComboBox)
        Me.FolderColumnPanel.Controls.Add(Me.FolderCommentTextBox)
        Me.FolderColumnPanel.Enabled = False
        Me.FolderColumnPanel.Location = New System.Drawing.Point(414, 82)
        Me.FolderColumnPanel.Name = "FolderColumnPanel"
        Me.FolderColumnPanel.Size = New System.Drawing.Size(157, 21)
        Me.FolderColumnPanel.TabIndex = 7
        '
        'FolderColumnComboBox
        '
        Me.FolderColumnComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderColumnComboBox.FormattingEnabled = True
        Me.FolderColumnComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderColumnComboBox.Name = "FolderColumnComboBox"
        Me.FolderColumnComboBox.Size = New System.Drawing.Size(157, 21)
        Me.FolderColumnComboBox.TabIndex = 0
        '
        'FolderCommentTextBox
        '
        Me.FolderCommentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCommentTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderCommentTextBox.Name = "FolderCommentTextBox"
        Me.FolderCommentTextBox.Size = New System.Drawing.Size(157, 20)
        Me.FolderCommentTextBox.TabIndex = 1
        Me.FolderCommentTextBox.Visible = False
        '
        'FolderCustomRadio
        '
        Me.FolderCustomRadio.AutoSize = True
        Me.FolderCustomRadio.Location = New System.Drawing.Point(40, 51)
        Me.FolderCustomRadio.Name = "FolderCustomRadio"
        Me.FolderCustomRadio.Size = New System.Drawing.Size(276, 17)
        Me.FolderCustomRadio.TabIndex = 2
        Me.FolderCustomRadio.Text = "Choose the specified values for each file/folder:"
        Me.FolderCustomRadio.UseVisualStyleBackColor = True
        '
        'FolderNoneRadio
        '
        Me.FolderNoneRadio.AutoSize = True
        Me.FolderNoneRadio.Checked = True
        Me.FolderNoneRadio.Location = New System.Drawing.Point(40, 25)
        Me.FolderNoneRadio.Name = "FolderNoneRadio"
        Me.FolderNoneRadio.Size = New System.Drawing.Size(204, 17)
        Me.FolderNoneRadio.TabIndex = 1
        Me.FolderNoneRadio.TabStop = True
        Me.FolderNoneRadio.Text = "Don't set any value for content approval:"
        Me.FolderNoneRadio.UseVisualStyleBackColor = True
        '
        'FolderValuePanel
        '
        Me.FolderValuePanel.Controls.Add(Me.FolderStatusComboBox)
        Me.FolderValuePanel.Controls.Add(Me.FolderApprovalColumnComboBox)
        Me.FolderValuePanel.Controls.Add(Me.FolderApprovalCommentTextBox)
        Me.FolderValuePanel.Enabled = False
        Me.FolderValuePanel.Location = New System.Drawing.Point(136, 82)
        Me.FolderValuePanel.Name = "FolderValuePanel"
        Me.FolderValuePanel.Size = New System.Drawing.Size(134, 21)
        Me.FolderValuePanel.TabIndex = 5
        '
        'FolderStatusComboBox
        '
        Me.FolderStatusComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderStatusComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderStatusComboBox.FormattingEnabled = True
        Me.FolderStatusComboBox.Items.AddRange(New Object() {"Draft", "Pending", "Approved", "Rejected", "Scheduled"})
        Me.FolderStatusComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderStatusComboBox.Name = "FolderStatusComboBox"
        Me.FolderStatusComboBox.Size = New System.Drawing.Size(134, 21)
        Me.FolderStatusComboBox.TabIndex = 0
        '
        'FolderApprovalColumnComboBox
        '
        Me.FolderApprovalColumnComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderApprovalColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderApprovalColumnComboBox.FormattingEnabled = True
        Me.FolderApprovalColumnComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderApprovalColumnComboBox.Name = "FolderApprovalColumnComboBox"
        Me.FolderApprovalColumnComboBox.Size = New System.Drawing.Size(134, 21)
        Me.FolderApprovalColumnComboBox.TabIndex = 0
        '
        'FolderApprovalCommentTextBox
        '
        Me.FolderApprovalCommentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderApprovalCommentTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderApprovalCommentTextBox.Name = "FolderApprovalCommentTextBox"
        Me.FolderApprovalCommentTextBox.Size = New System.Drawing.Size(134, 20)
        Me.FolderApprovalCommentTextBox.TabIndex = 1
        Me.FolderApprovalCommentTextBox.Visible = False
        '
        'FolderModeComboBox
        '
        Me.FolderModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModeComboBox.Enabled = False
        Me.FolderModeComboBox.FormattingEnabled = True
        Me.FolderModeComboBox.Location = New System.Drawing.Point(326, 50)
        Me.FolderModeComboBox.Name = "FolderModeComboBox"
        Me.FolderModeComboBox.Size = New System.Drawing.Size(197, 21)
        Me.FolderModeComboBox.TabIndex = 3
        '
        'FolderHeadingLabel
        '
        Me.FolderHeadingLabel.AutoSize = True
        Me.FolderHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderHeadingLabel.Location = New System.Drawing.Point(3, 0)
        Me.FolderHeadingLabel.Name = "FolderHeadingLabel"
        Me.FolderHeadingLabel.Size = New System.Drawing.Size(184, 13)
        Me.FolderHeadingLabel.TabIndex = 0
        Me.FolderHeadingLabel.Text = "Available Content Approval Status"
        '
        'FileGroupPanel
        '
        Me.FileGroupPanel.Controls.Add(Me.FileStatusLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileCommentLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileColumnPanel)
        Me.FileGroupPanel.Controls.Add(Me.FileValuePanel)
        Me.FileGroupPanel.Controls.Add(Me.FileCustomRadio)
        Me.FileGroupPanel.Controls.Add(Me.FileNoneRadio)
        Me.FileGroupPanel.Controls.Add(Me.FileHeadingLabel)
        Me.FileGroupPanel.Controls.Add(Me.FileModeComboBox)
        Me.FileGroupPanel.Location = New System.Drawing.Point(3, 131)
        Me.FileGroupPanel.Name = "FileGroupPanel"
        Me.FileGroupPanel.Size = New System.Drawing.Size(624, 118)
        Me.FileGroupPanel.TabIndex = 1
        '
        'FileStatusLabel
        '
        Me.FileStatusLabel.Location = New System.Drawing.Point(46, 85)
        Me.FileStatusLabel.Name = "FileStatusLabel"
        Me.FileStatusLabel.Size = New System.Drawing.Size(87, 18)
        Me.FileStatusLabel.TabIndex = 4
        Me.FileStatusLabel.Text = "<data file>"
        Me.FileStatusLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileCommentLabel
        '
        Me.FileCommentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileCommentLabel.Location = New System.Drawing.Point(302, 85)
        Me.FileCommentLabel.Name = "FileCommentLabel"
        Me.FileCommentLabel.Size = New System.Drawing.Size(108, 18)
        Me.FileCommentLabel.TabIndex = 6
        Me.FileCommentLabel.Text = "Comment Column:"
        Me.FileCommentLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileColumnPanel
        '
        Me.FileColumnPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileColumnPanel.Controls.Add(Me.FileColumnComboBox)
        Me.FileColumnPanel.Controls.Add(Me.FileCommentTextBox)
        Me.FileColumnPanel.Enabled = False
        Me.FileColumnPanel.Location = New System.Drawing.Point(414, 82)
        Me.FileColumnPanel.Name = "FileColumnPanel"
        Me.FileColumnPanel.Size = New System.Drawing.Size(157, 21)
        Me.FileColumnPanel.TabIndex = 7
        '
        'FileColumnComboBox
        '
        Me.FileColumnComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileColumnComboBox.FormattingEnabled = True
        Me.FileColumnComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FileColumnComboBox.Name = "FileColumnComboBox"
        Me.FileColumnComboBox.Size = New System.Drawing.Size(157, 21)
        Me.FileColumnComboBox.TabIndex = 0
        '
        'FileCommentTextBox
        '
        Me.FileCommentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCommentTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileCommentTextBox.Name = "FileCommentTextBox"
        Me.FileCommentTextBox.Size = New System.Drawing.Size(157, 20)
        Me.FileCommentTextBox.TabIndex = 1
        Me.FileCommentTextBox.Visible = False
        '
        'FileValuePanel
        '
        Me.FileValuePanel.Controls.Add(Me.FileStatusComboBox)
        Me.FileValuePanel.Controls.Add(Me.FileApprovalColumnComboBox)
        Me.FileValuePanel.Controls.Add(Me.FileApprovalCommentTextBox)
        Me.FileValuePanel.Enabled = False
        Me.FileValuePanel.Location = New System.Drawing.Point(139, 82)
        Me.FileValuePanel.Name = "FileValuePanel"
        Me.FileValuePanel.Size = New System.Drawing.Size(134, 21)
        Me.FileValuePanel.TabIndex = 5
        '
        'FileStatusComboBox
        '
        Me.FileStatusComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileStatusComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileStatusComboBox.FormattingEnabled = True
        Me.FileStatusComboBox.Items.AddRange(New Object() {"Draft", "Pending", "Approved", "Rejected", "Scheduled"})
        Me.FileStatusComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FileStatusComboBox.Name = "FileStatusComboBox"
        Me.FileStatusComboBox.Size = New System.Drawing.Size(134, 21)
        Me.FileStatusComboBox.TabIndex = 0
        '
        'FileApprovalColumnComboBox
        '
        Me.FileApprovalColumnComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileApprovalColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileApprovalColumnComboBox.FormattingEnabled = True
        Me.FileApprovalColumnComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FileApprovalColumnComboBox.Name = "FileApprovalColumnComboBox"
        Me.FileApprovalColumnComboBox.Size = New System.Drawing.Size(134, 21)
        Me.FileApprovalColumnComboBox.TabIndex = 0
        '
        'FileApprovalCommentTextBox
        '
        Me.FileApprovalCommentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileApprovalCommentTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileApprovalCommentTextBox.Name = "FileApprovalCommentTextBox"
        Me.FileApprovalCommentTextBox.Size = New System.Drawing.Size(134, 20)
        Me.FileApprovalCommentTextBox.TabIndex = 1
        Me.FileApprovalCommentTextBox.Visible = False
        '
        'FileCustomRadio
        '
        Me.FileCustomRadio.AutoSize = True
        Me.FileCustomRadio.Location = New System.Drawing.Point(40, 52)
        Me.FileCustomRadio.Name = "FileCustomRadio"
        Me.FileCustomRadio.Size = New System.Drawing.Size(276, 17)
        Me.FileCustomRadio.TabIndex = 2
        Me.FileCustomRadio.Text = "Choose the specified values for each file/folder:"
        Me.FileCustomRadio.UseVisualStyleBackColor = True
        '
        'FileNoneRadio
        '
        Me.FileNoneRadio.AutoSize = True
        Me.FileNoneRadio.Checked = True
        Me.FileNoneRadio.Location = New System.Drawing.Point(40, 26)
        Me.FileNoneRadio.Name = "FileNoneRadio"
        Me.FileNoneRadio.Size = New System.Drawing.Size(204, 17)
        Me.FileNoneRadio.TabIndex = 1
        Me.FileNoneRadio.TabStop = True
        Me.FileNoneRadio.Text = "Don't set any value for content approval:"
        Me.FileNoneRadio.UseVisualStyleBackColor = True
        '
        'FileHeadingLabel
        '
        Me.FileHeadingLabel.AutoSize = True
        Me.FileHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileHeadingLabel.Location = New System.Drawing.Point(3, 0)
        Me.FileHeadingLabel.Name = "FileHeadingLabel"
        Me.FileHeadingLabel.Size = New System.Drawing.Size(208, 13)
        Me.FileHeadingLabel.TabIndex = 0
        Me.FileHeadingLabel.Text = "Available Content Approval Status"
        '
        'FileModeComboBox
        '
        Me.FileModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModeComboBox.Enabled = False
        Me.FileModeComboBox.FormattingEnabled = True
        Me.FileModeComboBox.Location = New System.Drawing.Point(326, 51)
        Me.FileModeComboBox.Name = "FileModeComboBox"
        Me.FileModeComboBox.Size = New System.Drawing.Size(197, 21)
        Me.FileModeComboBox.TabIndex = 3
        '
        'ContentApprovalPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FolderGroupPanel)
        Me.Controls.Add(Me.FileGroupPanel)
        Me.SetDescription(ResourceStrings.ContentApprovalDescription())
        Me.Name = "SharePointContentApprovalStatusView"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetTitle(ResourceStrings.ContentApprovalTitle())
        Me.FolderGroupPanel.ResumeLayout(False)
        Me.FolderGroupPanel.PerformLayout()
        Me.FolderColumnPanel.ResumeLayout(False)
        Me.FolderColumnPanel.PerformLayout()
        Me.FolderValuePanel.ResumeLayout(False)
        Me.FolderValuePanel.PerformLayout()
        Me.FileGroupPanel.ResumeLayout(False)
        Me.FileGroupPanel.PerformLayout()
        Me.FileColumnPanel.ResumeLayout(False)
        Me.FileColumnPanel.PerformLayout()
        Me.FileValuePanel.ResumeLayout(False)
        Me.FileValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderStatusLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCommentLabel As System.Windows.Forms.Label
    Friend WithEvents FolderColumnPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderCustomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderStatusComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderApprovalColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderApprovalCommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents FileGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents FileStatusLabel As System.Windows.Forms.Label
    Friend WithEvents FileCommentLabel As System.Windows.Forms.Label
    Friend WithEvents FileColumnPanel As System.Windows.Forms.Panel
    Friend WithEvents FileColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileCommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileStatusComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileApprovalColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileApprovalCommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileCustomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents FileModeComboBox As System.Windows.Forms.ComboBox

End Class
End Namespace
