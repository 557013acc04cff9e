Namespace Pelvera.Office.Application.Schedule

  Partial Class SchedulePasswordDialog

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Destructors "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        If Not (Me.components Is Nothing) Then
          Me.components.Dispose()
        End If
      End If

      MyBase.Dispose(disposing)
    End Sub

#End Region


    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.cmdCancel = New System.Windows.Forms.Button
      Me.cmdOk = New System.Windows.Forms.Button
      Me.txtConfirmPassword = New System.Windows.Forms.TextBox
      Me.txtPassword = New System.Windows.Forms.TextBox
      Me.lblConfirmPassword = New System.Windows.Forms.Label
      Me.lblPassword = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'cmdCancel
      '
      Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdCancel.Location = New System.Drawing.Point(248, 72)
      Me.cmdCancel.Name = "cmdCancel"
      Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
      Me.cmdCancel.TabIndex = 11
      Me.cmdCancel.Text = " &Cancel"
      '
      'cmdOk
      '
      Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdOk.Location = New System.Drawing.Point(164, 72)
      Me.cmdOk.Name = "cmdOk"
      Me.cmdOk.Size = New System.Drawing.Size(75, 23)
      Me.cmdOk.TabIndex = 10
      Me.cmdOk.Text = "&OK"
      '
      'txtConfirmPassword
      '
      Me.txtConfirmPassword.Location = New System.Drawing.Point(117, 40)
      Me.txtConfirmPassword.Name = "txtConfirmPassword"
      Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
      Me.txtConfirmPassword.Size = New System.Drawing.Size(206, 21)
      Me.txtConfirmPassword.TabIndex = 9
      Me.txtConfirmPassword.UseSystemPasswordChar = True
      '
      'txtPassword
      '
      Me.txtPassword.Location = New System.Drawing.Point(117, 12)
      Me.txtPassword.Name = "txtPassword"
      Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
      Me.txtPassword.Size = New System.Drawing.Size(206, 21)
      Me.txtPassword.TabIndex = 8
      Me.txtPassword.UseSystemPasswordChar = True
      '
      'lblConfirmPassword
      '
      Me.lblConfirmPassword.AutoSize = True
      Me.lblConfirmPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.lblConfirmPassword.Location = New System.Drawing.Point(13, 44)
      Me.lblConfirmPassword.Name = "lblConfirmPassword"
      Me.lblConfirmPassword.Size = New System.Drawing.Size(97, 13)
      Me.lblConfirmPassword.TabIndex = 7
      Me.lblConfirmPassword.Text = "Confirm Password:"
      '
      'lblPassword
      '
      Me.lblPassword.AutoSize = True
      Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.lblPassword.Location = New System.Drawing.Point(14, 16)
      Me.lblPassword.Name = "lblPassword"
      Me.lblPassword.Size = New System.Drawing.Size(57, 13)
      Me.lblPassword.TabIndex = 6
      Me.lblPassword.Text = "Password:"
      '
      'SchedulePasswordDialog
      '
      Me.AcceptButton = Me.cmdOk
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
      Me.CancelButton = Me.cmdCancel
      Me.ClientSize = New System.Drawing.Size(336, 104)
      Me.Controls.Add(Me.cmdCancel)
      Me.Controls.Add(Me.cmdOk)
      Me.Controls.Add(Me.txtConfirmPassword)
      Me.Controls.Add(Me.txtPassword)
      Me.Controls.Add(Me.lblConfirmPassword)
      Me.Controls.Add(Me.lblPassword)
      Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "SchedulePasswordDialog"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Set Password"
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

#End Region

  End Class

End Namespace
