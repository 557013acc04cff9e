Namespace Pelvera.Windows.Application.Schedule
Partial Class SchedulePasswordDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchedulePasswordDialog))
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
        resources.ApplyResources(Me.cmdCancel, My.Resources.cmdCancel)
        Me.cmdCancel.Name = My.Resources.cmdCancel
        '
        'cmdOk
        '
        resources.ApplyResources(Me.cmdOk, My.Resources.cmdOk)
        Me.cmdOk.Name = My.Resources.cmdOk
        '
        'txtConfirmPassword
        '
        resources.ApplyResources(Me.txtConfirmPassword, My.Resources.txtConfirmPassword)
        Me.txtConfirmPassword.Name = My.Resources.txtConfirmPassword
        Me.txtConfirmPassword.UseSystemPasswordChar = True
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, My.Resources.txtPassword)
        Me.txtPassword.Name = My.Resources.txtPassword
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblConfirmPassword
        '
        resources.ApplyResources(Me.lblConfirmPassword, My.Resources.lblConfirmPassword)
        Me.lblConfirmPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblConfirmPassword.Name = My.Resources.lblConfirmPassword
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, My.Resources.lblPassword)
        Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPassword.Name = My.Resources.lblPassword
        '
        'SchedulePasswordDialog
        '
        Me.AcceptButton = Me.cmdOk
        resources.ApplyResources(Me, My.Resources.FormResourceKey)
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtConfirmPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblConfirmPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = My.Resources.SchedulePasswordDialog
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
