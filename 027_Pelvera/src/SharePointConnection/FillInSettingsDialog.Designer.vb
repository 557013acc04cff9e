Imports System.Drawing
Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillInSettingsDialog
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.AllowFillInSettingsPanel = New System.Windows.Forms.Panel()
        Me.DoNotAddNewValuesOption = New System.Windows.Forms.RadioButton()
        Me.AddNewValuesRegardlessOption = New System.Windows.Forms.RadioButton()
        Me.AddNewValuesOnlyFillInChoiceEnabled = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.AllowFillInSettingsPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 166)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(8, 4)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(421, 29)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Select the settings you want to use for adding new values to the fill-in field."
        '
        'AllowFillInSettingsPanel
        '
        Me.AllowFillInSettingsPanel.Controls.Add(Me.DoNotAddNewValuesOption)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.AddNewValuesRegardlessOption)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.AddNewValuesOnlyFillInChoiceEnabled)
        Me.AllowFillInSettingsPanel.Location = New System.Drawing.Point(11, 44)
        Me.AllowFillInSettingsPanel.Name = "AllowFillInSettingsPanel"
        Me.AllowFillInSettingsPanel.Size = New System.Drawing.Size(408, 114)
        Me.AllowFillInSettingsPanel.TabIndex = 1
        '
        'DoNotAddNewValuesOption
        '
        Me.DoNotAddNewValuesOption.AutoSize = True
        Me.DoNotAddNewValuesOption.Location = New System.Drawing.Point(3, 3)
        Me.DoNotAddNewValuesOption.Name = "DoNotAddNewValuesOption"
        Me.DoNotAddNewValuesOption.Size = New System.Drawing.Size(250, 17)
        Me.DoNotAddNewValuesOption.TabIndex = 0
        Me.DoNotAddNewValuesOption.Text = "Do not add new values to Choice Fill-in field"
        Me.DoNotAddNewValuesOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesRegardlessOption
        '
        Me.AddNewValuesRegardlessOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesRegardlessOption.Location = New System.Drawing.Point(3, 32)
        Me.AddNewValuesRegardlessOption.Name = "AddNewValuesRegardlessOption"
        Me.AddNewValuesRegardlessOption.Size = New System.Drawing.Size(383, 35)
        Me.AddNewValuesRegardlessOption.TabIndex = 1
        Me.AddNewValuesRegardlessOption.Text = "Add new values to Choice Fill-in field regardless of whether or not the field is " & _
            "enabled:"
        Me.AddNewValuesRegardlessOption.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesRegardlessOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesOnlyFillInChoiceEnabled
        '
        Me.AddNewValuesOnlyFillInChoiceEnabled.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Location = New System.Drawing.Point(3, 74)
        Me.AddNewValuesOnlyFillInChoiceEnabled.Name = "AddNewValuesOnlyFillInChoiceEnabled"
        Me.AddNewValuesOnlyFillInChoiceEnabled.Size = New System.Drawing.Size(383, 33)
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabIndex = 2
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabStop = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Text = "Only add new values to Choice Fill-in field if the field is enabled in the Form:"
        Me.AddNewValuesOnlyFillInChoiceEnabled.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Sep1)
        Me.Panel1.Controls.Add(Me.DescriptionLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(435, 37)
        Me.Panel1.TabIndex = 3
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 33)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(435, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "Sep1"
        '
        'FillInSettingsDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 207)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.AllowFillInSettingsPanel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add new values to Choice Fill-in field"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.AllowFillInSettingsPanel.ResumeLayout(False)
        Me.AllowFillInSettingsPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents AllowFillInSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents DoNotAddNewValuesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesRegardlessOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesOnlyFillInChoiceEnabled As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox

End Class
End Namespace
