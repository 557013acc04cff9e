Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.AuthenticationCombobox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProfileBrowseButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 25)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(424, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(424, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(342, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cance&l"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(262, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(415, 20)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify your windows credentials"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(424, 29)
        Me.BannerPanel.TabIndex = 1
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 181)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(424, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.AuthenticationCombobox)
        Me.DetailPanel.Controls.Add(Me.Label1)
        Me.DetailPanel.Controls.Add(Me.ProfileBrowseButton)
        Me.DetailPanel.Controls.Add(Me.ProfileList)
        Me.DetailPanel.Controls.Add(Me.ExampleLabel)
        Me.DetailPanel.Controls.Add(Me.txtPassword)
        Me.DetailPanel.Controls.Add(Me.PasswordLabel)
        Me.DetailPanel.Controls.Add(Me.UserNameLabel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 29)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(424, 152)
        Me.DetailPanel.TabIndex = 2
        '
        'AuthenticationCombobox
        '
        Me.AuthenticationCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationCombobox.FormattingEnabled = True
        Me.AuthenticationCombobox.Items.AddRange(New Object() {My.Resources.Resource.CurrentUser, My.Resources.Resource.ExplicitCredentials, My.Resources.Resource.ProfileCredentials})
        Me.AuthenticationCombobox.Location = New System.Drawing.Point(93, 21)
        Me.AuthenticationCombobox.Name = "AuthenticationCombobox"
        Me.AuthenticationCombobox.Size = New System.Drawing.Size(267, 21)
        Me.AuthenticationCombobox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Authentication"
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(365, 64)
        Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileBrowseButton.TabIndex = 6
        Me.ProfileBrowseButton.Text = "..."
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(93, 66)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(269, 21)
        Me.ProfileList.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(92, 90)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 7
        Me.ExampleLabel.Text = "i.e domainname\username or http://www.domain.tld"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(93, 113)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(269, 21)
        Me.txtPassword.TabIndex = 9
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(27, 116)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 20)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Password"
        '
        'UserNameLabel
        '
        Me.UserNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserNameLabel.Location = New System.Drawing.Point(27, 66)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(60, 20)
        Me.UserNameLabel.TabIndex = 4
        Me.UserNameLabel.Text = "Username"
        '
        'LoginForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 217)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Authentication"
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
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents AuthenticationCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
