Imports System.ComponentModel
Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationSitePage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IConnectionPage

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(DestinationSitePage))
        Me.IconImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.UseUserContextOption = New System.Windows.Forms.RadioButton()
        Me.CurrentUserNoteLabel = New System.Windows.Forms.Label()
        Me.ExampleHintLabel = New System.Windows.Forms.Label()
        Me.UseCurrentIdentityRadio = New System.Windows.Forms.RadioButton()
        Me.CredentialsHeaderLabel = New System.Windows.Forms.Label()
        Me.CredentialsPanel = New System.Windows.Forms.Panel()
        Me.HelpIconPictureBox = New System.Windows.Forms.PictureBox()
        Me.AccountHintLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.UserNameComboBox = New System.Windows.Forms.ComboBox()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.URLPanel.SuspendLayout()
        Me.CredentialsPanel.SuspendLayout()
        CType(Me.HelpIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IconImageList
        '
        Me.IconImageList.ImageStream = CType(resources.GetObject(".ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.IconImageList.Images.SetKeyName(0, "create_new.gif")
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(44, 2)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.ReadOnly = True
        Me.URLTextBox.Size = New System.Drawing.Size(560, 20)
        Me.URLTextBox.TabIndex = 1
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
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(3, 6)
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(35, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "Site:"
        '
        'UseUserContextOption
        '
        Me.UseUserContextOption.AutoSize = True
        Me.UseUserContextOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseUserContextOption.Location = New System.Drawing.Point(44, 61)
        Me.UseUserContextOption.Name = "UseUserContextOption"
        Me.UseUserContextOption.Size = New System.Drawing.Size(391, 17)
        Me.UseUserContextOption.TabIndex = 4
        Me.UseUserContextOption.Text = "Alternative credentials (applies to the connection to the destination SharePoint " & _
            "site)"
        Me.UseUserContextOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.CurrentUserNoteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CurrentUserNoteLabel.Location = New System.Drawing.Point(61, 81)
        Me.CurrentUserNoteLabel.Name = "Label1"
        Me.CurrentUserNoteLabel.Size = New System.Drawing.Size(550, 21)
        Me.CurrentUserNoteLabel.TabIndex = 5
        Me.CurrentUserNoteLabel.Text = "Use alternative credentials when you want to log in to the destination SharePoint" & _
            " site as a different user."
        '
        'Label2
        '
        Me.ExampleHintLabel.AutoSize = True
        Me.ExampleHintLabel.Location = New System.Drawing.Point(61, 221)
        Me.ExampleHintLabel.Name = "Label2"
        Me.ExampleHintLabel.Size = New System.Drawing.Size(438, 13)
        Me.ExampleHintLabel.TabIndex = 9
        Me.ExampleHintLabel.Text = "If the destination site is federated use your default web credentials to connect t" & _
            "o the respective STS login page."
        '
        'RadioButton1
        '
        Me.UseCurrentIdentityRadio.AutoSize = True
        Me.UseCurrentIdentityRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseCurrentIdentityRadio.Location = New System.Drawing.Point(44, 201)
        Me.UseCurrentIdentityRadio.Name = "RadioButton1"
        Me.UseCurrentIdentityRadio.Size = New System.Drawing.Size(522, 17)
        Me.UseCurrentIdentityRadio.TabIndex = 8
        Me.UseCurrentIdentityRadio.TabStop = True
        Me.UseCurrentIdentityRadio.Text = "In federated environments use current credentials (applies to federated web appl" & _
            "ications using STS)"
        Me.UseCurrentIdentityRadio.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.CredentialsHeaderLabel.AutoSize = True
        Me.CredentialsHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CredentialsHeaderLabel.Location = New System.Drawing.Point(3, 42)
        Me.CredentialsHeaderLabel.Name = "Label3"
        Me.CredentialsHeaderLabel.Size = New System.Drawing.Size(160, 13)
        Me.CredentialsHeaderLabel.TabIndex = 12
        Me.CredentialsHeaderLabel.Text = "Destination credentials"
        '
        'GroupBox1
        '
        Me.CredentialsPanel.Controls.Add(Me.HelpIconPictureBox)
        Me.CredentialsPanel.Controls.Add(Me.AccountHintLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.BrowseButton)
        Me.CredentialsPanel.Controls.Add(Me.UserNameComboBox)
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Enabled = False
        Me.CredentialsPanel.Location = New System.Drawing.Point(90, 106)
        Me.CredentialsPanel.Name = "GroupBox1"
        Me.CredentialsPanel.Size = New System.Drawing.Size(376, 87)
        Me.CredentialsPanel.TabIndex = 13
        '
        'pbCredentialsInfo
        '
        Me.HelpIconPictureBox.Image = My.Resources.ViewSampleFilesIcon2
        Me.HelpIconPictureBox.Location = New System.Drawing.Point(55, 28)
        Me.HelpIconPictureBox.Name = "pbCredentialsInfo"
        Me.HelpIconPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.HelpIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpIconPictureBox.TabIndex = 64
        Me.HelpIconPictureBox.TabStop = False
        Me.HelpIconPictureBox.Visible = False
        '
        'Label1
        '
        Me.AccountHintLabel.AutoSize = True
        Me.AccountHintLabel.Location = New System.Drawing.Point(73, 29)
        Me.AccountHintLabel.Name = "Label1"
        Me.AccountHintLabel.Size = New System.Drawing.Size(254, 13)
        Me.AccountHintLabel.TabIndex = 3
        Me.AccountHintLabel.Text = "if you log on, this field can be left empty"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'Label6
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordLabel.Name = "Label6"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password:"
        '
        'Button3
        '
        Me.BrowseButton.Location = New System.Drawing.Point(337, 4)
        Me.BrowseButton.Name = "Button3"
        Me.BrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.UserNameComboBox.FormattingEnabled = True
        Me.UserNameComboBox.Location = New System.Drawing.Point(75, 5)
        Me.UserNameComboBox.Name = "ComboBox1"
        Me.UserNameComboBox.Size = New System.Drawing.Size(256, 21)
        Me.UserNameComboBox.TabIndex = 1
        '
        'Label4
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = "Label4"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User Name:"
        '
        'ConnectToWebView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CredentialsPanel)
        Me.Controls.Add(Me.CredentialsHeaderLabel)
        Me.Controls.Add(Me.ExampleHintLabel)
        Me.Controls.Add(Me.UseCurrentIdentityRadio)
        Me.Controls.Add(Me.CurrentUserNoteLabel)
        Me.Controls.Add(Me.UseUserContextOption)
        Me.Controls.Add(Me.URLPanel)
        Me.Description = ""
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ConnectToWebView"
        Me.Size = New System.Drawing.Size(630, 300)
        Me.ViewTitle = "Connect To Target Site"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        CType(Me.HelpIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Private WithEvents UseUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents IconImageList As System.Windows.Forms.ImageList
    Friend WithEvents CurrentUserNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ExampleHintLabel As System.Windows.Forms.Label
    Friend WithEvents UseCurrentIdentityRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CredentialsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpIconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AccountHintLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents UserNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label

End Class
End Namespace
