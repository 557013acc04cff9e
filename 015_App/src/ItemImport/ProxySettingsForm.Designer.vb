Namespace ItemImport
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.ProxySettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProxyAddressTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BypassLclAddressCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProxyExceptionTextBox = New System.Windows.Forms.TextBox()
        Me.lblException = New System.Windows.Forms.Label()
        Me.ProxyPortTextBox = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.ManualProxyRadioButton = New System.Windows.Forms.RadioButton()
        Me.IEProxySettingsRadioButton = New System.Windows.Forms.RadioButton()
        Me.DonotProxyRadioButton = New System.Windows.Forms.RadioButton()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.credentialPanel = New System.Windows.Forms.Panel()
        Me.specificCredentialPanel = New System.Windows.Forms.Panel()
        Me.profileManagerButton = New System.Windows.Forms.Button()
        Me.userNameComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.specificCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.defaultCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DescriptionPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.ProxySettingsGroupBox.SuspendLayout()
        Me.credentialPanel.SuspendLayout()
        Me.specificCredentialPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.lblDescription)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(393, 31)
        Me.DescriptionPanel.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(9, 4)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(352, 29)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = Global.App.Strings.StringTable.DecodeAt45360Len150()
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.ProxySettingsGroupBox)
        Me.ContainerPanel.Controls.Add(Me.ManualProxyRadioButton)
        Me.ContainerPanel.Controls.Add(Me.IEProxySettingsRadioButton)
        Me.ContainerPanel.Controls.Add(Me.DonotProxyRadioButton)
        Me.ContainerPanel.Controls.Add(Me.lblHeading)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 31)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(393, 260)
        Me.ContainerPanel.TabIndex = 2
        '
        'ProxySettingsGroupBox
        '
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyAddressTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.Label1)
        Me.ProxySettingsGroupBox.Controls.Add(Me.BypassLclAddressCheckBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyExceptionTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.lblException)
        Me.ProxySettingsGroupBox.Controls.Add(Me.ProxyPortTextBox)
        Me.ProxySettingsGroupBox.Controls.Add(Me.lblPort)
        Me.ProxySettingsGroupBox.Controls.Add(Me.lblAddress)
        Me.ProxySettingsGroupBox.Enabled = False
        Me.ProxySettingsGroupBox.Location = New System.Drawing.Point(57, 99)
        Me.ProxySettingsGroupBox.Name = "ProxySettingsGroupBox"
        Me.ProxySettingsGroupBox.Size = New System.Drawing.Size(316, 151)
        Me.ProxySettingsGroupBox.TabIndex = 4
        Me.ProxySettingsGroupBox.TabStop = False
        Me.ProxySettingsGroupBox.Text = "Manual proxy settings"
        '
        'ProxyAddressTextBox
        '
        Me.ProxyAddressTextBox.Location = New System.Drawing.Point(77, 24)
        Me.ProxyAddressTextBox.Name = "ProxyAddressTextBox"
        Me.ProxyAddressTextBox.Size = New System.Drawing.Size(129, 21)
        Me.ProxyAddressTextBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(74, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Specify entries separated by semicolons "
        '
        'BypassLclAddressCheckBox
        '
        Me.BypassLclAddressCheckBox.AutoSize = True
        Me.BypassLclAddressCheckBox.Location = New System.Drawing.Point(17, 126)
        Me.BypassLclAddressCheckBox.Name = "BypassLclAddressCheckBox"
        Me.BypassLclAddressCheckBox.Size = New System.Drawing.Size(211, 17)
        Me.BypassLclAddressCheckBox.TabIndex = 4
        Me.BypassLclAddressCheckBox.Text = "Bypass proxy server for local addresses"
        Me.BypassLclAddressCheckBox.UseVisualStyleBackColor = True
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
        'lblException
        '
        Me.lblException.AutoSize = True
        Me.lblException.Location = New System.Drawing.Point(14, 57)
        Me.lblException.Name = "lblException"
        Me.lblException.Size = New System.Drawing.Size(63, 13)
        Me.lblException.TabIndex = 4
        Me.lblException.Text = "Exceptions:"
        '
        'ProxyPortTextBox
        '
        Me.ProxyPortTextBox.Location = New System.Drawing.Point(247, 24)
        Me.ProxyPortTextBox.Name = "ProxyPortTextBox"
        Me.ProxyPortTextBox.Size = New System.Drawing.Size(58, 21)
        Me.ProxyPortTextBox.TabIndex = 1
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(212, 27)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(31, 13)
        Me.lblPort.TabIndex = 1
        Me.lblPort.Text = "Port:"
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(14, 27)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(50, 13)
        Me.lblAddress.TabIndex = 0
        Me.lblAddress.Text = "Address:"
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
        'IEProxySettingsRadioButton
        '
        Me.IEProxySettingsRadioButton.AutoSize = True
        Me.IEProxySettingsRadioButton.Checked = True
        Me.IEProxySettingsRadioButton.Location = New System.Drawing.Point(35, 53)
        Me.IEProxySettingsRadioButton.Name = "IEProxySettingsRadioButton"
        Me.IEProxySettingsRadioButton.Size = New System.Drawing.Size(128, 17)
        Me.IEProxySettingsRadioButton.TabIndex = 2
        Me.IEProxySettingsRadioButton.TabStop = True
        Me.IEProxySettingsRadioButton.Text = "Browser proxy settings"
        Me.IEProxySettingsRadioButton.UseVisualStyleBackColor = True
        '
        'DonotProxyRadioButton
        '
        Me.DonotProxyRadioButton.AutoSize = True
        Me.DonotProxyRadioButton.Location = New System.Drawing.Point(35, 30)
        Me.DonotProxyRadioButton.Name = "DonotProxyRadioButton"
        Me.DonotProxyRadioButton.Size = New System.Drawing.Size(142, 17)
        Me.DonotProxyRadioButton.TabIndex = 1
        Me.DonotProxyRadioButton.Text = "Do not use proxy server"
        Me.DonotProxyRadioButton.UseVisualStyleBackColor = True
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(9, 8)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(90, 13)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "Proxy settings"
        '
        'credentialPanel
        '
        Me.credentialPanel.Controls.Add(Me.specificCredentialPanel)
        Me.credentialPanel.Controls.Add(Me.specificCredentialRadioButton)
        Me.credentialPanel.Controls.Add(Me.defaultCredentialRadioButton)
        Me.credentialPanel.Controls.Add(Me.Label2)
        Me.credentialPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.credentialPanel.Location = New System.Drawing.Point(0, 291)
        Me.credentialPanel.Name = "credentialPanel"
        Me.credentialPanel.Size = New System.Drawing.Size(393, 107)
        Me.credentialPanel.TabIndex = 3
        '
        'specificCredentialPanel
        '
        Me.specificCredentialPanel.Controls.Add(Me.profileManagerButton)
        Me.specificCredentialPanel.Controls.Add(Me.userNameComboBox)
        Me.specificCredentialPanel.Controls.Add(Me.Label3)
        Me.specificCredentialPanel.Enabled = False
        Me.specificCredentialPanel.Location = New System.Drawing.Point(51, 66)
        Me.specificCredentialPanel.Name = "specificCredentialPanel"
        Me.specificCredentialPanel.Size = New System.Drawing.Size(311, 32)
        Me.specificCredentialPanel.TabIndex = 8
        '
        'profileManagerButton
        '
        Me.profileManagerButton.Location = New System.Drawing.Point(280, 3)
        Me.profileManagerButton.Name = "profileManagerButton"
        Me.profileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.profileManagerButton.TabIndex = 10
        Me.profileManagerButton.Text = "..."
        Me.profileManagerButton.UseVisualStyleBackColor = True
        '
        'userNameComboBox
        '
        Me.userNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.userNameComboBox.FormattingEnabled = True
        Me.userNameComboBox.Location = New System.Drawing.Point(75, 5)
        Me.userNameComboBox.Name = "userNameComboBox"
        Me.userNameComboBox.Size = New System.Drawing.Size(199, 21)
        Me.userNameComboBox.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "User Profile:"
        '
        'specificCredentialRadioButton
        '
        Me.specificCredentialRadioButton.AutoSize = True
        Me.specificCredentialRadioButton.Location = New System.Drawing.Point(35, 46)
        Me.specificCredentialRadioButton.Name = "specificCredentialRadioButton"
        Me.specificCredentialRadioButton.Size = New System.Drawing.Size(131, 17)
        Me.specificCredentialRadioButton.TabIndex = 7
        Me.specificCredentialRadioButton.Text = "Use specific credentials"
        Me.specificCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'defaultCredentialRadioButton
        '
        Me.defaultCredentialRadioButton.AutoSize = True
        Me.defaultCredentialRadioButton.Checked = True
        Me.defaultCredentialRadioButton.Location = New System.Drawing.Point(35, 24)
        Me.defaultCredentialRadioButton.Name = "defaultCredentialRadioButton"
        Me.defaultCredentialRadioButton.Size = New System.Drawing.Size(213, 17)
        Me.defaultCredentialRadioButton.TabIndex = 6
        Me.defaultCredentialRadioButton.TabStop = True
        Me.defaultCredentialRadioButton.Text = "Use default credentials (recommended)"
        Me.defaultCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "User Credentials"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(242, 400)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ProxySettingsForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(393, 435)
        Me.Controls.Add(Me.credentialPanel)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProxySettingsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy Server"
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ContainerPanel.PerformLayout()
        Me.ProxySettingsGroupBox.ResumeLayout(False)
        Me.ProxySettingsGroupBox.PerformLayout()
        Me.credentialPanel.ResumeLayout(False)
        Me.credentialPanel.PerformLayout()
        Me.specificCredentialPanel.ResumeLayout(False)
        Me.specificCredentialPanel.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents IEProxySettingsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DonotProxyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents credentialPanel As System.Windows.Forms.Panel
    Friend WithEvents specificCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents specificCredentialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents defaultCredentialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents userNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ManualProxyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents profileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProxySettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BypassLclAddressCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProxyExceptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblException As System.Windows.Forms.Label
    Friend WithEvents ProxyPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProxyAddressTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
