Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteCredentialsPage
    Inherits WizardViews.WizardPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.AuthenticationModeCombo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StoredProfilePanel = New System.Windows.Forms.Panel()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileLabel = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailPanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.AuthenticationModeCombo)
        Me.DetailPanel.Controls.Add(Me.Label2)
        Me.DetailPanel.Controls.Add(Me.StoredProfilePanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(630, 335)
        Me.DetailPanel.TabIndex = 0
        '
        'AuthenticationModeCombo
        '
        Me.AuthenticationModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationModeCombo.FormattingEnabled = True
        Me.AuthenticationModeCombo.Items.AddRange(New Object() {My.Resources.AutoDetectAuthentication, My.Resources.NTLMAuthentication, My.Resources.FBAAuthentication, My.Resources.ADFSAuthentication})
        Me.AuthenticationModeCombo.Location = New System.Drawing.Point(87, 6)
        Me.AuthenticationModeCombo.Name = "AuthenticationModeCombo"
        Me.AuthenticationModeCombo.Size = New System.Drawing.Size(247, 21)
        Me.AuthenticationModeCombo.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = My.Resources.AuthenticationType
        '
        'StoredProfilePanel
        '
        Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileManagerButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileLabel)
        Me.StoredProfilePanel.Enabled = False
        Me.StoredProfilePanel.Location = New System.Drawing.Point(0, 33)
        Me.StoredProfilePanel.Name = "StoredProfilePanel"
        Me.StoredProfilePanel.Size = New System.Drawing.Size(471, 74)
        Me.StoredProfilePanel.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(84, 29)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = "Username in the format:  Domain\username or username@domain"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(87, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = My.Resources.Password
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(340, 2)
        Me.ProfileManagerButton.Name = "ProfileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(87, 3)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        '
        'ProfileLabel
        '
        Me.ProfileLabel.AutoSize = True
        Me.ProfileLabel.Location = New System.Drawing.Point(3, 7)
        Me.ProfileLabel.Name = "ProfileLabel"
        Me.ProfileLabel.Size = New System.Drawing.Size(61, 13)
        Me.ProfileLabel.TabIndex = 0
        Me.ProfileLabel.Text = My.Resources.UserName
        '
        'SiteCredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DetailPanel)
        Me.HeaderText = "Connection"
        Me.Name = "SiteCredentialsPage"
        Me.Size = New System.Drawing.Size(630, 335)
        Me.Title = "Connect to your SharePoint Site"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationModeCombo As System.Windows.Forms.ComboBox
End Class
End Namespace
