Namespace App.ImportOptions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportOptionsDialog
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton
        Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton
        Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton
        Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(431, 39)
        Me.Panel1.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(425, 33)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Select the traversal option before initiating the import process."
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = True
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(21, 20)
        Me.ImportFullStructureOption.Name = "ImportFullStructureOption"
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(380, 17)
        Me.ImportFullStructureOption.TabIndex = 0
        Me.ImportFullStructureOption.Text = "Import all the items and folders present below the selected folder."
        Me.ImportFullStructureOption.UseVisualStyleBackColor = True
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(20, 76)
        Me.ImportSubFoldersOnlyOption.Name = "ImportSubFoldersOnlyOption"
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 2
        Me.ImportSubFoldersOnlyOption.Text = "Import all the folders under the selected folder."
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(20, 104)
        Me.IgnoreStructureOption.Name = "IgnoreStructureOption"
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(397, 33)
        Me.IgnoreStructureOption.TabIndex = 3
        Me.IgnoreStructureOption.Text = "Ignore the selected folder and import only the items present below the selected f" & _
            "older."
        Me.IgnoreStructureOption.UseVisualStyleBackColor = True
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(20, 48)
        Me.ImportTopLevelOnlyOption.Name = "ImportTopLevelOnlyOption"
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 1
        Me.ImportTopLevelOnlyOption.Text = "Import only the items and folders under the selected folder."
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(263, 7)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(342, 7)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ImportFullStructureOption)
        Me.GroupBox1.Controls.Add(Me.ImportTopLevelOnlyOption)
        Me.GroupBox1.Controls.Add(Me.IgnoreStructureOption)
        Me.GroupBox1.Controls.Add(Me.ImportSubFoldersOnlyOption)
        Me.GroupBox1.Location = New System.Drawing.Point(-5, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(442, 143)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.OkButton)
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 181)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(431, 39)
        Me.Panel2.TabIndex = 2
        '
        'ImportOptionsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(431, 220)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SPListX"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ImportFullStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportSubFoldersOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportTopLevelOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
