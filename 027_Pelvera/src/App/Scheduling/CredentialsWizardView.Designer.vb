Imports TaskWizard

Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsWizardView
    Inherits Pelvera.Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
 Me.components = New System.ComponentModel.Container
 Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsWizardView))
 Me.UserContextPanel = New System.Windows.Forms.Panel
 Me.PasswordTextBox = New System.Windows.Forms.TextBox
 Me.PasswordLabel = New System.Windows.Forms.Label
 Me.ProfileList = New System.Windows.Forms.ComboBox
 Me.ProfileManagerButton = New System.Windows.Forms.Button
 Me.UserNameLabel = New System.Windows.Forms.Label
 Me.Label1 = New System.Windows.Forms.Label
 Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
 Me.Label3 = New System.Windows.Forms.Label
 Me.AuthenticationComboBox = New System.Windows.Forms.ComboBox
 Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
 Me.panelOnedriveOptions = New System.Windows.Forms.Panel
 Me.Panel2 = New System.Windows.Forms.Panel
 Me.TabControl = New System.Windows.Forms.TabControl
 Me.InteractivePage = New System.Windows.Forms.TabPage
 Me.Label6 = New System.Windows.Forms.Label
 Me.URLTextBox = New System.Windows.Forms.TextBox
 Me.Label4 = New System.Windows.Forms.Label
 Me.SchedulePage = New System.Windows.Forms.TabPage
 Me.Label7 = New System.Windows.Forms.Label
 Me.ACUTextBox = New System.Windows.Forms.TextBox
 Me.Label5 = New System.Windows.Forms.Label
 Me.Panel3 = New System.Windows.Forms.Panel
 Me.SelectedUsersRadioButton = New System.Windows.Forms.RadioButton
 Me.AllUsersRadioButton = New System.Windows.Forms.RadioButton
 Me.Label2 = New System.Windows.Forms.Label
 Me.SingleUserRadioButton = New System.Windows.Forms.RadioButton
 Me.panelCredential = New System.Windows.Forms.Panel
 Me.panelUsers = New System.Windows.Forms.Panel
 Me.txtdestination = New System.Windows.Forms.TextBox
 Me.Label8 = New System.Windows.Forms.Label
 Me.TitleLabel = New System.Windows.Forms.Label
 Me.pnlOneDrive = New System.Windows.Forms.Panel
 CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
 Me.UserContextPanel.SuspendLayout()
 Me.panelOnedriveOptions.SuspendLayout()
 Me.Panel2.SuspendLayout()
 Me.TabControl.SuspendLayout()
 Me.InteractivePage.SuspendLayout()
 Me.SchedulePage.SuspendLayout()
 Me.Panel3.SuspendLayout()
 Me.panelCredential.SuspendLayout()
 Me.panelUsers.SuspendLayout()
 Me.pnlOneDrive.SuspendLayout()
 Me.SuspendLayout()
 '
 'UserContextPanel
 '
 Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
 Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
 Me.UserContextPanel.Controls.Add(Me.ProfileList)
 Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
 Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
 Me.UserContextPanel.Controls.Add(Me.Label1)
 Me.UserContextPanel.Location = New System.Drawing.Point(15, 28)
 Me.UserContextPanel.Name = ResourceStrings.ф()
 Me.UserContextPanel.Size = New System.Drawing.Size(537, 79)
 Me.UserContextPanel.TabIndex = 13
 '
 'PasswordTextBox
 '
 Me.PasswordTextBox.Location = New System.Drawing.Point(98, 55)
 Me.PasswordTextBox.Name = ResourceStrings.ч()
 Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
 Me.PasswordTextBox.TabIndex = 19
 Me.PasswordTextBox.UseSystemPasswordChar = True
 '
 'PasswordLabel
 '
 Me.PasswordLabel.AutoSize = True
 Me.PasswordLabel.Location = New System.Drawing.Point(-1, 55)
 Me.PasswordLabel.Name = ResourceStrings.ц()
 Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
 Me.PasswordLabel.TabIndex = 18
 Me.PasswordLabel.Text = ResourceStrings.ijt()
 '
 'ProfileList
 '
 Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
 Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
 Me.ProfileList.FormattingEnabled = True
 Me.ProfileList.Location = New System.Drawing.Point(98, 12)
 Me.ProfileList.Name = ResourceStrings.dpi()
 Me.ProfileList.Size = New System.Drawing.Size(256, 21)
 Me.ProfileList.TabIndex = 15
 '
 'ProfileManagerButton
 '
 Me.ProfileManagerButton.Location = New System.Drawing.Point(369, 12)
 Me.ProfileManagerButton.Name = ResourceStrings.ш()
 Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
 Me.ProfileManagerButton.TabIndex = 16
 Me.ProfileManagerButton.Text = ResourceStrings.dph()
 Me.ProfileManagerButton.UseVisualStyleBackColor = True
 '
 'UserNameLabel
 '
 Me.UserNameLabel.AutoSize = True
 Me.UserNameLabel.Location = New System.Drawing.Point(-1, 15)
 Me.UserNameLabel.Name = ResourceStrings.щ()
 Me.UserNameLabel.Size = New System.Drawing.Size(66, 13)
 Me.UserNameLabel.TabIndex = 14
 Me.UserNameLabel.Text = ResourceStrings.ъ()
 '
 'Label1
 '
 Me.Label1.AutoSize = True
 Me.Label1.Location = New System.Drawing.Point(95, 36)
 Me.Label1.Name = ResourceStrings.dpm()
 Me.Label1.Size = New System.Drawing.Size(254, 13)
 Me.Label1.TabIndex = 17
 Me.Label1.Text = ResourceStrings.dpj()
 '
 'AboutStoredCredentialBaloonTip
 '
 Me.AboutStoredCredentialBaloonTip.IsBalloon = True
 '
 'Label3
 '
 Me.Label3.AutoSize = True
 Me.Label3.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label3.Location = New System.Drawing.Point(13, 3)
 Me.Label3.Name = ResourceStrings.dpo()
 Me.Label3.Size = New System.Drawing.Size(81, 13)
 Me.Label3.TabIndex = 11
 Me.Label3.Text = ResourceStrings.у()
 '
 'AuthenticationComboBox
 '
 Me.AuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
 Me.AuthenticationComboBox.FormattingEnabled = True
 Me.AuthenticationComboBox.Items.AddRange(New Object() {ResourceStrings.н(), ResourceStrings.о(), ResourceStrings.п(), ResourceStrings.р()})
 Me.AuthenticationComboBox.Location = New System.Drawing.Point(113, 3)
 Me.AuthenticationComboBox.Name = ResourceStrings.с()
 Me.AuthenticationComboBox.Size = New System.Drawing.Size(256, 21)
 Me.AuthenticationComboBox.TabIndex = 12
 '
 'BaloonTip
 '
 Me.BaloonTip.IsBalloon = True
 '
 'panelOnedriveOptions
 '
 Me.panelOnedriveOptions.Controls.Add(Me.Panel2)
 Me.panelOnedriveOptions.Controls.Add(Me.Panel3)
 Me.panelOnedriveOptions.Dock = System.Windows.Forms.DockStyle.Top
 Me.panelOnedriveOptions.Location = New System.Drawing.Point(0, 0)
 Me.panelOnedriveOptions.Name = ResourceStrings.ªі()
 Me.panelOnedriveOptions.Size = New System.Drawing.Size(630, 91)
 Me.panelOnedriveOptions.TabIndex = 7
 '
 'Panel2
 '
 Me.Panel2.Controls.Add(Me.TabControl)
 Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
 Me.Panel2.Location = New System.Drawing.Point(0, 27)
 Me.Panel2.Name = ResourceStrings.eio()
 Me.Panel2.Size = New System.Drawing.Size(630, 64)
 Me.Panel2.TabIndex = 1
 '
 'TabControl
 '
 Me.TabControl.Appearance = System.Windows.Forms.TabAppearance.Buttons
 Me.TabControl.Controls.Add(Me.InteractivePage)
 Me.TabControl.Controls.Add(Me.SchedulePage)
 Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
 Me.TabControl.ItemSize = New System.Drawing.Size(0, 1)
 Me.TabControl.Location = New System.Drawing.Point(0, 0)
 Me.TabControl.Name = ResourceStrings.ªπ()
 Me.TabControl.SelectedIndex = 0
 Me.TabControl.Size = New System.Drawing.Size(630, 64)
 Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
 Me.TabControl.TabIndex = 18
 '
 'InteractivePage
 '
 Me.InteractivePage.Controls.Add(Me.Label6)
 Me.InteractivePage.Controls.Add(Me.URLTextBox)
 Me.InteractivePage.Controls.Add(Me.Label4)
 Me.InteractivePage.Location = New System.Drawing.Point(4, 5)
 Me.InteractivePage.Name = ResourceStrings.ªρ()
 Me.InteractivePage.Padding = New System.Windows.Forms.Padding(3)
 Me.InteractivePage.Size = New System.Drawing.Size(622, 55)
 Me.InteractivePage.TabIndex = 0
 Me.InteractivePage.Text = ResourceStrings.fdw()
 Me.InteractivePage.UseVisualStyleBackColor = True
 '
 'Label6
 '
 Me.Label6.AutoSize = True
 Me.Label6.Font = New System.Drawing.Font(ResourceStrings.Έ(), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label6.Location = New System.Drawing.Point(130, 34)
 Me.Label6.Name = ResourceStrings.ы()
 Me.Label6.Size = New System.Drawing.Size(441, 11)
 Me.Label6.TabIndex = 6
 Me.Label6.Text = ResourceStrings.ªї()
 '
 'URLTextBox
 '
 Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
 Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
 Me.URLTextBox.Location = New System.Drawing.Point(112, 10)
 Me.URLTextBox.Name = ResourceStrings.л()
 Me.URLTextBox.Size = New System.Drawing.Size(457, 20)
 Me.URLTextBox.TabIndex = 5
 '
 'Label4
 '
 Me.Label4.AutoSize = True
 Me.Label4.Location = New System.Drawing.Point(9, 13)
 Me.Label4.Name = ResourceStrings.dpk()
 Me.Label4.Size = New System.Drawing.Size(80, 13)
 Me.Label4.TabIndex = 4
 Me.Label4.Text = ResourceStrings.ªј()
 '
 'SchedulePage
 '
 Me.SchedulePage.AutoScroll = True
 Me.SchedulePage.Controls.Add(Me.Label7)
 Me.SchedulePage.Controls.Add(Me.ACUTextBox)
 Me.SchedulePage.Controls.Add(Me.Label5)
 Me.SchedulePage.Location = New System.Drawing.Point(4, 5)
 Me.SchedulePage.Name = ResourceStrings.ªς()
 Me.SchedulePage.Padding = New System.Windows.Forms.Padding(3)
 Me.SchedulePage.Size = New System.Drawing.Size(622, 55)
 Me.SchedulePage.TabIndex = 1
 Me.SchedulePage.Text = ResourceStrings.ªσ()
 Me.SchedulePage.UseVisualStyleBackColor = True
 '
 'Label7
 '
 Me.Label7.AutoSize = True
 Me.Label7.Font = New System.Drawing.Font(ResourceStrings.Έ(), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label7.Location = New System.Drawing.Point(342, 35)
 Me.Label7.Name = ResourceStrings.й()
 Me.Label7.Size = New System.Drawing.Size(228, 11)
 Me.Label7.TabIndex = 6
 Me.Label7.Text = ResourceStrings.ªљ()
 '
 'ACUTextBox
 '
 Me.ACUTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
 Me.ACUTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
 Me.ACUTextBox.Location = New System.Drawing.Point(109, 10)
 Me.ACUTextBox.Name = ResourceStrings.ªњ()
 Me.ACUTextBox.Size = New System.Drawing.Size(457, 20)
 Me.ACUTextBox.TabIndex = 5
 '
 'Label5
 '
 Me.Label5.AutoSize = True
 Me.Label5.Location = New System.Drawing.Point(9, 13)
 Me.Label5.Name = ResourceStrings.т()
 Me.Label5.Size = New System.Drawing.Size(98, 13)
 Me.Label5.TabIndex = 4
 Me.Label5.Text = ResourceStrings.ªћ()
 '
 'Panel3
 '
 Me.Panel3.Controls.Add(Me.SelectedUsersRadioButton)
 Me.Panel3.Controls.Add(Me.AllUsersRadioButton)
 Me.Panel3.Controls.Add(Me.Label2)
 Me.Panel3.Controls.Add(Me.SingleUserRadioButton)
 Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
 Me.Panel3.Location = New System.Drawing.Point(0, 0)
 Me.Panel3.Name = ResourceStrings.eii()
 Me.Panel3.Size = New System.Drawing.Size(630, 27)
 Me.Panel3.TabIndex = 0
 '
 'SelectedUsersRadioButton
 '
 Me.SelectedUsersRadioButton.AutoSize = True
 Me.SelectedUsersRadioButton.Location = New System.Drawing.Point(249, 3)
 Me.SelectedUsersRadioButton.Name = ResourceStrings.ªќ()
 Me.SelectedUsersRadioButton.Size = New System.Drawing.Size(98, 17)
 Me.SelectedUsersRadioButton.TabIndex = 2
 Me.SelectedUsersRadioButton.Text = ResourceStrings.ªў()
 Me.SelectedUsersRadioButton.UseVisualStyleBackColor = True
 '
 'AllUsersRadioButton
 '
 Me.AllUsersRadioButton.AutoSize = True
 Me.AllUsersRadioButton.Location = New System.Drawing.Point(352, 3)
 Me.AllUsersRadioButton.Name = ResourceStrings.ªџ()
 Me.AllUsersRadioButton.Size = New System.Drawing.Size(203, 17)
 Me.AllUsersRadioButton.TabIndex = 3
 Me.AllUsersRadioButton.Text = ResourceStrings.ªҐ()
 Me.AllUsersRadioButton.UseVisualStyleBackColor = True
 '
 'Label2
 '
 Me.Label2.AutoSize = True
 Me.Label2.Location = New System.Drawing.Point(13, 5)
 Me.Label2.Name = ResourceStrings.dpq()
 Me.Label2.Size = New System.Drawing.Size(138, 13)
 Me.Label2.TabIndex = 1
 Me.Label2.Text = ResourceStrings.ªґ()
 '
 'SingleUserRadioButton
 '
 Me.SingleUserRadioButton.AutoSize = True
 Me.SingleUserRadioButton.Checked = True
 Me.SingleUserRadioButton.Location = New System.Drawing.Point(162, 3)
 Me.SingleUserRadioButton.Name = ResourceStrings.ªҒ()
 Me.SingleUserRadioButton.Size = New System.Drawing.Size(82, 17)
 Me.SingleUserRadioButton.TabIndex = 1
 Me.SingleUserRadioButton.TabStop = True
 Me.SingleUserRadioButton.Text = ResourceStrings.ªғ()
 Me.SingleUserRadioButton.UseVisualStyleBackColor = True
 '
 'panelCredential
 '
 Me.panelCredential.Controls.Add(Me.UserContextPanel)
 Me.panelCredential.Controls.Add(Me.Label3)
 Me.panelCredential.Controls.Add(Me.AuthenticationComboBox)
 Me.panelCredential.Dock = System.Windows.Forms.DockStyle.Fill
 Me.panelCredential.Location = New System.Drawing.Point(0, 186)
 Me.panelCredential.Name = ResourceStrings.ªҖ()
 Me.panelCredential.Size = New System.Drawing.Size(630, 121)
 Me.panelCredential.TabIndex = 10
 '
 'panelUsers
 '
 Me.panelUsers.Controls.Add(Me.txtdestination)
 Me.panelUsers.Controls.Add(Me.Label8)
 Me.panelUsers.Controls.Add(Me.TitleLabel)
 Me.panelUsers.Dock = System.Windows.Forms.DockStyle.Fill
 Me.panelUsers.Location = New System.Drawing.Point(0, 91)
 Me.panelUsers.Name = ResourceStrings.ªҗ()
 Me.panelUsers.Size = New System.Drawing.Size(630, 95)
 Me.panelUsers.TabIndex = 7
 Me.panelUsers.Visible = False
 '
 'txtdestination
 '
 Me.txtdestination.Location = New System.Drawing.Point(113, 6)
 Me.txtdestination.MaxLength = 2147483647
 Me.txtdestination.Multiline = True
 Me.txtdestination.Name = ResourceStrings.fsc()
 Me.txtdestination.ScrollBars = System.Windows.Forms.ScrollBars.Both
 Me.txtdestination.Size = New System.Drawing.Size(458, 76)
 Me.txtdestination.TabIndex = 8
 Me.txtdestination.WordWrap = False
 '
 'Label8
 '
 Me.Label8.AutoSize = True
 Me.Label8.Font = New System.Drawing.Font(ResourceStrings.Έ(), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label8.Location = New System.Drawing.Point(359, 81)
 Me.Label8.Name = ResourceStrings.ªҚ()
 Me.Label8.Size = New System.Drawing.Size(215, 11)
 Me.Label8.TabIndex = 9
 Me.Label8.Text = ResourceStrings.ªқ()
 '
 'TitleLabel
 '
 Me.TitleLabel.Location = New System.Drawing.Point(13, 9)
 Me.TitleLabel.Name = ResourceStrings.dqa()
 Me.TitleLabel.Size = New System.Drawing.Size(94, 39)
 Me.TitleLabel.TabIndex = 23
 Me.TitleLabel.Text = ResourceStrings.ªҜ()
 '
 'pnlOneDrive
 '
 Me.pnlOneDrive.Controls.Add(Me.panelUsers)
 Me.pnlOneDrive.Controls.Add(Me.panelOnedriveOptions)
 Me.pnlOneDrive.Dock = System.Windows.Forms.DockStyle.Top
 Me.pnlOneDrive.Location = New System.Drawing.Point(0, 0)
 Me.pnlOneDrive.Name = ResourceStrings.ªҝ()
 Me.pnlOneDrive.Size = New System.Drawing.Size(630, 186)
 Me.pnlOneDrive.TabIndex = 27
 '
 'CredentialsWizardView
 '
 Me.Controls.Add(Me.panelCredential)
 Me.Controls.Add(Me.pnlOneDrive)
 Me.Description = resources.GetString(ResourceStrings.fxx())
 Me.Name = ResourceStrings.ªѕ()
 Me.Size = New System.Drawing.Size(630, 307)
 Me.Title = ResourceStrings.ªҢ()
 CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
 Me.UserContextPanel.ResumeLayout(False)
 Me.UserContextPanel.PerformLayout()
 Me.panelOnedriveOptions.ResumeLayout(False)
 Me.Panel2.ResumeLayout(False)
 Me.TabControl.ResumeLayout(False)
 Me.InteractivePage.ResumeLayout(False)
 Me.InteractivePage.PerformLayout()
 Me.SchedulePage.ResumeLayout(False)
 Me.SchedulePage.PerformLayout()
 Me.Panel3.ResumeLayout(False)
 Me.Panel3.PerformLayout()
 Me.panelCredential.ResumeLayout(False)
 Me.panelCredential.PerformLayout()
 Me.panelUsers.ResumeLayout(False)
 Me.panelUsers.PerformLayout()
 Me.pnlOneDrive.ResumeLayout(False)
 Me.ResumeLayout(False)

    End Sub
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents panelOnedriveOptions As System.Windows.Forms.Panel
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AllUsersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SingleUserRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents InteractivePage As System.Windows.Forms.TabPage
    Friend WithEvents URLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SchedulePage As System.Windows.Forms.TabPage
    Friend WithEvents ACUTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SelectedUsersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents panelCredential As System.Windows.Forms.Panel
    Private WithEvents panelUsers As System.Windows.Forms.Panel
    Friend WithEvents txtdestination As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents pnlOneDrive As System.Windows.Forms.Panel

End Class
End Namespace
