Imports System.ComponentModel
Imports System.Windows.Forms


Namespace App.Export.Forms

    Partial Friend Class ExportOptionsPage
#Region " Designer "


        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Windows Form Designer required
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportOptionsPage))
            Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
            Me.FolderContentsPanel = New System.Windows.Forms.Panel()
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.VersionEndTextBox = New System.Windows.Forms.TextBox()
            Me.VersionEndLabel = New System.Windows.Forms.Label()
            Me.VersionStartTextBox = New System.Windows.Forms.TextBox()
            Me.VersionStartLabel = New System.Windows.Forms.Label()
            Me.VersionRangeOption = New System.Windows.Forms.RadioButton()
            Me.LatestVersionOption = New System.Windows.Forms.RadioButton()
            Me.AllVersionsOption = New System.Windows.Forms.RadioButton()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.FolderTraversalLabel = New System.Windows.Forms.Label()
            Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton()
            Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton()
            Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton()
            Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton()
            Me.FolderContentsPanel.SuspendLayout()
            Me.Panel1.SuspendLayout()
            Me.SuspendLayout()
            '
            'FolderContentsPanel
            '
            Me.FolderContentsPanel.Controls.Add(Me.Panel1)
            Me.FolderContentsPanel.Controls.Add(Me.FolderTraversalLabel)
            Me.FolderContentsPanel.Controls.Add(Me.ImportFullStructureOption)
            Me.FolderContentsPanel.Controls.Add(Me.ImportSubFoldersOnlyOption)
            Me.FolderContentsPanel.Controls.Add(Me.IgnoreStructureOption)
            Me.FolderContentsPanel.Controls.Add(Me.ImportTopLevelOnlyOption)
            Me.FolderContentsPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.FolderContentsPanel.Location = New System.Drawing.Point(0, 0)
            Me.FolderContentsPanel.Name = "FolderContentsPanel"
            Me.FolderContentsPanel.Size = New System.Drawing.Size(582, 300)
            Me.FolderContentsPanel.TabIndex = 5
            '
            'Panel1
            '
            Me.Panel1.Controls.Add(Me.VersionEndTextBox)
            Me.Panel1.Controls.Add(Me.VersionEndLabel)
            Me.Panel1.Controls.Add(Me.VersionStartTextBox)
            Me.Panel1.Controls.Add(Me.VersionStartLabel)
            Me.Panel1.Controls.Add(Me.VersionRangeOption)
            Me.Panel1.Controls.Add(Me.LatestVersionOption)
            Me.Panel1.Controls.Add(Me.AllVersionsOption)
            Me.Panel1.Controls.Add(Me.Label1)
            Me.Panel1.Location = New System.Drawing.Point(0, 158)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(579, 127)
            Me.Panel1.TabIndex = 6
            '
            'VersionEndTextBox
            '
            Me.VersionEndTextBox.Enabled = False
            Me.VersionEndTextBox.Location = New System.Drawing.Point(353, 53)
            Me.VersionEndTextBox.Name = "VersionEndTextBox"
            Me.VersionEndTextBox.Size = New System.Drawing.Size(60, 21)
            Me.VersionEndTextBox.TabIndex = 33
            '
            'VersionEndLabel
            '
            Me.VersionEndLabel.AutoSize = True
            Me.VersionEndLabel.Enabled = False
            Me.VersionEndLabel.Location = New System.Drawing.Point(318, 56)
            Me.VersionEndLabel.Name = "VersionEndLabel"
            Me.VersionEndLabel.Size = New System.Drawing.Size(29, 13)
            Me.VersionEndLabel.TabIndex = 32
            Me.VersionEndLabel.Text = "End:"
            '
            'VersionStartTextBox
            '
            Me.VersionStartTextBox.Enabled = False
            Me.VersionStartTextBox.Location = New System.Drawing.Point(252, 53)
            Me.VersionStartTextBox.Name = "VersionStartTextBox"
            Me.VersionStartTextBox.Size = New System.Drawing.Size(60, 21)
            Me.VersionStartTextBox.TabIndex = 31
            '
            'VersionStartLabel
            '
            Me.VersionStartLabel.AutoSize = True
            Me.VersionStartLabel.Enabled = False
            Me.VersionStartLabel.Location = New System.Drawing.Point(197, 56)
            Me.VersionStartLabel.Name = "VersionStartLabel"
            Me.VersionStartLabel.Size = New System.Drawing.Size(35, 13)
            Me.VersionStartLabel.TabIndex = 30
            Me.VersionStartLabel.Text = "Start:"
            '
            'VersionRangeOption
            '
            Me.VersionRangeOption.AutoSize = True
            Me.VersionRangeOption.Location = New System.Drawing.Point(32, 53)
            Me.VersionRangeOption.Name = "VersionRangeOption"
            Me.VersionRangeOption.Size = New System.Drawing.Size(130, 17)
            Me.VersionRangeOption.TabIndex = 29
            Me.VersionRangeOption.Text = "Range of versions"
            Me.VersionRangeOption.UseVisualStyleBackColor = True
            '
            'LatestVersionOption
            '
            Me.LatestVersionOption.AutoSize = True
            Me.LatestVersionOption.Checked = True
            Me.LatestVersionOption.Location = New System.Drawing.Point(32, 22)
            Me.LatestVersionOption.Name = "LatestVersionOption"
            Me.LatestVersionOption.Size = New System.Drawing.Size(116, 17)
            Me.LatestVersionOption.TabIndex = 28
            Me.LatestVersionOption.TabStop = True
            Me.LatestVersionOption.Text = "Latest version only"
            Me.LatestVersionOption.UseVisualStyleBackColor = True
            '
            'AllVersionsOption
            '
            Me.AllVersionsOption.AutoSize = True
            Me.AllVersionsOption.Location = New System.Drawing.Point(32, 84)
            Me.AllVersionsOption.Name = "AllVersionsOption"
            Me.AllVersionsOption.Size = New System.Drawing.Size(79, 17)
            Me.AllVersionsOption.TabIndex = 34
            Me.AllVersionsOption.Text = "All versions"
            Me.AllVersionsOption.UseVisualStyleBackColor = True
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(3, -3)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(86, 13)
            Me.Label1.TabIndex = 27
            Me.Label1.Text = "File versions"
            '
            'FolderTraversalLabel
            '
            Me.FolderTraversalLabel.AutoSize = True
            Me.FolderTraversalLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FolderTraversalLabel.Location = New System.Drawing.Point(3, 3)
            Me.FolderTraversalLabel.Name = "FolderTraversalLabel"
            Me.FolderTraversalLabel.Size = New System.Drawing.Size(124, 13)
            Me.FolderTraversalLabel.TabIndex = 5
            Me.FolderTraversalLabel.Text = "Folder content settings"
            '
            'ImportFullStructureOption
            '
            Me.ImportFullStructureOption.AutoSize = True
            Me.ImportFullStructureOption.Checked = True
            Me.ImportFullStructureOption.Location = New System.Drawing.Point(32, 29)
            Me.ImportFullStructureOption.Name = "ImportFullStructureOption"
            Me.ImportFullStructureOption.Size = New System.Drawing.Size(315, 17)
            Me.ImportFullStructureOption.TabIndex = 1
            Me.ImportFullStructureOption.TabStop = True
            Me.ImportFullStructureOption.Text = "Include top level files / subfolders / files in subfolders"
            Me.ImportFullStructureOption.UseVisualStyleBackColor = True
            '
            'ImportSubFoldersOnlyOption
            '
            Me.ImportSubFoldersOnlyOption.AutoSize = True
            Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(32, 91)
            Me.ImportSubFoldersOnlyOption.Name = "ImportSubFoldersOnlyOption"
            Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(302, 17)
            Me.ImportSubFoldersOnlyOption.TabIndex = 3
            Me.ImportSubFoldersOnlyOption.Text = "Include subfolders only (subfolders and files in subfolders)"
            Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
            '
            'IgnoreStructureOption
            '
            Me.IgnoreStructureOption.Location = New System.Drawing.Point(32, 122)
            Me.IgnoreStructureOption.Name = "IgnoreStructureOption"
            Me.IgnoreStructureOption.Size = New System.Drawing.Size(549, 19)
            Me.IgnoreStructureOption.TabIndex = 4
            Me.IgnoreStructureOption.Text = "Include files only, names of subfolders will be inserted in file names even if fi" &
    "les have same name in different subfolders"
            Me.IgnoreStructureOption.UseVisualStyleBackColor = True
            '
            'ImportTopLevelOnlyOption
            '
            Me.ImportTopLevelOnlyOption.AutoSize = True
            Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(32, 60)
            Me.ImportTopLevelOnlyOption.Name = "ImportTopLevelOnlyOption"
            Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(302, 17)
            Me.ImportTopLevelOnlyOption.TabIndex = 2
            Me.ImportTopLevelOnlyOption.Text = "Include top level files only (files directly under folders)"
            Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
            '
            'ExportOptionsPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.FolderContentsPanel)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "ExportOptionsPage"
            Me.Size = New System.Drawing.Size(582, 300)
            Me.Title = "Set file content options"
            Me.FolderContentsPanel.ResumeLayout(False)
            Me.FolderContentsPanel.PerformLayout()
            Me.Panel1.ResumeLayout(False)
            Me.Panel1.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
#End Region

        Friend WithEvents FileSystemFolderBrowserDialog As FolderBrowserDialog
        Friend WithEvents FolderContentsPanel As Panel
        Friend WithEvents ImportFullStructureOption As RadioButton
        Friend WithEvents ImportSubFoldersOnlyOption As RadioButton
        Friend WithEvents IgnoreStructureOption As RadioButton
        Friend WithEvents ImportTopLevelOnlyOption As RadioButton
        Friend WithEvents FolderTraversalLabel As Label
        Friend WithEvents Panel1 As Panel
        Friend WithEvents VersionEndTextBox As TextBox
        Friend WithEvents VersionEndLabel As Label
        Friend WithEvents VersionStartTextBox As TextBox
        Friend WithEvents VersionStartLabel As Label
        Friend WithEvents VersionRangeOption As RadioButton
        Friend WithEvents LatestVersionOption As RadioButton
        Friend WithEvents AllVersionsOption As RadioButton
        Friend WithEvents Label1 As Label
    End Class

End Namespace
