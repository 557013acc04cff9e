Namespace Pelvera.SharePoint.Remoting.UI.Utilities
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class CredentialDialog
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
			Me.BannerLabel = New System.Windows.Forms.Label()
			Me.txtPassword = New System.Windows.Forms.TextBox()
			Me.txtUserName = New System.Windows.Forms.TextBox()
			Me.lblPassword = New System.Windows.Forms.Label()
			Me.lblUserName = New System.Windows.Forms.Label()
			Me.cmdCancel = New System.Windows.Forms.Button()
			Me.Seperator1 = New System.Windows.Forms.GroupBox()
			Me.Sep1 = New System.Windows.Forms.GroupBox()
			Me.cmdOK = New System.Windows.Forms.Button()
			Me.DetailPanel = New System.Windows.Forms.Panel()
			Me.ExampleLabel = New System.Windows.Forms.Label()
			Me.UseUserCredentialLabel = New System.Windows.Forms.Label()
			Me.optUseUserContext = New System.Windows.Forms.RadioButton()
			Me.DefaultUseCurrentlyLoggedLabel = New System.Windows.Forms.Label()
			Me.optCurrentUserContext = New System.Windows.Forms.RadioButton()
			Me.BannerPanel = New System.Windows.Forms.Panel()
			Me.ActionPanel = New System.Windows.Forms.Panel()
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
			Me.BannerLabel.Text = "Provide user credentials to connect to SharePoint."
			'
			'txtPassword
			'
			Me.txtPassword.Enabled = False
			Me.txtPassword.Location = New System.Drawing.Point(108, 177)
			Me.txtPassword.Name = "txtPassword"
			Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
			Me.txtPassword.Size = New System.Drawing.Size(244, 21)
			Me.txtPassword.TabIndex = 38
			Me.txtPassword.UseSystemPasswordChar = True
			'
			'txtUserName
			'
			Me.txtUserName.Enabled = False
			Me.txtUserName.Location = New System.Drawing.Point(108, 133)
			Me.txtUserName.Name = "txtUserName"
			Me.txtUserName.Size = New System.Drawing.Size(244, 21)
			Me.txtUserName.TabIndex = 36
			'
			'lblPassword
			'
			Me.lblPassword.Enabled = False
			Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.lblPassword.Location = New System.Drawing.Point(42, 177)
			Me.lblPassword.Name = "lblPassword"
			Me.lblPassword.Size = New System.Drawing.Size(60, 20)
			Me.lblPassword.TabIndex = 37
			Me.lblPassword.Text = "Password:"
			'
			'lblUserName
			'
			Me.lblUserName.Enabled = False
			Me.lblUserName.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.lblUserName.Location = New System.Drawing.Point(42, 133)
			Me.lblUserName.Name = "lblUserName"
			Me.lblUserName.Size = New System.Drawing.Size(60, 20)
			Me.lblUserName.TabIndex = 35
			Me.lblUserName.Text = "User Name:"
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
			Me.Sep1.Text = "GroupBox1"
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
			'DetailPanel
			'
			Me.DetailPanel.Controls.Add(Me.ExampleLabel)
			Me.DetailPanel.Controls.Add(Me.UseUserCredentialLabel)
			Me.DetailPanel.Controls.Add(Me.optUseUserContext)
			Me.DetailPanel.Controls.Add(Me.DefaultUseCurrentlyLoggedLabel)
			Me.DetailPanel.Controls.Add(Me.optCurrentUserContext)
			Me.DetailPanel.Controls.Add(Me.txtPassword)
			Me.DetailPanel.Controls.Add(Me.txtUserName)
			Me.DetailPanel.Controls.Add(Me.lblPassword)
			Me.DetailPanel.Controls.Add(Me.lblUserName)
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
			Me.ExampleLabel.Text = "(johndoe@contoso.com, contoso\johndoe, johndoe)"
			'
			'UseUserCredentialLabel
			'
			Me.UseUserCredentialLabel.Location = New System.Drawing.Point(27, 79)
			Me.UseUserCredentialLabel.Name = "UseUserCredentialLabel"
			Me.UseUserCredentialLabel.Size = New System.Drawing.Size(325, 39)
			Me.UseUserCredentialLabel.TabIndex = 42
			Me.UseUserCredentialLabel.Text = "Connect to SharePoint using the specified user credentials to aunthenticate Windo" & _
				"ws authentication or Forms authentication depending on configuration in the targ" & _
				"et SharePoint site."
			'
			'optUseUserContext
			'
			Me.optUseUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.optUseUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.optUseUserContext.Location = New System.Drawing.Point(12, 58)
			Me.optUseUserContext.Name = "optUseUserContext"
			Me.optUseUserContext.Size = New System.Drawing.Size(371, 20)
			Me.optUseUserContext.TabIndex = 41
			Me.optUseUserContext.Text = "Use the &following credential"
			'
			'DefaultUseCurrentlyLoggedLabel
			'
			Me.DefaultUseCurrentlyLoggedLabel.Location = New System.Drawing.Point(27, 32)
			Me.DefaultUseCurrentlyLoggedLabel.Name = "DefaultUseCurrentlyLoggedLabel"
			Me.DefaultUseCurrentlyLoggedLabel.Size = New System.Drawing.Size(385, 21)
			Me.DefaultUseCurrentlyLoggedLabel.TabIndex = 40
			Me.DefaultUseCurrentlyLoggedLabel.Text = "Connect to SharePoint using the current Windows logon session"
			'
			'optCurrentUserContext
			'
			Me.optCurrentUserContext.Checked = True
			Me.optCurrentUserContext.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.optCurrentUserContext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.optCurrentUserContext.Location = New System.Drawing.Point(12, 11)
			Me.optCurrentUserContext.Name = "optCurrentUserContext"
			Me.optCurrentUserContext.Size = New System.Drawing.Size(379, 20)
			Me.optCurrentUserContext.TabIndex = 39
			Me.optCurrentUserContext.TabStop = True
			Me.optCurrentUserContext.Text = "Use &currently logged on user context"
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
			'CredentialDialog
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
			Me.Name = "CredentialDialog"
			Me.ShowIcon = False
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
			Me.Text = "Sharepoint Login"
			Me.DetailPanel.ResumeLayout(False)
			Me.DetailPanel.PerformLayout()
			Me.BannerPanel.ResumeLayout(False)
			Me.ActionPanel.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub
		Private WithEvents BannerLabel As System.Windows.Forms.Label
		Friend WithEvents txtPassword As System.Windows.Forms.TextBox
		Friend WithEvents txtUserName As System.Windows.Forms.TextBox
		Friend WithEvents lblPassword As System.Windows.Forms.Label
		Friend WithEvents lblUserName As System.Windows.Forms.Label
		Private WithEvents cmdCancel As System.Windows.Forms.Button
		Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
		Private WithEvents Sep1 As System.Windows.Forms.GroupBox
		Private WithEvents cmdOK As System.Windows.Forms.Button
		Friend WithEvents DetailPanel As System.Windows.Forms.Panel
		Private WithEvents BannerPanel As System.Windows.Forms.Panel
		Private WithEvents ActionPanel As System.Windows.Forms.Panel
		Friend WithEvents optUseUserContext As System.Windows.Forms.RadioButton
		Friend WithEvents DefaultUseCurrentlyLoggedLabel As System.Windows.Forms.Label
		Friend WithEvents optCurrentUserContext As System.Windows.Forms.RadioButton
		Friend WithEvents UseUserCredentialLabel As System.Windows.Forms.Label
		Friend WithEvents ExampleLabel As System.Windows.Forms.Label
	End Class
End Namespace
