Imports TaskWizard

Namespace App.Scheduling

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ColumnMappingView
        Inherits Pelvera.Windows.Application.UI.FormView

        ''' <summary>
        ''' Clean up any resources being used.
        ''' </summary>
        ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso (Not (components) Is Nothing) Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColumnMappingView))
            Me.SavePanel = New System.Windows.Forms.Panel()
            Me.columnMappingCombo = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.btnRestoreMapping = New System.Windows.Forms.Button()
            Me.btnSaveNewColumnTemplate = New System.Windows.Forms.Button()
            Me.ColumnMappingPanel = New System.Windows.Forms.Panel()
            Me.ControlPanel = New System.Windows.Forms.FlowLayoutPanel()
            Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
            Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
            Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
            Me.ilButtonImages = New System.Windows.Forms.ImageList(Me.components)
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.ColumnMappingContainer = New System.Windows.Forms.Panel()
            Me.BasePanel = New System.Windows.Forms.Panel()
            Me.SavePanel.SuspendLayout()
            Me.ColumnMappingPanel.SuspendLayout()
            Me.ToolStrip1.SuspendLayout()
            CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ColumnMappingContainer.SuspendLayout()
            Me.BasePanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'SavePanel
            '
            Me.SavePanel.Controls.Add(Me.columnMappingCombo)
            Me.SavePanel.Controls.Add(Me.Label1)
            Me.SavePanel.Controls.Add(Me.btnRestoreMapping)
            Me.SavePanel.Controls.Add(Me.btnSaveNewColumnTemplate)
            Me.SavePanel.Location = New System.Drawing.Point(3, 3)
            Me.SavePanel.Name = ResourceStrings.SavePanelName
            Me.SavePanel.Size = New System.Drawing.Size(628, 52)
            Me.SavePanel.TabIndex = 1
            '
            'columnMappingCombo
            '
            Me.columnMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.columnMappingCombo.FormattingEnabled = True
            Me.columnMappingCombo.Location = New System.Drawing.Point(223, 15)
            Me.columnMappingCombo.Name = ResourceStrings.ColumnMappingComboName
            Me.columnMappingCombo.Size = New System.Drawing.Size(174, 21)
            Me.columnMappingCombo.TabIndex = 3
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(81, 18)
            Me.Label1.Name = ResourceStrings.Label1Name
            Me.Label1.Size = New System.Drawing.Size(136, 13)
            Me.Label1.TabIndex = 4
            Me.Label1.Text = ResourceStrings.TemplateLabelText
            '
            'btnRestoreMapping
            '
            Me.btnRestoreMapping.BackColor = System.Drawing.Color.Transparent
            Me.btnRestoreMapping.Image = CType(resources.GetObject(ResourceStrings.RestoreMappingImageKey), System.Drawing.Image)
            Me.btnRestoreMapping.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.btnRestoreMapping.Location = New System.Drawing.Point(537, 11)
            Me.btnRestoreMapping.Name = ResourceStrings.RestoreMappingButtonName
            Me.btnRestoreMapping.Size = New System.Drawing.Size(75, 26)
            Me.btnRestoreMapping.TabIndex = 5
            Me.btnRestoreMapping.Text = ResourceStrings.RestoreMappingButtonText
            Me.btnRestoreMapping.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.AboutStoredCredentialBaloonTip.SetToolTip(Me.btnRestoreMapping, ResourceStrings.RestoreMappingToolTip)
            Me.btnRestoreMapping.UseVisualStyleBackColor = False
            '
            'btnSaveNewColumnTemplate
            '
            Me.btnSaveNewColumnTemplate.BackColor = System.Drawing.Color.Transparent
            Me.btnSaveNewColumnTemplate.Image = My.Resources.Resources.Save_icon
            Me.btnSaveNewColumnTemplate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.btnSaveNewColumnTemplate.Location = New System.Drawing.Point(456, 11)
            Me.btnSaveNewColumnTemplate.Name = ResourceStrings.SaveTemplateButtonName
            Me.btnSaveNewColumnTemplate.Size = New System.Drawing.Size(75, 26)
            Me.btnSaveNewColumnTemplate.TabIndex = 4
            Me.btnSaveNewColumnTemplate.Text = ResourceStrings.SaveTemplateButtonText
            Me.btnSaveNewColumnTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.ToolTip1.SetToolTip(Me.btnSaveNewColumnTemplate, ResourceStrings.SaveTemplateToolTip)
            Me.btnSaveNewColumnTemplate.UseVisualStyleBackColor = True
            '
            'ColumnMappingPanel
            '
            Me.ColumnMappingPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.ColumnMappingPanel.Controls.Add(Me.ControlPanel)
            Me.ColumnMappingPanel.Controls.Add(Me.ToolStrip1)
            Me.ColumnMappingPanel.Location = New System.Drawing.Point(0, 0)
            Me.ColumnMappingPanel.Name = ResourceStrings.ColumnMappingPanelName
            Me.ColumnMappingPanel.Size = New System.Drawing.Size(606, 294)
            Me.ColumnMappingPanel.TabIndex = 7
            '
            'ControlPanel
            '
            Me.ControlPanel.AutoScroll = True
            Me.ControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ControlPanel.Location = New System.Drawing.Point(0, 31)
            Me.ControlPanel.Name = ResourceStrings.ControlPanelName
            Me.ControlPanel.Size = New System.Drawing.Size(604, 261)
            Me.ControlPanel.TabIndex = 8
            '
            'ToolStrip1
            '
            Me.ToolStrip1.AutoSize = False
            Me.ToolStrip1.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripLabel5, Me.ToolStripSeparator5, Me.ToolStripLabel2, Me.ToolStripSeparator3})
            Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
            Me.ToolStrip1.Name = ResourceStrings.ToolStrip1Name
            Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
            Me.ToolStrip1.Size = New System.Drawing.Size(604, 31)
            Me.ToolStrip1.TabIndex = 9
            '
            'ToolStripLabel1
            '
            Me.ToolStripLabel1.AutoSize = False
            Me.ToolStripLabel1.Name = ResourceStrings.ToolStripLabel1Name
            Me.ToolStripLabel1.Size = New System.Drawing.Size(200, 22)
            Me.ToolStripLabel1.Text = ResourceStrings.SourceHeaderText
            '
            'ToolStripSeparator2
            '
            Me.ToolStripSeparator2.Name = ResourceStrings.ToolStripSeparator2Name
            Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 31)
            '
            'ToolStripLabel5
            '
            Me.ToolStripLabel5.AutoSize = False
            Me.ToolStripLabel5.Name = ResourceStrings.ToolStripLabel5Name
            Me.ToolStripLabel5.Size = New System.Drawing.Size(190, 22)
            Me.ToolStripLabel5.Text = ResourceStrings.DestinationHeaderText
            '
            'ToolStripSeparator5
            '
            Me.ToolStripSeparator5.Name = ResourceStrings.ToolStripSeparator5Name
            Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 31)
            '
            'ToolStripLabel2
            '
            Me.ToolStripLabel2.AutoSize = False
            Me.ToolStripLabel2.Image = CType(resources.GetObject(ResourceStrings.DefaultValueImageKey), System.Drawing.Image)
            Me.ToolStripLabel2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.ToolStripLabel2.Name = ResourceStrings.ToolStripLabel2Name
            Me.ToolStripLabel2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            Me.ToolStripLabel2.Size = New System.Drawing.Size(150, 22)
            Me.ToolStripLabel2.Text = ResourceStrings.DefaultValueHeaderText
            Me.ToolStripLabel2.ToolTipText = ResourceStrings.DefaultValueToolTip
            '
            'ToolStripSeparator3
            '
            Me.ToolStripSeparator3.Name = ResourceStrings.ToolStripSeparator3Name
            Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 31)
            '
            'ErrorProvider1
            '
            Me.ErrorProvider1.ContainerControl = Me
            '
            'ilButtonImages
            '
            Me.ilButtonImages.ImageStream = CType(resources.GetObject(ResourceStrings.ButtonImagesStreamKey), System.Windows.Forms.ImageListStreamer)
            Me.ilButtonImages.TransparentColor = System.Drawing.Color.Transparent
            Me.ilButtonImages.Images.SetKeyName(0, ResourceStrings.AddImageName)
            Me.ilButtonImages.Images.SetKeyName(1, ResourceStrings.RemoveImageName)
            '
            'ToolTip1
            '
            Me.ToolTip1.IsBalloon = True
            '
            'AboutStoredCredentialBaloonTip
            '
            Me.AboutStoredCredentialBaloonTip.IsBalloon = True
            '
            'ColumnMappingContainer
            '
            Me.ColumnMappingContainer.Controls.Add(Me.ColumnMappingPanel)
            Me.ColumnMappingContainer.Location = New System.Drawing.Point(10, 56)
            Me.ColumnMappingContainer.Name = ResourceStrings.ColumnMappingContainerName
            Me.ColumnMappingContainer.Size = New System.Drawing.Size(606, 294)
            Me.ColumnMappingContainer.TabIndex = 6
            '
            'BasePanel
            '
            Me.BasePanel.Controls.Add(Me.SavePanel)
            Me.BasePanel.Controls.Add(Me.ColumnMappingContainer)
            Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.BasePanel.Location = New System.Drawing.Point(0, 0)
            Me.BasePanel.Name = ResourceStrings.BasePanelName
            Me.BasePanel.Size = New System.Drawing.Size(634, 357)
            Me.BasePanel.TabIndex = 0
            '
            'ColumnMappingView
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.BasePanel)
            Me.Description = ResourceStrings.ColumnMappingDescription
            Me.Name = ResourceStrings.ColumnMappingViewName
            Me.Size = New System.Drawing.Size(634, 357)
            Me.Title = ResourceStrings.ColumnMappingTitle
            Me.SavePanel.ResumeLayout(False)
            Me.SavePanel.PerformLayout()
            Me.ColumnMappingPanel.ResumeLayout(False)
            Me.ToolStrip1.ResumeLayout(False)
            Me.ToolStrip1.PerformLayout()
            CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ColumnMappingContainer.ResumeLayout(False)
            Me.BasePanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents SavePanel As System.Windows.Forms.Panel
        Friend WithEvents btnRestoreMapping As System.Windows.Forms.Button
        Friend WithEvents btnSaveNewColumnTemplate As System.Windows.Forms.Button
        Friend WithEvents ColumnMappingPanel As System.Windows.Forms.Panel
        Friend WithEvents ControlPanel As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
        Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
        Friend WithEvents ilButtonImages As System.Windows.Forms.ImageList
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
        Friend WithEvents ColumnMappingContainer As System.Windows.Forms.Panel
        Friend WithEvents BasePanel As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents columnMappingCombo As System.Windows.Forms.ComboBox

    End Class
End Namespace
