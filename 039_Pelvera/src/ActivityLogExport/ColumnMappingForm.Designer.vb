Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnMappingForm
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
        Me.SetValueButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BrowseSourceSharepointColumn = New System.Windows.Forms.Button()
        Me.MetadataFavorite = New System.Windows.Forms.CheckBox()
        Me.SharePointAddToFavorites = New System.Windows.Forms.CheckBox()
        Me.CboDestination = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.CboMetadataSource = New System.Windows.Forms.ComboBox()
        Me.SpecifyDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.CboSource = New System.Windows.Forms.ComboBox()
        Me.TxtSource = New System.Windows.Forms.TextBox()
        Me.CboSourceType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PnlDefault = New System.Windows.Forms.Panel()
        Me.TxtDefault = New System.Windows.Forms.TextBox()
        Me.OptUseSharepointDefault = New System.Windows.Forms.RadioButton()
        Me.OptUseThisValue = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DestinationColumnToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SourceColumnToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.PnlDefault.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SetValueButton
        '
        Me.SetValueButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SetValueButton.Location = New System.Drawing.Point(322, 169)
        Me.SetValueButton.Name = Global.ExportWizard.Strings2.GetSetValueButtonName()
        Me.SetValueButton.Size = New System.Drawing.Size(75, 23)
        Me.SetValueButton.TabIndex = 36
        Me.SetValueButton.Text = Global.ExportWizard.Strings2.GetOkButtonText()
        Me.SetValueButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BrowseSourceSharepointColumn)
        Me.Panel1.Controls.Add(Me.MetadataFavorite)
        Me.Panel1.Controls.Add(Me.SharePointAddToFavorites)
        Me.Panel1.Controls.Add(Me.CboDestination)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.SourcePanel)
        Me.Panel1.Controls.Add(Me.CboSourceType)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.PnlDefault)
        Me.Panel1.Controls.Add(Me.BrowseButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.ExportWizard.Strings2.GetPanel1Name()
        Me.Panel1.Size = New System.Drawing.Size(491, 156)
        Me.Panel1.TabIndex = 23
        '
        'BrowseSourceSharepointColumn
        '
        Me.BrowseSourceSharepointColumn.Location = New System.Drawing.Point(317, 74)
        Me.BrowseSourceSharepointColumn.Name = Global.ExportWizard.Strings2.GetBrowseSourceColumnButtonName()
        Me.BrowseSourceSharepointColumn.Size = New System.Drawing.Size(27, 23)
        Me.BrowseSourceSharepointColumn.TabIndex = 36
        Me.BrowseSourceSharepointColumn.Text = Global.ExportWizard.Strings2.GetBrowseButtonText()
        Me.SourceColumnToolTip.SetToolTip(Me.BrowseSourceSharepointColumn, Global.ExportWizard.Strings2.GetSourceColumnToolTipText())
        Me.BrowseSourceSharepointColumn.UseVisualStyleBackColor = True
        Me.BrowseSourceSharepointColumn.Visible = False
        '
        'MetadataFavorite
        '
        Me.MetadataFavorite.AutoSize = True
        Me.MetadataFavorite.Location = New System.Drawing.Point(351, 77)
        Me.MetadataFavorite.Name = Global.ExportWizard.Strings2.GetMetadataFavoriteName()
        Me.MetadataFavorite.Size = New System.Drawing.Size(104, 17)
        Me.MetadataFavorite.TabIndex = 34
        Me.MetadataFavorite.Text = Global.ExportWizard.Strings2.GetAddToFavoritesText()
        Me.MetadataFavorite.UseVisualStyleBackColor = True
        Me.MetadataFavorite.Visible = False
        '
        'SharePointAddToFavorites
        '
        Me.SharePointAddToFavorites.AutoSize = True
        Me.SharePointAddToFavorites.Location = New System.Drawing.Point(351, 23)
        Me.SharePointAddToFavorites.Name = Global.ExportWizard.Strings2.GetSharePointAddToFavoritesName()
        Me.SharePointAddToFavorites.Size = New System.Drawing.Size(104, 17)
        Me.SharePointAddToFavorites.TabIndex = 33
        Me.SharePointAddToFavorites.Text = Global.ExportWizard.Strings2.GetAddToFavoritesText()
        Me.SharePointAddToFavorites.UseVisualStyleBackColor = True
        '
        'CboDestination
        '
        Me.CboDestination.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CboDestination.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CboDestination.FormattingEnabled = True
        Me.CboDestination.Location = New System.Drawing.Point(114, 21)
        Me.CboDestination.Name = Global.ExportWizard.Strings2.GetCboDestinationName()
        Me.CboDestination.Size = New System.Drawing.Size(197, 21)
        Me.CboDestination.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 24)
        Me.Label2.Name = Global.ExportWizard.Strings2.GetUrlLabelName()
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = Global.ExportWizard.Strings2.GetLabel2Text()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 78)
        Me.Label4.Name = Global.ExportWizard.Strings2.GetLabel4Name()
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = Global.ExportWizard.Strings2.GetLabel4Text()
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.CboMetadataSource)
        Me.SourcePanel.Controls.Add(Me.SpecifyDateTimePicker)
        Me.SourcePanel.Controls.Add(Me.CboSource)
        Me.SourcePanel.Controls.Add(Me.TxtSource)
        Me.SourcePanel.Location = New System.Drawing.Point(114, 75)
        Me.SourcePanel.Name = Global.ExportWizard.Strings2.GetSourcePanelName()
        Me.SourcePanel.Size = New System.Drawing.Size(197, 23)
        Me.SourcePanel.TabIndex = 4
        '
        'CboMetadataSource
        '
        Me.CboMetadataSource.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CboMetadataSource.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CboMetadataSource.BackColor = System.Drawing.SystemColors.Window
        Me.CboMetadataSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CboMetadataSource.FormattingEnabled = True
        Me.CboMetadataSource.Location = New System.Drawing.Point(0, 0)
        Me.CboMetadataSource.Name = Global.ExportWizard.Strings2.GetCboMetadataSourceName()
        Me.CboMetadataSource.Size = New System.Drawing.Size(197, 21)
        Me.CboMetadataSource.TabIndex = 30
        '
        'SpecifyDateTimePicker
        '
        Me.SpecifyDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpecifyDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.SpecifyDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.SpecifyDateTimePicker.Name = Global.ExportWizard.Strings2.GetSpecifyDateTimePickerName()
        Me.SpecifyDateTimePicker.Size = New System.Drawing.Size(197, 21)
        Me.SpecifyDateTimePicker.TabIndex = 28
        '
        'CboSource
        '
        Me.CboSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CboSource.FormattingEnabled = True
        Me.CboSource.Location = New System.Drawing.Point(0, 0)
        Me.CboSource.Name = Global.ExportWizard.Strings2.GetCboSourceName()
        Me.CboSource.Size = New System.Drawing.Size(197, 21)
        Me.CboSource.TabIndex = 4
        '
        'TxtSource
        '
        Me.TxtSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtSource.Location = New System.Drawing.Point(0, 0)
        Me.TxtSource.Name = Global.ExportWizard.Strings2.GetTxtSourceName()
        Me.TxtSource.Size = New System.Drawing.Size(197, 21)
        Me.TxtSource.TabIndex = 14
        '
        'CboSourceType
        '
        Me.CboSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSourceType.FormattingEnabled = True
        Me.CboSourceType.ItemHeight = 13
        Me.CboSourceType.Location = New System.Drawing.Point(114, 48)
        Me.CboSourceType.Name = Global.ExportWizard.Strings2.GetCboSourceTypeName()
        Me.CboSourceType.Size = New System.Drawing.Size(196, 21)
        Me.CboSourceType.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 51)
        Me.Label3.Name = Global.ExportWizard.Strings2.GetLabel3Name()
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = Global.ExportWizard.Strings2.GetLabel3Text()
        '
        'PnlDefault
        '
        Me.PnlDefault.Controls.Add(Me.TxtDefault)
        Me.PnlDefault.Controls.Add(Me.OptUseSharepointDefault)
        Me.PnlDefault.Controls.Add(Me.OptUseThisValue)
        Me.PnlDefault.Controls.Add(Me.Label5)
        Me.PnlDefault.Location = New System.Drawing.Point(4, 104)
        Me.PnlDefault.Name = Global.ExportWizard.Strings2.GetPnlDefaultName()
        Me.PnlDefault.Size = New System.Drawing.Size(426, 52)
        Me.PnlDefault.TabIndex = 32
        '
        'TxtDefault
        '
        Me.TxtDefault.Location = New System.Drawing.Point(189, 25)
        Me.TxtDefault.Name = Global.ExportWizard.Strings2.GetTxtDefaultName()
        Me.TxtDefault.Size = New System.Drawing.Size(159, 21)
        Me.TxtDefault.TabIndex = 35
        '
        'OptUseSharepointDefault
        '
        Me.OptUseSharepointDefault.AutoSize = True
        Me.OptUseSharepointDefault.Checked = True
        Me.OptUseSharepointDefault.Location = New System.Drawing.Point(109, 2)
        Me.OptUseSharepointDefault.Name = Global.ExportWizard.Strings2.GetOptUseSharepointDefaultName()
        Me.OptUseSharepointDefault.Size = New System.Drawing.Size(136, 17)
        Me.OptUseSharepointDefault.TabIndex = 33
        Me.OptUseSharepointDefault.TabStop = True
        Me.OptUseSharepointDefault.Text = Global.ExportWizard.Strings2.GetOptUseSharepointDefaultText()
        Me.OptUseSharepointDefault.UseVisualStyleBackColor = True
        '
        'OptUseThisValue
        '
        Me.OptUseThisValue.AutoSize = True
        Me.OptUseThisValue.Location = New System.Drawing.Point(109, 25)
        Me.OptUseThisValue.Name = Global.ExportWizard.Strings2.GetOptUseThisValueName()
        Me.OptUseThisValue.Size = New System.Drawing.Size(72, 17)
        Me.OptUseThisValue.TabIndex = 34
        Me.OptUseThisValue.Text = Global.ExportWizard.Strings2.GetOptUseThisValueText()
        Me.OptUseThisValue.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 4)
        Me.Label5.Name = Global.ExportWizard.Strings2.GetLabel5Name()
        Me.Label5.Size = New System.Drawing.Size(75, 26)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = Global.ExportWizard.Strings2.GetLabel5Text()
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(317, 20)
        Me.BrowseButton.Name = Global.ExportWizard.Strings2.GetBrowseButtonName()
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = Global.ExportWizard.Strings2.GetBrowseButtonText()
        Me.DestinationColumnToolTip.SetToolTip(Me.BrowseButton, Global.ExportWizard.Strings2.GetDestinationColumnToolTipText())
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 161)
        Me.GroupBox3.Name = Global.ExportWizard.Strings2.GetGroupBox3Name()
        Me.GroupBox3.Size = New System.Drawing.Size(490, 2)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CloseButton.Location = New System.Drawing.Point(404, 169)
        Me.CloseButton.Name = Global.ExportWizard.Strings2.GetCloseButtonName()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 37
        Me.CloseButton.Text = Global.ExportWizard.Strings2.GetCancelButtonText()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DestinationColumnToolTip
        '
        Me.DestinationColumnToolTip.IsBalloon = True
        Me.DestinationColumnToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.DestinationColumnToolTip.ToolTipTitle = Global.ExportWizard.Strings2.GetDestinationToolTipTitle()
        '
        'SourceColumnToolTip
        '
        Me.SourceColumnToolTip.IsBalloon = True
        Me.SourceColumnToolTip.ToolTipTitle = Global.ExportWizard.Strings2.GetSourceToolTipTitle()
        '
        'ColumnMappingForm
        '
        Me.AcceptButton = Me.SetValueButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(491, 195)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SetValueButton)
        Me.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFormFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.ExportWizard.Strings2.GetColumnMappingFormName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.ExportWizard.Strings2.GetFormTitle()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.PnlDefault.ResumeLayout(False)
        Me.PnlDefault.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SetValueButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents CboMetadataSource As System.Windows.Forms.ComboBox
    Friend WithEvents SpecifyDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents CboSource As System.Windows.Forms.ComboBox
    Friend WithEvents TxtSource As System.Windows.Forms.TextBox
    Friend WithEvents CboSourceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PnlDefault As System.Windows.Forms.Panel
    Friend WithEvents TxtDefault As System.Windows.Forms.TextBox
    Friend WithEvents OptUseSharepointDefault As System.Windows.Forms.RadioButton
    Friend WithEvents OptUseThisValue As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents CboDestination As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents SharePointAddToFavorites As System.Windows.Forms.CheckBox
    Friend WithEvents MetadataFavorite As System.Windows.Forms.CheckBox
    Friend WithEvents BrowseSourceSharepointColumn As System.Windows.Forms.Button
    Friend WithEvents SourceColumnToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents DestinationColumnToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
