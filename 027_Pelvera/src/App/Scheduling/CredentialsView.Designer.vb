Imports Pelvera.DocKIT

Namespace App.Scheduling

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsView))
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.UserContextPanel = New System.Windows.Forms.Panel()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AuthenticationComboBox = New System.Windows.Forms.ComboBox()
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.URLPanel.SuspendLayout()
        Me.UserContextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'URLPanel
        '
        Me.URLPanel.Controls.Add(Me.URLTextBox)
        Me.URLPanel.Controls.Add(Me.URLLabel)
        Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.URLPanel.Location = New System.Drawing.Point(0, 0)
        Me.URLPanel.Name = "URLPanel"
        Me.URLPanel.Size = New System.Drawing.Size(630, 26)
        Me.URLPanel.TabIndex = 0
        '
        'URLTextBox
        '
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(103, 3)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.Size = New System.Drawing.Size(500, 21)
        Me.URLTextBox.TabIndex = 0
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(11, 6)
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(88, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "SharePoint URL"
        '
        'UserContextPanel
        '
        Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
        Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
        Me.UserContextPanel.Controls.Add(Me.ProfileList)
        Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
        Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
        Me.UserContextPanel.Controls.Add(Me.Label1)
        Me.UserContextPanel.Location = New System.Drawing.Point(6, 83)
        Me.UserContextPanel.Name = "UserContextPanel"
        Me.UserContextPanel.Size = New System.Drawing.Size(537, 83)
        Me.UserContextPanel.TabIndex = 5
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(97, 51)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 21)
        Me.PasswordTextBox.TabIndex = 4
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(5, 54)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password"
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(97, 5)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(256, 21)
        Me.ProfileList.TabIndex = 2
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(362, 3)
        Me.ProfileManagerButton.Name = "ProfileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 3
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(5, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(94, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Format as User Name or Domain or Domain\User Name"
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Authentication"
        '
        'AuthenticationComboBox
        '
        Me.AuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationComboBox.FormattingEnabled = True
        Me.AuthenticationComboBox.Items.AddRange(New Object() {"WSS Authentication - Profile", "WSS Authentication - Cookies", "WSS Authentication - WebClient", "Windows Authentication"})
        Me.AuthenticationComboBox.Location = New System.Drawing.Point(103, 39)
        Me.AuthenticationComboBox.Name = "AuthenticationComboBox"
        Me.AuthenticationComboBox.Size = New System.Drawing.Size(256, 21)
        Me.AuthenticationComboBox.TabIndex = 1
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'CredentialsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.AuthenticationComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.UserContextPanel)
        Me.Controls.Add(Me.URLPanel)
        Me.Description = resources.GetString("$this.Description")
        Me.Name = "DWM"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "SharePoint URL"
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents URLTextBox As System.Windows.Forms.TextBox
End Class

End Namespace
