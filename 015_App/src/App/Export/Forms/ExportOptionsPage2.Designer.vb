Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsPage2
    Inherits WizardViews.WizardPageBase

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
        Me.ExportViewBased = New System.Windows.Forms.RadioButton()
        Me.ExportColumnBased = New System.Windows.Forms.RadioButton()
        Me.ViewOptionPanel = New System.Windows.Forms.Panel()
        Me.DescriptionViewLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SelectedViewsTextBox = New System.Windows.Forms.TextBox()
        Me.DefaultViewOption = New System.Windows.Forms.RadioButton()
        Me.AllViewOption = New System.Windows.Forms.RadioButton()
        Me.SpecifiedViewOption = New System.Windows.Forms.RadioButton()
        Me.ColumnOptionPanel = New System.Windows.Forms.Panel()
        Me.DescriptionColumnLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ExportSelectedOption = New System.Windows.Forms.RadioButton()
        Me.SelectedColumnsTextBox = New System.Windows.Forms.TextBox()
        Me.UserDefinedColumnsPictureBox = New System.Windows.Forms.PictureBox()
        Me.ExportAllUserDefinedColumnsOption = New System.Windows.Forms.RadioButton()
        Me.AllColumnsPictureBox = New System.Windows.Forms.PictureBox()
        Me.ExportAllColumnsOption = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ViewOptionPanel.SuspendLayout()
        Me.ColumnOptionPanel.SuspendLayout()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExportViewBased
        '
        Me.ExportViewBased.AutoSize = True
        Me.ExportViewBased.Location = New System.Drawing.Point(225, 10)
        Me.ExportViewBased.Name = "ExportViewBased"
        Me.ExportViewBased.Size = New System.Drawing.Size(71, 17)
        Me.ExportViewBased.TabIndex = 0
        Me.ExportViewBased.Text = "Export Data based on views"
        Me.ExportViewBased.UseVisualStyleBackColor = True
        '
        'ExportColumnBased
        '
        Me.ExportColumnBased.AutoSize = True
        Me.ExportColumnBased.Checked = True
        Me.ExportColumnBased.Location = New System.Drawing.Point(135, 10)
        Me.ExportColumnBased.Name = "ExportColumnBased"
        Me.ExportColumnBased.Size = New System.Drawing.Size(65, 17)
        Me.ExportColumnBased.TabIndex = 1
        Me.ExportColumnBased.TabStop = True
        Me.ExportColumnBased.Text = "Export Data"
        Me.ExportColumnBased.UseVisualStyleBackColor = True
        '
        'ViewOptionPanel
        '
        Me.ViewOptionPanel.Controls.Add(Me.DescriptionViewLabel)
        Me.ViewOptionPanel.Controls.Add(Me.Label3)
        Me.ViewOptionPanel.Controls.Add(Me.SelectedViewsTextBox)
        Me.ViewOptionPanel.Controls.Add(Me.DefaultViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.AllViewOption)
        Me.ViewOptionPanel.Controls.Add(Me.SpecifiedViewOption)
        Me.ViewOptionPanel.Location = New System.Drawing.Point(32, 33)
        Me.ViewOptionPanel.Name = "ViewOptionPanel"
        Me.ViewOptionPanel.Size = New System.Drawing.Size(492, 247)
        Me.ViewOptionPanel.TabIndex = 2
        '
        'DescriptionViewLabel
        '
        Me.DescriptionViewLabel.Enabled = False
        Me.DescriptionViewLabel.Location = New System.Drawing.Point(122, 189)
        Me.DescriptionViewLabel.Name = "DescriptionViewLabel"
        Me.DescriptionViewLabel.Size = New System.Drawing.Size(365, 30)
        Me.DescriptionViewLabel.TabIndex = 22
        Me.DescriptionViewLabel.Text = "Optionally exports column choices, columm information. By default, the Sort, Filt" & _
    "er, Column attributes are not exported."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Export Option:"
        '
        'SelectedViewsTextBox
        '
        Me.SelectedViewsTextBox.Enabled = False
        Me.SelectedViewsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedViewsTextBox.Location = New System.Drawing.Point(125, 84)
        Me.SelectedViewsTextBox.Multiline = True
        Me.SelectedViewsTextBox.Name = "SelectedViewsTextBox"
        Me.SelectedViewsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedViewsTextBox.Size = New System.Drawing.Size(245, 101)
        Me.SelectedViewsTextBox.TabIndex = 8
        Me.SelectedViewsTextBox.Tag = ""
        Me.SelectedViewsTextBox.Text = "View 1" & Global.Microsoft.VisualBasic.ControlChars.NewLine & "View 2" & Global.Microsoft.VisualBasic.ControlChars.NewLine & "View 3" & Global.Microsoft.VisualBasic.ControlChars.NewLine
        '
        'DefaultViewOption
        '
        Me.DefaultViewOption.AutoSize = True
        Me.DefaultViewOption.Location = New System.Drawing.Point(103, 6)
        Me.DefaultViewOption.Name = "DefaultViewOption"
        Me.DefaultViewOption.Size = New System.Drawing.Size(85, 17)
        Me.DefaultViewOption.TabIndex = 5
        Me.DefaultViewOption.Text = "Default View"
        Me.DefaultViewOption.UseVisualStyleBackColor = True
        '
        'AllViewOption
        '
        Me.AllViewOption.AutoSize = True
        Me.AllViewOption.Location = New System.Drawing.Point(103, 33)
        Me.AllViewOption.Name = "AllViewOption"
        Me.AllViewOption.Size = New System.Drawing.Size(67, 17)
        Me.AllViewOption.TabIndex = 6
        Me.AllViewOption.Text = "All Views"
        Me.AllViewOption.UseVisualStyleBackColor = True
        '
        'SpecifiedViewOption
        '
        Me.SpecifiedViewOption.AutoSize = True
        Me.SpecifiedViewOption.Location = New System.Drawing.Point(103, 60)
        Me.SpecifiedViewOption.Name = "SpecifiedViewOption"
        Me.SpecifiedViewOption.Size = New System.Drawing.Size(94, 17)
        Me.SpecifiedViewOption.TabIndex = 7
        Me.SpecifiedViewOption.Text = "Specific Views"
        Me.SpecifiedViewOption.UseVisualStyleBackColor = True
        '
        'ColumnOptionPanel
        '
        Me.ColumnOptionPanel.Controls.Add(Me.DescriptionColumnLabel)
        Me.ColumnOptionPanel.Controls.Add(Me.Label2)
        Me.ColumnOptionPanel.Controls.Add(Me.ExportSelectedOption)
        Me.ColumnOptionPanel.Controls.Add(Me.SelectedColumnsTextBox)
        Me.ColumnOptionPanel.Controls.Add(Me.UserDefinedColumnsPictureBox)
        Me.ColumnOptionPanel.Controls.Add(Me.ExportAllUserDefinedColumnsOption)
        Me.ColumnOptionPanel.Controls.Add(Me.AllColumnsPictureBox)
        Me.ColumnOptionPanel.Controls.Add(Me.ExportAllColumnsOption)
        Me.ColumnOptionPanel.Location = New System.Drawing.Point(32, 33)
        Me.ColumnOptionPanel.Name = "ColumnOptionPanel"
        Me.ColumnOptionPanel.Size = New System.Drawing.Size(492, 246)
        Me.ColumnOptionPanel.TabIndex = 3
        '
        'DescriptionColumnLabel
        '
        Me.DescriptionColumnLabel.Enabled = False
        Me.DescriptionColumnLabel.Location = New System.Drawing.Point(119, 208)
        Me.DescriptionColumnLabel.Name = "DescriptionColumnLabel"
        Me.DescriptionColumnLabel.Size = New System.Drawing.Size(365, 30)
        Me.DescriptionColumnLabel.TabIndex = 10
        Me.DescriptionColumnLabel.Text = "Exports the column data only. Use this option for exporting data to other database" & _
    "s."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Export Columns :"
        '
        'ExportSelectedOption
        '
        Me.ExportSelectedOption.AutoSize = True
        Me.ExportSelectedOption.Location = New System.Drawing.Point(103, 70)
        Me.ExportSelectedOption.Name = "ExportSelectedOption"
        Me.ExportSelectedOption.Size = New System.Drawing.Size(140, 17)
        Me.ExportSelectedOption.TabIndex = 17
        Me.ExportSelectedOption.Text = "Specific column(s) in views"
        Me.ExportSelectedOption.UseVisualStyleBackColor = True
        '
        'SelectedColumnsTextBox
        '
        Me.SelectedColumnsTextBox.Enabled = False
        Me.SelectedColumnsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.SelectedColumnsTextBox.Location = New System.Drawing.Point(124, 97)
        Me.SelectedColumnsTextBox.Multiline = True
        Me.SelectedColumnsTextBox.Name = "SelectedColumnsTextBox"
        Me.SelectedColumnsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SelectedColumnsTextBox.Size = New System.Drawing.Size(245, 100)
        Me.SelectedColumnsTextBox.TabIndex = 18
        Me.SelectedColumnsTextBox.Tag = ""
        Me.SelectedColumnsTextBox.Text = "Column 1" & Global.Microsoft.VisualBasic.ControlChars.NewLine & "Column 2"
        '
        'UserDefinedColumnsPictureBox
        '
        Me.UserDefinedColumnsPictureBox.Location = New System.Drawing.Point(280, 40)
        Me.UserDefinedColumnsPictureBox.Name = "UserDefinedColumnsPictureBox"
        Me.UserDefinedColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UserDefinedColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UserDefinedColumnsPictureBox.TabIndex = 16
        Me.UserDefinedColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.UserDefinedColumnsPictureBox, "Select all User defined columns")
        '
        'ExportAllUserDefinedColumnsOption
        '
        Me.ExportAllUserDefinedColumnsOption.AutoSize = True
        Me.ExportAllUserDefinedColumnsOption.Checked = True
        Me.ExportAllUserDefinedColumnsOption.Location = New System.Drawing.Point(103, 40)
        Me.ExportAllUserDefinedColumnsOption.Name = "ExportAllUserDefinedColumnsOption"
        Me.ExportAllUserDefinedColumnsOption.Size = New System.Drawing.Size(171, 17)
        Me.ExportAllUserDefinedColumnsOption.TabIndex = 15
        Me.ExportAllUserDefinedColumnsOption.TabStop = True
        Me.ExportAllUserDefinedColumnsOption.Text = "Only user defined columns in views"
        Me.ExportAllUserDefinedColumnsOption.UseVisualStyleBackColor = True
        '
        'AllColumnsPictureBox
        '
        Me.AllColumnsPictureBox.Location = New System.Drawing.Point(219, 10)
        Me.AllColumnsPictureBox.Name = "AllColumnsPictureBox"
        Me.AllColumnsPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AllColumnsPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AllColumnsPictureBox.TabIndex = 14
        Me.AllColumnsPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.AllColumnsPictureBox, "Select all the available columns")
        '
        'ExportAllColumnsOption
        '
        Me.ExportAllColumnsOption.AutoSize = True
        Me.ExportAllColumnsOption.Location = New System.Drawing.Point(103, 10)
        Me.ExportAllColumnsOption.Name = "ExportAllColumnsOption"
        Me.ExportAllColumnsOption.Size = New System.Drawing.Size(110, 17)
        Me.ExportAllColumnsOption.TabIndex = 13
        Me.ExportAllColumnsOption.Text = "All columns in views"
        Me.ExportAllColumnsOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Export Data"
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Information"
        '
        'ExportOptionsPage2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ColumnOptionPanel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ExportColumnBased)
        Me.Controls.Add(Me.ViewOptionPanel)
        Me.Controls.Add(Me.ExportViewBased)
        Me.Description = ReportStrings.PageDescription()
        Me.Name = "ExportOptionsPage2"
        Me.Size = New System.Drawing.Size(624, 314)
        Me.Text = "Export Data"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ViewOptionPanel.ResumeLayout(False)
        Me.ViewOptionPanel.PerformLayout()
        Me.ColumnOptionPanel.ResumeLayout(False)
        Me.ColumnOptionPanel.PerformLayout()
        CType(Me.UserDefinedColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AllColumnsPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExportViewBased As System.Windows.Forms.RadioButton
    Friend WithEvents ExportColumnBased As System.Windows.Forms.RadioButton
    Friend WithEvents ViewOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents ColumnOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents AllColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExportAllColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents UserDefinedColumnsPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExportAllUserDefinedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExportSelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents SpecifiedViewOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedViewsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DescriptionViewLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionColumnLabel As System.Windows.Forms.Label
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip

End Class
End Namespace
