Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewColumnDialog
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
        Me.browseSouceSharepointColumn = New System.Windows.Forms.Button()
        Me.metadatafavorite = New System.Windows.Forms.CheckBox()
        Me.sharePointaddtoFavorites = New System.Windows.Forms.CheckBox()
        Me.Cbodestination = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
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
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.destinationColumn = New System.Windows.Forms.ToolTip(Me.components)
        Me.sourceColumn = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.pnlDefault.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SetValueButton
        '
        Me.SetValueButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SetValueButton.Location = New System.Drawing.Point(322, 169)
        Me.SetValueButton.Name = "SetValueButton"
        Me.SetValueButton.Size = New System.Drawing.Size(75, 23)
        Me.SetValueButton.TabIndex = 36
        Me.SetValueButton.Text = "Add"
        Me.SetValueButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.browseSouceSharepointColumn)
        Me.Panel1.Controls.Add(Me.metadatafavorite)
        Me.Panel1.Controls.Add(Me.sharePointaddtoFavorites)
        Me.Panel1.Controls.Add(Me.Cbodestination)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.SourcePanel)
        Me.Panel1.Controls.Add(Me.CbosourceType)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.pnlDefault)
        Me.Panel1.Controls.Add(Me.BrowseButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(491, 156)
        Me.Panel1.TabIndex = 23
        '
        'browseSouceSharepointColumn
        '
        Me.browseSouceSharepointColumn.Location = New System.Drawing.Point(317, 74)
        Me.browseSouceSharepointColumn.Name = "browseSouceSharepointColumn"
        Me.browseSouceSharepointColumn.Size = New System.Drawing.Size(27, 23)
        Me.browseSouceSharepointColumn.TabIndex = 36
        Me.browseSouceSharepointColumn.Text = "..."
        Me.sourceColumn.SetToolTip(Me.browseSouceSharepointColumn, "Click the browse icon to add more source columns" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "that are not displayed in the combo box list.")
        Me.browseSouceSharepointColumn.UseVisualStyleBackColor = True
        Me.browseSouceSharepointColumn.Visible = False
        '
        'metadatafavorite
        '
        Me.metadatafavorite.AutoSize = True
        Me.metadatafavorite.Location = New System.Drawing.Point(351, 77)
        Me.metadatafavorite.Name = "metadatafavorite"
        Me.metadatafavorite.Size = New System.Drawing.Size(104, 17)
        Me.metadatafavorite.TabIndex = 34
        Me.metadatafavorite.Text = "Add to Favorites"
        Me.metadatafavorite.UseVisualStyleBackColor = True
        Me.metadatafavorite.Visible = False
        '
        'sharePointaddtoFavorites
        '
        Me.sharePointaddtoFavorites.AutoSize = True
        Me.sharePointaddtoFavorites.Location = New System.Drawing.Point(351, 23)
        Me.sharePointaddtoFavorites.Name = "sharePointaddtoFavorites"
        Me.sharePointaddtoFavorites.Size = New System.Drawing.Size(104, 17)
        Me.sharePointaddtoFavorites.TabIndex = 33
        Me.sharePointaddtoFavorites.Text = "Add to Favorites"
        Me.sharePointaddtoFavorites.UseVisualStyleBackColor = True
        '
        'Cbodestination
        '
        Me.Cbodestination.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Cbodestination.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Cbodestination.FormattingEnabled = True
        Me.Cbodestination.Location = New System.Drawing.Point(114, 21)
        Me.Cbodestination.Name = "Cbodestination"
        Me.Cbodestination.Size = New System.Drawing.Size(197, 21)
        Me.Cbodestination.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "SharePoint Column"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Source SharePoint"
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.CboMetadataSource)
        Me.SourcePanel.Controls.Add(Me.SpecifyDateTimePicker)
        Me.SourcePanel.Controls.Add(Me.CboSource)
        Me.SourcePanel.Controls.Add(Me.txtSource)
        Me.SourcePanel.Location = New System.Drawing.Point(114, 75)
        Me.SourcePanel.Name = "SourcePanel"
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
        Me.CboMetadataSource.Name = "CboMetadataSource"
        Me.CboMetadataSource.Size = New System.Drawing.Size(197, 21)
        Me.CboMetadataSource.TabIndex = 30
        '
        'SpecifyDateTimePicker
        '
        Me.SpecifyDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpecifyDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.SpecifyDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.SpecifyDateTimePicker.Name = "SpecifyDateTimePicker"
        Me.SpecifyDateTimePicker.Size = New System.Drawing.Size(197, 21)
        Me.SpecifyDateTimePicker.TabIndex = 28
        '
        'CboSource
        '
        Me.CboSource.Dock = System.Windows.Forms.DockStyle.Fill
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
        Me.CbosourceType.ItemHeight = 13
        Me.CbosourceType.Location = New System.Drawing.Point(114, 48)
        Me.CbosourceType.Name = "CbosourceType"
        Me.CbosourceType.Size = New System.Drawing.Size(196, 21)
        Me.CbosourceType.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Default"
        '
        'pnlDefault
        '
        Me.pnlDefault.Controls.Add(Me.txtDefault)
        Me.pnlDefault.Controls.Add(Me.optuseSharepointDefault)
        Me.pnlDefault.Controls.Add(Me.optUsethisValue)
        Me.pnlDefault.Controls.Add(Me.Label5)
        Me.pnlDefault.Location = New System.Drawing.Point(4, 104)
        Me.pnlDefault.Name = "pnlDefault"
        Me.pnlDefault.Size = New System.Drawing.Size(426, 52)
        Me.pnlDefault.TabIndex = 32
        '
        'txtDefault
        '
        Me.txtDefault.Location = New System.Drawing.Point(189, 25)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(159, 21)
        Me.txtDefault.TabIndex = 35
        '
        'optuseSharepointDefault
        '
        Me.optuseSharepointDefault.AutoSize = True
        Me.optuseSharepointDefault.Checked = True
        Me.optuseSharepointDefault.Location = New System.Drawing.Point(109, 2)
        Me.optuseSharepointDefault.Name = "optuseSharepointDefault"
        Me.optuseSharepointDefault.Size = New System.Drawing.Size(136, 17)
        Me.optuseSharepointDefault.TabIndex = 33
        Me.optuseSharepointDefault.TabStop = True
        Me.optuseSharepointDefault.Text = "Destination Default"
        Me.optuseSharepointDefault.UseVisualStyleBackColor = True
        '
        'optUsethisValue
        '
        Me.optUsethisValue.AutoSize = True
        Me.optUsethisValue.Location = New System.Drawing.Point(109, 25)
        Me.optUsethisValue.Name = "optUsethisValue"
        Me.optUsethisValue.Size = New System.Drawing.Size(72, 17)
        Me.optUsethisValue.TabIndex = 34
        Me.optUsethisValue.Text = "Value(s)"
        Me.optUsethisValue.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 26)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Use this Value if" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Source is Blank"
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(317, 20)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "..."
        Me.destinationColumn.SetToolTip(Me.BrowseButton, "Click the browse icon to add more destination" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "columns that are not displayed in the combo b" & _
        "ox list.")
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 161)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(490, 2)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        '
        'closeButton
        '
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.closeButton.Location = New System.Drawing.Point(404, 169)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 37
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'destinationColumn
        '
        Me.destinationColumn.IsBalloon = True
        Me.destinationColumn.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.destinationColumn.ToolTipTitle = "Add another destination column"
        '
        'sourceColumn
        '
        Me.sourceColumn.IsBalloon = True
        Me.sourceColumn.ToolTipTitle = "Add another source column"
        '
        'NewColumnDialog
        '
        Me.AcceptButton = Me.SetValueButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(491, 195)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SetValueButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewColumnDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Column"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.pnlDefault.ResumeLayout(False)
        Me.pnlDefault.PerformLayout()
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
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents CbosourceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlDefault As System.Windows.Forms.Panel
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents optuseSharepointDefault As System.Windows.Forms.RadioButton
    Friend WithEvents optUsethisValue As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Cbodestination As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents sharePointaddtoFavorites As System.Windows.Forms.CheckBox
    Friend WithEvents metadatafavorite As System.Windows.Forms.CheckBox
    Friend WithEvents browseSouceSharepointColumn As System.Windows.Forms.Button
    Friend WithEvents sourceColumn As System.Windows.Forms.ToolTip
    Friend WithEvents destinationColumn As System.Windows.Forms.ToolTip
End Class
End Namespace
