Imports ExportWizard

Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldValueDialog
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
        Dim Label1 As System.Windows.Forms.Label
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.ValueTextBox = New System.Windows.Forms.TextBox
        Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(12, 25)
        Label1.Name = Strings2.GetFieldLabelName()
        Label1.Size = New System.Drawing.Size(63, 13)
        Label1.TabIndex = 1
        Label1.Text = Strings2.GetFieldLabelText()
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(81, 22)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = Strings2.GetFieldComboName()
        Me.FieldCombo.Size = New System.Drawing.Size(167, 21)
        Me.FieldCombo.TabIndex = 2
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(12, 50)
        Me.ValueLabel.Name = Strings2.GetValueLabelName()
        Me.ValueLabel.Size = New System.Drawing.Size(37, 13)
        Me.ValueLabel.TabIndex = 6
        Me.ValueLabel.Text = Strings2.GetValueLabelText()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(173, 74)
        Me.OkButton.Name = Strings2.GetOkButtonName()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 11
        Me.OkButton.Text = Strings2.GetOkButtonText()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(81, 47)
        Me.ValueTextBox.Name = Strings2.GetValueTextBoxName()
        Me.ValueTextBox.Size = New System.Drawing.Size(167, 21)
        Me.ValueTextBox.TabIndex = 12
        '
        'FieldValueDialog
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 103)
        Me.Controls.Add(Me.ValueTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ValueLabel)
        Me.Controls.Add(Me.FieldCombo)
        Me.Controls.Add(Label1)
        Me.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.GetFieldValueDialogName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Strings2.GetFieldValueDialogTitle()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
