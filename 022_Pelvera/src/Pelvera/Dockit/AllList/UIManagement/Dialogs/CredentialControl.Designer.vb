Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class CredentialControl
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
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
            Me.StoredProfilePanel = New System.Windows.Forms.Panel()
            Me.ExampleLabel = New System.Windows.Forms.Label()
            Me.ProfileBrowseButton = New System.Windows.Forms.Button()
            Me.ProfileListCombo = New System.Windows.Forms.ComboBox()
            Me.UsernameLabel = New System.Windows.Forms.Label()
            Me.PasswordLabel = New System.Windows.Forms.Label()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.StoredProfilePanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'StoredProfilePanel
            '
            Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
            Me.StoredProfilePanel.Controls.Add(Me.ProfileBrowseButton)
            Me.StoredProfilePanel.Controls.Add(Me.ProfileListCombo)
            Me.StoredProfilePanel.Controls.Add(Me.UsernameLabel)
            Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
            Me.StoredProfilePanel.Controls.Add(Me.txtPassword)
            Me.StoredProfilePanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.StoredProfilePanel.Location = New System.Drawing.Point(0, 0)
            Me.StoredProfilePanel.Name = "StoredProfilePanel"
            Me.StoredProfilePanel.Size = New System.Drawing.Size(515, 72)
            Me.StoredProfilePanel.TabIndex = 4
            '
            'ExampleLabel
            '
            Me.ExampleLabel.AutoSize = True
            Me.ExampleLabel.Location = New System.Drawing.Point(94, 28)
            Me.ExampleLabel.Name = "ExampleLabel"
            Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
            Me.ExampleLabel.TabIndex = 3
            Me.ExampleLabel.Text = "Examples: DOMAIN\USER   or admin@yourtenant.onmicrosoft.com"
            '
            'ProfileBrowseButton
            '
            Me.ProfileBrowseButton.ImageKey = "Pelvera.gif"
            Me.ProfileBrowseButton.Location = New System.Drawing.Point(351, 3)
            Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
            Me.ProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
            Me.ProfileBrowseButton.TabIndex = 2
            Me.ProfileBrowseButton.Text = "..."
            Me.ProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.ProfileBrowseButton.UseVisualStyleBackColor = True
            '
            'ProfileListCombo
            '
            Me.ProfileListCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Me.ProfileListCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
            Me.ProfileListCombo.FormattingEnabled = True
            Me.ProfileListCombo.Location = New System.Drawing.Point(97, 4)
            Me.ProfileListCombo.Name = "ProfileListCombo"
            Me.ProfileListCombo.Size = New System.Drawing.Size(248, 21)
            Me.ProfileListCombo.TabIndex = 1
            '
            'UsernameLabel
            '
            Me.UsernameLabel.AutoSize = True
            Me.UsernameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.UsernameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.UsernameLabel.Location = New System.Drawing.Point(3, 7)
            Me.UsernameLabel.Name = "UsernameLabel"
            Me.UsernameLabel.Size = New System.Drawing.Size(63, 13)
            Me.UsernameLabel.TabIndex = 0
            Me.UsernameLabel.Text = "Username:"
            '
            'PasswordLabel
            '
            Me.PasswordLabel.AutoSize = True
            Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.PasswordLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PasswordLabel.Location = New System.Drawing.Point(4, 50)
            Me.PasswordLabel.Name = "PasswordLabel"
            Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
            Me.PasswordLabel.TabIndex = 4
            Me.PasswordLabel.Text = "Password:"
            '
            'txtPassword
            '
            Me.txtPassword.Location = New System.Drawing.Point(97, 47)
            Me.txtPassword.Name = "txtPassword"
            Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.txtPassword.Size = New System.Drawing.Size(248, 20)
            Me.txtPassword.TabIndex = 5
            Me.txtPassword.UseSystemPasswordChar = True
            '
            'CredentialControl
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.StoredProfilePanel)
            Me.Name = "CredentialControl"
            Me.Size = New System.Drawing.Size(515, 72)
            Me.StoredProfilePanel.ResumeLayout(False)
            Me.StoredProfilePanel.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
        Friend WithEvents ExampleLabel As System.Windows.Forms.Label
        Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
        Friend WithEvents ProfileListCombo As System.Windows.Forms.ComboBox
        Friend WithEvents UsernameLabel As System.Windows.Forms.Label
        Friend WithEvents PasswordLabel As System.Windows.Forms.Label
        Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    End Class
End Namespace
