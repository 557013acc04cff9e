Namespace App.Export.Ui
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class CheckInOptionsPage
		Inherits WizardFramework.WizardPageBase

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
            Me.OverwriteRadio = New System.Windows.Forms.RadioButton
            Me.KeepExistingRadio = New System.Windows.Forms.RadioButton
            Me.MergeExistingRadio = New System.Windows.Forms.RadioButton
            Me.HeaderLabel = New System.Windows.Forms.Label
            Me.MainPanel = New System.Windows.Forms.Panel
            Me.CheckedOutPanel = New System.Windows.Forms.Panel
            Me.CheckedOutSkipRadio = New System.Windows.Forms.RadioButton
            Me.CheckedOutLabel = New System.Windows.Forms.Label
            Me.CheckedOutCheckInRadio = New System.Windows.Forms.RadioButton
            Me.CheckedOutUndoRadio = New System.Windows.Forms.RadioButton
            Me.AskExistingRadio = New System.Windows.Forms.RadioButton
            Me.CheckInPanel = New System.Windows.Forms.Panel
            Me.CommentTextBox = New System.Windows.Forms.TextBox
            Me.CommentLabel = New System.Windows.Forms.Label
            Me.BrowseButton = New System.Windows.Forms.Button
            Me.CustomCommentRadio = New System.Windows.Forms.RadioButton
            Me.LookupColumnComboBox = New System.Windows.Forms.ComboBox
            Me.EmptyCommentRadio = New System.Windows.Forms.RadioButton
            Me.ColumnCommentRadio = New System.Windows.Forms.RadioButton
            Me.ClearCommentRadio = New System.Windows.Forms.RadioButton
            Me.MainPanel.SuspendLayout()
            Me.CheckedOutPanel.SuspendLayout()
            Me.CheckInPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'OverwriteRadio
            '
            Me.OverwriteRadio.AutoSize = True
            Me.OverwriteRadio.Checked = True
            Me.OverwriteRadio.Location = New System.Drawing.Point(56, 29)
            Me.OverwriteRadio.Name = "OverwriteRadio"
            Me.OverwriteRadio.Size = New System.Drawing.Size(157, 17)
            Me.OverwriteRadio.TabIndex = 1
            Me.OverwriteRadio.TabStop = True
            Me.OverwriteRadio.Text = "Append as a new version"
            Me.OverwriteRadio.UseVisualStyleBackColor = True
            '
            'KeepExistingRadio
            '
            Me.KeepExistingRadio.AutoSize = True
            Me.KeepExistingRadio.Location = New System.Drawing.Point(359, 29)
            Me.KeepExistingRadio.Name = "KeepExistingRadio"
            Me.KeepExistingRadio.Size = New System.Drawing.Size(124, 17)
            Me.KeepExistingRadio.TabIndex = 2
            Me.KeepExistingRadio.Text = "Replace the existing"
            Me.KeepExistingRadio.UseVisualStyleBackColor = True
            '
            'MergeExistingRadio
            '
            Me.MergeExistingRadio.AutoSize = True
            Me.MergeExistingRadio.Location = New System.Drawing.Point(359, 61)
            Me.MergeExistingRadio.Name = "MergeExistingRadio"
            Me.MergeExistingRadio.Size = New System.Drawing.Size(118, 17)
            Me.MergeExistingRadio.TabIndex = 3
            Me.MergeExistingRadio.Text = "Skip the current file"
            Me.MergeExistingRadio.UseVisualStyleBackColor = True
            '
            'HeaderLabel
            '
            Me.HeaderLabel.AutoSize = True
            Me.HeaderLabel.Location = New System.Drawing.Point(9, 3)
            Me.HeaderLabel.Name = "HeaderLabel"
            Me.HeaderLabel.Size = New System.Drawing.Size(327, 13)
            Me.HeaderLabel.TabIndex = 0
            Me.HeaderLabel.Text = "If a file with the same name already exists in the destination:"
            '
            'MainPanel
            '
            Me.MainPanel.Controls.Add(Me.CheckedOutPanel)
            Me.MainPanel.Controls.Add(Me.AskExistingRadio)
            Me.MainPanel.Controls.Add(Me.CheckInPanel)
            Me.MainPanel.Controls.Add(Me.HeaderLabel)
            Me.MainPanel.Controls.Add(Me.MergeExistingRadio)
            Me.MainPanel.Controls.Add(Me.KeepExistingRadio)
            Me.MainPanel.Controls.Add(Me.OverwriteRadio)
            Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MainPanel.Location = New System.Drawing.Point(0, 0)
            Me.MainPanel.Name = "MainPanel"
            Me.MainPanel.Size = New System.Drawing.Size(694, 335)
            Me.MainPanel.TabIndex = 0
            '
            'CheckedOutPanel
            '
            Me.CheckedOutPanel.Controls.Add(Me.CheckedOutSkipRadio)
            Me.CheckedOutPanel.Controls.Add(Me.CheckedOutLabel)
            Me.CheckedOutPanel.Controls.Add(Me.CheckedOutCheckInRadio)
            Me.CheckedOutPanel.Controls.Add(Me.CheckedOutUndoRadio)
            Me.CheckedOutPanel.Location = New System.Drawing.Point(66, 87)
            Me.CheckedOutPanel.Name = "CheckedOutPanel"
            Me.CheckedOutPanel.Size = New System.Drawing.Size(487, 59)
            Me.CheckedOutPanel.TabIndex = 85
            '
            'CheckedOutSkipRadio
            '
            Me.CheckedOutSkipRadio.AutoSize = True
            Me.CheckedOutSkipRadio.Location = New System.Drawing.Point(293, 26)
            Me.CheckedOutSkipRadio.Name = "CheckedOutSkipRadio"
            Me.CheckedOutSkipRadio.Size = New System.Drawing.Size(181, 17)
            Me.CheckedOutSkipRadio.TabIndex = 5
            Me.CheckedOutSkipRadio.Text = "Discard the previous version"
            Me.CheckedOutSkipRadio.UseVisualStyleBackColor = True
            '
            'CheckedOutLabel
            '
            Me.CheckedOutLabel.AutoSize = True
            Me.CheckedOutLabel.Location = New System.Drawing.Point(6, 3)
            Me.CheckedOutLabel.Name = "CheckedOutLabel"
            Me.CheckedOutLabel.Size = New System.Drawing.Size(296, 13)
            Me.CheckedOutLabel.TabIndex = 84
            Me.CheckedOutLabel.Text = "If another user has checked out the destination file:"
            '
            'CheckedOutCheckInRadio
            '
            Me.CheckedOutCheckInRadio.AutoSize = True
            Me.CheckedOutCheckInRadio.Checked = True
            Me.CheckedOutCheckInRadio.Location = New System.Drawing.Point(53, 26)
            Me.CheckedOutCheckInRadio.Name = "CheckedOutCheckInRadio"
            Me.CheckedOutCheckInRadio.Size = New System.Drawing.Size(79, 17)
            Me.CheckedOutCheckInRadio.TabIndex = 3
            Me.CheckedOutCheckInRadio.TabStop = True
            Me.CheckedOutCheckInRadio.Text = "Leave it out"
            Me.CheckedOutCheckInRadio.UseVisualStyleBackColor = True
            '
            'CheckedOutUndoRadio
            '
            Me.CheckedOutUndoRadio.AutoSize = True
            Me.CheckedOutUndoRadio.Location = New System.Drawing.Point(152, 26)
            Me.CheckedOutUndoRadio.Name = "CheckedOutUndoRadio"
            Me.CheckedOutUndoRadio.Size = New System.Drawing.Size(126, 17)
            Me.CheckedOutUndoRadio.TabIndex = 4
            Me.CheckedOutUndoRadio.Text = "Check it back in"
            Me.CheckedOutUndoRadio.UseVisualStyleBackColor = True
            '
            'AskExistingRadio
            '
            Me.AskExistingRadio.AutoSize = True
            Me.AskExistingRadio.Location = New System.Drawing.Point(56, 61)
            Me.AskExistingRadio.Name = "AskExistingRadio"
            Me.AskExistingRadio.Size = New System.Drawing.Size(263, 17)
            Me.AskExistingRadio.TabIndex = 83
            Me.AskExistingRadio.Text = "Create new versions of the folder single media file"
            Me.AskExistingRadio.UseVisualStyleBackColor = True
            '
            'CheckInPanel
            '
            Me.CheckInPanel.Controls.Add(Me.CommentTextBox)
            Me.CheckInPanel.Controls.Add(Me.CommentLabel)
            Me.CheckInPanel.Controls.Add(Me.BrowseButton)
            Me.CheckInPanel.Controls.Add(Me.CustomCommentRadio)
            Me.CheckInPanel.Controls.Add(Me.LookupColumnComboBox)
            Me.CheckInPanel.Controls.Add(Me.EmptyCommentRadio)
            Me.CheckInPanel.Controls.Add(Me.ColumnCommentRadio)
            Me.CheckInPanel.Controls.Add(Me.ClearCommentRadio)
            Me.CheckInPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.CheckInPanel.Location = New System.Drawing.Point(0, 152)
            Me.CheckInPanel.Name = "CheckInPanel"
            Me.CheckInPanel.Size = New System.Drawing.Size(694, 183)
            Me.CheckInPanel.TabIndex = 81
            '
            'CommentTextBox
            '
            Me.CommentTextBox.Enabled = False
            Me.CommentTextBox.Location = New System.Drawing.Point(266, 94)
            Me.CommentTextBox.Name = "CommentTextBox"
            Me.CommentTextBox.Size = New System.Drawing.Size(287, 20)
            Me.CommentTextBox.TabIndex = 81
            Me.CommentTextBox.Text = "Add metadata file to custom comments"
            '
            'CommentLabel
            '
            Me.CommentLabel.AutoSize = True
            Me.CommentLabel.Location = New System.Drawing.Point(9, 8)
            Me.CommentLabel.Name = "CommentLabel"
            Me.CommentLabel.Size = New System.Drawing.Size(121, 13)
            Me.CommentLabel.TabIndex = 82
            Me.CommentLabel.Text = "Check-in Comment:"
            '
            'BrowseButton
            '
            Me.BrowseButton.Enabled = False
            Me.BrowseButton.Location = New System.Drawing.Point(556, 93)
            Me.BrowseButton.Name = "BrowseButton"
            Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
            Me.BrowseButton.TabIndex = 82
            Me.BrowseButton.Text = "..."
            Me.BrowseButton.UseVisualStyleBackColor = True
            '
            'CustomCommentRadio
            '
            Me.CustomCommentRadio.AutoSize = True
            Me.CustomCommentRadio.Location = New System.Drawing.Point(56, 94)
            Me.CustomCommentRadio.Name = "CustomCommentRadio"
            Me.CustomCommentRadio.Size = New System.Drawing.Size(186, 17)
            Me.CustomCommentRadio.TabIndex = 80
            Me.CustomCommentRadio.TabStop = True
            Me.CustomCommentRadio.Text = "Specified as Custom Macros"
            Me.CustomCommentRadio.UseVisualStyleBackColor = True
            '
            'LookupColumnComboBox
            '
            Me.LookupColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.LookupColumnComboBox.Enabled = False
            Me.LookupColumnComboBox.FormattingEnabled = True
            Me.LookupColumnComboBox.Location = New System.Drawing.Point(266, 62)
            Me.LookupColumnComboBox.Name = "LookupColumnComboBox"
            Me.LookupColumnComboBox.Size = New System.Drawing.Size(287, 21)
            Me.LookupColumnComboBox.TabIndex = 78
            '
            'EmptyCommentRadio
            '
            Me.EmptyCommentRadio.AutoSize = True
            Me.EmptyCommentRadio.Checked = True
            Me.EmptyCommentRadio.Location = New System.Drawing.Point(56, 33)
            Me.EmptyCommentRadio.Name = "EmptyCommentRadio"
            Me.EmptyCommentRadio.Size = New System.Drawing.Size(171, 17)
            Me.EmptyCommentRadio.TabIndex = 70
            Me.EmptyCommentRadio.TabStop = True
            Me.EmptyCommentRadio.Text = "Specified as a custom string"
            Me.EmptyCommentRadio.UseVisualStyleBackColor = True
            '
            'ColumnCommentRadio
            '
            Me.ColumnCommentRadio.AutoSize = True
            Me.ColumnCommentRadio.Location = New System.Drawing.Point(56, 63)
            Me.ColumnCommentRadio.Name = "ColumnCommentRadio"
            Me.ColumnCommentRadio.Size = New System.Drawing.Size(183, 17)
            Me.ColumnCommentRadio.TabIndex = 71
            Me.ColumnCommentRadio.Text = "Specified in the metadata file as"
            Me.ColumnCommentRadio.UseVisualStyleBackColor = True
            '
            'ClearCommentRadio
            '
            Me.ClearCommentRadio.AutoSize = True
            Me.ClearCommentRadio.Location = New System.Drawing.Point(56, 123)
            Me.ClearCommentRadio.Name = "ClearCommentRadio"
            Me.ClearCommentRadio.Size = New System.Drawing.Size(193, 17)
            Me.ClearCommentRadio.TabIndex = 69
            Me.ClearCommentRadio.Text = "Default Check-in Comment Value"
            Me.ClearCommentRadio.UseVisualStyleBackColor = True
            '
            'CheckInOptionsPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.MainPanel)
            Me.Footer = "Additional information:"
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "CheckInOptionsPage"
            Me.Size = New System.Drawing.Size(694, 335)
            Me.Title = "Versioning and Check-in/Check-out Settings"
            Me.MainPanel.ResumeLayout(False)
            Me.MainPanel.PerformLayout()
            Me.CheckedOutPanel.ResumeLayout(False)
            Me.CheckedOutPanel.PerformLayout()
            Me.CheckInPanel.ResumeLayout(False)
            Me.CheckInPanel.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents OverwriteRadio As System.Windows.Forms.RadioButton
		Friend WithEvents KeepExistingRadio As System.Windows.Forms.RadioButton
		Friend WithEvents MergeExistingRadio As System.Windows.Forms.RadioButton
		Friend WithEvents HeaderLabel As System.Windows.Forms.Label
		Friend WithEvents MainPanel As System.Windows.Forms.Panel
        Friend WithEvents CommentLabel As System.Windows.Forms.Label
        Friend WithEvents CheckInPanel As System.Windows.Forms.Panel
        Friend WithEvents LookupColumnComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents EmptyCommentRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ColumnCommentRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ClearCommentRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CommentTextBox As System.Windows.Forms.TextBox
        Friend WithEvents BrowseButton As System.Windows.Forms.Button
        Friend WithEvents CustomCommentRadio As System.Windows.Forms.RadioButton
        Friend WithEvents AskExistingRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CheckedOutPanel As System.Windows.Forms.Panel
        Friend WithEvents CheckedOutSkipRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CheckedOutLabel As System.Windows.Forms.Label
        Friend WithEvents CheckedOutCheckInRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CheckedOutUndoRadio As System.Windows.Forms.RadioButton
    End Class
End Namespace
