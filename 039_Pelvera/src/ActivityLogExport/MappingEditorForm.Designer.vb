Imports ExportWizard

Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingEditorForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingEditorForm))
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.MacroBuilderButton = New System.Windows.Forms.Button
        Me.MetadataFavoriteCheck = New System.Windows.Forms.CheckBox
        Me.PreviousButton = New System.Windows.Forms.Button
        Me.NextButton = New System.Windows.Forms.Button
        Me.DestinationPanel = New System.Windows.Forms.Panel
        Me.DestinationTextBox = New System.Windows.Forms.TextBox
        Me.DestinationLabel = New System.Windows.Forms.Label
        Me.SourceValueLabel = New System.Windows.Forms.Label
        Me.SourcePanel = New System.Windows.Forms.Panel
        Me.MetadataSourceCombo = New System.Windows.Forms.ComboBox
        Me.SpecifyDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.SourceCombo = New System.Windows.Forms.ComboBox
        Me.SourceTextBox = New System.Windows.Forms.TextBox
        Me.SourceTypeCombo = New System.Windows.Forms.ComboBox
        Me.SourceTypeLabel = New System.Windows.Forms.Label
        Me.DefaultPanel = New System.Windows.Forms.Panel
        Me.DefaultTextBox = New System.Windows.Forms.TextBox
        Me.UseSharePointDefaultRadio = New System.Windows.Forms.RadioButton
        Me.UseSpecificValueRadio = New System.Windows.Forms.RadioButton
        Me.DefaultLabel = New System.Windows.Forms.Label
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SetValueButton = New System.Windows.Forms.Button
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.SourceColumnsHelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.DefaultPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.MacroBuilderButton)
        Me.TopPanel.Controls.Add(Me.MetadataFavoriteCheck)
        Me.TopPanel.Controls.Add(Me.PreviousButton)
        Me.TopPanel.Controls.Add(Me.NextButton)
        Me.TopPanel.Controls.Add(Me.DestinationPanel)
        Me.TopPanel.Controls.Add(Me.DestinationLabel)
        Me.TopPanel.Controls.Add(Me.SourceValueLabel)
        Me.TopPanel.Controls.Add(Me.SourcePanel)
        Me.TopPanel.Controls.Add(Me.SourceTypeCombo)
        Me.TopPanel.Controls.Add(Me.SourceTypeLabel)
        Me.TopPanel.Controls.Add(Me.DefaultPanel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = Strings2.TopPanelName()
        Me.TopPanel.Size = New System.Drawing.Size(460, 154)
        Me.TopPanel.TabIndex = 23
        '
        'MacroBuilderButton
        '
        Me.MacroBuilderButton.Location = New System.Drawing.Point(318, 70)
        Me.MacroBuilderButton.Name = Strings2.MacroBuilderName()
        Me.MacroBuilderButton.Size = New System.Drawing.Size(27, 23)
        Me.MacroBuilderButton.TabIndex = 36
        Me.MacroBuilderButton.Text = Strings2.GetBrowseButtonText()
        Me.MacroBuilderButton.UseVisualStyleBackColor = True
        Me.MacroBuilderButton.Visible = False
        '
        'MetadataFavoriteCheck
        '
        Me.MetadataFavoriteCheck.AutoSize = True
        Me.MetadataFavoriteCheck.Location = New System.Drawing.Point(351, 74)
        Me.MetadataFavoriteCheck.Name = Strings2.FavoriteCheckName()
        Me.MetadataFavoriteCheck.Size = New System.Drawing.Size(104, 17)
        Me.MetadataFavoriteCheck.TabIndex = 35
        Me.MetadataFavoriteCheck.Text = Strings2.FavoriteCheckText()
        Me.MetadataFavoriteCheck.UseVisualStyleBackColor = True
        Me.MetadataFavoriteCheck.Visible = False
        '
        'PreviousButton
        '
        Me.PreviousButton.Image = Global.My.Resources.Resources.Next1
        Me.PreviousButton.Location = New System.Drawing.Point(390, 14)
        Me.PreviousButton.Name = Strings2.PreviousButtonName()
        Me.PreviousButton.Size = New System.Drawing.Size(65, 26)
        Me.PreviousButton.TabIndex = 31
        Me.PreviousButton.Text = Strings2.PreviousButtonText()
        Me.PreviousButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PreviousButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'NextButton
        '
        Me.NextButton.Image = Global.My.Resources.Resources.Prev
        Me.NextButton.Location = New System.Drawing.Point(318, 14)
        Me.NextButton.Name = Strings2.NextButtonName()
        Me.NextButton.Size = New System.Drawing.Size(65, 26)
        Me.NextButton.TabIndex = 30
        Me.NextButton.Text = Strings2.NextButtonText()
        Me.NextButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.NextButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.DestinationTextBox)
        Me.DestinationPanel.Location = New System.Drawing.Point(115, 16)
        Me.DestinationPanel.Name = Strings2.DestinationPanelName()
        Me.DestinationPanel.Size = New System.Drawing.Size(197, 23)
        Me.DestinationPanel.TabIndex = 21
        '
        'DestinationTextBox
        '
        Me.DestinationTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationTextBox.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTextBox.Name = Strings2.DestinationTextBoxName()
        Me.DestinationTextBox.ReadOnly = True
        Me.DestinationTextBox.Size = New System.Drawing.Size(197, 21)
        Me.DestinationTextBox.TabIndex = 23
        Me.DestinationTextBox.TabStop = False
        '
        'DestinationLabel
        '
        Me.DestinationLabel.AutoSize = True
        Me.DestinationLabel.Location = New System.Drawing.Point(7, 21)
        Me.DestinationLabel.Name = Strings2.GetUrlLabelName()
        Me.DestinationLabel.Size = New System.Drawing.Size(101, 13)
        Me.DestinationLabel.TabIndex = 25
        Me.DestinationLabel.Text = Strings2.DestinationLabelText()
        '
        'SourceValueLabel
        '
        Me.SourceValueLabel.AutoSize = True
        Me.SourceValueLabel.Location = New System.Drawing.Point(7, 72)
        Me.SourceValueLabel.Name = Strings2.SourceValueLabelName()
        Me.SourceValueLabel.Size = New System.Drawing.Size(95, 13)
        Me.SourceValueLabel.TabIndex = 29
        Me.SourceValueLabel.Text = Strings2.SourceValueLabelText()
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.MetadataSourceCombo)
        Me.SourcePanel.Controls.Add(Me.SpecifyDateTimePicker)
        Me.SourcePanel.Controls.Add(Me.SourceCombo)
        Me.SourcePanel.Controls.Add(Me.SourceTextBox)
        Me.SourcePanel.Location = New System.Drawing.Point(115, 71)
        Me.SourcePanel.Name = Strings2.SourcePanelName()
        Me.SourcePanel.Size = New System.Drawing.Size(197, 23)
        Me.SourcePanel.TabIndex = 23
        '
        'MetadataSourceCombo
        '
        Me.MetadataSourceCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.MetadataSourceCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.MetadataSourceCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetadataSourceCombo.FormattingEnabled = True
        Me.MetadataSourceCombo.Location = New System.Drawing.Point(0, 0)
        Me.MetadataSourceCombo.Name = Strings2.MetadataSourceComboName()
        Me.MetadataSourceCombo.Size = New System.Drawing.Size(197, 21)
        Me.MetadataSourceCombo.TabIndex = 30
        '
        'SpecifyDateTimePicker
        '
        Me.SpecifyDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpecifyDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.SpecifyDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.SpecifyDateTimePicker.Name = Strings2.DatePickerName()
        Me.SpecifyDateTimePicker.Size = New System.Drawing.Size(197, 21)
        Me.SpecifyDateTimePicker.TabIndex = 28
        '
        'SourceCombo
        '
        Me.SourceCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceCombo.FormattingEnabled = True
        Me.SourceCombo.Location = New System.Drawing.Point(0, 0)
        Me.SourceCombo.Name = Strings2.SourceComboName()
        Me.SourceCombo.Size = New System.Drawing.Size(197, 21)
        Me.SourceCombo.TabIndex = 4
        '
        'SourceTextBox
        '
        Me.SourceTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTextBox.Location = New System.Drawing.Point(0, 0)
        Me.SourceTextBox.Name = Strings2.SourceTextBoxName()
        Me.SourceTextBox.Size = New System.Drawing.Size(197, 21)
        Me.SourceTextBox.TabIndex = 14
        '
        'SourceTypeCombo
        '
        Me.SourceTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceTypeCombo.FormattingEnabled = True
        Me.SourceTypeCombo.Location = New System.Drawing.Point(115, 44)
        Me.SourceTypeCombo.Name = Strings2.SourceTypeComboName()
        Me.SourceTypeCombo.Size = New System.Drawing.Size(196, 21)
        Me.SourceTypeCombo.TabIndex = 22
        '
        'SourceTypeLabel
        '
        Me.SourceTypeLabel.AutoSize = True
        Me.SourceTypeLabel.Location = New System.Drawing.Point(7, 45)
        Me.SourceTypeLabel.Name = Strings2.SourceTypeLabelName()
        Me.SourceTypeLabel.Size = New System.Drawing.Size(44, 13)
        Me.SourceTypeLabel.TabIndex = 26
        Me.SourceTypeLabel.Text = Strings2.SourceTypeLabelText()
        '
        'DefaultPanel
        '
        Me.DefaultPanel.Controls.Add(Me.DefaultTextBox)
        Me.DefaultPanel.Controls.Add(Me.UseSharePointDefaultRadio)
        Me.DefaultPanel.Controls.Add(Me.UseSpecificValueRadio)
        Me.DefaultPanel.Controls.Add(Me.DefaultLabel)
        Me.DefaultPanel.Location = New System.Drawing.Point(4, 99)
        Me.DefaultPanel.Name = Strings2.DefaultPanelName()
        Me.DefaultPanel.Size = New System.Drawing.Size(426, 52)
        Me.DefaultPanel.TabIndex = 28
        '
        'DefaultTextBox
        '
        Me.DefaultTextBox.Location = New System.Drawing.Point(189, 25)
        Me.DefaultTextBox.Name = Strings2.DefaultTextBoxName()
        Me.DefaultTextBox.Size = New System.Drawing.Size(159, 21)
        Me.DefaultTextBox.TabIndex = 22
        '
        'UseSharePointDefaultRadio
        '
        Me.UseSharePointDefaultRadio.AutoSize = True
        Me.UseSharePointDefaultRadio.Location = New System.Drawing.Point(109, 2)
        Me.UseSharePointDefaultRadio.Name = Strings2.DefaultRadioName()
        Me.UseSharePointDefaultRadio.Size = New System.Drawing.Size(136, 17)
        Me.UseSharePointDefaultRadio.TabIndex = 20
        Me.UseSharePointDefaultRadio.TabStop = True
        Me.UseSharePointDefaultRadio.Text = Strings2.UseSharePointDefaultText()
        Me.UseSharePointDefaultRadio.UseVisualStyleBackColor = True
        '
        'UseSpecificValueRadio
        '
        Me.UseSpecificValueRadio.AutoSize = True
        Me.UseSpecificValueRadio.Location = New System.Drawing.Point(109, 25)
        Me.UseSpecificValueRadio.Name = Strings2.SpecificValueRadioName()
        Me.UseSpecificValueRadio.Size = New System.Drawing.Size(72, 17)
        Me.UseSpecificValueRadio.TabIndex = 21
        Me.UseSpecificValueRadio.TabStop = True
        Me.UseSpecificValueRadio.Text = Strings2.SpecificValueRadioText()
        Me.UseSpecificValueRadio.UseVisualStyleBackColor = True
        '
        'DefaultLabel
        '
        Me.DefaultLabel.Location = New System.Drawing.Point(3, 4)
        Me.DefaultLabel.Name = Strings2.DefaultLabelName()
        Me.DefaultLabel.Size = New System.Drawing.Size(95, 28)
        Me.DefaultLabel.TabIndex = 25
        Me.DefaultLabel.Text = Strings2.DefaultLabelText()
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject(Strings2.ImageStreamKey()), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.White
        Me.ButtonImages.Images.SetKeyName(0, "")
        Me.ButtonImages.Images.SetKeyName(1, "")
        Me.ButtonImages.Images.SetKeyName(2, "")
        Me.ButtonImages.Images.SetKeyName(3, "")
        Me.ButtonImages.Images.SetKeyName(4, Strings2.ImageKey4())
        Me.ButtonImages.Images.SetKeyName(5, Strings2.ImageKey5())
        Me.ButtonImages.Images.SetKeyName(6, "")
        Me.ButtonImages.Images.SetKeyName(7, "")
        Me.ButtonImages.Images.SetKeyName(8, Strings2.ImageKey8())
        Me.ButtonImages.Images.SetKeyName(9, Strings2.ImageKey9())
        Me.ButtonImages.Images.SetKeyName(10, Strings2.ImageKey10())
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CloseButton.Location = New System.Drawing.Point(373, 160)
        Me.CloseButton.Name = Strings2.CloseButtonName()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 24
        Me.CloseButton.Text = Strings2.CloseButtonText()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SetValueButton
        '
        Me.SetValueButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetValueButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SetValueButton.Location = New System.Drawing.Point(292, 160)
        Me.SetValueButton.Name = Strings2.SetValueButtonName()
        Me.SetValueButton.Size = New System.Drawing.Size(75, 23)
        Me.SetValueButton.TabIndex = 25
        Me.SetValueButton.Text = Strings2.SetValueButtonText()
        '
        'HelpToolTip
        '
        Me.HelpToolTip.IsBalloon = True
        Me.HelpToolTip.ShowAlways = True
        Me.HelpToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.HelpToolTip.ToolTipTitle = Strings2.HelpToolTipTitle()
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(1, 170)
        Me.StatusLabel.Name = Strings2.StatusLabelName()
        Me.StatusLabel.Size = New System.Drawing.Size(256, 13)
        Me.StatusLabel.TabIndex = 26
        Me.StatusLabel.Text = Strings2.StatusLabelText()
        Me.StatusLabel.Visible = False
        '
        'MappingEditorForm
        '
        Me.AcceptButton = Me.SetValueButton
        Me.AccessibleDescription = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(460, 191)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.SetValueButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.TopPanel)
        Me.Font = New System.Drawing.Font(Strings2.FormFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.FormName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Strings2.FormTitle()
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.DestinationPanel.ResumeLayout(False)
        Me.DestinationPanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.DefaultPanel.ResumeLayout(False)
        Me.DefaultPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationLabel As System.Windows.Forms.Label
    Friend WithEvents SourceValueLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents MetadataSourceCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SpecifyDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents SourceCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SourceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SourceTypeLabel As System.Windows.Forms.Label
    Friend WithEvents DefaultPanel As System.Windows.Forms.Panel
    Friend WithEvents DefaultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UseSharePointDefaultRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UseSpecificValueRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultLabel As System.Windows.Forms.Label
    Friend WithEvents PreviousButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents DestinationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents MetadataFavoriteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MacroBuilderButton As System.Windows.Forms.Button
    Private WithEvents SetValueButton As System.Windows.Forms.Button
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents SourceColumnsHelpToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
