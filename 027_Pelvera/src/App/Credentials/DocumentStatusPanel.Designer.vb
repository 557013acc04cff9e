Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class DocumentStatusPanel
    Inherits ReportData.WizardPageBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PendingRadio = New System.Windows.Forms.RadioButton()
        Me.ApprovedRadio = New System.Windows.Forms.RadioButton()
        Me.ObsoleteRadio = New System.Windows.Forms.RadioButton()
        Me.DraftRadio = New System.Windows.Forms.RadioButton()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.MacroTextBox = New System.Windows.Forms.TextBox()
        Me.MacroButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PendingRadio
        '
        Me.PendingRadio.AutoSize = True
        Me.PendingRadio.Location = New System.Drawing.Point(229, 15)
        Me.PendingRadio.Name = "PendingRadio"
        Me.PendingRadio.Size = New System.Drawing.Size(223, 17)
        Me.PendingRadio.TabIndex = 22
        Me.PendingRadio.Text = "Set Document To Checked Out By Document"
        Me.PendingRadio.UseVisualStyleBackColor = True
        Me.PendingRadio.Visible = False
        '
        'ApprovedRadio
        '
        Me.ApprovedRadio.AutoSize = True
        Me.ApprovedRadio.Checked = True
        Me.ApprovedRadio.Location = New System.Drawing.Point(16, 15)
        Me.ApprovedRadio.Name = "ApprovedRadio"
        Me.ApprovedRadio.Size = New System.Drawing.Size(135, 17)
        Me.ApprovedRadio.TabIndex = 21
        Me.ApprovedRadio.TabStop = True
        Me.ApprovedRadio.Text = "Set Document To Final"
        Me.ApprovedRadio.UseVisualStyleBackColor = True
        '
        'ObsoleteRadio
        '
        Me.ObsoleteRadio.AutoSize = True
        Me.ObsoleteRadio.Location = New System.Drawing.Point(229, 38)
        Me.ObsoleteRadio.Name = "ObsoleteRadio"
        Me.ObsoleteRadio.Size = New System.Drawing.Size(186, 17)
        Me.ObsoleteRadio.TabIndex = 19
        Me.ObsoleteRadio.Text = "Set Document To Approved"
        Me.ObsoleteRadio.UseVisualStyleBackColor = True
        Me.ObsoleteRadio.Visible = False
        '
        'DraftRadio
        '
        Me.DraftRadio.AutoSize = True
        Me.DraftRadio.Location = New System.Drawing.Point(16, 38)
        Me.DraftRadio.Name = "DraftRadio"
        Me.DraftRadio.Size = New System.Drawing.Size(143, 17)
        Me.DraftRadio.TabIndex = 20
        Me.DraftRadio.Text = "Set Document To Draft"
        Me.DraftRadio.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(13, 76)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(139, 13)
        Me.StatusLabel.TabIndex = 23
        Me.StatusLabel.Text = "Set Document Status As"
        '
        'MacroTextBox
        '
        Me.MacroTextBox.Location = New System.Drawing.Point(154, 71)
        Me.MacroTextBox.Name = "MacroTextBox"
        Me.MacroTextBox.Size = New System.Drawing.Size(312, 21)
        Me.MacroTextBox.TabIndex = 24
        Me.MacroTextBox.Text = "Document Status"
        '
        'MacroButton
        '
        Me.MacroButton.Location = New System.Drawing.Point(472, 71)
        Me.MacroButton.Name = "MacroButton"
        Me.MacroButton.Size = New System.Drawing.Size(27, 23)
        Me.MacroButton.TabIndex = 25
        Me.MacroButton.Text = ".."
        Me.MacroButton.UseVisualStyleBackColor = True
        '
        'DocumentStatusPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MacroButton)
        Me.Controls.Add(Me.MacroTextBox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.PendingRadio)
        Me.Controls.Add(Me.ApprovedRadio)
        Me.Controls.Add(Me.ObsoleteRadio)
        Me.Controls.Add(Me.DraftRadio)
        Me.HelpPage = "Set_status_of_a_file_using_macro_in_SharePoint"
        Me.Name = "DocumentStatusPanel"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Set Status"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PendingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ApprovedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ObsoleteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DraftRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents MacroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MacroButton As System.Windows.Forms.Button
End Class
End Namespace
