Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsPage4
    Inherits WizardPageBase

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
        Me.Label1 = New System.Windows.Forms.Label
        Me.AllItemsListOption = New System.Windows.Forms.RadioButton
        Me.DefaultViewOption = New System.Windows.Forms.RadioButton
        Me.AllViewOption = New System.Windows.Forms.RadioButton
        Me.SpecifiedViewOption = New System.Windows.Forms.RadioButton
        Me.SelectedViewsTextBox = New System.Windows.Forms.TextBox
        Me.DescriptionviewLabel = New System.Windows.Forms.Label
        Me.ColumnOptionPanel = New System.Windows.Forms.Panel
        Me.DescriptionColumnLabel = New System.Windows.Forms.Label
        Me.ExportSelectedOption = New System.Windows.Forms.RadioButton
        Me.SelectedColumnsTextBox = New System.Windows.Forms.TextBox
        Me.UserDefinedColumnsPictureBox = New System.Windows.Forms.PictureBox
        Me.ExportAllUserDefinedColumnsOption = New System.Windows.Forms.RadioButton
        Me.AllColumnsPictureBox = New System.Windows.Forms.PictureBox
        Me.ExportAllColumnsOption = New System.Windows.Forms.RadioButton
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnOptionGroupBox = New System.Windows.Forms.GroupBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ColumnOptionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Export details"
        '
        'AllItemsListOption
        '
        Me.AllItemsListOption.AutoSize = True
        Me.AllItemsListOption.Location = New System.Drawing.Point(80, 2)
        Me.AllItemsListOption.Name = "AllItemsListOption"
        Me.AllItemsListOption.Size = New System.Drawing.Size(333, 17)
        Me.AllItemsListOption.TabIndex = 1
        Me.AllItemsListOption.TabStop = True
        Me.AllItemsListOption.Text = "Export all files and folders with the specified metadata from the list."
        Me.AllItemsListOption.UseVisualStyleBackColor = True
        '
        'DefaultViewOption
        '
        Me.DefaultViewOption.AutoSize = True
        Me.DefaultViewOption.Location = New System.Drawing.Point(80, 25)
        Me.DefaultViewOption.Name = "DefaultViewOption"
        Me.DefaultViewOption.Size = New System.Drawing.Size(85, 17)
        Me.DefaultViewOption.TabIndex = 2
        Me.DefaultViewOption.TabStop = True
        Me.DefaultViewOption.Text = "Default view"
        Me.DefaultViewOption.UseVisualStyleBackColor = True
        '
        'AllViewOption
        '
        Me.AllViewOption.AutoSize = True
        Me.AllViewOption.Location = New System.Drawing.Point(80, 48)
        Me.AllViewOption.Name = "AllViewOption"
        Me.AllViewOption.Size = New System.Drawing.Size(67, 17)
        Me.AllViewOption.TabIndex = 3
        Me.AllViewOption.TabStop = True
        Me.AllViewOption.Text = "All views"
        Me.AllViewOption.UseVisualStyleBackColor = True
        '
        'SpecifiedViewOption
        '
        Me.SpecifiedViewOption.AutoSize = True
        Me.SpecifiedViewOption.Location = New System.Drawing.Point(80, 70)
        Me.SpecifiedViewOption.Name = "SpecifiedViewOption"
        Me.SpecifiedViewOption.Size = New System.Drawing.Size(94, 17)
        Me.SpecifiedViewOption.TabIndex = 4
        Me.SpecifiedViewOption.TabStop = True
        Me.SpecifiedViewOption.Text = "Selected view"
        Me.SpecifiedViewOption.UseVisualStyleBackColor = True
        '
        'SelectedViewsTextBox
        '
        Me.SelectedViewsTextBox.Enabled = False
        Me.SelectedViewsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedViewsTextBox.Location = New System.Drawing.Point(103, 94)
        Me.SelectedViewsTextBox.Multiline = True
        Me.SelectedViewsTextBox.Name = "SelectedViewsTextBox"
        Me.SelectedViewsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedViewsTextBox.Size = New System.Drawing.Size(164, 88)
        Me.SelectedViewsTextBox.TabIndex = 5
        Me.SelectedViewsTextBox.Tag = ""
        Me.SelectedViewsTextBox.Text = "Here you can specify the View Name. You can specify multiple View Names by enteri" & _
            "ng in different lines."
        '
        'DescriptionviewLabel
        '
        Me.DescriptionviewLabel.Location = New System.Drawing.Point(271, 95)
        Me.DescriptionviewLabel.Name = "DescriptionviewLabel"
        Me.DescriptionviewLabel.Size = New System.Drawing.Size(217, 47)
        Me.DescriptionviewLabel.TabIndex = 6
        Me.DescriptionviewLabel.Text = "Only metadata from fields/columns included in this chosen view are exported. You " & _
            "can specify <view name> for SharePoint lists."
        '
        'ColumnOptionPanel
        '
        Me.ColumnOptionPanel.Location = New System.Drawing.Point(308, 136)
        Me.ColumnOptionPanel.Name = "ColumnOptionPanel"
        Me.ColumnOptionPanel.Size = New System.Drawing.Size(44, 28)
        Me.ColumnOptionPanel.TabIndex = 9
        Me.ColumnOptionPanel.Visible = False
        '
        'DescriptionColumnLabel
        '
        Me.DescriptionColumnLabel.Enabled = False
        Me.DescriptionColumnLabel.Location = New System.Drawing.Point(234, 85)
        Me.DescriptionColumnLabel.Name = "DescriptionColumnLabel"
        Me.DescriptionColumnLabel.Size = New System.Drawing.Size(220, 48)
        Me.DescriptionColumnLabel.TabIndex = 10
        Me.DescriptionColumnLabel.Text = "Only metadata from specified columns are exported. You can use <internal field na" & _
            "me> or <column display name> as identifiers."
        '
        'ExportSelectedOption
        '
        Me.ExportSelectedOption.AutoSize = True
        Me.ExportSelectedOption.Location = New System.Drawing.Point(41, 68)
        Me.ExportSelectedOption.Name = "ExportSelectedOption"
        Me.ExportSelectedOption.Size = New System.Drawing.Size(141, 17)
        Me.ExportSelectedOption.TabIndex = 17
        Me.ExportSelectedOption.Text = "Export selected columns "
        Me.ExportSelectedOption.UseVisualStyleBackColor = True
        '
        'SelectedColumnsTextBox
        '
        Me.SelectedColumnsTextBox.Enabled = False
        Me.SelectedColumnsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedColumnsTextBox.Location = New System.Drawing.Point(64, 85)
        Me.SelectedColumnsTextBox.Multiline = True
        Me.SelectedColumnsTextBox.Name = "SelectedColumnsTextBox"
        Me.SelectedColumnsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedColumnsTextBox.Size = New System.Drawing.Size(164, 88)
        Me.SelectedColumnsTextBox.TabIndex = 18
        Me.SelectedColumnsTextBox.Tag = ""
        Me.SelectedColumnsTextBox.Text = "Here you can specify the column names. You can specify multiple columns by enteri" & _
            "ng in different lines."
        '
        'UserDefinedColumnsPictureBox
        '
        Me.UserDefinedColumnsPictureBox.Location = New System.Drawing.Point(217, 45)
        Me.UserDefinedColumnsPictureBox.Name = "UserDefinedColumnsPictureBox"
        Me.UserDefinedColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UserDefinedColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UserDefinedColumnsPictureBox.TabIndex = 16
        Me.UserDefinedColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.UserDefinedColumnsPictureBox, "In addition to all system or default metadata (such as Creation Date, Created by " & _
                "etc. ) this option exports all user-defined metadata (such as Product, Description" & _
                " etc.). For example. The location of the files (URL or path) is always added aut" & _
                "omatically.")
        '
        'ExportAllUserDefinedColumnsOption
        '
        Me.ExportAllUserDefinedColumnsOption.AutoSize = True
        Me.ExportAllUserDefinedColumnsOption.Checked = True
        Me.ExportAllUserDefinedColumnsOption.Location = New System.Drawing.Point(41, 45)
        Me.ExportAllUserDefinedColumnsOption.Name = "ExportAllUserDefinedColumnsOption"
        Me.ExportAllUserDefinedColumnsOption.Size = New System.Drawing.Size(174, 17)
        Me.ExportAllUserDefinedColumnsOption.TabIndex = 15
        Me.ExportAllUserDefinedColumnsOption.TabStop = True
        Me.ExportAllUserDefinedColumnsOption.Text = "Export all user defined columns "
        Me.ExportAllUserDefinedColumnsOption.UseVisualStyleBackColor = True
        '
        'AllColumnsPictureBox
        '
        Me.AllColumnsPictureBox.Location = New System.Drawing.Point(164, 20)
        Me.AllColumnsPictureBox.Name = "AllColumnsPictureBox"
        Me.AllColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AllColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AllColumnsPictureBox.TabIndex = 14
        Me.AllColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.AllColumnsPictureBox, "In addition to all system or default metadata (such as Creation Date, Created by " & _
                "etc. ) this option exports all user-defined metadata (such as Product, Description" & _
                " etc.). For example. The location of the files (URL or path) is always added aut" & _
                "omatically.")
        '
        'ExportAllColumnsOption
        '
        Me.ExportAllColumnsOption.AutoSize = True
        Me.ExportAllColumnsOption.Location = New System.Drawing.Point(41, 20)
        Me.ExportAllColumnsOption.Name = "ExportAllColumnsOption"
        Me.ExportAllColumnsOption.Size = New System.Drawing.Size(111, 17)
        Me.ExportAllColumnsOption.TabIndex = 0
        Me.ExportAllColumnsOption.Text = "Export all columns "
        Me.ExportAllColumnsOption.UseVisualStyleBackColor = True
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Tip"
        '
        'ColumnOptionGroupBox
        '
        Me.ColumnOptionGroupBox.Controls.Add(Me.DescriptionColumnLabel)
        Me.ColumnOptionGroupBox.Controls.Add(Me.ColumnOptionPanel)
        Me.ColumnOptionGroupBox.Controls.Add(Me.ExportAllColumnsOption)
        Me.ColumnOptionGroupBox.Controls.Add(Me.ExportSelectedOption)
        Me.ColumnOptionGroupBox.Controls.Add(Me.AllColumnsPictureBox)
        Me.ColumnOptionGroupBox.Controls.Add(Me.ExportAllUserDefinedColumnsOption)
        Me.ColumnOptionGroupBox.Controls.Add(Me.SelectedColumnsTextBox)
        Me.ColumnOptionGroupBox.Controls.Add(Me.UserDefinedColumnsPictureBox)
        Me.ColumnOptionGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnOptionGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ColumnOptionGroupBox.Location = New System.Drawing.Point(38, 93)
        Me.ColumnOptionGroupBox.Name = "ColumnOptionGroupBox"
        Me.ColumnOptionGroupBox.Size = New System.Drawing.Size(462, 184)
        Me.ColumnOptionGroupBox.TabIndex = 7
        Me.ColumnOptionGroupBox.TabStop = False
        Me.ColumnOptionGroupBox.Text = "Select columns to be exported"
        '
        'MetadataOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ColumnOptionGroupBox)
        Me.Controls.Add(Me.SelectedViewsTextBox)
        Me.Controls.Add(Me.DescriptionviewLabel)
        Me.Controls.Add(Me.SpecifiedViewOption)
        Me.Controls.Add(Me.AllViewOption)
        Me.Controls.Add(Me.DefaultViewOption)
        Me.Controls.Add(Me.AllItemsListOption)
        Me.Controls.Add(Me.Label1)
        Me.ImageKey = My.Resources.ResDesign.csv48x22
        Me.Name = "MetadataOptionsView"
        Me.Size = New System.Drawing.Size(565, 296)
        Me.ViewTitle = "Metadata Options - List filtering "
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ColumnOptionGroupBox.ResumeLayout(False)
        Me.ColumnOptionGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AllItemsListOption As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents SpecifiedViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedViewsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionviewLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ExportSelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserDefinedColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExportAllUserDefinedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExportAllColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnOptionGroupBox As System.Windows.Forms.GroupBox

End Class
End Namespace
