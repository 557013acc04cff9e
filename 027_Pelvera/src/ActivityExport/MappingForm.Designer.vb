Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ShowMacroBuilderButton = New System.Windows.Forms.Button()
        Me.metadatafavorite = New System.Windows.Forms.CheckBox()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtDestination = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FunctionButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.CboMetadataSource = New System.Windows.Forms.ComboBox()
        Me.SpecifyDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.CboSource = New System.Windows.Forms.ComboBox()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.CbosourceType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlDefault = New System.Windows.Forms.Panel()
        Me.txtDefault = New System.Windows.Forms.TextBox()
        Me.optuseSharepointDefault = New System.Windows.Forms.RadioButton()
        Me.optUsethisValue = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SetValueButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.pnlDefault.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ShowMacroBuilderButton)
        Me.Panel1.Controls.Add(Me.metadatafavorite)
        Me.Panel1.Controls.Add(Me.cmdPrevious)
        Me.Panel1.Controls.Add(Me.cmdNext)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.FunctionButton)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.SourcePanel)
        Me.Panel1.Controls.Add(Me.CbosourceType)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.pnlDefault)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(460, 154)
        Me.Panel1.TabIndex = 23
        '
        'ShowMacroBuilderButton
        '
        Me.ShowMacroBuilderButton.Location = New System.Drawing.Point(318, 70)
        Me.ShowMacroBuilderButton.Name = "ShowMacroBuilderButton"
        Me.ShowMacroBuilderButton.Size = New System.Drawing.Size(27, 23)
        Me.ShowMacroBuilderButton.TabIndex = 36
        Me.ShowMacroBuilderButton.Text = "..."
        Me.ShowMacroBuilderButton.UseVisualStyleBackColor = True
        Me.ShowMacroBuilderButton.Visible = False
        '
        'metadatafavorite
        '
        Me.metadatafavorite.AutoSize = True
        Me.metadatafavorite.Location = New System.Drawing.Point(318, 73)
        Me.metadatafavorite.Name = "metadatafavorite"
        Me.metadatafavorite.Size = New System.Drawing.Size(104, 17)
        Me.metadatafavorite.TabIndex = 35
        Me.metadatafavorite.Text = "Make it Favorite"
        Me.metadatafavorite.UseVisualStyleBackColor = True
        Me.metadatafavorite.Visible = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.ImageIndex = 10
        Me.cmdPrevious.ImageList = Me.imgButtons
        Me.cmdPrevious.Location = New System.Drawing.Point(356, 12)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(26, 26)
        Me.cmdPrevious.TabIndex = 31
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject("imgButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, "DK_clover_16.gif")
        Me.imgButtons.Images.SetKeyName(5, "DK_task_16.gif")
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        Me.imgButtons.Images.SetKeyName(8, "DK_metadata_list_16.gif")
        Me.imgButtons.Images.SetKeyName(9, "DK_web_16.gif")
        Me.imgButtons.Images.SetKeyName(10, "arrow_left_16.gif")
        Me.imgButtons.Images.SetKeyName(11, "Arrow_right_16.gif")
        '
        'cmdNext
        '
        Me.cmdNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdNext.ImageIndex = 11
        Me.cmdNext.ImageList = Me.imgButtons
        Me.cmdNext.Location = New System.Drawing.Point(326, 12)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(26, 26)
        Me.cmdNext.TabIndex = 30
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtDestination)
        Me.Panel2.Location = New System.Drawing.Point(115, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(197, 23)
        Me.Panel2.TabIndex = 21
        '
        'txtDestination
        '
        Me.txtDestination.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDestination.Location = New System.Drawing.Point(0, 0)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.ReadOnly = True
        Me.txtDestination.Size = New System.Drawing.Size(197, 21)
        Me.txtDestination.TabIndex = 23
        Me.txtDestination.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Destination Column"
        '
        'FunctionButton
        '
        Me.FunctionButton.Location = New System.Drawing.Point(318, 69)
        Me.FunctionButton.Name = "FunctionButton"
        Me.FunctionButton.Size = New System.Drawing.Size(112, 23)
        Me.FunctionButton.TabIndex = 27
        Me.FunctionButton.Text = "Function Builder"
        Me.FunctionButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "SharePoint Value"
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.CboMetadataSource)
        Me.SourcePanel.Controls.Add(Me.SpecifyDateTimePicker)
        Me.SourcePanel.Controls.Add(Me.CboSource)
        Me.SourcePanel.Controls.Add(Me.txtSource)
        Me.SourcePanel.Location = New System.Drawing.Point(115, 71)
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Size = New System.Drawing.Size(197, 23)
        Me.SourcePanel.TabIndex = 23
        '
        'CboMetadataSource
        '
        Me.CboMetadataSource.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CboMetadataSource.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CboMetadataSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CboMetadataSource.FormattingEnabled = True
        Me.CboMetadataSource.Location = New System.Drawing.Point(0, 0)
        Me.CboMetadataSource.Name = "CboMetadataSource"
        Me.CboMetadataSource.Size = New System.Drawing.Size(197, 21)
        Me.CboMetadataSource.TabIndex = 30
        '
        'SpecifyDateTimePicker
        '
        Me.SpecifyDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpecifyDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.SpecifyDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.SpecifyDateTimePicker.Name = "SpecifyDateTimePicker"
        Me.SpecifyDateTimePicker.Size = New System.Drawing.Size(197, 21)
        Me.SpecifyDateTimePicker.TabIndex = 28
        '
        'CboSource
        '
        Me.CboSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSource.FormattingEnabled = True
        Me.CboSource.Location = New System.Drawing.Point(0, 0)
        Me.CboSource.Name = "CboSource"
        Me.CboSource.Size = New System.Drawing.Size(197, 21)
        Me.CboSource.TabIndex = 4
        '
        'txtSource
        '
        Me.txtSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSource.Location = New System.Drawing.Point(0, 0)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(197, 21)
        Me.txtSource.TabIndex = 14
        '
        'CbosourceType
        '
        Me.CbosourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbosourceType.FormattingEnabled = True
        Me.CbosourceType.Location = New System.Drawing.Point(115, 44)
        Me.CbosourceType.Name = "CbosourceType"
        Me.CbosourceType.Size = New System.Drawing.Size(196, 21)
        Me.CbosourceType.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Source"
        '
        'pnlDefault
        '
        Me.pnlDefault.Controls.Add(Me.txtDefault)
        Me.pnlDefault.Controls.Add(Me.optuseSharepointDefault)
        Me.pnlDefault.Controls.Add(Me.optUsethisValue)
        Me.pnlDefault.Controls.Add(Me.Label5)
        Me.pnlDefault.Location = New System.Drawing.Point(4, 99)
        Me.pnlDefault.Name = "pnlDefault"
        Me.pnlDefault.Size = New System.Drawing.Size(426, 52)
        Me.pnlDefault.TabIndex = 28
        '
        'txtDefault
        '
        Me.txtDefault.Location = New System.Drawing.Point(189, 25)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(159, 21)
        Me.txtDefault.TabIndex = 22
        '
        'optuseSharepointDefault
        '
        Me.optuseSharepointDefault.AutoSize = True
        Me.optuseSharepointDefault.Location = New System.Drawing.Point(109, 2)
        Me.optuseSharepointDefault.Name = "optuseSharepointDefault"
        Me.optuseSharepointDefault.Size = New System.Drawing.Size(136, 17)
        Me.optuseSharepointDefault.TabIndex = 20
        Me.optuseSharepointDefault.TabStop = True
        Me.optuseSharepointDefault.Text = "use SharePoint default"
        Me.optuseSharepointDefault.UseVisualStyleBackColor = True
        '
        'optUsethisValue
        '
        Me.optUsethisValue.AutoSize = True
        Me.optUsethisValue.Location = New System.Drawing.Point(109, 25)
        Me.optUsethisValue.Name = "optUsethisValue"
        Me.optUsethisValue.Size = New System.Drawing.Size(72, 17)
        Me.optUsethisValue.TabIndex = 21
        Me.optUsethisValue.TabStop = True
        Me.optUsethisValue.Text = "use value"
        Me.optUsethisValue.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Default value is:"
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CloseButton.Location = New System.Drawing.Point(373, 160)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 24
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SetValueButton
        '
        Me.SetValueButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetValueButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SetValueButton.Location = New System.Drawing.Point(292, 160)
        Me.SetValueButton.Name = "SetValueButton"
        Me.SetValueButton.Size = New System.Drawing.Size(75, 23)
        Me.SetValueButton.TabIndex = 25
        Me.SetValueButton.Text = "Set Value"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "note"
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(1, 170)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(256, 13)
        Me.statusLabel.TabIndex = 26
        Me.statusLabel.Text = "Automatic content approval is enabled for this destination"
        Me.statusLabel.Visible = False
        '
        'MappingForm
        '
        Me.AcceptButton = Me.SetValueButton
        Me.AccessibleDescription = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(460, 191)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.SetValueButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FieldSettingsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Field Settings"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.pnlDefault.ResumeLayout(False)
        Me.pnlDefault.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FunctionButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents CboMetadataSource As System.Windows.Forms.ComboBox
    Friend WithEvents SpecifyDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents CboSource As System.Windows.Forms.ComboBox
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents CbosourceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlDefault As System.Windows.Forms.Panel
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents optuseSharepointDefault As System.Windows.Forms.RadioButton
    Friend WithEvents optUsethisValue As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Friend WithEvents metadatafavorite As System.Windows.Forms.CheckBox
    Friend WithEvents ShowMacroBuilderButton As System.Windows.Forms.Button
    Private WithEvents SetValueButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents statusLabel As System.Windows.Forms.Label
End Class
End Namespace
