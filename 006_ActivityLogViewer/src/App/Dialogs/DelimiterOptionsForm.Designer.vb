Namespace App.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DelimiterOptionsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DelimiterOptionsForm))
        Me.PromptLabel = New System.Windows.Forms.Label
        Me.DelimiterTextBox = New System.Windows.Forms.TextBox
        Me.HintLabel = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.CommaRadioButton = New System.Windows.Forms.RadioButton
        Me.TabRadioButton = New System.Windows.Forms.RadioButton
        Me.OthersRadioButton = New System.Windows.Forms.RadioButton
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PromptLabel
        '
        Me.PromptLabel.Location = New System.Drawing.Point(12, 57)
        Me.PromptLabel.Name = "Label1"
        Me.PromptLabel.Size = New System.Drawing.Size(259, 23)
        Me.PromptLabel.TabIndex = 0
        Me.PromptLabel.Text = "Column delimiter:"
        '
        'DelimiterTextBox
        '
        Me.DelimiterTextBox.Location = New System.Drawing.Point(110, 128)
        Me.DelimiterTextBox.MaxLength = 1
        Me.DelimiterTextBox.Name = "DelimiterTextBox"
        Me.DelimiterTextBox.Size = New System.Drawing.Size(100, 21)
        Me.DelimiterTextBox.TabIndex = 4
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(12, 163)
        Me.HintLabel.Name = "Label2"
        Me.HintLabel.Size = New System.Drawing.Size(413, 61)
        Me.HintLabel.TabIndex = 6
        Me.HintLabel.Text = resources.GetString("Label2.Text")
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 227)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(437, 36)
        Me.ActionPanel.TabIndex = 20
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(437, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(355, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(275, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(437, 44)
        Me.BannerPanel.TabIndex = 21
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(419, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Please provide the column delimiter for the input file."
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(437, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'CommaRadioButton
        '
        Me.CommaRadioButton.AutoSize = True
        Me.CommaRadioButton.Checked = True
        Me.CommaRadioButton.Location = New System.Drawing.Point(46, 83)
        Me.CommaRadioButton.Name = "CommaRadioButton"
        Me.CommaRadioButton.Size = New System.Drawing.Size(60, 17)
        Me.CommaRadioButton.TabIndex = 1
        Me.CommaRadioButton.TabStop = True
        Me.CommaRadioButton.Text = "Comma"
        Me.CommaRadioButton.UseVisualStyleBackColor = True
        '
        'TabRadioButton
        '
        Me.TabRadioButton.AutoSize = True
        Me.TabRadioButton.Location = New System.Drawing.Point(46, 106)
        Me.TabRadioButton.Name = "TabRadioButton"
        Me.TabRadioButton.Size = New System.Drawing.Size(43, 17)
        Me.TabRadioButton.TabIndex = 2
        Me.TabRadioButton.Text = "Tab"
        Me.TabRadioButton.UseVisualStyleBackColor = True
        '
        'OthersRadioButton
        '
        Me.OthersRadioButton.AutoSize = True
        Me.OthersRadioButton.Location = New System.Drawing.Point(46, 129)
        Me.OthersRadioButton.Name = "OthersRadioButton"
        Me.OthersRadioButton.Size = New System.Drawing.Size(58, 17)
        Me.OthersRadioButton.TabIndex = 3
        Me.OthersRadioButton.Text = "Others"
        Me.OthersRadioButton.UseVisualStyleBackColor = True
        '
        'DelimiterOptionsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(437, 263)
        Me.Controls.Add(Me.OthersRadioButton)
        Me.Controls.Add(Me.TabRadioButton)
        Me.Controls.Add(Me.CommaRadioButton)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.DelimiterTextBox)
        Me.Controls.Add(Me.PromptLabel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "r"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delimiter"
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents DelimiterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents CommaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TabRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OthersRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
