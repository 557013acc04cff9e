Namespace ActivityLogReports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialDialog
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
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

    Private components As System.ComponentModel.IContainer

    'Siehe Hinweise zur Vorgehensweise beim Erstellen der Komponente.
    'Sie kann mit dem Windows Form-Designer geändert werden.  
    'Nehmen Sie keine Änderungen mit dem Code-Editor vor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StoredProfilePanel = New System.Windows.Forms.Panel
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.ProfileBrowseButton = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.UsernameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'StoredProfilePanel
        '
        Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileBrowseButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Controls.Add(Me.UsernameLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.StoredProfilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StoredProfilePanel.Location = New System.Drawing.Point(0, 0)
        Me.StoredProfilePanel.Name = My.Resources.Common.StoredProfilePanel
        Me.StoredProfilePanel.Size = New System.Drawing.Size(515, 59)
        Me.StoredProfilePanel.TabIndex = 3
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(364, 6)
        Me.ExampleLabel.Name = My.Resources.Common.ExampleLabel
        Me.ExampleLabel.Size = New System.Drawing.Size(138, 26)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = My.Resources.Common.DisplayUsernameMessage
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.ImageKey = My.Resources.Common.folder15x16
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(331, 3)
        Me.ProfileBrowseButton.Name = My.Resources.Common.ProfileBrowseButton
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.ProfileBrowseButton.TabIndex = 2
        Me.ProfileBrowseButton.Text = My.Resources.Common.Constant_72_040
        Me.ProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(77, 4)
        Me.ProfileList.Name = My.Resources.Common.ProfileList
        Me.ProfileList.Size = New System.Drawing.Size(248, 21)
        Me.ProfileList.TabIndex = 1
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UsernameLabel.Location = New System.Drawing.Point(13, 6)
        Me.UsernameLabel.Name = My.Resources.Common.UsernameLabel
        Me.UsernameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = My.Resources.Common.Username
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(13, 35)
        Me.PasswordLabel.Name = My.Resources.Common.PasswordLabel
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = My.Resources.Common.Password
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(77, 32)
        Me.PasswordTextBox.Name = My.Resources.Common.PasswordTextBox
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(248, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'CredentialDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StoredProfilePanel)
        Me.Name = Global.My.Resources.Common.ProxyPasswordUI
        Me.Size = New System.Drawing.Size(515, 59)
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox

End Class
End Namespace
