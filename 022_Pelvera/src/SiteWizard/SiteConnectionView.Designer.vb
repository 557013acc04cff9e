Namespace SiteWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteConnectionView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container()
        Me.UserContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UserContextPanel = New System.Windows.Forms.Panel()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AuthenticationComboBox = New System.Windows.Forms.ComboBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UserContextMenu.SuspendLayout()
        Me.URLPanel.SuspendLayout()
        Me.UserContextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsDifferentUserToolStripMenuItem, Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem})
        Me.UserContextMenu.Name = "ContextMenuStrip1"
        Me.UserContextMenu.Size = New System.Drawing.Size(255, 48)
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = "SignInAsDifferentUserToolStripMenuItem"
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = "Sign in as Different User"
        '
        'SignInAsCurrentlyLoggedOnUserToolStripMenuItem
        '
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Name = "SignInAsCurrentlyLoggedOnUserToolStripMenuItem"
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Size = New System.Drawing.Size(254, 22)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Text = "Sign-in as Currently logged on User"
        '
        'URLPanel
        '
        Me.URLPanel.Controls.Add(Me.URLTextBox)
        Me.URLPanel.Controls.Add(Me.URLLabel)
        Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.URLPanel.Location = New System.Drawing.Point(0, 0)
        Me.URLPanel.Name = "URLPanel"
        Me.URLPanel.Size = New System.Drawing.Size(643, 26)
        Me.URLPanel.TabIndex = 1
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(99, 2)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.ReadOnly = True
        Me.URLTextBox.Size = New System.Drawing.Size(516, 20)
        Me.URLTextBox.TabIndex = 1
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(3, 6)
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(90, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "Destination Site"
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Authentication"
        '
        'UserContextPanel
        '
        Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
        Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
        Me.UserContextPanel.Controls.Add(Me.ProfileList)
        Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
        Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
        Me.UserContextPanel.Controls.Add(Me.Label1)
        Me.UserContextPanel.Enabled = False
        Me.UserContextPanel.Location = New System.Drawing.Point(6, 84)
        Me.UserContextPanel.Name = "UserContextPanel"
        Me.UserContextPanel.Size = New System.Drawing.Size(537, 83)
        Me.UserContextPanel.TabIndex = 12
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(93, 51)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 54)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password"
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(93, 4)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(256, 21)
        Me.ProfileList.TabIndex = 1
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(355, 4)
        Me.ProfileManagerButton.Name = "ProfileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User Profile"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(91, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(254, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "For Ex: USERDOMAIN\Username or Username or Domain.onmicrosoft.com\Username"
        '
        'AuthenticationComboBox
        '
        Me.AuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationComboBox.FormattingEnabled = True
        Me.AuthenticationComboBox.Items.AddRange(New Object() {"SharePoint", "NTLM", "Content Targeting", "Office365"})
        Me.AuthenticationComboBox.Location = New System.Drawing.Point(100, 42)
        Me.AuthenticationComboBox.Name = "AuthenticationComboBox"
        Me.AuthenticationComboBox.Size = New System.Drawing.Size(255, 21)
        Me.AuthenticationComboBox.TabIndex = 14
        '
        'SiteConnectionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.AuthenticationComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.UserContextPanel)
        Me.Controls.Add(Me.URLPanel)
        Me.Description = "Create New Site"
        Me.Name = "CopySiteView"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = "Copy List"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UserContextMenu.ResumeLayout(False)
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents UserContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationComboBox As System.Windows.Forms.ComboBox
End Class
End Namespace
