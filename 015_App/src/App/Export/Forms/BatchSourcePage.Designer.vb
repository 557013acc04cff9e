Imports System.ComponentModel

Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchSourcePage
    Inherits WizardViews.WizardPageBase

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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchSourcePage))
        Dim StatusStrip1 As System.Windows.Forms.ToolStrip
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ShowCSVFile = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowXLSXFile = New System.Windows.Forms.ToolStripMenuItem
        Me.SheetNamePanel = New System.Windows.Forms.Panel
        Me.showHiddenSheetButton = New System.Windows.Forms.Button
        Me.cboSheetName = New System.Windows.Forms.ComboBox
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.FileNamePanel = New System.Windows.Forms.Panel
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.UserCredentialPanel = New System.Windows.Forms.Panel
        Me.SourceAuthenticationCombo = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SourceStoredProfilePanel = New System.Windows.Forms.Panel
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.ProfileBrowseButton = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.FoldersOnlyOption = New System.Windows.Forms.ToolStripMenuItem
        Me.FilesOnlyOption = New System.Windows.Forms.ToolStripMenuItem
        Me.FoldersAndFilesOption = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        StatusStrip1 = New System.Windows.Forms.ToolStrip
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        StatusStrip1.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.UserCredentialPanel.SuspendLayout()
        Me.SourceStoredProfilePanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        StatusStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        StatusStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1})
        StatusStrip1.Location = New System.Drawing.Point(620, 1)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        StatusStrip1.Size = New System.Drawing.Size(32, 25)
        StatusStrip1.TabIndex = 3
        StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowCSVFile, Me.ShowXLSXFile})
        Me.ToolStripDropDownButton1.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripDropDownButton1.ToolTipText = "View sample file"
        '
        'ShowCSVFile
        '
        Me.ShowCSVFile.Name = "ShowCSVFile"
        Me.ShowCSVFile.Size = New System.Drawing.Size(100, 22)
        Me.ShowCSVFile.Text = ".csv"
        '
        'ShowXLSXFile
        '
        Me.ShowXLSXFile.Name = "ShowXLSXFile"
        Me.ShowXLSXFile.Size = New System.Drawing.Size(100, 22)
        Me.ShowXLSXFile.Text = ".xlsx"
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.showHiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(436, 29)
        Me.SheetNamePanel.TabIndex = 0
        '
        'showHiddenSheetButton
        '
        Me.showHiddenSheetButton.Location = New System.Drawing.Point(340, 2)
        Me.showHiddenSheetButton.Name = "showHiddenSheetButton"
        Me.showHiddenSheetButton.Size = New System.Drawing.Size(28, 23)
        Me.showHiddenSheetButton.TabIndex = 2
        Me.showHiddenSheetButton.Text = "..."
        Me.ToolTip.SetToolTip(Me.showHiddenSheetButton, "Add a reference sheet")
        Me.showHiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(75, 3)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(259, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = "Sheet Name :"
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(StatusStrip1)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.FileNamePanel.Name = "FileNamePanel"
        Me.FileNamePanel.Size = New System.Drawing.Size(650, 27)
        Me.FileNamePanel.TabIndex = 0
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(3, 7)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "File Name :"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(75, 3)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(514, 20)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(592, 2)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(436, 0)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(214, 29)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 2
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(78, 2)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(0, 2)
        Me.cmdViewExtractedMetadata.Name = "cmdViewExtractedMetadata"
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = "Batch data"
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = "CSV File (*.csv)|*.csv|XLSX File (*.xlsx)|*.xlsx"
        Me.ExternalMetadataFileSelectorDialog.Title = "Select Metadata file"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.UserCredentialPanel)
        Me.DetailPanel.Controls.Add(Me.GroupBox1)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(650, 395)
        Me.DetailPanel.TabIndex = 2
        '
        'UserCredentialPanel
        '
        Me.UserCredentialPanel.Controls.Add(Me.SourceAuthenticationCombo)
        Me.UserCredentialPanel.Controls.Add(Me.Label2)
        Me.UserCredentialPanel.Controls.Add(Me.SourceStoredProfilePanel)
        Me.UserCredentialPanel.Location = New System.Drawing.Point(0, 64)
        Me.UserCredentialPanel.Name = "UserCredentialPanel"
        Me.UserCredentialPanel.Size = New System.Drawing.Size(650, 251)
        Me.UserCredentialPanel.TabIndex = 0
        '
        'SourceAuthenticationCombo
        '
        Me.SourceAuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceAuthenticationCombo.FormattingEnabled = True
        Me.SourceAuthenticationCombo.Items.AddRange(New Object() {"Forms based authentication", "Use a Web Application Proxy", "Server to Server Authentication (App-only Policy)", "Same as application pool identity"})
        Me.SourceAuthenticationCombo.Location = New System.Drawing.Point(87, 5)
        Me.SourceAuthenticationCombo.Name = "SourceAuthenticationCombo"
        Me.SourceAuthenticationCombo.Size = New System.Drawing.Size(247, 21)
        Me.SourceAuthenticationCombo.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Authentication :"
        '
        'SourceStoredProfilePanel
        '
        Me.SourceStoredProfilePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceStoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.SourceStoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.SourceStoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.SourceStoredProfilePanel.Controls.Add(Me.UserNameLabel)
        Me.SourceStoredProfilePanel.Controls.Add(Me.ProfileBrowseButton)
        Me.SourceStoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.SourceStoredProfilePanel.Location = New System.Drawing.Point(0, 32)
        Me.SourceStoredProfilePanel.Name = "SourceStoredProfilePanel"
        Me.SourceStoredProfilePanel.Size = New System.Drawing.Size(445, 69)
        Me.SourceStoredProfilePanel.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(84, 28)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = "Example: [DOMAIN\MyLogin] or [MyLogin@MyDomain.com]"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(87, 46)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 49)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password :"
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 7)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User Name :"
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.ImageKey = "form.bmp"
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(340, 3)
        Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileBrowseButton.TabIndex = 2
        Me.ProfileBrowseButton.Text = "..."
        Me.ProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolTip.SetToolTip(Me.ProfileBrowseButton, "Manage the credential profiles")
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(87, 4)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(650, 2)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, "add.bmp")
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 27)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(650, 29)
        Me.ActionPanel.TabIndex = 1
        '
        'FoldersOnlyOption
        '
        Me.FoldersOnlyOption.CheckOnClick = True
        Me.FoldersOnlyOption.Name = "FoldersOnlyOption"
        Me.FoldersOnlyOption.Size = New System.Drawing.Size(170, 22)
        Me.FoldersOnlyOption.Tag = "Folders"
        Me.FoldersOnlyOption.Text = "Folders"
        Me.FoldersOnlyOption.ToolTipText = "Folders will be included"
        '
        'FilesOnlyOption
        '
        Me.FilesOnlyOption.Name = "FilesOnlyOption"
        Me.FilesOnlyOption.Size = New System.Drawing.Size(170, 22)
        Me.FilesOnlyOption.Text = "Files"
        '
        'FoldersAndFilesOption
        '
        Me.FoldersAndFilesOption.Checked = True
        Me.FoldersAndFilesOption.CheckOnClick = True
        Me.FoldersAndFilesOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FoldersAndFilesOption.Name = "FoldersAndFilesOption"
        Me.FoldersAndFilesOption.Size = New System.Drawing.Size(170, 22)
        Me.FoldersAndFilesOption.Tag = "Contents"
        Me.FoldersAndFilesOption.Text = "Folders and Files"
        Me.FoldersAndFilesOption.ToolTipText = "Files contained in a folder will be included"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.CheckOnClick = True
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItem1.Tag = "Folders"
        Me.ToolStripMenuItem1.Text = "Folders"
        Me.ToolStripMenuItem1.ToolTipText = "Folders will be included"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItem2.Text = "Files"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Checked = True
        Me.ToolStripMenuItem3.CheckOnClick = True
        Me.ToolStripMenuItem3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItem3.Tag = "Contents"
        Me.ToolStripMenuItem3.Text = "Folders and Files"
        Me.ToolStripMenuItem3.ToolTipText = "Files contained in a folder will be included"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItem4.Text = ".csv"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItem5.Text = ".xlsx"
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 56)
        Me.ButtonsSeperator.Name = "ButtonsSeperator"
        Me.ButtonsSeperator.Size = New System.Drawing.Size(650, 2)
        Me.ButtonsSeperator.TabIndex = 1
        Me.ButtonsSeperator.TabStop = False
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
        'BatchSourcePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonsSeperator)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.FileNamePanel)
        Me.Controls.Add(Me.DetailPanel)
        Me.Icon = resources.GetString("$this.Icon")
        Me.Name = "ucBatch"
        Me.Size = New System.Drawing.Size(650, 395)
        Me.Text = "Batch data options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.UserCredentialPanel.ResumeLayout(False)
        Me.UserCredentialPanel.PerformLayout()
        Me.SourceStoredProfilePanel.ResumeLayout(False)
        Me.SourceStoredProfilePanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents FoldersOnlyOption As ToolStripMenuItem
    Friend WithEvents FilesOnlyOption As ToolStripMenuItem
    Friend WithEvents FoldersAndFilesOption As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents ShowCSVFile As ToolStripMenuItem
    Friend WithEvents ShowXLSXFile As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents showHiddenSheetButton As Button
    Friend WithEvents UserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceStoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourceAuthenticationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
