Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProxySettingsForm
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
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.ProxySettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProxyAddressTextBox = New System.Windows.Forms.TextBox()
        Me.ColonLabel = New System.Windows.Forms.Label()
        Me.BypassLocalCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProxyExceptionTextBox = New System.Windows.Forms.TextBox()
        Me.ExceptionLabel = New System.Windows.Forms.Label()
        Me.ProxyPortTextBox = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.ManualProxyRadioButton = New System.Windows.Forms.RadioButton()
        Me.IeProxySettingsRadioButton = New System.Windows.Forms.RadioButton()
        Me.NoProxyRadioButton = New System.Windows.Forms.RadioButton()
        Me.HeadingLabel = New System.Windows.Forms.Label()
        Me.CredentialPanel = New System.Windows.Forms.Panel()
        Me.SpecificCredentialPanel = New System.Windows.Forms.Panel()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.UserNameComboBox = New System.Windows.Forms.ComboBox()
        Me.ProfileNameLabel = New System.Windows.Forms.Label()
        Me.SpecificCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.DefaultCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.CredentialHeadingLabel = New System.Windows.Forms.Label()
        Me.ButtonTableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.DescriptionPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.ProxySettingsGroupBox.SuspendLayout()
        Me.CredentialPanel.SuspendLayout()
        Me.SpecificCredentialPanel.SuspendLayout()
        Me.ButtonTableLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OkButton.Location = New System.Drawing.Point(3, 3)
        Me.OkButton.Name = "OK_Button"
        Me.OkButton.Size = New System.Drawing.Size(67, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(76, 3)
        Me.CancelButton.Name = "Cancel_Button"
        Me.CancelButton.Size = New System.Drawing.Size(67, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(393, 31)
        Me.DescriptionPanel.TabIndex = 1
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(9, 4)
        Me.DescriptionLabel.Name = "lblDescription"
        Me.DescriptionLabel.Size = New System.Drawing.Size(352, 29)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Proxy Settings"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.ProxySettingsGroupBox)
        Me.ContainerPanel.Controls.Add(Me.ManualProxyRadioButton)
        Me.ContainerPanel.Controls.Add(Me.IeProxySettingsRadioButton)
        Me.ContainerPanel.Controls.Add(Me.NoProxyRadioButton)
        Me.ContainerPanel.Controls.Add(Me.HeadingLabel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 31)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(393, 260)
        Me.ContainerPanel.TabIndex = 2
        '
        'ProxySettingsGroupBox
        '
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyAddressTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ColonLabel)
        Me.ProxySettingsGroupBox.Controls.Add(Me.BypassLocalCheckBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyExceptionTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ExceptionLabel)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyPortTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.PortLabel)
        Me.ProxySettingsGroupBox.Controls.Add(Me.AddressLabel)
        Me.ProxySettingsGroupBox.Enabled = False
        Me.ProxySettingsGroupBox.Location = New System.Drawing.Point(57, 99)
        Me.ProxySettingsGroupBox.Name = "ProxySettingsGroupBox"
        Me.ProxySettingsGroupBox.Size = New System.Drawing.Size(316, 151)
        Me.ProxySettingsGroupBox.TabIndex = 4
        Me.ProxySettingsGroupBox.TabStop = False
        Me.ProxySettingsGroupBox.Text = "Proxy Server"
        '
        'ProxyAddressTextBox
        '
        Me.ProxyAddressTextBox.Location = New System.Drawing.Point(77, 24)
        Me.ProxyAddressTextBox.Name = "ProxyAddressTextBox"
        Me.ProxyAddressTextBox.Size = New System.Drawing.Size(129, 21)
        Me.ProxyAddressTextBox.TabIndex = 0
        '
        'ColonLabel
        '
        Me.ColonLabel.AutoSize = True
        Me.ColonLabel.Location = New System.Drawing.Point(74, 110)
        Me.ColonLabel.Name = "lblColonText"
        Me.ColonLabel.Size = New System.Drawing.Size(203, 13)
        Me.ColonLabel.TabIndex = 8
        Me.ColonLabel.Text = "Example: *.contoso.com, 192.168.*.*"
        '
        'BypassLocalCheckBox
        '
        Me.BypassLocalCheckBox.AutoSize = True
        Me.BypassLocalCheckBox.Location = New System.Drawing.Point(17, 126)
        Me.BypassLocalCheckBox.Name = "BypassLclAddressCheckBox"
        Me.BypassLocalCheckBox.Size = New System.Drawing.Size(218, 17)
        Me.BypassLocalCheckBox.TabIndex = 4
        Me.BypassLocalCheckBox.Text = "Bypass proxy server for local addresses"
        Me.BypassLocalCheckBox.UseVisualStyleBackColor = True
        '
        'ProxyExceptionTextBox
        '
        Me.ProxyExceptionTextBox.Location = New System.Drawing.Point(77, 54)
        Me.ProxyExceptionTextBox.Multiline = True
        Me.ProxyExceptionTextBox.Name = "ProxyExceptionTextBox"
        Me.ProxyExceptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ProxyExceptionTextBox.Size = New System.Drawing.Size(227, 53)
        Me.ProxyExceptionTextBox.TabIndex = 3
        '
        'ExceptionLabel
        '
        Me.ExceptionLabel.AutoSize = True
        Me.ExceptionLabel.Location = New System.Drawing.Point(14, 57)
        Me.ExceptionLabel.Name = "lblException"
        Me.ExceptionLabel.Size = New System.Drawing.Size(63, 13)
        Me.ExceptionLabel.TabIndex = 4
        Me.ExceptionLabel.Text = "Exceptions"
        '
        'ProxyPortTextBox
        '
        Me.ProxyPortTextBox.Location = New System.Drawing.Point(247, 24)
        Me.ProxyPortTextBox.Name = "ProxyPortTextBox"
        Me.ProxyPortTextBox.Size = New System.Drawing.Size(58, 21)
        Me.ProxyPortTextBox.TabIndex = 1
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(212, 27)
        Me.PortLabel.Name = "lblPort"
        Me.PortLabel.Size = New System.Drawing.Size(31, 13)
        Me.PortLabel.TabIndex = 1
        Me.PortLabel.Text = "Port:"
        '
        'AddressLabel
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Location = New System.Drawing.Point(14, 27)
        Me.AddressLabel.Name = "lblAddress"
        Me.AddressLabel.Size = New System.Drawing.Size(50, 13)
        Me.AddressLabel.TabIndex = 0
        Me.AddressLabel.Text = "Address:"
        '
        'ManualProxyRadioButton
        '
        Me.ManualProxyRadioButton.AutoSize = True
        Me.ManualProxyRadioButton.Location = New System.Drawing.Point(35, 77)
        Me.ManualProxyRadioButton.Name = "ManualProxyRadioButton"
        Me.ManualProxyRadioButton.Size = New System.Drawing.Size(152, 17)
        Me.ManualProxyRadioButton.TabIndex = 3
        Me.ManualProxyRadioButton.Text = "Manual proxy configuration"
        Me.ManualProxyRadioButton.UseVisualStyleBackColor = True
        '
        'IeProxySettingsRadioButton
        '
        Me.IeProxySettingsRadioButton.AutoSize = True
        Me.IeProxySettingsRadioButton.Checked = True
        Me.IeProxySettingsRadioButton.Location = New System.Drawing.Point(35, 53)
        Me.IeProxySettingsRadioButton.Name = "IEProxySettingsRadioButton"
        Me.IeProxySettingsRadioButton.Size = New System.Drawing.Size(128, 17)
        Me.IeProxySettingsRadioButton.TabIndex = 2
        Me.IeProxySettingsRadioButton.TabStop = True
        Me.IeProxySettingsRadioButton.Text = "Use Internet Explorer LAN"
        Me.IeProxySettingsRadioButton.UseVisualStyleBackColor = True
        '
        'NoProxyRadioButton
        '
        Me.NoProxyRadioButton.AutoSize = True
        Me.NoProxyRadioButton.Location = New System.Drawing.Point(35, 30)
        Me.NoProxyRadioButton.Name = "DonotProxyRadioButton"
        Me.NoProxyRadioButton.Size = New System.Drawing.Size(142, 17)
        Me.NoProxyRadioButton.TabIndex = 1
        Me.NoProxyRadioButton.Text = "Do not use proxy server"
        Me.NoProxyRadioButton.UseVisualStyleBackColor = True
        '
        'HeadingLabel
        '
        Me.HeadingLabel.AutoSize = True
        Me.HeadingLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(9, 8)
        Me.HeadingLabel.Name = "lblHeading"
        Me.HeadingLabel.Size = New System.Drawing.Size(90, 13)
        Me.HeadingLabel.TabIndex = 0
        Me.HeadingLabel.Text = "Proxy Settings"
        '
        'CredentialPanel
        '
        Me.CredentialPanel.Controls.Add(Me.SpecificCredentialPanel)
        Me.CredentialPanel.Controls.Add(Me.SpecificCredentialRadioButton)
        Me.CredentialPanel.Controls.Add(Me.DefaultCredentialRadioButton)
        Me.CredentialPanel.Controls.Add(Me.CredentialHeadingLabel)
        Me.CredentialPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CredentialPanel.Location = New System.Drawing.Point(0, 291)
        Me.CredentialPanel.Name = "credentialPanel"
        Me.CredentialPanel.Size = New System.Drawing.Size(393, 107)
        Me.CredentialPanel.TabIndex = 3
        '
        'SpecificCredentialPanel
        '
        Me.SpecificCredentialPanel.Controls.Add(Me.ProfileManagerButton)
        Me.SpecificCredentialPanel.Controls.Add(Me.UserNameComboBox)
        Me.SpecificCredentialPanel.Controls.Add(Me.ProfileNameLabel)
        Me.SpecificCredentialPanel.Enabled = False
        Me.SpecificCredentialPanel.Location = New System.Drawing.Point(51, 66)
        Me.SpecificCredentialPanel.Name = "specificCredentialPanel"
        Me.SpecificCredentialPanel.Size = New System.Drawing.Size(311, 32)
        Me.SpecificCredentialPanel.TabIndex = 8
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(280, 3)
        Me.ProfileManagerButton.Name = "profileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 10
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'UserNameComboBox
        '
        Me.UserNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserNameComboBox.FormattingEnabled = True
        Me.UserNameComboBox.Location = New System.Drawing.Point(75, 5)
        Me.UserNameComboBox.Name = "userNameComboBox"
        Me.UserNameComboBox.Size = New System.Drawing.Size(199, 21)
        Me.UserNameComboBox.TabIndex = 8
        '
        'ProfileNameLabel
        '
        Me.ProfileNameLabel.AutoSize = True
        Me.ProfileNameLabel.Location = New System.Drawing.Point(4, 8)
        Me.ProfileNameLabel.Name = "lblProfileName"
        Me.ProfileNameLabel.Size = New System.Drawing.Size(71, 13)
        Me.ProfileNameLabel.TabIndex = 6
        Me.ProfileNameLabel.Text = "Profile name:"
        '
        'SpecificCredentialRadioButton
        '
        Me.SpecificCredentialRadioButton.AutoSize = True
        Me.SpecificCredentialRadioButton.Location = New System.Drawing.Point(35, 46)
        Me.SpecificCredentialRadioButton.Name = "specificCredentialRadioButton"
        Me.SpecificCredentialRadioButton.Size = New System.Drawing.Size(131, 17)
        Me.SpecificCredentialRadioButton.TabIndex = 7
        Me.SpecificCredentialRadioButton.Text = "Specific credentials for: "
        Me.SpecificCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'DefaultCredentialRadioButton
        '
        Me.DefaultCredentialRadioButton.AutoSize = True
        Me.DefaultCredentialRadioButton.Checked = True
        Me.DefaultCredentialRadioButton.Location = New System.Drawing.Point(35, 24)
        Me.DefaultCredentialRadioButton.Name = "defaultCredentialRadioButton"
        Me.DefaultCredentialRadioButton.Size = New System.Drawing.Size(213, 17)
        Me.DefaultCredentialRadioButton.TabIndex = 6
        Me.DefaultCredentialRadioButton.TabStop = True
        Me.DefaultCredentialRadioButton.Text = "Default Operating System credentials"
        Me.DefaultCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'CredentialHeadingLabel
        '
        Me.CredentialHeadingLabel.AutoSize = True
        Me.CredentialHeadingLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CredentialHeadingLabel.Location = New System.Drawing.Point(9, 4)
        Me.CredentialHeadingLabel.Name = "lblCredentialHeading"
        Me.CredentialHeadingLabel.Size = New System.Drawing.Size(101, 13)
        Me.CredentialHeadingLabel.TabIndex = 5
        Me.CredentialHeadingLabel.Text = "Proxy Settings"
        '
        'ButtonTableLayout
        '
        Me.ButtonTableLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTableLayout.ColumnCount = 2
        Me.ButtonTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonTableLayout.Controls.Add(Me.CancelButton, 1, 0)
        Me.ButtonTableLayout.Controls.Add(Me.OkButton, 0, 0)
        Me.ButtonTableLayout.Location = New System.Drawing.Point(242, 400)
        Me.ButtonTableLayout.Name = "TableLayoutPanel1"
        Me.ButtonTableLayout.RowCount = 1
        Me.ButtonTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonTableLayout.Size = New System.Drawing.Size(146, 29)
        Me.ButtonTableLayout.TabIndex = 0
        '
        'ProxySettingsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(393, 435)
        Me.Controls.Add(Me.CredentialPanel)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.ButtonTableLayout)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ad"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy Settings - XPlica Browser Client"
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ContainerPanel.PerformLayout()
        Me.ProxySettingsGroupBox.ResumeLayout(False)
        Me.ProxySettingsGroupBox.PerformLayout()
        Me.CredentialPanel.ResumeLayout(False)
        Me.CredentialPanel.PerformLayout()
        Me.SpecificCredentialPanel.ResumeLayout(False)
        Me.SpecificCredentialPanel.PerformLayout()
        Me.ButtonTableLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents IeProxySettingsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NoProxyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents SpecificCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileNameLabel As System.Windows.Forms.Label
    Friend WithEvents SpecificCredentialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultCredentialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CredentialHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ManualProxyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProxySettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ColonLabel As System.Windows.Forms.Label
    Friend WithEvents BypassLocalCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProxyExceptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExceptionLabel As System.Windows.Forms.Label
    Friend WithEvents ProxyPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonTableLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProxyAddressTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
