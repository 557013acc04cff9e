Namespace CredentialDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsForm))
        Me.profileListCombo = New System.Windows.Forms.ComboBox()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.UseUserCredentialLabel = New System.Windows.Forms.Label()
        Me.DefaultUseCurrentlyLoggedLabel = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.optUseUserContext = New System.Windows.Forms.RadioButton()
        Me.optCurrentUserContext = New System.Windows.Forms.RadioButton()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.userCredentialPanel = New System.Windows.Forms.Panel()
        Me.UseSpecifiedCredentialsForScheduleTask = New System.Windows.Forms.CheckBox()
        Me.ProfileBrowseButton = New System.Windows.Forms.Button()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox = New System.Windows.Forms.PictureBox()
        Me.DetailPanel.SuspendLayout()
        Me.userCredentialPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        CType(Me.UseSpecifiedCredentialsForScheduleTaskPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'profileListCombo
        '
        Me.profileListCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.profileListCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.profileListCombo.FormattingEnabled = True
        Me.profileListCombo.Location = New System.Drawing.Point(69, 0)
        Me.profileListCombo.Name = "profileListCombo"
        Me.profileListCombo.Size = New System.Drawing.Size(269, 21)
        Me.profileListCombo.TabIndex = 0
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(66, 24)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 5
        Me.ExampleLabel.Text = "Example:  WAL\User Name  or user@somedomain.com"
        '
        'UseUserCredentialLabel
        '
        Me.UseUserCredentialLabel.Location = New System.Drawing.Point(27, 80)
        Me.UseUserCredentialLabel.Name = "UseUserCredentialLabel"
        Me.UseUserCredentialLabel.Size = New System.Drawing.Size(458, 29)
        Me.UseUserCredentialLabel.TabIndex = 3
        Me.UseUserCredentialLabel.Text = "Use this account to access the SharePoint Server and Websharepoint services:"
        '
        'DefaultUseCurrentlyLoggedLabel
        '
        Me.DefaultUseCurrentlyLoggedLabel.Location = New System.Drawing.Point(27, 32)
        Me.DefaultUseCurrentlyLoggedLabel.Name = "DefaultUseCurrentlyLoggedLabel"
        Me.DefaultUseCurrentlyLoggedLabel.Size = New System.Drawing.Size(385, 21)
        Me.DefaultUseCurrentlyLoggedLabel.TabIndex = 0
        Me.DefaultUseCurrentlyLoggedLabel.Text = "Use the security credentials of the currently logged on user"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(69, 47)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(266, 21)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 47)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 20)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Password:"
        '
        'UserNameLabel
        '
        Me.UserNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 0)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(60, 20)
        Me.UserNameLabel.TabIndex = 1
        Me.UserNameLabel.Text = "Account:"
        '
        'optUseUserContext
        '
        Me.optUseUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUseUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseUserContext.Location = New System.Drawing.Point(12, 59)
        Me.optUseUserContext.Name = "optUseUserContext"
        Me.optUseUserContext.Size = New System.Drawing.Size(371, 20)
        Me.optUseUserContext.TabIndex = 1
        Me.optUseUserContext.Text = "Use the following account to access both the web application and the web services" & _
            "."
        '
        'optCurrentUserContext
        '
        Me.optCurrentUserContext.Checked = True
        Me.optCurrentUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCurrentUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrentUserContext.Location = New System.Drawing.Point(12, 11)
        Me.optCurrentUserContext.Name = "optCurrentUserContext"
        Me.optCurrentUserContext.Size = New System.Drawing.Size(379, 20)
        Me.optCurrentUserContext.TabIndex = 0
        Me.optCurrentUserContext.TabStop = True
        Me.optCurrentUserContext.Text = "Use web services and web application with the default credentials"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(491, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(409, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(415, 20)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify the account you want to use to run the scheduled tasks."
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 24)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(491, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(329, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.userCredentialPanel)
        Me.DetailPanel.Controls.Add(Me.UseUserCredentialLabel)
        Me.DetailPanel.Controls.Add(Me.DefaultUseCurrentlyLoggedLabel)
        Me.DetailPanel.Controls.Add(Me.optUseUserContext)
        Me.DetailPanel.Controls.Add(Me.optCurrentUserContext)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 28)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(491, 254)
        Me.DetailPanel.TabIndex = 0
        '
        'userCredentialPanel
        '
        Me.userCredentialPanel.Controls.Add(Me.UserNameLabel)
        Me.userCredentialPanel.Controls.Add(Me.UseSpecifiedCredentialsForScheduleTaskPictureBox)
        Me.userCredentialPanel.Controls.Add(Me.PasswordLabel)
        Me.userCredentialPanel.Controls.Add(Me.UseSpecifiedCredentialsForScheduleTask)
        Me.userCredentialPanel.Controls.Add(Me.txtPassword)
        Me.userCredentialPanel.Controls.Add(Me.ProfileBrowseButton)
        Me.userCredentialPanel.Controls.Add(Me.ExampleLabel)
        Me.userCredentialPanel.Controls.Add(Me.profileListCombo)
        Me.userCredentialPanel.Enabled = False
        Me.userCredentialPanel.Location = New System.Drawing.Point(48, 118)
        Me.userCredentialPanel.Name = "userCredentialPanel"
        Me.userCredentialPanel.Size = New System.Drawing.Size(437, 130)
        Me.userCredentialPanel.TabIndex = 2
        '
        'UseSpecifiedCredentialsForScheduleTask
        '
        Me.UseSpecifiedCredentialsForScheduleTask.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.UseSpecifiedCredentialsForScheduleTask.Location = New System.Drawing.Point(3, 75)
        Me.UseSpecifiedCredentialsForScheduleTask.Name = "UseSpecifiedCredentialsForScheduleTask"
        Me.UseSpecifiedCredentialsForScheduleTask.Size = New System.Drawing.Size(423, 60)
        Me.UseSpecifiedCredentialsForScheduleTask.TabIndex = 47
        Me.UseSpecifiedCredentialsForScheduleTask.Text = resources.GetString("UseSpecifiedCredentialsForScheduleTask.Text")
        Me.UseSpecifiedCredentialsForScheduleTask.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.UseSpecifiedCredentialsForScheduleTask.UseVisualStyleBackColor = True
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(342, 0)
        Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(28, 21)
        Me.ProfileBrowseButton.TabIndex = 4
        Me.ProfileBrowseButton.TabStop = False
        Me.ProfileBrowseButton.Text = "..."
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(491, 28)
        Me.BannerPanel.TabIndex = 4
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 282)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(491, 36)
        Me.ActionPanel.TabIndex = 3
        '
        'UseSpecifiedCredentialsForScheduleTaskPictureBox
        '
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Image = CType(resources.GetObject("UseSpecifiedCredentialsForScheduleTaskPictureBox.Image"), System.Drawing.Image)
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Location = New System.Drawing.Point(114, 115)
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Name = "UseSpecifiedCredentialsForScheduleTaskPictureBox"
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.TabIndex = 48
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.TabStop = False
        Me.UseSpecifiedCredentialsForScheduleTaskPictureBox.Visible = False
        '
        'CredentialsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(491, 318)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "YIkssZ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Runas Credentials"
        Me.DetailPanel.ResumeLayout(False)
        Me.userCredentialPanel.ResumeLayout(False)
        Me.userCredentialPanel.PerformLayout()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        CType(Me.UseSpecifiedCredentialsForScheduleTaskPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents profileListCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents UseUserCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultUseCurrentlyLoggedLabel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents optUseUserContext As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentUserContext As System.Windows.Forms.RadioButton
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents UseSpecifiedCredentialsForScheduleTask As System.Windows.Forms.CheckBox
    Friend WithEvents userCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents UseSpecifiedCredentialsForScheduleTaskPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
