Imports Pelvera.Windows.Application.UI
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchFileView
    Inherits FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchFileView))
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.FileNamePanel = New System.Windows.Forms.Panel()
        Me.LaunchSampleFileButton = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.BatchDescriptorFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.UserCredentialPanel = New System.Windows.Forms.Panel()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ItemMergePanel = New System.Windows.Forms.Panel()
        Me.SkipRadioButton = New System.Windows.Forms.RadioButton()
        Me.rdbDoNotOverwriteList = New System.Windows.Forms.RadioButton()
        Me.rdbNewVersion = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.chkReplace = New System.Windows.Forms.RadioButton()
        Me.chkMerge = New System.Windows.Forms.RadioButton()
        Me.TemplatePanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListMergePanel = New System.Windows.Forms.Panel()
        Me.rdbOverwriteList = New System.Windows.Forms.RadioButton()
        Me.rdbDoNotOverwrite = New System.Windows.Forms.RadioButton()
        Me.rdbRetainList = New System.Windows.Forms.RadioButton()
        Me.ReplacePictureBox = New System.Windows.Forms.PictureBox()
        Me.MergePictureBox = New System.Windows.Forms.PictureBox()
        Me.CreatePictureBox = New System.Windows.Forms.PictureBox()
        Me.rdbReplaceSite = New System.Windows.Forms.RadioButton()
        Me.createTopSiteYes = New System.Windows.Forms.RadioButton()
        Me.CreateTopSiteNo = New System.Windows.Forms.RadioButton()
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox()
        Me.LaunchSampleFileMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LaunchCSVMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LaunchXLSMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BallonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetNamePanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.UserCredentialPanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ItemMergePanel.SuspendLayout()
        Me.TemplatePanel.SuspendLayout()
        Me.ListMergePanel.SuspendLayout()
        CType(Me.ReplacePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MergePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreatePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LaunchSampleFileMenuStrip.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(450, 29)
        Me.SheetNamePanel.TabIndex = 1
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Location = New System.Drawing.Point(418, 3)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = "HiddenSheetButton"
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 2
        Me.HiddenSheetButton.Text = "..."
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(75, 3)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(341, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = "Sheet name :"
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.LaunchSampleFileButton)
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.FileNamePanel.Name = "FileNamePanel"
        Me.FileNamePanel.Size = New System.Drawing.Size(697, 27)
        Me.FileNamePanel.TabIndex = 0
        '
        'LaunchSampleFileButton
        '
        Me.LaunchSampleFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaunchSampleFileButton.BackColor = System.Drawing.Color.Transparent
        Me.LaunchSampleFileButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LaunchSampleFileButton.Location = New System.Drawing.Point(639, 3)
        Me.LaunchSampleFileButton.Name = "LaunchSampleFileButton"
        Me.LaunchSampleFileButton.Size = New System.Drawing.Size(53, 24)
        Me.LaunchSampleFileButton.TabIndex = 3
        Me.LaunchSampleFileButton.Text = "Sample"
        Me.LaunchSampleFileButton.UseVisualStyleBackColor = False
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(3, 6)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "File name :"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(75, 3)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(531, 20)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(608, 3)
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
        Me.ButtonsPanel.Location = New System.Drawing.Point(450, 0)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(247, 29)
        Me.ButtonsPanel.TabIndex = 2
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(176, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 2
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(81, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(0, 3)
        Me.cmdViewExtractedMetadata.Name = "cmdViewExtractedMetadata"
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = "View Data"
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'BatchDescriptorFileSelectorDialog
        '
        Me.BatchDescriptorFileSelectorDialog.Filter = "Batch descriptors|*.xls;*.xlsx;*.csv"
        Me.BatchDescriptorFileSelectorDialog.Title = "Select the batch file"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 27)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(697, 29)
        Me.ActionPanel.TabIndex = 1
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, "Database-Delete.ico")
        '
        'UserCredentialPanel
        '
        Me.UserCredentialPanel.Controls.Add(Me.ListPanel)
        Me.UserCredentialPanel.Controls.Add(Me.TemplatePanel)
        Me.UserCredentialPanel.Controls.Add(Me.ButtonsSeperator)
        Me.UserCredentialPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserCredentialPanel.Location = New System.Drawing.Point(0, 0)
        Me.UserCredentialPanel.Name = "UserCredentialPanel"
        Me.UserCredentialPanel.Size = New System.Drawing.Size(697, 426)
        Me.UserCredentialPanel.TabIndex = 6
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.Label5)
        Me.ListPanel.Controls.Add(Me.Panel1)
        Me.ListPanel.Controls.Add(Me.GroupBox2)
        Me.ListPanel.Controls.Add(Me.Label2)
        Me.ListPanel.Controls.Add(Me.ItemMergePanel)
        Me.ListPanel.Controls.Add(Me.Panel6)
        Me.ListPanel.Controls.Add(Me.chkReplace)
        Me.ListPanel.Controls.Add(Me.chkMerge)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListPanel.Location = New System.Drawing.Point(0, 204)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.Size = New System.Drawing.Size(697, 222)
        Me.ListPanel.TabIndex = 28
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(45, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(281, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Specify the action to be performed for the existing lists"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.YesToCreateOption)
        Me.Panel1.Controls.Add(Me.NoToCreateOption)
        Me.Panel1.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 172)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(697, 48)
        Me.Panel1.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(158, 11)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(600, 2)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(151, 13)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Preference for root folder :"
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(341, 25)
        Me.YesToCreateOption.Name = "YesToCreateOption"
        Me.YesToCreateOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToCreateOption.TabIndex = 0
        Me.YesToCreateOption.Text = "Yes"
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Checked = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(392, 25)
        Me.NoToCreateOption.Name = "NoToCreateOption"
        Me.NoToCreateOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToCreateOption.TabIndex = 1
        Me.NoToCreateOption.TabStop = True
        Me.NoToCreateOption.Text = "No"
        Me.NoToCreateOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(6, 27)
        Me.CreateTopLevelFolderLabel.Name = "CreateTopLevelFolderLabel"
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(296, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 7
        Me.CreateTopLevelFolderLabel.Text = "Create top level folders from the folder level structure :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(131, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(600, 2)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(2, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Preference for List :"
        '
        'ItemMergePanel
        '
        Me.ItemMergePanel.Controls.Add(Me.SkipRadioButton)
        Me.ItemMergePanel.Controls.Add(Me.rdbDoNotOverwriteList)
        Me.ItemMergePanel.Controls.Add(Me.rdbNewVersion)
        Me.ItemMergePanel.Location = New System.Drawing.Point(63, 89)
        Me.ItemMergePanel.Name = "ItemMergePanel"
        Me.ItemMergePanel.Size = New System.Drawing.Size(469, 71)
        Me.ItemMergePanel.TabIndex = 12
        '
        'SkipRadioButton
        '
        Me.SkipRadioButton.AutoSize = True
        Me.SkipRadioButton.Checked = True
        Me.SkipRadioButton.Location = New System.Drawing.Point(5, 3)
        Me.SkipRadioButton.Name = "SkipRadioButton"
        Me.SkipRadioButton.Size = New System.Drawing.Size(165, 17)
        Me.SkipRadioButton.TabIndex = 8
        Me.SkipRadioButton.TabStop = True
        Me.SkipRadioButton.Text = "Skip existing matching items"
        Me.SkipRadioButton.UseVisualStyleBackColor = True
        '
        'rdbDoNotOverwriteList
        '
        Me.rdbDoNotOverwriteList.AutoSize = True
        Me.rdbDoNotOverwriteList.Location = New System.Drawing.Point(5, 49)
        Me.rdbDoNotOverwriteList.Name = "rdbDoNotOverwriteList"
        Me.rdbDoNotOverwriteList.Size = New System.Drawing.Size(257, 17)
        Me.rdbDoNotOverwriteList.TabIndex = 11
        Me.rdbDoNotOverwriteList.Text = "Do not import the items in the imported list/library"
        Me.rdbDoNotOverwriteList.UseVisualStyleBackColor = True
        '
        'rdbNewVersion
        '
        Me.rdbNewVersion.AutoSize = True
        Me.rdbNewVersion.Location = New System.Drawing.Point(5, 26)
        Me.rdbNewVersion.Name = "rdbNewVersion"
        Me.rdbNewVersion.Size = New System.Drawing.Size(389, 17)
        Me.rdbNewVersion.TabIndex = 10
        Me.rdbNewVersion.Text = "Create a new version for the existing items of the existing list/library"
        Me.rdbNewVersion.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 220)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(697, 2)
        Me.Panel6.TabIndex = 5
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(24, 26)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(161, 17)
        Me.chkReplace.TabIndex = 3
        Me.chkReplace.Text = "Replace the existing list item"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'chkMerge
        '
        Me.chkMerge.AutoSize = True
        Me.chkMerge.Checked = True
        Me.chkMerge.Location = New System.Drawing.Point(24, 49)
        Me.chkMerge.Name = "chkMerge"
        Me.chkMerge.Size = New System.Drawing.Size(75, 17)
        Me.chkMerge.TabIndex = 2
        Me.chkMerge.TabStop = True
        Me.chkMerge.Text = "Merge list"
        Me.chkMerge.UseVisualStyleBackColor = True
        '
        'TemplatePanel
        '
        Me.TemplatePanel.Controls.Add(Me.Label4)
        Me.TemplatePanel.Controls.Add(Me.GroupBox1)
        Me.TemplatePanel.Controls.Add(Me.Label1)
        Me.TemplatePanel.Controls.Add(Me.ListMergePanel)
        Me.TemplatePanel.Controls.Add(Me.ReplacePictureBox)
        Me.TemplatePanel.Controls.Add(Me.MergePictureBox)
        Me.TemplatePanel.Controls.Add(Me.CreatePictureBox)
        Me.TemplatePanel.Controls.Add(Me.rdbReplaceSite)
        Me.TemplatePanel.Controls.Add(Me.createTopSiteYes)
        Me.TemplatePanel.Controls.Add(Me.CreateTopSiteNo)
        Me.TemplatePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TemplatePanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TemplatePanel.Location = New System.Drawing.Point(0, 2)
        Me.TemplatePanel.Name = "TemplatePanel"
        Me.TemplatePanel.Size = New System.Drawing.Size(697, 202)
        Me.TemplatePanel.TabIndex = 27
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(45, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(234, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Specify the action to be performed for the list item"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(132, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 2)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Preference for site : "
        '
        'ListMergePanel
        '
        Me.ListMergePanel.Controls.Add(Me.rdbOverwriteList)
        Me.ListMergePanel.Controls.Add(Me.rdbDoNotOverwrite)
        Me.ListMergePanel.Controls.Add(Me.rdbRetainList)
        Me.ListMergePanel.Location = New System.Drawing.Point(63, 102)
        Me.ListMergePanel.Name = "ListMergePanel"
        Me.ListMergePanel.Size = New System.Drawing.Size(321, 67)
        Me.ListMergePanel.TabIndex = 30
        '
        'rdbOverwriteList
        '
        Me.rdbOverwriteList.AutoSize = True
        Me.rdbOverwriteList.Checked = True
        Me.rdbOverwriteList.Location = New System.Drawing.Point(5, 3)
        Me.rdbOverwriteList.Name = "rdbOverwriteList"
        Me.rdbOverwriteList.Size = New System.Drawing.Size(123, 17)
        Me.rdbOverwriteList.TabIndex = 8
        Me.rdbOverwriteList.TabStop = True
        Me.rdbOverwriteList.Text = "Overwrite the list item"
        Me.rdbOverwriteList.UseVisualStyleBackColor = True
        '
        'rdbDoNotOverwrite
        '
        Me.rdbDoNotOverwrite.AutoSize = True
        Me.rdbDoNotOverwrite.Location = New System.Drawing.Point(5, 49)
        Me.rdbDoNotOverwrite.Name = "rdbDoNotOverwrite"
        Me.rdbDoNotOverwrite.Size = New System.Drawing.Size(215, 17)
        Me.rdbDoNotOverwrite.TabIndex = 11
        Me.rdbDoNotOverwrite.Text = "Do not overwrite the existing list item"
        Me.rdbDoNotOverwrite.UseVisualStyleBackColor = True
        '
        'rdbRetainList
        '
        Me.rdbRetainList.AutoSize = True
        Me.rdbRetainList.Location = New System.Drawing.Point(5, 26)
        Me.rdbRetainList.Name = "rdbRetainList"
        Me.rdbRetainList.Size = New System.Drawing.Size(223, 17)
        Me.rdbRetainList.TabIndex = 10
        Me.rdbRetainList.Text = "Retain the content of original list/library"
        Me.rdbRetainList.UseVisualStyleBackColor = True
        '
        'ReplacePictureBox
        '
        Me.ReplacePictureBox.Location = New System.Drawing.Point(209, 175)
        Me.ReplacePictureBox.Name = "ReplacePictureBox"
        Me.ReplacePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ReplacePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ReplacePictureBox.TabIndex = 29
        Me.ReplacePictureBox.TabStop = False
        Me.BallonToolTip.SetToolTip(Me.ReplacePictureBox, resources.GetString("ReplacePictureBox.ToolTip"))
        '
        'MergePictureBox
        '
        Me.MergePictureBox.Location = New System.Drawing.Point(113, 64)
        Me.MergePictureBox.Name = "MergePictureBox"
        Me.MergePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.MergePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.MergePictureBox.TabIndex = 28
        Me.MergePictureBox.TabStop = False
        Me.BallonToolTip.SetToolTip(Me.MergePictureBox, resources.GetString("MergePictureBox.ToolTip"))
        '
        'CreatePictureBox
        '
        Me.CreatePictureBox.Location = New System.Drawing.Point(338, 41)
        Me.CreatePictureBox.Name = "CreatePictureBox"
        Me.CreatePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.CreatePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CreatePictureBox.TabIndex = 27
        Me.CreatePictureBox.TabStop = False
        Me.BallonToolTip.SetToolTip(Me.CreatePictureBox, resources.GetString("CreatePictureBox.ToolTip"))
        '
        'rdbReplaceSite
        '
        Me.rdbReplaceSite.AutoSize = True
        Me.rdbReplaceSite.Location = New System.Drawing.Point(24, 174)
        Me.rdbReplaceSite.Name = "rdbReplaceSite"
        Me.rdbReplaceSite.Size = New System.Drawing.Size(165, 17)
        Me.rdbReplaceSite.TabIndex = 23
        Me.rdbReplaceSite.Text = "Replace an available site"
        Me.rdbReplaceSite.UseVisualStyleBackColor = True
        '
        'createTopSiteYes
        '
        Me.createTopSiteYes.AutoSize = True
        Me.createTopSiteYes.Checked = True
        Me.createTopSiteYes.Location = New System.Drawing.Point(26, 40)
        Me.createTopSiteYes.Name = "createTopSiteYes"
        Me.createTopSiteYes.Size = New System.Drawing.Size(254, 17)
        Me.createTopSiteYes.TabIndex = 0
        Me.createTopSiteYes.TabStop = True
        Me.createTopSiteYes.Text = "Create a top level site from the folder level structure"
        Me.createTopSiteYes.UseVisualStyleBackColor = True
        '
        'CreateTopSiteNo
        '
        Me.CreateTopSiteNo.AutoSize = True
        Me.CreateTopSiteNo.Location = New System.Drawing.Point(26, 63)
        Me.CreateTopSiteNo.Name = "CreateTopSiteNo"
        Me.CreateTopSiteNo.Size = New System.Drawing.Size(79, 17)
        Me.CreateTopSiteNo.TabIndex = 1
        Me.CreateTopSiteNo.Text = "No thanks"
        Me.CreateTopSiteNo.UseVisualStyleBackColor = True
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 0)
        Me.ButtonsSeperator.Name = "ButtonsSeperator"
        Me.ButtonsSeperator.Size = New System.Drawing.Size(697, 2)
        Me.ButtonsSeperator.TabIndex = 0
        Me.ButtonsSeperator.TabStop = False
        '
        'LaunchSampleFileMenuStrip
        '
        Me.LaunchSampleFileMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LaunchCSVMenuItem, Me.LaunchXLSMenuItem})
        Me.LaunchSampleFileMenuStrip.Name = "LaunchSampleFileMenuStrip"
        Me.LaunchSampleFileMenuStrip.Size = New System.Drawing.Size(110, 48)
        Me.LaunchSampleFileMenuStrip.Text = "Sample"
        '
        'LaunchCSVMenuItem
        '
        Me.LaunchCSVMenuItem.Name = "LaunchCSVMenuItem"
        Me.LaunchCSVMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.LaunchCSVMenuItem.Text = "CSV"
        '
        'LaunchXLSMenuItem
        '
        Me.LaunchXLSMenuItem.Name = "LaunchXLSMenuItem"
        Me.LaunchXLSMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.LaunchXLSMenuItem.Text = "EXCEL"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.UserCredentialPanel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 56)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(697, 426)
        Me.Panel2.TabIndex = 7
        '
        'BatchFileView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.FileNamePanel)
        Me.Description = "The data to be migrated about the web application and the site collection."
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "BatchFileView"
        Me.Size = New System.Drawing.Size(697, 482)
        Me.Title = "Select the source file"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.UserCredentialPanel.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ListPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ItemMergePanel.ResumeLayout(False)
        Me.ItemMergePanel.PerformLayout()
        Me.TemplatePanel.ResumeLayout(False)
        Me.TemplatePanel.PerformLayout()
        Me.ListMergePanel.ResumeLayout(False)
        Me.ListMergePanel.PerformLayout()
        CType(Me.ReplacePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MergePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreatePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LaunchSampleFileMenuStrip.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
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
    Friend WithEvents BatchDescriptorFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents UserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents LaunchSampleFileButton As System.Windows.Forms.Button
    Friend WithEvents LaunchSampleFileMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LaunchCSVMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchXLSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents ListMergePanel As System.Windows.Forms.Panel
    Friend WithEvents rdbOverwriteList As System.Windows.Forms.RadioButton
    Friend WithEvents rdbDoNotOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRetainList As System.Windows.Forms.RadioButton
    Friend WithEvents ReplacePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents MergePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CreatePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents rdbReplaceSite As System.Windows.Forms.RadioButton
    Friend WithEvents createTopSiteYes As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopSiteNo As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents ItemMergePanel As System.Windows.Forms.Panel
    Friend WithEvents SkipRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents rdbDoNotOverwriteList As System.Windows.Forms.RadioButton
    Friend WithEvents rdbNewVersion As System.Windows.Forms.RadioButton
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents chkReplace As System.Windows.Forms.RadioButton
    Friend WithEvents chkMerge As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
End Namespace
