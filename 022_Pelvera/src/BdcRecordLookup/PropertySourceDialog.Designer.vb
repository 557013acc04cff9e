Namespace BdcRecordLookup
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class PropertySourceDialog
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.TitleLabel = New System.Windows.Forms.Label()
            Me.Cancel_Button = New System.Windows.Forms.Button()
            Me.GroupBox4 = New System.Windows.Forms.GroupBox()
            Me.lblMessage = New System.Windows.Forms.Label()
            Me.OKButton = New System.Windows.Forms.Button()
            Me.cbo_PropertyName = New System.Windows.Forms.ComboBox()
            Me.CboSourceType = New System.Windows.Forms.ComboBox()
            Me.txtcustom = New System.Windows.Forms.TextBox()
            Me.lblSource = New System.Windows.Forms.Label()
            Me.lblsourceType = New System.Windows.Forms.Label()
            Me.lblProperty = New System.Windows.Forms.Label()
            Me.ValuePanel = New System.Windows.Forms.Panel()
            Me.txtDefault = New System.Windows.Forms.TextBox()
            Me.optUsethisValue = New System.Windows.Forms.RadioButton()
            Me.optUseSharePoint = New System.Windows.Forms.RadioButton()
            Me.FolderCreatedDateLabel = New System.Windows.Forms.Label()
            Me.cbosource = New System.Windows.Forms.ComboBox()
            Me.pnlSystem = New System.Windows.Forms.Panel()
            Me.ValuePanel.SuspendLayout()
            Me.pnlSystem.SuspendLayout()
            Me.SuspendLayout()
            '
            'GroupBox1
            '
            Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox1.Location = New System.Drawing.Point(0, 35)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(368, 3)
            Me.GroupBox1.TabIndex = 89
            Me.GroupBox1.TabStop = False
            '
            'TitleLabel
            '
            Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
            Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
            Me.TitleLabel.Location = New System.Drawing.Point(0, 0)
            Me.TitleLabel.Name = "TitleLabel"
            Me.TitleLabel.Size = New System.Drawing.Size(368, 30)
            Me.TitleLabel.TabIndex = 1
            Me.TitleLabel.Text = "Select value for specified property"
            '
            'Cancel_Button
            '
            Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Cancel_Button.Location = New System.Drawing.Point(281, 222)
            Me.Cancel_Button.Name = "Cancel_Button"
            Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
            Me.Cancel_Button.TabIndex = 124
            Me.Cancel_Button.Text = "Cancel"
            Me.Cancel_Button.UseVisualStyleBackColor = True
            '
            'GroupBox4
            '
            Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox4.Location = New System.Drawing.Point(0, 213)
            Me.GroupBox4.Name = "GroupBox4"
            Me.GroupBox4.Size = New System.Drawing.Size(375, 3)
            Me.GroupBox4.TabIndex = 91
            Me.GroupBox4.TabStop = False
            '
            'lblMessage
            '
            Me.lblMessage.AutoSize = True
            Me.lblMessage.ForeColor = System.Drawing.Color.Black
            Me.lblMessage.Location = New System.Drawing.Point(8, 38)
            Me.lblMessage.Name = "lblMessage"
            Me.lblMessage.Size = New System.Drawing.Size(0, 13)
            Me.lblMessage.TabIndex = 103
            Me.lblMessage.Visible = False
            '
            'OKButton
            '
            Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OKButton.Location = New System.Drawing.Point(200, 222)
            Me.OKButton.Name = "OKButton"
            Me.OKButton.Size = New System.Drawing.Size(75, 23)
            Me.OKButton.TabIndex = 123
            Me.OKButton.Text = "OK"
            Me.OKButton.UseVisualStyleBackColor = True
            '
            'cbo_PropertyName
            '
            Me.cbo_PropertyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cbo_PropertyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cbo_PropertyName.FormattingEnabled = True
            Me.cbo_PropertyName.Location = New System.Drawing.Point(111, 7)
            Me.cbo_PropertyName.Name = "cbo_PropertyName"
            Me.cbo_PropertyName.Size = New System.Drawing.Size(242, 21)
            Me.cbo_PropertyName.TabIndex = 1
            '
            'CboSourceType
            '
            Me.CboSourceType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CboSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.CboSourceType.FormattingEnabled = True
            Me.CboSourceType.Location = New System.Drawing.Point(111, 35)
            Me.CboSourceType.Name = "CboSourceType"
            Me.CboSourceType.Size = New System.Drawing.Size(242, 21)
            Me.CboSourceType.TabIndex = 2
            '
            'txtcustom
            '
            Me.txtcustom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtcustom.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
            Me.txtcustom.Location = New System.Drawing.Point(111, 62)
            Me.txtcustom.Name = "txtcustom"
            Me.txtcustom.Size = New System.Drawing.Size(242, 20)
            Me.txtcustom.TabIndex = 113
            Me.txtcustom.Text = "Enter your text"
            '
            'lblSource
            '
            Me.lblSource.AutoSize = True
            Me.lblSource.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblSource.Location = New System.Drawing.Point(9, 65)
            Me.lblSource.Name = "lblSource"
            Me.lblSource.Size = New System.Drawing.Size(44, 13)
            Me.lblSource.TabIndex = 112
            Me.lblSource.Text = "source"
            Me.lblSource.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'lblsourceType
            '
            Me.lblsourceType.AutoSize = True
            Me.lblsourceType.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblsourceType.Location = New System.Drawing.Point(9, 38)
            Me.lblsourceType.Name = "lblsourceType"
            Me.lblsourceType.Size = New System.Drawing.Size(68, 13)
            Me.lblsourceType.TabIndex = 110
            Me.lblsourceType.Text = "Source type"
            Me.lblsourceType.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'lblProperty
            '
            Me.lblProperty.AutoSize = True
            Me.lblProperty.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblProperty.Location = New System.Drawing.Point(9, 10)
            Me.lblProperty.Name = "lblProperty"
            Me.lblProperty.Size = New System.Drawing.Size(49, 13)
            Me.lblProperty.TabIndex = 108
            Me.lblProperty.Text = "Property"
            Me.lblProperty.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'ValuePanel
            '
            Me.ValuePanel.Controls.Add(Me.txtDefault)
            Me.ValuePanel.Location = New System.Drawing.Point(111, 136)
            Me.ValuePanel.Name = "ValuePanel"
            Me.ValuePanel.Size = New System.Drawing.Size(239, 21)
            Me.ValuePanel.TabIndex = 114
            '
            'txtDefault
            '
            Me.txtDefault.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtDefault.Location = New System.Drawing.Point(0, 0)
            Me.txtDefault.Name = "txtDefault"
            Me.txtDefault.Size = New System.Drawing.Size(239, 20)
            Me.txtDefault.TabIndex = 122
            '
            'optUsethisValue
            '
            Me.optUsethisValue.AutoSize = True
            Me.optUsethisValue.Location = New System.Drawing.Point(111, 113)
            Me.optUsethisValue.Name = "optUsethisValue"
            Me.optUsethisValue.Size = New System.Drawing.Size(73, 17)
            Me.optUsethisValue.TabIndex = 121
            Me.optUsethisValue.TabStop = True
            Me.optUsethisValue.Text = "Use value"
            Me.optUsethisValue.UseVisualStyleBackColor = True
            '
            'optUseSharePoint
            '
            Me.optUseSharePoint.AutoSize = True
            Me.optUseSharePoint.Checked = True
            Me.optUseSharePoint.Location = New System.Drawing.Point(111, 90)
            Me.optUseSharePoint.Name = "optUseSharePoint"
            Me.optUseSharePoint.Size = New System.Drawing.Size(114, 17)
            Me.optUseSharePoint.TabIndex = 120
            Me.optUseSharePoint.TabStop = True
            Me.optUseSharePoint.Text = "List in destination"
            Me.optUseSharePoint.UseVisualStyleBackColor = True
            '
            'FolderCreatedDateLabel
            '
            Me.FolderCreatedDateLabel.Location = New System.Drawing.Point(5, 92)
            Me.FolderCreatedDateLabel.Name = "FolderCreatedDateLabel"
            Me.FolderCreatedDateLabel.Size = New System.Drawing.Size(45, 18)
            Me.FolderCreatedDateLabel.TabIndex = 115
            Me.FolderCreatedDateLabel.Text = "Sub task"
            Me.FolderCreatedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'cbosource
            '
            Me.cbosource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cbosource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cbosource.FormattingEnabled = True
            Me.cbosource.Location = New System.Drawing.Point(111, 62)
            Me.cbosource.Name = "cbosource"
            Me.cbosource.Size = New System.Drawing.Size(242, 21)
            Me.cbosource.TabIndex = 118
            '
            'pnlSystem
            '
            Me.pnlSystem.Controls.Add(Me.lblSource)
            Me.pnlSystem.Controls.Add(Me.txtcustom)
            Me.pnlSystem.Controls.Add(Me.cbosource)
            Me.pnlSystem.Controls.Add(Me.lblProperty)
            Me.pnlSystem.Controls.Add(Me.ValuePanel)
            Me.pnlSystem.Controls.Add(Me.lblsourceType)
            Me.pnlSystem.Controls.Add(Me.optUsethisValue)
            Me.pnlSystem.Controls.Add(Me.cbo_PropertyName)
            Me.pnlSystem.Controls.Add(Me.optUseSharePoint)
            Me.pnlSystem.Controls.Add(Me.CboSourceType)
            Me.pnlSystem.Controls.Add(Me.FolderCreatedDateLabel)
            Me.pnlSystem.Location = New System.Drawing.Point(3, 38)
            Me.pnlSystem.Name = "pnlSystem"
            Me.pnlSystem.Size = New System.Drawing.Size(362, 175)
            Me.pnlSystem.TabIndex = 1
            '
            'PropertySourceDialog
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(368, 253)
            Me.Controls.Add(Me.pnlSystem)
            Me.Controls.Add(Me.OKButton)
            Me.Controls.Add(Me.lblMessage)
            Me.Controls.Add(Me.GroupBox4)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.TitleLabel)
            Me.Controls.Add(Me.Cancel_Button)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "PropertySourceDialog"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = " "
            Me.ValuePanel.ResumeLayout(False)
            Me.ValuePanel.PerformLayout()
            Me.pnlSystem.ResumeLayout(False)
            Me.pnlSystem.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents TitleLabel As System.Windows.Forms.Label
        Friend WithEvents Cancel_Button As System.Windows.Forms.Button
        Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
        Friend WithEvents lblMessage As System.Windows.Forms.Label
        Friend WithEvents OKButton As System.Windows.Forms.Button
        Friend WithEvents cbo_PropertyName As System.Windows.Forms.ComboBox
        Friend WithEvents CboSourceType As System.Windows.Forms.ComboBox
        Friend WithEvents txtcustom As System.Windows.Forms.TextBox
        Friend WithEvents lblSource As System.Windows.Forms.Label
        Friend WithEvents lblsourceType As System.Windows.Forms.Label
        Friend WithEvents lblProperty As System.Windows.Forms.Label
        Friend WithEvents ValuePanel As System.Windows.Forms.Panel
        Friend WithEvents txtDefault As System.Windows.Forms.TextBox
        Friend WithEvents optUsethisValue As System.Windows.Forms.RadioButton
        Friend WithEvents optUseSharePoint As System.Windows.Forms.RadioButton
        Friend WithEvents FolderCreatedDateLabel As System.Windows.Forms.Label
        Friend WithEvents cbosource As System.Windows.Forms.ComboBox
        Friend WithEvents pnlSystem As System.Windows.Forms.Panel
    End Class
End Namespace
