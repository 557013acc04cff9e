Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AccountPickerForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccountPickerForm))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.MetadataFilePanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.SheetNamePanel = New System.Windows.Forms.Panel
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox
        Me.SheetNameLabel = New System.Windows.Forms.Label
        Me.DomainPanel = New System.Windows.Forms.Panel
        Me.DomainNameTextBox = New System.Windows.Forms.TextBox
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.AccountWorker = New System.ComponentModel.BackgroundWorker
        Me.MetadataFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.MetadataFilePanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.DomainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(279, 6)
        Me.cmdCancel.Name = "1"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "B"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(199, 6)
        Me.cmdOK.Name = "2"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "..."
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "0"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "O"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.OptionsGroupBox)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "."
        Me.BannerPanel.Size = New System.Drawing.Size(362, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionsGroupBox.Location = New System.Drawing.Point(0, 30)
        Me.OptionsGroupBox.Name = "3"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(362, 2)
        Me.OptionsGroupBox.TabIndex = 33
        Me.OptionsGroupBox.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 96)
        Me.ActionPanel.Name = "3"
        Me.ActionPanel.Size = New System.Drawing.Size(362, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.MetadataFilePanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = "2"
        Me.DetailPanel.Size = New System.Drawing.Size(362, 64)
        Me.DetailPanel.TabIndex = 2
        '
        'MetadataFilePanel
        '
        Me.MetadataFilePanel.Controls.Add(Me.ContentPanel)
        Me.MetadataFilePanel.Controls.Add(Me.DomainPanel)
        Me.MetadataFilePanel.Location = New System.Drawing.Point(3, 3)
        Me.MetadataFilePanel.Name = "9"
        Me.MetadataFilePanel.Size = New System.Drawing.Size(351, 60)
        Me.MetadataFilePanel.TabIndex = 16
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.SheetNamePanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContentPanel.Location = New System.Drawing.Point(0, 27)
        Me.ContentPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ContentPanel.Name = "!"
        Me.ContentPanel.Size = New System.Drawing.Size(351, 30)
        Me.ContentPanel.TabIndex = 84
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.BrowseButton)
        Me.SheetNamePanel.Controls.Add(Me.ProfileComboBox)
        Me.SheetNamePanel.Controls.Add(Me.SheetNameLabel)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Font = New System.Drawing.Font("b", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetNamePanel.Name = "4"
        Me.SheetNamePanel.Size = New System.Drawing.Size(351, 30)
        Me.SheetNamePanel.TabIndex = 8
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(320, 2)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BrowseButton.Name = "8"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 3
        Me.BrowseButton.Text = "m"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Location = New System.Drawing.Point(99, 3)
        Me.ProfileComboBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ProfileComboBox.Name = "1n"
        Me.ProfileComboBox.Size = New System.Drawing.Size(217, 21)
        Me.ProfileComboBox.TabIndex = 1
        '
        'SheetNameLabel
        '
        Me.SheetNameLabel.AutoSize = True
        Me.SheetNameLabel.Location = New System.Drawing.Point(0, 6)
        Me.SheetNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SheetNameLabel.Name = "O"
        Me.SheetNameLabel.Size = New System.Drawing.Size(95, 13)
        Me.SheetNameLabel.TabIndex = 0
        Me.SheetNameLabel.Text = "C"
        '
        'DomainPanel
        '
        Me.DomainPanel.Controls.Add(Me.DomainNameTextBox)
        Me.DomainPanel.Controls.Add(Me.FileNameLabel)
        Me.DomainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainPanel.Font = New System.Drawing.Font("b", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DomainPanel.Location = New System.Drawing.Point(0, 0)
        Me.DomainPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DomainPanel.Name = "a"
        Me.DomainPanel.Size = New System.Drawing.Size(351, 27)
        Me.DomainPanel.TabIndex = 82
        '
        'DomainNameTextBox
        '
        Me.DomainNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DomainNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DomainNameTextBox.Location = New System.Drawing.Point(99, 3)
        Me.DomainNameTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DomainNameTextBox.Name = "3"
        Me.DomainNameTextBox.Size = New System.Drawing.Size(222, 21)
        Me.DomainNameTextBox.TabIndex = 6
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(3, 7)
        Me.FileNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FileNameLabel.Name = "4"
        Me.FileNameLabel.Size = New System.Drawing.Size(58, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = "E"
        '
        'AccountWorker
        '
        Me.AccountWorker.WorkerReportsProgress = True
        Me.AccountWorker.WorkerSupportsCancellation = True
        '
        'MetadataFileDialog
        '
        Me.MetadataFileDialog.Multiselect = True
        Me.MetadataFileDialog.Title = "y"
        '
        'FolderDialog
        '
        Me.FolderDialog.Description = " "
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = ")"
        Me.ValueColumn.Name = "4n"
        Me.ValueColumn.Width = 474
        '
        'AccountPickerForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 129)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("b", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "7"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "p"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.MetadataFilePanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.DomainPanel.ResumeLayout(False)
        Me.DomainPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents AccountWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MetadataFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ContextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MetadataFilePanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetNameLabel As System.Windows.Forms.Label
    Friend WithEvents DomainPanel As System.Windows.Forms.Panel
    Friend WithEvents DomainNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label

#End Region

End Class
End Namespace
