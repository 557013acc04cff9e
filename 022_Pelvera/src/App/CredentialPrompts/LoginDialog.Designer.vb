Namespace App.CredentialPrompts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginDialog
    Inherits System.Windows.Forms.Form


    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginDialog))
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.chkRememberMe = New System.Windows.Forms.CheckBox
        Me.ProfileBrowseButton = New System.Windows.Forms.Button
        Me.profileListCombo = New System.Windows.Forms.ComboBox
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.UseUserCredentialLabel = New System.Windows.Forms.Label
        Me.DefaultUseCurrentlyLoggedLabel = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.optUseUserContext = New System.Windows.Forms.RadioButton
        Me.optCurrentUserContext = New System.Windows.Forms.RadioButton
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 24)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(364, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "-"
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
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(282, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(202, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(355, 20)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Login"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(364, 28)
        Me.BannerPanel.TabIndex = 1
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 257)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(364, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.chkRememberMe)
        Me.DetailPanel.Controls.Add(Me.ProfileBrowseButton)
        Me.DetailPanel.Controls.Add(Me.profileListCombo)
        Me.DetailPanel.Controls.Add(Me.ExampleLabel)
        Me.DetailPanel.Controls.Add(Me.UseUserCredentialLabel)
        Me.DetailPanel.Controls.Add(Me.DefaultUseCurrentlyLoggedLabel)
        Me.DetailPanel.Controls.Add(Me.txtPassword)
        Me.DetailPanel.Controls.Add(Me.PasswordLabel)
        Me.DetailPanel.Controls.Add(Me.UserNameLabel)
        Me.DetailPanel.Controls.Add(Me.optUseUserContext)
        Me.DetailPanel.Controls.Add(Me.optCurrentUserContext)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 28)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(364, 229)
        Me.DetailPanel.TabIndex = 2
        '
        'chkRememberMe
        '
        Me.chkRememberMe.AutoSize = True
        Me.chkRememberMe.Enabled = False
        Me.chkRememberMe.Location = New System.Drawing.Point(98, 207)
        Me.chkRememberMe.Name = "chkRememberMe"
        Me.chkRememberMe.Size = New System.Drawing.Size(94, 17)
        Me.chkRememberMe.TabIndex = 10
        Me.chkRememberMe.Text = "Remember Me"
        Me.chkRememberMe.UseVisualStyleBackColor = True
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(324, 132)
        Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(28, 21)
        Me.ProfileBrowseButton.TabIndex = 6
        Me.ProfileBrowseButton.TabStop = False
        Me.ProfileBrowseButton.Text = "..."
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'profileListCombo
        '
        Me.profileListCombo.Enabled = False
        Me.profileListCombo.FormattingEnabled = True
        Me.profileListCombo.Location = New System.Drawing.Point(98, 133)
        Me.profileListCombo.Name = "profileListCombo"
        Me.profileListCombo.Size = New System.Drawing.Size(220, 21)
        Me.profileListCombo.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Enabled = False
        Me.ExampleLabel.Location = New System.Drawing.Point(95, 157)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 7
        Me.ExampleLabel.Text = "(ex: mydomain\spuser OR spuser@domain.com)"
        '
        'UseUserCredentialLabel
        '
        Me.UseUserCredentialLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UseUserCredentialLabel.Location = New System.Drawing.Point(16, 80)
        Me.UseUserCredentialLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.UseUserCredentialLabel.Name = "UseUserCredentialLabel"
        Me.UseUserCredentialLabel.Size = New System.Drawing.Size(345, 52)
        Me.UseUserCredentialLabel.TabIndex = 3
        Me.UseUserCredentialLabel.Text = "Use custom credential that has least priviliges on settings."
        '
        'DefaultUseCurrentlyLoggedLabel
        '
        Me.DefaultUseCurrentlyLoggedLabel.Location = New System.Drawing.Point(16, 31)
        Me.DefaultUseCurrentlyLoggedLabel.Name = "DefaultUseCurrentlyLoggedLabel"
        Me.DefaultUseCurrentlyLoggedLabel.Size = New System.Drawing.Size(325, 21)
        Me.DefaultUseCurrentlyLoggedLabel.TabIndex = 1
        Me.DefaultUseCurrentlyLoggedLabel.Text = "Use the Logged In User Profile - current user context"
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(98, 180)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(217, 21)
        Me.txtPassword.TabIndex = 9
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Enabled = False
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(35, 180)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 20)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Password"
        '
        'UserNameLabel
        '
        Me.UserNameLabel.Enabled = False
        Me.UserNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserNameLabel.Location = New System.Drawing.Point(35, 133)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(60, 20)
        Me.UserNameLabel.TabIndex = 4
        Me.UserNameLabel.Text = "Username"
        '
        'optUseUserContext
        '
        Me.optUseUserContext.AutoSize = True
        Me.optUseUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUseUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseUserContext.Location = New System.Drawing.Point(10, 60)
        Me.optUseUserContext.Name = "optUseUserContext"
        Me.optUseUserContext.Size = New System.Drawing.Size(187, 18)
        Me.optUseUserContext.TabIndex = 2
        Me.optUseUserContext.Text = "Use a separate credential"
        '
        'optCurrentUserContext
        '
        Me.optCurrentUserContext.AutoSize = True
        Me.optCurrentUserContext.Checked = True
        Me.optCurrentUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCurrentUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrentUserContext.Location = New System.Drawing.Point(10, 11)
        Me.optCurrentUserContext.Name = "optCurrentUserContext"
        Me.optCurrentUserContext.Size = New System.Drawing.Size(240, 18)
        Me.optCurrentUserContext.TabIndex = 0
        Me.optCurrentUserContext.TabStop = True
        Me.optCurrentUserContext.Text = "Use current login credential"
        '
        'LoginDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(364, 293)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents UseUserCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultUseCurrentlyLoggedLabel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents optUseUserContext As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentUserContext As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents profileListCombo As System.Windows.Forms.ComboBox
    Friend WithEvents chkRememberMe As System.Windows.Forms.CheckBox
End Class
End Namespace
