Imports App.Export.Ui

Namespace App.Levels
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebServiceVerifyForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebServiceVerifyForm))
        Me.UserContextPanel = New System.Windows.Forms.Panel()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.SpecifiedCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.CurrentlyLoggedOnUserRadioButton = New System.Windows.Forms.RadioButton()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.WebServiceStatusBox = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.VerifyButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WebServiceStatusBalloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.WebServiceStatusPictureBox = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UserContextPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WebServiceStatusPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserContextPanel
        '
        Me.UserContextPanel.Controls.Add(Me.ExampleLabel)
        Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
        Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
        Me.UserContextPanel.Controls.Add(Me.ProfileList)
        Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
        Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
        Me.UserContextPanel.Enabled = False
        Me.UserContextPanel.Location = New System.Drawing.Point(60, 253)
        Me.UserContextPanel.Name = ResourceStrings.dqt()
        Me.UserContextPanel.Size = New System.Drawing.Size(370, 77)
        Me.UserContextPanel.TabIndex = 3
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(72, 28)
        Me.ExampleLabel.Name = ResourceStrings.bgw()
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 42
        Me.ExampleLabel.Text = ResourceStrings.bgx()
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(339, 4)
        Me.ProfileManagerButton.Name = ResourceStrings.bgs()
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 1
        Me.ProfileManagerButton.Text = ResourceStrings.bmk()
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 51)
        Me.PasswordTextBox.Name = ResourceStrings.bgy()
        Me.PasswordTextBox.Size = New System.Drawing.Size(258, 21)
        Me.PasswordTextBox.TabIndex = 2
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(75, 5)
        Me.ProfileList.Name = ResourceStrings.bgr()
        Me.ProfileList.Size = New System.Drawing.Size(258, 21)
        Me.ProfileList.TabIndex = 0
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 54)
        Me.PasswordLabel.Name = ResourceStrings.bgz()
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = ResourceStrings.dlx()
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = ResourceStrings.dqu()
        Me.UserNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = ResourceStrings.dlz()
        '
        'SpecifiedCredentialRadioButton
        '
        Me.SpecifiedCredentialRadioButton.AutoSize = True
        Me.SpecifiedCredentialRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecifiedCredentialRadioButton.Location = New System.Drawing.Point(40, 188)
        Me.SpecifiedCredentialRadioButton.Name = ResourceStrings.dqv()
        Me.SpecifiedCredentialRadioButton.Size = New System.Drawing.Size(324, 17)
        Me.SpecifiedCredentialRadioButton.TabIndex = 2
        Me.SpecifiedCredentialRadioButton.Text = ResourceStrings.dqw()
        Me.SpecifiedCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'CurrentlyLoggedOnUserRadioButton
        '
        Me.CurrentlyLoggedOnUserRadioButton.AutoSize = True
        Me.CurrentlyLoggedOnUserRadioButton.Checked = True
        Me.CurrentlyLoggedOnUserRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentlyLoggedOnUserRadioButton.Location = New System.Drawing.Point(40, 145)
        Me.CurrentlyLoggedOnUserRadioButton.Name = ResourceStrings.dqx()
        Me.CurrentlyLoggedOnUserRadioButton.Size = New System.Drawing.Size(377, 17)
        Me.CurrentlyLoggedOnUserRadioButton.TabIndex = 1
        Me.CurrentlyLoggedOnUserRadioButton.TabStop = True
        Me.CurrentlyLoggedOnUserRadioButton.Text = ResourceStrings.dqy()
        Me.CurrentlyLoggedOnUserRadioButton.UseVisualStyleBackColor = True
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.White
        Me.TitlePanel.Controls.Add(Me.WebServiceStatusBox)
        Me.TitlePanel.Controls.Add(Me.Label1)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = ResourceStrings.dgk()
        Me.TitlePanel.Size = New System.Drawing.Size(502, 71)
        Me.TitlePanel.TabIndex = 9
        '
        'WebServiceStatusBox
        '
        Me.WebServiceStatusBox.Image = Global.My.Resources.Resources.WS_Grey
        Me.WebServiceStatusBox.Location = New System.Drawing.Point(457, 6)
        Me.WebServiceStatusBox.Name = ResourceStrings.dqz()
        Me.WebServiceStatusBox.Size = New System.Drawing.Size(40, 40)
        Me.WebServiceStatusBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WebServiceStatusBox.TabIndex = 2
        Me.WebServiceStatusBox.TabStop = False
        Me.WebServiceStatusBox.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 7)
        Me.Label1.Name = ResourceStrings.Σ()
        Me.Label1.Size = New System.Drawing.Size(451, 59)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString(ResourceStrings.dra())
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(42, 115)
        Me.URLTextBox.Name = ResourceStrings.bgj()
        Me.URLTextBox.Size = New System.Drawing.Size(442, 21)
        Me.URLTextBox.TabIndex = 0
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(8, 118)
        Me.URLLabel.Name = ResourceStrings.bgl()
        Me.URLLabel.Size = New System.Drawing.Size(33, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = ResourceStrings.bwz()
        '
        'VerifyButton
        '
        Me.VerifyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerifyButton.Location = New System.Drawing.Point(328, 430)
        Me.VerifyButton.Name = ResourceStrings.drb()
        Me.VerifyButton.Size = New System.Drawing.Size(75, 23)
        Me.VerifyButton.TabIndex = 4
        Me.VerifyButton.Text = ResourceStrings.drc()
        Me.VerifyButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(409, 430)
        Me.CloseButton.Name = ResourceStrings.cxp()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.Text = ResourceStrings.ªњ()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-2, 68)
        Me.GroupBox1.Name = ResourceStrings.bcx()
        Me.GroupBox1.Size = New System.Drawing.Size(510, 3)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'WebServiceStatusBalloonTip
        '
        Me.WebServiceStatusBalloonTip.IsBalloon = True
        '
        'StatusLabel
        '
        Me.StatusLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabel.Location = New System.Drawing.Point(81, 344)
        Me.StatusLabel.Name = ResourceStrings.bmy()
        Me.StatusLabel.Size = New System.Drawing.Size(406, 75)
        Me.StatusLabel.TabIndex = 16
        Me.StatusLabel.Text = ResourceStrings.drd()
        Me.StatusLabel.Visible = False
        '
        'WebServiceStatusPictureBox
        '
        Me.WebServiceStatusPictureBox.Location = New System.Drawing.Point(37, 344)
        Me.WebServiceStatusPictureBox.Name = ResourceStrings.dre()
        Me.WebServiceStatusPictureBox.Size = New System.Drawing.Size(38, 37)
        Me.WebServiceStatusPictureBox.TabIndex = 17
        Me.WebServiceStatusPictureBox.TabStop = False
        Me.WebServiceStatusPictureBox.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(56, 164)
        Me.Label2.Name = ResourceStrings.Ο()
        Me.Label2.Size = New System.Drawing.Size(313, 13)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = ResourceStrings.drf()
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 208)
        Me.Label4.Name = ResourceStrings.Κ()
        Me.Label4.Size = New System.Drawing.Size(441, 41)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = ResourceStrings.drg()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 75)
        Me.Label3.Name = ResourceStrings.ґ()
        Me.Label3.Size = New System.Drawing.Size(489, 33)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = ResourceStrings.drh()
        '
        'WebServiceVerifyForm
        '
        Me.AcceptButton = Me.VerifyButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 461)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.WebServiceStatusPictureBox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.VerifyButton)
        Me.Controls.Add(Me.URLTextBox)
        Me.Controls.Add(Me.URLLabel)
        Me.Controls.Add(Me.UserContextPanel)
        Me.Controls.Add(Me.SpecifiedCredentialRadioButton)
        Me.Controls.Add(Me.CurrentlyLoggedOnUserRadioButton)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.dqp()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.dri()
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WebServiceStatusPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Private WithEvents SpecifiedCredentialRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents CurrentlyLoggedOnUserRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents TitlePanel As System.Windows.Forms.Panel
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents VerifyButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents WebServiceStatusBox As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents WebServiceStatusBalloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents WebServiceStatusPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Private WithEvents Label3 As System.Windows.Forms.Label

End Class
End Namespace
