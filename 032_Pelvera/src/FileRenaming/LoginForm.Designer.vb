Namespace FileRenaming
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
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
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.PasswordBox = New System.Windows.Forms.TextBox
        Me.UserNameBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.UseCredentialLabel = New System.Windows.Forms.Label
        Me.UseUserContextRadio = New System.Windows.Forms.RadioButton
        Me.DefaultUseLabel = New System.Windows.Forms.Label
        Me.CurrentUserContextRadio = New System.Windows.Forms.RadioButton
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 19)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Logon Info"
        '
        'txtPassword
        '
        Me.PasswordBox.Enabled = False
        Me.PasswordBox.Location = New System.Drawing.Point(108, 177)
        Me.PasswordBox.Name = "txtPassword"
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(244, 21)
        Me.PasswordBox.TabIndex = 38
        Me.PasswordBox.UseSystemPasswordChar = True
        '
        'txtUserName
        '
        Me.UserNameBox.Enabled = False
        Me.UserNameBox.Location = New System.Drawing.Point(108, 133)
        Me.UserNameBox.Name = "txtUserName"
        Me.UserNameBox.Size = New System.Drawing.Size(244, 21)
        Me.UserNameBox.TabIndex = 36
        '
        'lblPassword
        '
        Me.PasswordLabel.Enabled = False
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(42, 177)
        Me.PasswordLabel.Name = "lblPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 20)
        Me.PasswordLabel.TabIndex = 37
        Me.PasswordLabel.Text = "Password:"
        '
        'lblUserName
        '
        Me.UserNameLabel.Enabled = False
        Me.UserNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserNameLabel.Location = New System.Drawing.Point(42, 133)
        Me.UserNameLabel.Name = "lblUserName"
        Me.UserNameLabel.Size = New System.Drawing.Size(60, 20)
        Me.UserNameLabel.TabIndex = 35
        Me.UserNameLabel.Text = "User Name:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(282, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(364, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 24)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(364, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "Seperator"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(202, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.ExampleLabel)
        Me.DetailPanel.Controls.Add(Me.UseCredentialLabel)
        Me.DetailPanel.Controls.Add(Me.UseUserContextRadio)
        Me.DetailPanel.Controls.Add(Me.DefaultUseLabel)
        Me.DetailPanel.Controls.Add(Me.CurrentUserContextRadio)
        Me.DetailPanel.Controls.Add(Me.PasswordBox)
        Me.DetailPanel.Controls.Add(Me.UserNameBox)
        Me.DetailPanel.Controls.Add(Me.PasswordLabel)
        Me.DetailPanel.Controls.Add(Me.UserNameLabel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 28)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(364, 212)
        Me.DetailPanel.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Enabled = False
        Me.ExampleLabel.Location = New System.Drawing.Point(102, 157)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 43
        Me.ExampleLabel.Text = "Ex: MyDomain\UserName or UserName@DomainName"
        '
        'UseUserCredentialLabel
        '
        Me.UseCredentialLabel.Location = New System.Drawing.Point(27, 79)
        Me.UseCredentialLabel.Name = "UseUserCredentialLabel"
        Me.UseCredentialLabel.Size = New System.Drawing.Size(325, 39)
        Me.UseCredentialLabel.TabIndex = 42
        Me.UseCredentialLabel.Text = "Use the following credentials if you are connecting to the Windows NT/2000 domain" & _
            " other than the one you are currently logged into."
        '
        'optUseUserContext
        '
        Me.UseUserContextRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseUserContextRadio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseUserContextRadio.Location = New System.Drawing.Point(12, 58)
        Me.UseUserContextRadio.Name = "optUseUserContext"
        Me.UseUserContextRadio.Size = New System.Drawing.Size(371, 20)
        Me.UseUserContextRadio.TabIndex = 41
        Me.UseUserContextRadio.Text = "Use windows user account to connect to a server"
        '
        'DefaultUseCurrentlyLoggedLabel
        '
        Me.DefaultUseLabel.Location = New System.Drawing.Point(27, 32)
        Me.DefaultUseLabel.Name = "DefaultUseCurrentlyLoggedLabel"
        Me.DefaultUseLabel.Size = New System.Drawing.Size(385, 21)
        Me.DefaultUseLabel.TabIndex = 40
        Me.DefaultUseLabel.Text = "By default, use the credentials of the user you are currently logged into."
        '
        'optCurrentUserContext
        '
        Me.CurrentUserContextRadio.Checked = True
        Me.CurrentUserContextRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CurrentUserContextRadio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentUserContextRadio.Location = New System.Drawing.Point(12, 11)
        Me.CurrentUserContextRadio.Name = "optCurrentUserContext"
        Me.CurrentUserContextRadio.Size = New System.Drawing.Size(379, 20)
        Me.CurrentUserContextRadio.TabIndex = 39
        Me.CurrentUserContextRadio.TabStop = True
        Me.CurrentUserContextRadio.Text = "Use current user account to connect to a server"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(364, 28)
        Me.BannerPanel.TabIndex = 4
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 240)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(364, 36)
        Me.ActionPanel.TabIndex = 3
        '
        'LogOnForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(364, 276)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogOnForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connect to server"
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents UseUserContextRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultUseLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentUserContextRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UseCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
End Class
End Namespace
