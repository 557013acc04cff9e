Imports System.ComponentModel

Namespace App.Scheduling.UI
Partial Class PasswordDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    Friend WithEvents CancelButtonControl As System.Windows.Forms.Button
    Friend WithEvents OkButtonControl As System.Windows.Forms.Button
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabelControl As System.Windows.Forms.Label
    Friend WithEvents ConfirmPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmPasswordLabelControl As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CancelButtonControl = New System.Windows.Forms.Button
        Me.OkButtonControl = New System.Windows.Forms.Button
        Me.ConfirmPasswordBox = New System.Windows.Forms.TextBox
        Me.PasswordBox = New System.Windows.Forms.TextBox
        Me.ConfirmPasswordLabelControl = New System.Windows.Forms.Label
        Me.PasswordLabelControl = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CancelButtonControl
        '
        Me.CancelButtonControl.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonControl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelButtonControl.Location = New System.Drawing.Point(248, 72)
        Me.CancelButtonControl.Name = MacroDialogs.LocalizedText.Ϊ()
        Me.CancelButtonControl.Size = New System.Drawing.Size(75, 23)
        Me.CancelButtonControl.TabIndex = 11
        Me.CancelButtonControl.Text = MacroDialogs.LocalizedText.Ϋ()
        '
        'OkButtonControl
        '
        Me.OkButtonControl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OkButtonControl.Location = New System.Drawing.Point(164, 72)
        Me.OkButtonControl.Name = MacroDialogs.LocalizedText.ά()
        Me.OkButtonControl.Size = New System.Drawing.Size(75, 23)
        Me.OkButtonControl.TabIndex = 10
        Me.OkButtonControl.Text = MacroDialogs.LocalizedText.έ()
        '
        'ConfirmPasswordBox
        '
        Me.ConfirmPasswordBox.Location = New System.Drawing.Point(117, 40)
        Me.ConfirmPasswordBox.Name = MacroDialogs.LocalizedText.ή()
        Me.ConfirmPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ConfirmPasswordBox.Size = New System.Drawing.Size(206, 21)
        Me.ConfirmPasswordBox.TabIndex = 9
        Me.ConfirmPasswordBox.UseSystemPasswordChar = True
        '
        'PasswordBox
        '
        Me.PasswordBox.Location = New System.Drawing.Point(117, 12)
        Me.PasswordBox.Name = MacroDialogs.LocalizedText.ί()
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(206, 21)
        Me.PasswordBox.TabIndex = 8
        Me.PasswordBox.UseSystemPasswordChar = True
        '
        'ConfirmPasswordLabelControl
        '
        Me.ConfirmPasswordLabelControl.AutoSize = True
        Me.ConfirmPasswordLabelControl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConfirmPasswordLabelControl.Location = New System.Drawing.Point(13, 44)
        Me.ConfirmPasswordLabelControl.Name = MacroDialogs.LocalizedText.ΰ()
        Me.ConfirmPasswordLabelControl.Size = New System.Drawing.Size(97, 13)
        Me.ConfirmPasswordLabelControl.TabIndex = 7
        Me.ConfirmPasswordLabelControl.Text = MacroDialogs.LocalizedText.α()
        '
        'PasswordLabelControl
        '
        Me.PasswordLabelControl.AutoSize = True
        Me.PasswordLabelControl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabelControl.Location = New System.Drawing.Point(14, 16)
        Me.PasswordLabelControl.Name = MacroDialogs.LocalizedText.β()
        Me.PasswordLabelControl.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabelControl.TabIndex = 6
        Me.PasswordLabelControl.Text = MacroDialogs.LocalizedText.γ()
        '
        'PasswordDialog
        '
        Me.AcceptButton = Me.OkButtonControl
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.CancelButtonControl
        Me.ClientSize = New System.Drawing.Size(336, 104)
        Me.Controls.Add(Me.CancelButtonControl)
        Me.Controls.Add(Me.OkButtonControl)
        Me.Controls.Add(Me.ConfirmPasswordBox)
        Me.Controls.Add(Me.PasswordBox)
        Me.Controls.Add(Me.ConfirmPasswordLabelControl)
        Me.Controls.Add(Me.PasswordLabelControl)
        Me.Font = New System.Drawing.Font(MacroDialogs.LocalizedText.δ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = MacroDialogs.LocalizedText.ε()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = MacroDialogs.LocalizedText.ζ()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
