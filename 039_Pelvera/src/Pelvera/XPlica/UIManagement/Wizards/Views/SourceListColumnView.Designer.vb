Imports Pelvera.Windows.Application.UI
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SourceListColumnView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.DoNotExportColumnsOption = New System.Windows.Forms.RadioButton
        Me.SelectedColumnsDescriptionLabel = New System.Windows.Forms.Label
        Me.SelectedColumnsTextBox = New System.Windows.Forms.TextBox
        Me.ExportSelectedOption = New System.Windows.Forms.RadioButton
        Me.ExportAllUserDefinedColumnsOption = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UserDefinedColumnsPictureBox = New System.Windows.Forms.PictureBox
        Me.SelectedColumnsPictureBox = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.definitionPanel = New System.Windows.Forms.Panel
        Me.cmbColumnCreationSettings = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnManageTemplates = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FillInSettingsPanel = New System.Windows.Forms.Panel
        Me.AddNewValuesOnlyFillInChoiceEnabled = New System.Windows.Forms.RadioButton
        Me.AddNewValuesRegardlessOption = New System.Windows.Forms.RadioButton
        Me.DoNotAddNewValuesOption = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectedColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.definitionPanel.SuspendLayout()
        Me.FillInSettingsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DoNotExportColumnsOption
        '
        Me.DoNotExportColumnsOption.AutoSize = True
        Me.DoNotExportColumnsOption.Location = New System.Drawing.Point(133, 23)
        Me.DoNotExportColumnsOption.Name = "DoNotExportColumnsOption"
        Me.DoNotExportColumnsOption.Size = New System.Drawing.Size(136, 17)
        Me.DoNotExportColumnsOption.TabIndex = 1
        Me.DoNotExportColumnsOption.Text = "Do not export columns"
        Me.DoNotExportColumnsOption.UseVisualStyleBackColor = True
        '
        'SelectedColumnsDescriptionLabel
        '
        Me.SelectedColumnsDescriptionLabel.Location = New System.Drawing.Point(382, 187)
        Me.SelectedColumnsDescriptionLabel.Name = "SelectedColumnsDescriptionLabel"
        Me.SelectedColumnsDescriptionLabel.Size = New System.Drawing.Size(304, 18)
        Me.SelectedColumnsDescriptionLabel.TabIndex = 6
        Me.SelectedColumnsDescriptionLabel.Text = "All competing columns with the same display name will be excluded"
        Me.SelectedColumnsDescriptionLabel.Visible = False
        '
        'SelectedColumnsTextBox
        '
        Me.SelectedColumnsTextBox.Enabled = False
        Me.SelectedColumnsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedColumnsTextBox.Location = New System.Drawing.Point(150, 102)
        Me.SelectedColumnsTextBox.Multiline = True
        Me.SelectedColumnsTextBox.Name = "SelectedColumnsTextBox"
        Me.SelectedColumnsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedColumnsTextBox.Size = New System.Drawing.Size(226, 105)
        Me.SelectedColumnsTextBox.TabIndex = 4
        Me.SelectedColumnsTextBox.Tag = "Type at least one column name, with each name on a separate line."
        Me.SelectedColumnsTextBox.Text = "Type at least one column name, with each name on a separate line."
        '
        'ExportSelectedOption
        '
        Me.ExportSelectedOption.AutoSize = True
        Me.ExportSelectedOption.Location = New System.Drawing.Point(133, 73)
        Me.ExportSelectedOption.Name = "ExportSelectedOption"
        Me.ExportSelectedOption.Size = New System.Drawing.Size(145, 17)
        Me.ExportSelectedOption.TabIndex = 3
        Me.ExportSelectedOption.Text = "Export selected columns"
        Me.ExportSelectedOption.UseVisualStyleBackColor = True
        '
        'ExportAllUserDefinedColumnsOption
        '
        Me.ExportAllUserDefinedColumnsOption.AutoSize = True
        Me.ExportAllUserDefinedColumnsOption.Checked = True
        Me.ExportAllUserDefinedColumnsOption.Location = New System.Drawing.Point(133, 47)
        Me.ExportAllUserDefinedColumnsOption.Name = "ExportAllUserDefinedColumnsOption"
        Me.ExportAllUserDefinedColumnsOption.Size = New System.Drawing.Size(115, 17)
        Me.ExportAllUserDefinedColumnsOption.TabIndex = 2
        Me.ExportAllUserDefinedColumnsOption.TabStop = True
        Me.ExportAllUserDefinedColumnsOption.Text = "Export all columns"
        Me.ExportAllUserDefinedColumnsOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Columns to be exported"
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Note"
        '
        'UserDefinedColumnsPictureBox
        '
        Me.UserDefinedColumnsPictureBox.Location = New System.Drawing.Point(635, 187)
        Me.UserDefinedColumnsPictureBox.Name = "UserDefinedColumnsPictureBox"
        Me.UserDefinedColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UserDefinedColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UserDefinedColumnsPictureBox.TabIndex = 12
        Me.UserDefinedColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.UserDefinedColumnsPictureBox, "All competing columns with the same display name will be excluded")
        Me.UserDefinedColumnsPictureBox.Visible = False
        '
        'SelectedColumnsPictureBox
        '
        Me.SelectedColumnsPictureBox.Location = New System.Drawing.Point(653, 187)
        Me.SelectedColumnsPictureBox.Name = "SelectedColumnsPictureBox"
        Me.SelectedColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.SelectedColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SelectedColumnsPictureBox.TabIndex = 15
        Me.SelectedColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.SelectedColumnsPictureBox, "All competing columns with the same display name will be excluded")
        Me.SelectedColumnsPictureBox.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.definitionPanel)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.FillInSettingsPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 211)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(694, 179)
        Me.Panel1.TabIndex = 16
        '
        'definitionPanel
        '
        Me.definitionPanel.Controls.Add(Me.cmbColumnCreationSettings)
        Me.definitionPanel.Controls.Add(Me.Label3)
        Me.definitionPanel.Controls.Add(Me.btnManageTemplates)
        Me.definitionPanel.Location = New System.Drawing.Point(11, 13)
        Me.definitionPanel.Name = "definitionPanel"
        Me.definitionPanel.Size = New System.Drawing.Size(398, 27)
        Me.definitionPanel.TabIndex = 60
        '
        'cmbColumnCreationSettings
        '
        Me.cmbColumnCreationSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumnCreationSettings.FormattingEnabled = True
        Me.cmbColumnCreationSettings.Location = New System.Drawing.Point(143, 3)
        Me.cmbColumnCreationSettings.Name = "cmbColumnCreationSettings"
        Me.cmbColumnCreationSettings.Size = New System.Drawing.Size(186, 21)
        Me.cmbColumnCreationSettings.TabIndex = 56
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 13)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "Column creation settings"
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Location = New System.Drawing.Point(350, 3)
        Me.btnManageTemplates.Name = "btnManageTemplates"
        Me.btnManageTemplates.Size = New System.Drawing.Size(29, 23)
        Me.btnManageTemplates.TabIndex = 57
        Me.btnManageTemplates.Text = "..."
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 13)
        Me.Label4.TabIndex = 58
        Me.Label4.Text = "When adding new column to Dockit"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 13)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Fill in field (choice subtype)"
        '
        'FillInSettingsPanel
        '
        Me.FillInSettingsPanel.Controls.Add(Me.AddNewValuesOnlyFillInChoiceEnabled)
        Me.FillInSettingsPanel.Controls.Add(Me.AddNewValuesRegardlessOption)
        Me.FillInSettingsPanel.Controls.Add(Me.DoNotAddNewValuesOption)
        Me.FillInSettingsPanel.Location = New System.Drawing.Point(133, 91)
        Me.FillInSettingsPanel.Name = "FillInSettingsPanel"
        Me.FillInSettingsPanel.Size = New System.Drawing.Size(553, 83)
        Me.FillInSettingsPanel.TabIndex = 54
        '
        'AddNewValuesOnlyFillInChoiceEnabled
        '
        Me.AddNewValuesOnlyFillInChoiceEnabled.AutoSize = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.Location = New System.Drawing.Point(3, 42)
        Me.AddNewValuesOnlyFillInChoiceEnabled.Name = "AddNewValuesOnlyFillInChoiceEnabled"
        Me.AddNewValuesOnlyFillInChoiceEnabled.Size = New System.Drawing.Size(515, 30)
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabIndex = 6
        Me.AddNewValuesOnlyFillInChoiceEnabled.Text = "Add new values to column with original settings (All settings except 'allow fill-i" & _
            "n choices')"
        Me.AddNewValuesOnlyFillInChoiceEnabled.UseVisualStyleBackColor = True
        '
        'AddNewValuesRegardlessOption
        '
        Me.AddNewValuesRegardlessOption.AutoSize = True
        Me.AddNewValuesRegardlessOption.Location = New System.Drawing.Point(3, 23)
        Me.AddNewValuesRegardlessOption.Name = "AddNewValuesRegardlessOption"
        Me.AddNewValuesRegardlessOption.Size = New System.Drawing.Size(486, 17)
        Me.AddNewValuesRegardlessOption.TabIndex = 5
        Me.AddNewValuesRegardlessOption.Text = "Add new values to column with original settings (Preserve all settings except valu" & _
            "es)"
        Me.AddNewValuesRegardlessOption.UseVisualStyleBackColor = True
        '
        'DoNotAddNewValuesOption
        '
        Me.DoNotAddNewValuesOption.AutoSize = True
        Me.DoNotAddNewValuesOption.Location = New System.Drawing.Point(3, 3)
        Me.DoNotAddNewValuesOption.Name = "DoNotAddNewValuesOption"
        Me.DoNotAddNewValuesOption.Size = New System.Drawing.Size(247, 17)
        Me.DoNotAddNewValuesOption.TabIndex = 4
        Me.DoNotAddNewValuesOption.Text = "Do not add new values to the choice column"
        Me.DoNotAddNewValuesOption.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(312, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(301, 32)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "When current column's selected display name exist in the target library"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(280, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(10, 2)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(279, 91)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(10, 2)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(290, 70)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(20, 2)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(289, 43)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(2, 50)
        Me.GroupBox5.TabIndex = 20
        Me.GroupBox5.TabStop = False
        '
        'SourceListColumnView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SelectedColumnsPictureBox)
        Me.Controls.Add(Me.UserDefinedColumnsPictureBox)
        Me.Controls.Add(Me.SelectedColumnsDescriptionLabel)
        Me.Controls.Add(Me.SelectedColumnsTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ExportSelectedOption)
        Me.Controls.Add(Me.DoNotExportColumnsOption)
        Me.Controls.Add(Me.ExportAllUserDefinedColumnsOption)
        Me.Description = "Select the columns you would like exported"
        Me.Name = "SourceListColumnView"
        Me.Size = New System.Drawing.Size(694, 390)
        Me.Title = "Columns to be exported"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectedColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.definitionPanel.ResumeLayout(False)
        Me.definitionPanel.PerformLayout()
        Me.FillInSettingsPanel.ResumeLayout(False)
        Me.FillInSettingsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DoNotExportColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents ExportSelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents ExportAllUserDefinedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SelectedColumnsDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents UserDefinedColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SelectedColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FillInSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents AddNewValuesOnlyFillInChoiceEnabled As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesRegardlessOption As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotAddNewValuesOption As System.Windows.Forms.RadioButton
    Friend WithEvents cmbColumnCreationSettings As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents definitionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
End Class
End Namespace
