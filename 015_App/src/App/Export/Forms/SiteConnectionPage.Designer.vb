Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteConnectionPage
    Inherits WizardCore.WizardPageBase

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteConnectionPage))
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLComboBox = New System.Windows.Forms.ComboBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.StoredProfilePanel = New System.Windows.Forms.Panel()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileLabel = New System.Windows.Forms.Label()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.AddToFavoritesCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AuthenticationModeCombo = New System.Windows.Forms.ComboBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.URLPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'URLPanel
        '
        Me.URLPanel.Controls.Add(Me.ValuePanel)
        Me.URLPanel.Controls.Add(Me.URLLabel)
        Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.URLPanel.Location = New System.Drawing.Point(0, 0)
        Me.URLPanel.Name = "panelSharePoint_URL"
        Me.URLPanel.Size = New System.Drawing.Size(650, 26)
        Me.URLPanel.TabIndex = 0
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.URLTextBox)
        Me.ValuePanel.Controls.Add(Me.URLComboBox)
        Me.ValuePanel.Location = New System.Drawing.Point(44, 3)
        Me.ValuePanel.Name = "panelValueSharePoint_URL"
        Me.ValuePanel.Size = New System.Drawing.Size(580, 21)
        Me.ValuePanel.TabIndex = 49
        '
        'URLTextBox
        '
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLTextBox.Location = New System.Drawing.Point(0, 0)
        Me.URLTextBox.Name = "SharePoint_URL"
        Me.URLTextBox.ReadOnly = True
        Me.URLTextBox.Size = New System.Drawing.Size(580, 20)
        Me.URLTextBox.TabIndex = 2
        '
        'URLComboBox
        '
        Me.URLComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLComboBox.FormattingEnabled = True
        Me.URLComboBox.Location = New System.Drawing.Point(0, 0)
        Me.URLComboBox.Name = "cmbURL"
        Me.URLComboBox.Size = New System.Drawing.Size(580, 21)
        Me.URLComboBox.TabIndex = 1
        Me.URLComboBox.Visible = False
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(3, 6)
        Me.URLLabel.Name = "labelSharePoint_URL"
        Me.URLLabel.Size = New System.Drawing.Size(35, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "URL:"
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
        Me.StoredProfilePanel.Location = New System.Drawing.Point(0, 98)
        Me.StoredProfilePanel.Name = "panelConnectionDetails"
        Me.StoredProfilePanel.Size = New System.Drawing.Size(471, 77)
        Me.StoredProfilePanel.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(84, 29)
        Me.ExampleLabel.Name = "labelExample"
        Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = "Example: Domain\User Name, user@domain.com"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(87, 50)
        Me.PasswordTextBox.Name = "tbPassword"
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordLabel.Name = "lblPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password:"
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(340, 2)
        Me.ProfileManagerButton.Name = "cmdProfileManager"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(33, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.ProfileManagerButton, "Manage profiles…")
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(87, 3)
        Me.ProfileList.Name = "cmbProfile"
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        '
        'ProfileLabel
        '
        Me.ProfileLabel.AutoSize = True
        Me.ProfileLabel.Location = New System.Drawing.Point(3, 7)
        Me.ProfileLabel.Name = "labelProfile"
        Me.ProfileLabel.Size = New System.Drawing.Size(61, 13)
        Me.ProfileLabel.TabIndex = 0
        Me.ProfileLabel.Text = "User Name:"
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, "Go_24x24.gif")
        '
        'AddToFavoritesCheckBox
        '
        Me.AddToFavoritesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddToFavoritesCheckBox.AutoSize = True
        Me.AddToFavoritesCheckBox.Location = New System.Drawing.Point(529, 30)
        Me.AddToFavoritesCheckBox.Name = "chkFavorites"
        Me.AddToFavoritesCheckBox.Size = New System.Drawing.Size(103, 17)
        Me.AddToFavoritesCheckBox.TabIndex = 9
        Me.AddToFavoritesCheckBox.Text = "Add to favorites"
        Me.AddToFavoritesCheckBox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Authentication:"
        '
        'AuthenticationModeCombo
        '
        Me.AuthenticationModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationModeCombo.FormattingEnabled = True
        Me.AuthenticationModeCombo.Items.AddRange(New Object() {"Anonymous", "Integrated(Kerberos or NTLM)", "Integrated(NTLM Only)", "Currently logged on user"})
        Me.AuthenticationModeCombo.Location = New System.Drawing.Point(87, 62)
        Me.AuthenticationModeCombo.Name = "cmbAuthentication"
        Me.AuthenticationModeCombo.Size = New System.Drawing.Size(247, 21)
        Me.AuthenticationModeCombo.TabIndex = 14
        '
        'SiteConnectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AuthenticationModeCombo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddToFavoritesCheckBox)
        Me.Controls.Add(Me.StoredProfilePanel)
        Me.Controls.Add(Me.URLPanel)
        Me.ImageStream = resources.GetString("$this.ImageStream")
        Me.Name = "SharePointView"
        Me.Size = New System.Drawing.Size(650, 315)
        Me.ViewDescription = "Specify SharePoint web to scan for lists"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents URLPanel As Panel
    Private WithEvents URLLabel As Label
    Friend WithEvents StoredProfilePanel As Panel
    Friend WithEvents ProfileManagerButton As Button
    Friend WithEvents ProfileList As ComboBox
    Friend WithEvents ProfileLabel As Label
    Friend WithEvents ButtonImageList As ImageList
    Private WithEvents PasswordTextBox As TextBox
    Private WithEvents PasswordLabel As Label
    Friend WithEvents ExampleLabel As Label
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents ValuePanel As Panel
    Private WithEvents URLTextBox As TextBox
    Friend WithEvents URLComboBox As ComboBox
    Friend WithEvents AddToFavoritesCheckBox As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents AuthenticationModeCombo As ComboBox
End Class
End Namespace
