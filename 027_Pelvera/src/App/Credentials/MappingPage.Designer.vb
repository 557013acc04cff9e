Imports App.Wizard

Namespace App.Credentials

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class MappingPage
        Inherits ReportData.WizardPageBase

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
            Dim lblCollection As System.Windows.Forms.Label
            Dim lblCML As System.Windows.Forms.Label
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingPage))
            Me.ValueLabel = New System.Windows.Forms.Label()
            Me.ModeLabel = New System.Windows.Forms.Label()
            Me.ButtonIcons = New System.Windows.Forms.ImageList(Me.components)
            Me.ShowAllRadio = New System.Windows.Forms.RadioButton()
            Me.UseListRadio = New System.Windows.Forms.RadioButton()
            Me.SettingsPanel = New System.Windows.Forms.Panel()
            Me.ValuePanel = New System.Windows.Forms.Panel()
            Me.OptionComboBox = New System.Windows.Forms.ComboBox()
            Me.ValueTextBox = New System.Windows.Forms.TextBox()
            Me.DatePicker = New System.Windows.Forms.DateTimePicker()
            Me.OptionsPanel = New System.Windows.Forms.Panel()
            Me.PrimaryOptionRadio = New System.Windows.Forms.RadioButton()
            Me.SecondaryOptionRadio = New System.Windows.Forms.RadioButton()
            Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox()
            Me.ItemsListBox = New System.Windows.Forms.ListBox()
            Me.ItemsLabel = New System.Windows.Forms.Label()
            Me.ClearButton = New System.Windows.Forms.Button()
            Me.RemoveButton = New System.Windows.Forms.Button()
            Me.RemoveSuffixButton = New System.Windows.Forms.Button()
            Me.RemovePrefixButton = New System.Windows.Forms.Button()
            Me.SuffixButton = New System.Windows.Forms.Button()
            Me.PrefixButton = New System.Windows.Forms.Button()
            Me.AddButton = New System.Windows.Forms.Button()
            Me.SelectButton = New System.Windows.Forms.Button()
            Me.FieldComboBox = New System.Windows.Forms.ComboBox()
            Me.FormatComboBox = New System.Windows.Forms.ComboBox()
            lblCML = New System.Windows.Forms.Label()
            lblCollection = New System.Windows.Forms.Label()
            Me.SettingsPanel.SuspendLayout()
            Me.ValuePanel.SuspendLayout()
            Me.OptionsPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'lblCML
            '
            lblCML.AutoSize = True
            lblCML.Location = New System.Drawing.Point(229, 9)
            lblCML.Name = Strings2.ckp()
            lblCML.Size = New System.Drawing.Size(51, 13)
            lblCML.TabIndex = 2
            lblCML.Text = Strings2.evr()
            '
            'lblCollection
            '
            lblCollection.AutoSize = True
            lblCollection.Location = New System.Drawing.Point(3, 9)
            lblCollection.Name = Strings2.cog()
            lblCollection.Size = New System.Drawing.Size(59, 13)
            lblCollection.TabIndex = 0
            lblCollection.Text = Strings2.evs()
            '
            'ValueLabel
            '
            Me.ValueLabel.AutoSize = True
            Me.ValueLabel.Location = New System.Drawing.Point(343, 9)
            Me.ValueLabel.Name = Strings2.cks()
            Me.ValueLabel.Size = New System.Drawing.Size(33, 13)
            Me.ValueLabel.TabIndex = 4
            Me.ValueLabel.Text = Strings2.eti()
            '
            'ModeLabel
            '
            Me.ModeLabel.AutoSize = True
            Me.ModeLabel.Location = New System.Drawing.Point(4, 5)
            Me.ModeLabel.Name = Strings2.evt()
            Me.ModeLabel.Size = New System.Drawing.Size(229, 13)
            Me.ModeLabel.TabIndex = 24
            Me.ModeLabel.Text = Strings2.evu()
            '
            'ButtonIcons
            '
            Me.ButtonIcons.ImageStream = CType(resources.GetObject(Strings2.evv()), System.Windows.Forms.ImageListStreamer)
            Me.ButtonIcons.TransparentColor = System.Drawing.Color.Fuchsia
            Me.ButtonIcons.Images.SetKeyName(0, Strings2.evw())
            Me.ButtonIcons.Images.SetKeyName(1, Strings2.evx())
            Me.ButtonIcons.Images.SetKeyName(2, Strings2.evy())
            Me.ButtonIcons.Images.SetKeyName(3, Strings2.evz())
            Me.ButtonIcons.Images.SetKeyName(4, Strings2.ewa())
            Me.ButtonIcons.Images.SetKeyName(5, Strings2.ewb())
            '
            'ShowAllRadio
            '
            Me.ShowAllRadio.AutoSize = True
            Me.ShowAllRadio.Checked = True
            Me.ShowAllRadio.Location = New System.Drawing.Point(7, 0)
            Me.ShowAllRadio.Name = Strings2.ewc()
            Me.ShowAllRadio.Size = New System.Drawing.Size(191, 17)
            Me.ShowAllRadio.TabIndex = 0
            Me.ShowAllRadio.TabStop = True
            Me.ShowAllRadio.Text = Strings2.ewd()
            Me.ShowAllRadio.UseVisualStyleBackColor = True
            '
            'UseListRadio
            '
            Me.UseListRadio.AutoSize = True
            Me.UseListRadio.Location = New System.Drawing.Point(235, 0)
            Me.UseListRadio.Name = Strings2.ewe()
            Me.UseListRadio.Size = New System.Drawing.Size(200, 17)
            Me.UseListRadio.TabIndex = 1
            Me.UseListRadio.Text = Strings2.ewf()
            Me.UseListRadio.UseVisualStyleBackColor = True
            '
            'SettingsPanel
            '
            Me.SettingsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SettingsPanel.Controls.Add(Me.ValuePanel)
            Me.SettingsPanel.Controls.Add(Me.OptionsPanel)
            Me.SettingsPanel.Controls.Add(Me.SeparatorGroupBox)
            Me.SettingsPanel.Controls.Add(Me.ItemsListBox)
            Me.SettingsPanel.Controls.Add(Me.ItemsLabel)
            Me.SettingsPanel.Controls.Add(Me.ClearButton)
            Me.SettingsPanel.Controls.Add(Me.RemoveButton)
            Me.SettingsPanel.Controls.Add(Me.RemoveSuffixButton)
            Me.SettingsPanel.Controls.Add(Me.RemovePrefixButton)
            Me.SettingsPanel.Controls.Add(Me.SuffixButton)
            Me.SettingsPanel.Controls.Add(Me.PrefixButton)
            Me.SettingsPanel.Controls.Add(Me.AddButton)
            Me.SettingsPanel.Controls.Add(Me.SelectButton)
            Me.SettingsPanel.Controls.Add(Me.FieldComboBox)
            Me.SettingsPanel.Controls.Add(Me.FormatComboBox)
            Me.SettingsPanel.Controls.Add(lblCML)
            Me.SettingsPanel.Controls.Add(Me.ValueLabel)
            Me.SettingsPanel.Controls.Add(lblCollection)
            Me.SettingsPanel.Location = New System.Drawing.Point(0, 17)
            Me.SettingsPanel.Name = Strings2.ewg()
            Me.SettingsPanel.Size = New System.Drawing.Size(629, 287)
            Me.SettingsPanel.TabIndex = 2
            '
            'ValuePanel
            '
            Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ValuePanel.Controls.Add(Me.OptionComboBox)
            Me.ValuePanel.Controls.Add(Me.ValueTextBox)
            Me.ValuePanel.Controls.Add(Me.DatePicker)
            Me.ValuePanel.Location = New System.Drawing.Point(341, 25)
            Me.ValuePanel.Name = Strings2.ewh()
            Me.ValuePanel.Size = New System.Drawing.Size(284, 21)
            Me.ValuePanel.TabIndex = 5
            '
            'OptionComboBox
            '
            Me.OptionComboBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.OptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.OptionComboBox.FormattingEnabled = True
            Me.OptionComboBox.Location = New System.Drawing.Point(0, 0)
            Me.OptionComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
            Me.OptionComboBox.Name = Strings2.ewi()
            Me.OptionComboBox.Size = New System.Drawing.Size(284, 21)
            Me.OptionComboBox.TabIndex = 58
            '
            'ValueTextBox
            '
            Me.ValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ValueTextBox.Location = New System.Drawing.Point(0, 0)
            Me.ValueTextBox.Margin = New System.Windows.Forms.Padding(0)
            Me.ValueTextBox.Name = Strings2.ªª()
            Me.ValueTextBox.Size = New System.Drawing.Size(284, 21)
            Me.ValueTextBox.TabIndex = 5
            '
            'DatePicker
            '
            Me.DatePicker.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
            Me.DatePicker.Location = New System.Drawing.Point(0, 0)
            Me.DatePicker.Name = Strings2.ewj()
            Me.DatePicker.Size = New System.Drawing.Size(284, 21)
            Me.DatePicker.TabIndex = 6
            Me.DatePicker.Visible = False
            '
            'OptionsPanel
            '
            Me.OptionsPanel.Controls.Add(Me.ModeLabel)
            Me.OptionsPanel.Controls.Add(Me.PrimaryOptionRadio)
            Me.OptionsPanel.Controls.Add(Me.SecondaryOptionRadio)
            Me.OptionsPanel.Location = New System.Drawing.Point(3, 254)
            Me.OptionsPanel.Name = Strings2.Δ()
            Me.OptionsPanel.Size = New System.Drawing.Size(622, 22)
            Me.OptionsPanel.TabIndex = 57
            '
            'PrimaryOptionRadio
            '
            Me.PrimaryOptionRadio.AutoSize = True
            Me.PrimaryOptionRadio.Checked = True
            Me.PrimaryOptionRadio.Location = New System.Drawing.Point(239, 3)
            Me.PrimaryOptionRadio.Name = Strings2.ewk()
            Me.PrimaryOptionRadio.Size = New System.Drawing.Size(65, 17)
            Me.PrimaryOptionRadio.TabIndex = 22
            Me.PrimaryOptionRadio.TabStop = True
            Me.PrimaryOptionRadio.Text = Strings2.ewl()
            Me.PrimaryOptionRadio.UseVisualStyleBackColor = True
            '
            'SecondaryOptionRadio
            '
            Me.SecondaryOptionRadio.AutoSize = True
            Me.SecondaryOptionRadio.Location = New System.Drawing.Point(310, 3)
            Me.SecondaryOptionRadio.Name = Strings2.ewm()
            Me.SecondaryOptionRadio.Size = New System.Drawing.Size(84, 17)
            Me.SecondaryOptionRadio.TabIndex = 23
            Me.SecondaryOptionRadio.Text = Strings2.ewn()
            Me.SecondaryOptionRadio.UseVisualStyleBackColor = True
            '
            'SeparatorGroupBox
            '
            Me.SeparatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SeparatorGroupBox.Location = New System.Drawing.Point(5, 1)
            Me.SeparatorGroupBox.Name = Strings2.ekf()
            Me.SeparatorGroupBox.Size = New System.Drawing.Size(620, 3)
            Me.SeparatorGroupBox.TabIndex = 56
            Me.SeparatorGroupBox.TabStop = False
            '
            'ItemsListBox
            '
            Me.ItemsListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ItemsListBox.FormattingEnabled = True
            Me.ItemsListBox.IntegralHeight = False
            Me.ItemsListBox.Location = New System.Drawing.Point(5, 98)
            Me.ItemsListBox.Name = Strings2.ewo()
            Me.ItemsListBox.Size = New System.Drawing.Size(620, 151)
            Me.ItemsListBox.TabIndex = 55
            '
            'ItemsLabel
            '
            Me.ItemsLabel.AutoSize = True
            Me.ItemsLabel.Location = New System.Drawing.Point(3, 84)
            Me.ItemsLabel.Name = Strings2.ђ()
            Me.ItemsLabel.Size = New System.Drawing.Size(61, 13)
            Me.ItemsLabel.TabIndex = 54
            Me.ItemsLabel.Text = Strings2.ewp()
            Me.ItemsLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'ClearButton
            '
            Me.ClearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ClearButton.ImageIndex = 5
            Me.ClearButton.ImageList = Me.ButtonIcons
            Me.ClearButton.Location = New System.Drawing.Point(594, 72)
            Me.ClearButton.Name = Strings2.ªµ()
            Me.ClearButton.Size = New System.Drawing.Size(32, 23)
            Me.ClearButton.TabIndex = 53
            Me.ClearButton.UseVisualStyleBackColor = True
            '
            'RemoveButton
            '
            Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.RemoveButton.ImageIndex = 3
            Me.RemoveButton.ImageList = Me.ButtonIcons
            Me.RemoveButton.Location = New System.Drawing.Point(563, 72)
            Me.RemoveButton.Name = Strings2.ewq()
            Me.RemoveButton.Size = New System.Drawing.Size(32, 23)
            Me.RemoveButton.TabIndex = 52
            Me.RemoveButton.UseVisualStyleBackColor = True
            '
            'RemoveSuffixButton
            '
            Me.RemoveSuffixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.RemoveSuffixButton.ImageIndex = 2
            Me.RemoveSuffixButton.ImageList = Me.ButtonIcons
            Me.RemoveSuffixButton.Location = New System.Drawing.Point(532, 72)
            Me.RemoveSuffixButton.Name = Strings2.ewr()
            Me.RemoveSuffixButton.Size = New System.Drawing.Size(32, 23)
            Me.RemoveSuffixButton.TabIndex = 51
            Me.RemoveSuffixButton.UseVisualStyleBackColor = True
            '
            'RemovePrefixButton
            '
            Me.RemovePrefixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.RemovePrefixButton.ImageIndex = 4
            Me.RemovePrefixButton.ImageList = Me.ButtonIcons
            Me.RemovePrefixButton.Location = New System.Drawing.Point(501, 72)
            Me.RemovePrefixButton.Name = Strings2.ews()
            Me.RemovePrefixButton.Size = New System.Drawing.Size(32, 23)
            Me.RemovePrefixButton.TabIndex = 50
            Me.RemovePrefixButton.UseVisualStyleBackColor = True
            '
            'SuffixButton
            '
            Me.SuffixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SuffixButton.ImageIndex = 1
            Me.SuffixButton.ImageList = Me.ButtonIcons
            Me.SuffixButton.Location = New System.Drawing.Point(470, 72)
            Me.SuffixButton.Name = Strings2.ewt()
            Me.SuffixButton.Size = New System.Drawing.Size(32, 23)
            Me.SuffixButton.TabIndex = 49
            Me.SuffixButton.UseVisualStyleBackColor = True
            '
            'PrefixButton
            '
            Me.PrefixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.PrefixButton.ImageIndex = 0
            Me.PrefixButton.ImageList = Me.ButtonIcons
            Me.PrefixButton.Location = New System.Drawing.Point(439, 72)
            Me.PrefixButton.Name = Strings2.ªº()
            Me.PrefixButton.Size = New System.Drawing.Size(32, 23)
            Me.PrefixButton.TabIndex = 48
            Me.PrefixButton.UseVisualStyleBackColor = True
            '
            'AddButton
            '
            Me.AddButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AddButton.Location = New System.Drawing.Point(341, 48)
            Me.AddButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
            Me.AddButton.Name = Strings2.ewu()
            Me.AddButton.Size = New System.Drawing.Size(285, 23)
            Me.AddButton.TabIndex = 47
            Me.AddButton.Text = Strings2.ewv()
            Me.AddButton.UseVisualStyleBackColor = True
            '
            'SelectButton
            '
            Me.SelectButton.Location = New System.Drawing.Point(6, 48)
            Me.SelectButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
            Me.SelectButton.Name = Strings2.eww()
            Me.SelectButton.Size = New System.Drawing.Size(221, 23)
            Me.SelectButton.TabIndex = 46
            Me.SelectButton.Text = Strings2.etz()
            Me.SelectButton.UseVisualStyleBackColor = True
            '
            'FieldComboBox
            '
            Me.FieldComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.FieldComboBox.FormattingEnabled = True
            Me.FieldComboBox.Location = New System.Drawing.Point(6, 25)
            Me.FieldComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
            Me.FieldComboBox.Name = Strings2.ewx()
            Me.FieldComboBox.Size = New System.Drawing.Size(221, 21)
            Me.FieldComboBox.TabIndex = 1
            '
            'FormatComboBox
            '
            Me.FormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.FormatComboBox.FormattingEnabled = True
            Me.FormatComboBox.Location = New System.Drawing.Point(232, 25)
            Me.FormatComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
            Me.FormatComboBox.Name = Strings2.ewy()
            Me.FormatComboBox.Size = New System.Drawing.Size(104, 21)
            Me.FormatComboBox.TabIndex = 3
            '
            'MappingPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.SettingsPanel)
            Me.Controls.Add(Me.ShowAllRadio)
            Me.Controls.Add(Me.UseListRadio)
            Me.SetDescription(Strings2.ªΈ())
            Me.SetDescriptionVisible(True)
            Me.Name = Strings2.eua()
            Me.Size = New System.Drawing.Size(630, 307)
            Me.SetTitle(Strings2.ªΉ())
            Me.SettingsPanel.ResumeLayout(False)
            Me.SettingsPanel.PerformLayout()
            Me.ValuePanel.ResumeLayout(False)
            Me.ValuePanel.PerformLayout()
            Me.OptionsPanel.ResumeLayout(False)
            Me.OptionsPanel.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents ButtonIcons As System.Windows.Forms.ImageList
        Friend WithEvents ShowAllRadio As System.Windows.Forms.RadioButton
        Friend WithEvents UseListRadio As System.Windows.Forms.RadioButton
        Friend WithEvents SettingsPanel As System.Windows.Forms.Panel
        Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
        Friend WithEvents PrimaryOptionRadio As System.Windows.Forms.RadioButton
        Friend WithEvents SecondaryOptionRadio As System.Windows.Forms.RadioButton
        Private WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents ItemsListBox As System.Windows.Forms.ListBox
        Friend WithEvents ItemsLabel As System.Windows.Forms.Label
        Friend WithEvents ClearButton As System.Windows.Forms.Button
        Friend WithEvents RemoveButton As System.Windows.Forms.Button
        Friend WithEvents RemoveSuffixButton As System.Windows.Forms.Button
        Friend WithEvents RemovePrefixButton As System.Windows.Forms.Button
        Friend WithEvents SuffixButton As System.Windows.Forms.Button
        Friend WithEvents PrefixButton As System.Windows.Forms.Button
        Friend WithEvents AddButton As System.Windows.Forms.Button
        Friend WithEvents SelectButton As System.Windows.Forms.Button
        Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
        Friend WithEvents FieldComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents FormatComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents ValuePanel As System.Windows.Forms.Panel
        Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
        Friend WithEvents ModeLabel As System.Windows.Forms.Label
        Friend WithEvents OptionComboBox As System.Windows.Forms.ComboBox
        Friend WithEvents ValueLabel As System.Windows.Forms.Label

    End Class

End Namespace
