Imports TaskWizard
Imports Controls2

Namespace App.Scheduling
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.UserCredentialPanel = New System.Windows.Forms.Panel()
        Me.SourceConnectionLabel = New System.Windows.Forms.Label()
        Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UserContextPanel = New System.Windows.Forms.Panel()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SpecifiedCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.IsOnlineCheckBox = New System.Windows.Forms.RadioButton()
        Me.UserCredentialPanel.SuspendLayout()
        Me.UserContextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserCredentialPanel
        '
        Me.UserCredentialPanel.Controls.Add(Me.Label4)
        Me.UserCredentialPanel.Controls.Add(Me.Label2)
        Me.UserCredentialPanel.Controls.Add(Me.UserContextPanel)
        Me.UserCredentialPanel.Controls.Add(Me.SpecifiedCredentialRadioButton)
        Me.UserCredentialPanel.Controls.Add(Me.IsOnlineCheckBox)
        Me.UserCredentialPanel.Controls.Add(Me.SourceConnectionLabel)
        Me.UserCredentialPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserCredentialPanel.Location = New System.Drawing.Point(0, 0)
        Me.UserCredentialPanel.Name = ResourceStrings.UserCredentialPanelName()
        Me.UserCredentialPanel.Size = New System.Drawing.Size(630, 307)
        Me.UserCredentialPanel.TabIndex = 20
        '
        'SourceConnectionLabel
        '
        Me.SourceConnectionLabel.AutoSize = True
        Me.SourceConnectionLabel.Font = New System.Drawing.Font(ResourceStrings.FontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceConnectionLabel.Location = New System.Drawing.Point(3, 4)
        Me.SourceConnectionLabel.Name = ResourceStrings.SourceConnectionLabelName()
        Me.SourceConnectionLabel.Size = New System.Drawing.Size(162, 13)
        Me.SourceConnectionLabel.TabIndex = 5
        Me.SourceConnectionLabel.Text = ResourceStrings.SourceConnectionLabelText()
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(49, 69)
        Me.Label4.Name = ResourceStrings.Label4Name()
        Me.Label4.Size = New System.Drawing.Size(543, 30)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = ResourceStrings.Label4Text()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(49, 230)
        Me.Label2.Name = ResourceStrings.Label2Name()
        Me.Label2.Size = New System.Drawing.Size(444, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = ResourceStrings.Label2Text()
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
        Me.UserContextPanel.Location = New System.Drawing.Point(52, 103)
        Me.UserContextPanel.Name = ResourceStrings.UserContextPanelName()
        Me.UserContextPanel.Size = New System.Drawing.Size(537, 83)
        Me.UserContextPanel.TabIndex = 11
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 51)
        Me.PasswordTextBox.Name = ResourceStrings.PasswordTextBoxName()
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 21)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 54)
        Me.PasswordLabel.Name = ResourceStrings.PasswordLabelName()
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = ResourceStrings.PasswordLabelText()
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(75, 5)
        Me.ProfileList.Name = ResourceStrings.ProfileListName()
        Me.ProfileList.Size = New System.Drawing.Size(256, 21)
        Me.ProfileList.TabIndex = 1
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(337, 4)
        Me.ProfileManagerButton.Name = ResourceStrings.ProfileManagerButtonName()
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = ResourceStrings.ProfileManagerButtonText()
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = ResourceStrings.UserNameLabelName()
        Me.UserNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = ResourceStrings.UserNameLabelText()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 29)
        Me.Label1.Name = ResourceStrings.Label1Name()
        Me.Label1.Size = New System.Drawing.Size(259, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = ResourceStrings.Label1Text()
        '
        'SpecifiedCredentialRadioButton
        '
        Me.SpecifiedCredentialRadioButton.AutoSize = True
        Me.SpecifiedCredentialRadioButton.Checked = True
        Me.SpecifiedCredentialRadioButton.Font = New System.Drawing.Font(ResourceStrings.FontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecifiedCredentialRadioButton.Location = New System.Drawing.Point(33, 47)
        Me.SpecifiedCredentialRadioButton.Name = ResourceStrings.SpecifiedCredentialRadioButtonName()
        Me.SpecifiedCredentialRadioButton.Size = New System.Drawing.Size(324, 17)
        Me.SpecifiedCredentialRadioButton.TabIndex = 9
        Me.SpecifiedCredentialRadioButton.TabStop = True
        Me.SpecifiedCredentialRadioButton.Text = ResourceStrings.SpecifiedCredentialRadioButtonText()
        Me.SpecifiedCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'IsOnlineCheckBox
        '
        Me.IsOnlineCheckBox.AutoSize = True
        Me.IsOnlineCheckBox.Font = New System.Drawing.Font(ResourceStrings.FontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOnlineCheckBox.Location = New System.Drawing.Point(33, 207)
        Me.IsOnlineCheckBox.Name = ResourceStrings.IsOnlineCheckBoxName()
        Me.IsOnlineCheckBox.Size = New System.Drawing.Size(360, 17)
        Me.IsOnlineCheckBox.TabIndex = 7
        Me.IsOnlineCheckBox.Text = ResourceStrings.IsOnlineCheckBoxText()
        Me.IsOnlineCheckBox.UseVisualStyleBackColor = True
        '
        'CredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.UserCredentialPanel)
        Me.SetPageDescription(ResourceStrings.PageDescription())
        Me.Name = ResourceStrings.CredentialsPageName()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetPageTitle(ResourceStrings.PageTitle())
        Me.UserCredentialPanel.ResumeLayout(False)
        Me.UserCredentialPanel.PerformLayout()
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceConnectionLabel As System.Windows.Forms.Label
    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents SpecifiedCredentialRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents IsOnlineCheckBox As System.Windows.Forms.RadioButton
End Class
End Namespace
