Namespace ExportTaskViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskSettingsForm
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
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.EditSelectedOption = New System.Windows.Forms.RadioButton
        Me.SelectionOption = New System.Windows.Forms.RadioButton
        Me.Separator = New System.Windows.Forms.GroupBox
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.OptionsGroup.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.EditSelectedOption)
        Me.OptionsGroup.Controls.Add(Me.SelectionOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 41)
        Me.OptionsGroup.Name = "GroupBox1"
        Me.OptionsGroup.Size = New System.Drawing.Size(292, 63)
        Me.OptionsGroup.TabIndex = 0
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Mode"
        '
        'EditSelectedOption
        '
        Me.EditSelectedOption.AutoSize = True
        Me.EditSelectedOption.Location = New System.Drawing.Point(6, 35)
        Me.EditSelectedOption.Name = "rdb_editselection"
        Me.EditSelectedOption.Size = New System.Drawing.Size(248, 17)
        Me.EditSelectedOption.TabIndex = 1
        Me.EditSelectedOption.TabStop = True
        Me.EditSelectedOption.Text = "Update all files after selected file in the last row."
        Me.EditSelectedOption.UseVisualStyleBackColor = True
        '
        'SelectionOption
        '
        Me.SelectionOption.AutoSize = True
        Me.SelectionOption.Location = New System.Drawing.Point(6, 15)
        Me.SelectionOption.Name = "rdb_editselect"
        Me.SelectionOption.Size = New System.Drawing.Size(234, 17)
        Me.SelectionOption.TabIndex = 0
        Me.SelectionOption.TabStop = True
        Me.SelectionOption.Text = "Update all files one by one in the last row."
        Me.SelectionOption.UseVisualStyleBackColor = True
        '
        'Separator
        '
        Me.Separator.Location = New System.Drawing.Point(0, 32)
        Me.Separator.Name = "GroupBox2"
        Me.Separator.Size = New System.Drawing.Size(400, 3)
        Me.Separator.TabIndex = 1
        Me.Separator.TabStop = False
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.TitleLabel)
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Panel1"
        Me.HeaderPanel.Size = New System.Drawing.Size(298, 30)
        Me.HeaderPanel.TabIndex = 2
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TitleLabel.Location = New System.Drawing.Point(3, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(295, 32)
        Me.TitleLabel.TabIndex = 94
        Me.TitleLabel.Text = "DocKIT will update the files which is in the selected row and all lower rows based" & _
            " on your mode selection."
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(223, 110)
        Me.OkButton.Name = "btn_Ok"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "&Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TaskSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 140)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.Separator)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Name = "BatchOperations"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BatchOperations"
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Separator As System.Windows.Forms.GroupBox
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents EditSelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectionOption As System.Windows.Forms.RadioButton
    Friend WithEvents OkButton As System.Windows.Forms.Button
End Class
End Namespace
