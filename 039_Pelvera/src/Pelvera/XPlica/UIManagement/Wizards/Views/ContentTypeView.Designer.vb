Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContentTypeView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.FolderPanel = New System.Windows.Forms.Panel()
        Me.FolderContentTypeLabel = New System.Windows.Forms.Label()
        Me.AssignFolderContentTypeOptions = New System.Windows.Forms.RadioButton()
        Me.FolderContentDefaultOption = New System.Windows.Forms.RadioButton()
        Me.FolderContentTypeValuePanel = New System.Windows.Forms.Panel()
        Me.FolderAssignContentTypeCombobox = New System.Windows.Forms.ComboBox()
        Me.FolderAssignContentTypeTextBox = New System.Windows.Forms.TextBox()
        Me.FolderContentTypeOptions = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.FileContentTypeLabel = New System.Windows.Forms.Label()
        Me.AssignFileContentTypeOptions = New System.Windows.Forms.RadioButton()
        Me.FileContentDefaultOption = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FileContentTypeValuePanel = New System.Windows.Forms.Panel()
        Me.FileAssignContentTypeCombobox = New System.Windows.Forms.ComboBox()
        Me.FileAssignContentTypeTextBox = New System.Windows.Forms.TextBox()
        Me.FileContentTypeOptions = New System.Windows.Forms.ComboBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FolderPanel.SuspendLayout()
        Me.FolderContentTypeValuePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileContentTypeValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.FolderContentTypeLabel)
        Me.FolderPanel.Controls.Add(Me.AssignFolderContentTypeOptions)
        Me.FolderPanel.Controls.Add(Me.FolderContentDefaultOption)
        Me.FolderPanel.Controls.Add(Me.FolderContentTypeValuePanel)
        Me.FolderPanel.Controls.Add(Me.FolderContentTypeOptions)
        Me.FolderPanel.Controls.Add(Me.Label2)
        Me.FolderPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderPanel.Name = "FolderPanel"
        Me.FolderPanel.Size = New System.Drawing.Size(596, 129)
        Me.FolderPanel.TabIndex = 0
        '
        'FolderContentTypeLabel
        '
        Me.FolderContentTypeLabel.Location = New System.Drawing.Point(61, 88)
        Me.FolderContentTypeLabel.Name = "FolderContentTypeLabel"
        Me.FolderContentTypeLabel.Size = New System.Drawing.Size(160, 18)
        Me.FolderContentTypeLabel.TabIndex = 3
        Me.FolderContentTypeLabel.Text = "Content Type"
        Me.FolderContentTypeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AssignFolderContentTypeOptions
        '
        Me.AssignFolderContentTypeOptions.AutoSize = True
        Me.AssignFolderContentTypeOptions.Location = New System.Drawing.Point(44, 59)
        Me.AssignFolderContentTypeOptions.Name = "AssignFolderContentTypeOptions"
        Me.AssignFolderContentTypeOptions.Size = New System.Drawing.Size(170, 17)
        Me.AssignFolderContentTypeOptions.TabIndex = 1
        Me.AssignFolderContentTypeOptions.Text = "Assign content type to items"
        Me.AssignFolderContentTypeOptions.UseVisualStyleBackColor = True
        '
        'FolderContentDefaultOption
        '
        Me.FolderContentDefaultOption.AutoSize = True
        Me.FolderContentDefaultOption.Checked = True
        Me.FolderContentDefaultOption.Location = New System.Drawing.Point(44, 27)
        Me.FolderContentDefaultOption.Name = "FolderContentDefaultOption"
        Me.FolderContentDefaultOption.Size = New System.Drawing.Size(265, 17)
        Me.FolderContentDefaultOption.TabIndex = 0
        Me.FolderContentDefaultOption.TabStop = True
        Me.FolderContentDefaultOption.Text = "Retain default content type of items in the source"
        Me.FolderContentDefaultOption.UseVisualStyleBackColor = True
        '
        'FolderContentTypeValuePanel
        '
        Me.FolderContentTypeValuePanel.Controls.Add(Me.FolderAssignContentTypeCombobox)
        Me.FolderContentTypeValuePanel.Controls.Add(Me.FolderAssignContentTypeTextBox)
        Me.FolderContentTypeValuePanel.Enabled = False
        Me.FolderContentTypeValuePanel.Location = New System.Drawing.Point(235, 85)
        Me.FolderContentTypeValuePanel.Name = "FolderContentTypeValuePanel"
        Me.FolderContentTypeValuePanel.Size = New System.Drawing.Size(296, 21)
        Me.FolderContentTypeValuePanel.TabIndex = 44
        '
        'FolderAssignContentTypeCombobox
        '
        Me.FolderAssignContentTypeCombobox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignContentTypeCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderAssignContentTypeCombobox.FormattingEnabled = True
        Me.FolderAssignContentTypeCombobox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignContentTypeCombobox.Name = "FolderAssignContentTypeCombobox"
        Me.FolderAssignContentTypeCombobox.Size = New System.Drawing.Size(296, 21)
        Me.FolderAssignContentTypeCombobox.TabIndex = 0
        '
        'FolderAssignContentTypeTextBox
        '
        Me.FolderAssignContentTypeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignContentTypeTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignContentTypeTextBox.Name = "FolderAssignContentTypeTextBox"
        Me.FolderAssignContentTypeTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FolderAssignContentTypeTextBox.TabIndex = 1
        Me.FolderAssignContentTypeTextBox.Visible = False
        '
        'FolderContentTypeOptions
        '
        Me.FolderContentTypeOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderContentTypeOptions.Enabled = False
        Me.FolderContentTypeOptions.FormattingEnabled = True
        Me.FolderContentTypeOptions.Location = New System.Drawing.Point(235, 58)
        Me.FolderContentTypeOptions.Name = "FolderContentTypeOptions"
        Me.FolderContentTypeOptions.Size = New System.Drawing.Size(296, 21)
        Me.FolderContentTypeOptions.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(167, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Folder documents content type"
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileContentTypeLabel)
        Me.FilePanel.Controls.Add(Me.AssignFileContentTypeOptions)
        Me.FilePanel.Controls.Add(Me.FileContentDefaultOption)
        Me.FilePanel.Controls.Add(Me.Label3)
        Me.FilePanel.Controls.Add(Me.FileContentTypeValuePanel)
        Me.FilePanel.Controls.Add(Me.FileContentTypeOptions)
        Me.FilePanel.Location = New System.Drawing.Point(3, 138)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(596, 126)
        Me.FilePanel.TabIndex = 1
        '
        'FileContentTypeLabel
        '
        Me.FileContentTypeLabel.Location = New System.Drawing.Point(61, 87)
        Me.FileContentTypeLabel.Name = "FileContentTypeLabel"
        Me.FileContentTypeLabel.Size = New System.Drawing.Size(160, 18)
        Me.FileContentTypeLabel.TabIndex = 4
        Me.FileContentTypeLabel.Text = "Content Type"
        Me.FileContentTypeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AssignFileContentTypeOptions
        '
        Me.AssignFileContentTypeOptions.AutoSize = True
        Me.AssignFileContentTypeOptions.Location = New System.Drawing.Point(44, 57)
        Me.AssignFileContentTypeOptions.Name = "AssignFileContentTypeOptions"
        Me.AssignFileContentTypeOptions.Size = New System.Drawing.Size(178, 17)
        Me.AssignFileContentTypeOptions.TabIndex = 2
        Me.AssignFileContentTypeOptions.Text = "Assign content type to items:"
        Me.AssignFileContentTypeOptions.UseVisualStyleBackColor = True
        '
        'FileContentDefaultOption
        '
        Me.FileContentDefaultOption.AutoSize = True
        Me.FileContentDefaultOption.Checked = True
        Me.FileContentDefaultOption.Location = New System.Drawing.Point(44, 26)
        Me.FileContentDefaultOption.Name = "FileContentDefaultOption"
        Me.FileContentDefaultOption.Size = New System.Drawing.Size(256, 17)
        Me.FileContentDefaultOption.TabIndex = 1
        Me.FileContentDefaultOption.TabStop = True
        Me.FileContentDefaultOption.Text = "Retain default content type of items in the source"
        Me.FileContentDefaultOption.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(191, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Documents files content type"
        '
        'FileContentTypeValuePanel
        '
        Me.FileContentTypeValuePanel.Controls.Add(Me.FileAssignContentTypeCombobox)
        Me.FileContentTypeValuePanel.Controls.Add(Me.FileAssignContentTypeTextBox)
        Me.FileContentTypeValuePanel.Enabled = False
        Me.FileContentTypeValuePanel.Location = New System.Drawing.Point(235, 84)
        Me.FileContentTypeValuePanel.Name = "FileContentTypeValuePanel"
        Me.FileContentTypeValuePanel.Size = New System.Drawing.Size(296, 21)
        Me.FileContentTypeValuePanel.TabIndex = 4
        '
        'FileAssignContentTypeCombobox
        '
        Me.FileAssignContentTypeCombobox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignContentTypeCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileAssignContentTypeCombobox.FormattingEnabled = True
        Me.FileAssignContentTypeCombobox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignContentTypeCombobox.Name = "FileAssignContentTypeCombobox"
        Me.FileAssignContentTypeCombobox.Size = New System.Drawing.Size(296, 21)
        Me.FileAssignContentTypeCombobox.TabIndex = 0
        '
        'FileAssignContentTypeTextBox
        '
        Me.FileAssignContentTypeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignContentTypeTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignContentTypeTextBox.Name = "FileAssignContentTypeTextBox"
        Me.FileAssignContentTypeTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FileAssignContentTypeTextBox.TabIndex = 1
        Me.FileAssignContentTypeTextBox.Visible = False
        '
        'FileContentTypeOptions
        '
        Me.FileContentTypeOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileContentTypeOptions.Enabled = False
        Me.FileContentTypeOptions.FormattingEnabled = True
        Me.FileContentTypeOptions.Location = New System.Drawing.Point(235, 57)
        Me.FileContentTypeOptions.Name = "FileContentTypeOptions"
        Me.FileContentTypeOptions.Size = New System.Drawing.Size(296, 21)
        Me.FileContentTypeOptions.TabIndex = 3
        '
        'ContentTypeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FolderPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.Description = "Specify the content type for the metadata of files or folders"
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ContentTypeView"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Content type"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.FolderContentTypeValuePanel.ResumeLayout(False)
        Me.FolderContentTypeValuePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileContentTypeValuePanel.ResumeLayout(False)
        Me.FileContentTypeValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderContentTypeLabel As System.Windows.Forms.Label
    Friend WithEvents AssignFolderContentTypeOptions As System.Windows.Forms.RadioButton
    Friend WithEvents FolderContentDefaultOption As System.Windows.Forms.RadioButton
    Friend WithEvents FolderContentTypeValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderAssignContentTypeCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderAssignContentTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderContentTypeOptions As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileContentTypeLabel As System.Windows.Forms.Label
    Friend WithEvents AssignFileContentTypeOptions As System.Windows.Forms.RadioButton
    Friend WithEvents FileContentDefaultOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FileContentTypeValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileAssignContentTypeCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents FileAssignContentTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileContentTypeOptions As System.Windows.Forms.ComboBox
End Class
End Namespace
