Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportFolderSettingsPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportFolderSettingsPage))
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UnavailableFolderBox = New System.Windows.Forms.PictureBox()
        Me.TimestampFolderBox = New System.Windows.Forms.PictureBox()
        Me.TopLevelFolderBox = New System.Windows.Forms.PictureBox()
        Me.AttachmentFolderTagPictureBox = New System.Windows.Forms.PictureBox()
        Me.SearchFolderTagPictureBox = New System.Windows.Forms.PictureBox()
        Me.CreateUnavailableFoldePictureBox = New System.Windows.Forms.PictureBox()
        Me.AttachmentFolderNameMaskTextBox = New System.Windows.Forms.TextBox()
        Me.TimestampFolderPanel = New System.Windows.Forms.Panel()
        Me.YesToCreateTimestampFolderOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateTimestampFolderOption = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UnavailableFolderPanel = New System.Windows.Forms.Panel()
        Me.YesToCreateUnavailableFolderOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateUnavailableFolderOption = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AttachmentFolderLabel = New System.Windows.Forms.Label()
        Me.showAttachmentMacroBuilderDlgButton = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TopLevelFolderPanel = New System.Windows.Forms.Panel()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.NoToCreateAttachmentFolderOption = New System.Windows.Forms.RadioButton()
        Me.YesToCreateAttachmentFolderOption = New System.Windows.Forms.RadioButton()
        Me.SearchFolderNameLabel = New System.Windows.Forms.Label()
        Me.SearchFolderNameTextBox = New System.Windows.Forms.TextBox()
        Me.showSearchMacroBuilderDialogButton = New System.Windows.Forms.Button()
        Me.UnavailableItemsPanel = New System.Windows.Forms.Panel()
        Me.NoToCreateFolderForUnavailableItemOption = New System.Windows.Forms.RadioButton()
        Me.YesToCreateFolderForUnavailableItemOption = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnavailableFolderBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimestampFolderBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopLevelFolderBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AttachmentFolderTagPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SearchFolderTagPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateUnavailableFoldePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TimestampFolderPanel.SuspendLayout()
        Me.UnavailableFolderPanel.SuspendLayout()
        Me.TopLevelFolderPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.UnavailableItemsPanel.SuspendLayout()
        Me.SuspendLayout()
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
        'UnavailableFolderBox
        '
        Me.UnavailableFolderBox.Location = New System.Drawing.Point(96, 4)
        Me.UnavailableFolderBox.Name = "UnavailableFolderBox"
        Me.UnavailableFolderBox.Size = New System.Drawing.Size(16, 16)
        Me.UnavailableFolderBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UnavailableFolderBox.TabIndex = 57
        Me.UnavailableFolderBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.UnavailableFolderBox, "Select if unavailable documents should be exported to the folder specified, e.g" & _
                ". files that are checked-out. <BR><B>Note:</B> Checked-out documents can be impo" & _
                "rted and versions can be managed only if you attach an empty folder to be able t" & _
                "o re-import the documents. ")
        '
        'TimestampFolderBox
        '
        Me.TimestampFolderBox.Location = New System.Drawing.Point(96, 4)
        Me.TimestampFolderBox.Name = "TimestampFolderBox"
        Me.TimestampFolderBox.Size = New System.Drawing.Size(16, 16)
        Me.TimestampFolderBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TimestampFolderBox.TabIndex = 57
        Me.TimestampFolderBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.TimestampFolderBox, "Select to create a timestamp folder under the target location or the directly impo" & _
                "rt into the target location.")
        '
        'TopLevelFolderBox
        '
        Me.TopLevelFolderBox.Location = New System.Drawing.Point(96, 3)
        Me.TopLevelFolderBox.Name = "TopLevelFolderBox"
        Me.TopLevelFolderBox.Size = New System.Drawing.Size(16, 16)
        Me.TopLevelFolderBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TopLevelFolderBox.TabIndex = 57
        Me.TopLevelFolderBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.TopLevelFolderBox, resources.GetString("TopLevelFolderBox.ToolTip"))
        '
        'AttachmentFolderTagPictureBox
        '
        Me.AttachmentFolderTagPictureBox.Location = New System.Drawing.Point(569, 146)
        Me.AttachmentFolderTagPictureBox.Name = "AttachmentFolderTagPictureBox"
        Me.AttachmentFolderTagPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AttachmentFolderTagPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AttachmentFolderTagPictureBox.TabIndex = 82
        Me.AttachmentFolderTagPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.AttachmentFolderTagPictureBox, "Click on the Macro button to build a pattern for the attachment folder.")
        '
        'SearchFolderTagPictureBox
        '
        Me.SearchFolderTagPictureBox.Location = New System.Drawing.Point(569, 183)
        Me.SearchFolderTagPictureBox.Name = "SearchFolderTagPictureBox"
        Me.SearchFolderTagPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.SearchFolderTagPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SearchFolderTagPictureBox.TabIndex = 85
        Me.SearchFolderTagPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.SearchFolderTagPictureBox, "Select to build a dynamic search folder name.")
        '
        'CreateUnavailableFoldePictureBox
        '
        Me.CreateUnavailableFoldePictureBox.Location = New System.Drawing.Point(96, 4)
        Me.CreateUnavailableFoldePictureBox.Name = "CreateUnavailableFoldePictureBox"
        Me.CreateUnavailableFoldePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.CreateUnavailableFoldePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.CreateUnavailableFoldePictureBox.TabIndex = 58
        Me.CreateUnavailableFoldePictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.CreateUnavailableFoldePictureBox, "Select to create parent folders for empty collection (Library or List) items. <B" & _
                "R><B>NOTE:</B> You can mark the parent folder for deletion based on the need.")
        '
        'AttachmentFolderNameMaskTextBox
        '
        Me.AttachmentFolderNameMaskTextBox.Location = New System.Drawing.Point(217, 146)
        Me.AttachmentFolderNameMaskTextBox.Name = "AttachmentFolderNameMaskTextBox"
        Me.AttachmentFolderNameMaskTextBox.Size = New System.Drawing.Size(298, 21)
        Me.AttachmentFolderNameMaskTextBox.TabIndex = 13
        '
        'TimestampFolderPanel
        '
        Me.TimestampFolderPanel.Controls.Add(Me.YesToCreateTimestampFolderOption)
        Me.TimestampFolderPanel.Controls.Add(Me.TimestampFolderBox)
        Me.TimestampFolderPanel.Controls.Add(Me.NoToCreateTimestampFolderOption)
        Me.TimestampFolderPanel.Location = New System.Drawing.Point(473, 3)
        Me.TimestampFolderPanel.Name = "TimestampFolderPanel"
        Me.TimestampFolderPanel.Size = New System.Drawing.Size(126, 24)
        Me.TimestampFolderPanel.TabIndex = 1
        '
        'YesToCreateTimestampFolderOption
        '
        Me.YesToCreateTimestampFolderOption.AutoSize = True
        Me.YesToCreateTimestampFolderOption.Checked = True
        Me.YesToCreateTimestampFolderOption.Location = New System.Drawing.Point(3, 3)
        Me.YesToCreateTimestampFolderOption.Name = "YesToCreateTimestampFolderOption"
        Me.YesToCreateTimestampFolderOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateTimestampFolderOption.TabIndex = 0
        Me.YesToCreateTimestampFolderOption.TabStop = True
        Me.YesToCreateTimestampFolderOption.Text = "Yes"
        Me.YesToCreateTimestampFolderOption.UseVisualStyleBackColor = True
        '
        'NoToCreateTimestampFolderOption
        '
        Me.NoToCreateTimestampFolderOption.AutoSize = True
        Me.NoToCreateTimestampFolderOption.Location = New System.Drawing.Point(51, 3)
        Me.NoToCreateTimestampFolderOption.Name = "NoToCreateTimestampFolderOption"
        Me.NoToCreateTimestampFolderOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateTimestampFolderOption.TabIndex = 1
        Me.NoToCreateTimestampFolderOption.Text = "No"
        Me.NoToCreateTimestampFolderOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(368, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Do you want to create a Timestamp folder under the target file location?"
        '
        'UnavailableFolderPanel
        '
        Me.UnavailableFolderPanel.Controls.Add(Me.YesToCreateUnavailableFolderOption)
        Me.UnavailableFolderPanel.Controls.Add(Me.UnavailableFolderBox)
        Me.UnavailableFolderPanel.Controls.Add(Me.NoToCreateUnavailableFolderOption)
        Me.UnavailableFolderPanel.Location = New System.Drawing.Point(473, 57)
        Me.UnavailableFolderPanel.Name = "UnavailableFolderPanel"
        Me.UnavailableFolderPanel.Size = New System.Drawing.Size(126, 24)
        Me.UnavailableFolderPanel.TabIndex = 5
        '
        'YesToCreateUnavailableFolderOption
        '
        Me.YesToCreateUnavailableFolderOption.AutoSize = True
        Me.YesToCreateUnavailableFolderOption.Checked = True
        Me.YesToCreateUnavailableFolderOption.Location = New System.Drawing.Point(3, 4)
        Me.YesToCreateUnavailableFolderOption.Name = "YesToCreateUnavailableFolderOption"
        Me.YesToCreateUnavailableFolderOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateUnavailableFolderOption.TabIndex = 0
        Me.YesToCreateUnavailableFolderOption.TabStop = True
        Me.YesToCreateUnavailableFolderOption.Text = "Yes"
        Me.YesToCreateUnavailableFolderOption.UseVisualStyleBackColor = True
        '
        'NoToCreateUnavailableFolderOption
        '
        Me.NoToCreateUnavailableFolderOption.AutoSize = True
        Me.NoToCreateUnavailableFolderOption.Location = New System.Drawing.Point(51, 4)
        Me.NoToCreateUnavailableFolderOption.Name = "NoToCreateUnavailableFolderOption"
        Me.NoToCreateUnavailableFolderOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateUnavailableFolderOption.TabIndex = 1
        Me.NoToCreateUnavailableFolderOption.Text = "No"
        Me.NoToCreateUnavailableFolderOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(321, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Do you want to export unavailable documents in the selected folder?"
        '
        'AttachmentFolderLabel
        '
        Me.AttachmentFolderLabel.AutoSize = True
        Me.AttachmentFolderLabel.Location = New System.Drawing.Point(33, 149)
        Me.AttachmentFolderLabel.Name = "AttachmentFolderLabel"
        Me.AttachmentFolderLabel.Size = New System.Drawing.Size(121, 13)
        Me.AttachmentFolderLabel.TabIndex = 12
        Me.AttachmentFolderLabel.Text = "Attachment folder name"
        '
        'showAttachmentMacroBuilderDlgButton
        '
        Me.showAttachmentMacroBuilderDlgButton.Location = New System.Drawing.Point(522, 143)
        Me.showAttachmentMacroBuilderDlgButton.Name = "showAttachmentMacroBuilderDlgButton"
        Me.showAttachmentMacroBuilderDlgButton.Size = New System.Drawing.Size(33, 24)
        Me.showAttachmentMacroBuilderDlgButton.TabIndex = 14
        Me.showAttachmentMacroBuilderDlgButton.Text = "..."
        Me.showAttachmentMacroBuilderDlgButton.UseVisualStyleBackColor = True
        '
        'TopLevelFolderPanel
        '
        Me.TopLevelFolderPanel.Controls.Add(Me.YesToCreateOption)
        Me.TopLevelFolderPanel.Controls.Add(Me.TopLevelFolderBox)
        Me.TopLevelFolderPanel.Controls.Add(Me.NoToCreateOption)
        Me.TopLevelFolderPanel.Location = New System.Drawing.Point(473, 30)
        Me.TopLevelFolderPanel.Name = "TopLevelFolderPanel"
        Me.TopLevelFolderPanel.Size = New System.Drawing.Size(126, 24)
        Me.TopLevelFolderPanel.TabIndex = 3
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Checked = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(3, 3)
        Me.YesToCreateOption.Name = "YesToCreateOption"
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 0
        Me.YesToCreateOption.TabStop = True
        Me.YesToCreateOption.Text = "Yes"
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(51, 3)
        Me.NoToCreateOption.Name = "NoToCreateOption"
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 1
        Me.NoToCreateOption.Text = "No"
        Me.NoToCreateOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(12, 35)
        Me.CreateTopLevelFolderLabel.Name = "CreateTopLevelFolderLabel"
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(322, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 2
        Me.CreateTopLevelFolderLabel.Text = "Do you want to create a folder which matches with the exported list or library?"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(330, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Do you want to create a folder for off-record attachments (if any)?"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NoToCreateAttachmentFolderOption)
        Me.Panel2.Controls.Add(Me.YesToCreateAttachmentFolderOption)
        Me.Panel2.Location = New System.Drawing.Point(473, 113)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(126, 24)
        Me.Panel2.TabIndex = 11
        '
        'NoToCreateAttachmentFolderOption
        '
        Me.NoToCreateAttachmentFolderOption.AutoSize = True
        Me.NoToCreateAttachmentFolderOption.Location = New System.Drawing.Point(50, 3)
        Me.NoToCreateAttachmentFolderOption.Name = "NoToCreateAttachmentFolderOption"
        Me.NoToCreateAttachmentFolderOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateAttachmentFolderOption.TabIndex = 1
        Me.NoToCreateAttachmentFolderOption.Text = "No"
        Me.NoToCreateAttachmentFolderOption.UseVisualStyleBackColor = True
        '
        'YesToCreateAttachmentFolderOption
        '
        Me.YesToCreateAttachmentFolderOption.AutoSize = True
        Me.YesToCreateAttachmentFolderOption.Checked = True
        Me.YesToCreateAttachmentFolderOption.Location = New System.Drawing.Point(3, 3)
        Me.YesToCreateAttachmentFolderOption.Name = "YesToCreateAttachmentFolderOption"
        Me.YesToCreateAttachmentFolderOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateAttachmentFolderOption.TabIndex = 0
        Me.YesToCreateAttachmentFolderOption.TabStop = True
        Me.YesToCreateAttachmentFolderOption.Text = "Yes"
        Me.YesToCreateAttachmentFolderOption.UseVisualStyleBackColor = True
        '
        'SearchFolderNameLabel
        '
        Me.SearchFolderNameLabel.AutoSize = True
        Me.SearchFolderNameLabel.Location = New System.Drawing.Point(33, 186)
        Me.SearchFolderNameLabel.Name = "SearchFolderNameLabel"
        Me.SearchFolderNameLabel.Size = New System.Drawing.Size(98, 13)
        Me.SearchFolderNameLabel.TabIndex = 23
        Me.SearchFolderNameLabel.Text = "Search folder name"
        '
        'SearchFolderNameTextBox
        '
        Me.SearchFolderNameTextBox.Location = New System.Drawing.Point(217, 183)
        Me.SearchFolderNameTextBox.Name = "SearchFolderNameTextBox"
        Me.SearchFolderNameTextBox.Size = New System.Drawing.Size(298, 21)
        Me.SearchFolderNameTextBox.TabIndex = 24
        '
        'showSearchMacroBuilderDialogButton
        '
        Me.showSearchMacroBuilderDialogButton.Location = New System.Drawing.Point(522, 181)
        Me.showSearchMacroBuilderDialogButton.Name = "showSearchMacroBuilderDialogButton"
        Me.showSearchMacroBuilderDialogButton.Size = New System.Drawing.Size(33, 23)
        Me.showSearchMacroBuilderDialogButton.TabIndex = 25
        Me.showSearchMacroBuilderDialogButton.Text = "..."
        Me.showSearchMacroBuilderDialogButton.UseVisualStyleBackColor = True
        '
        'UnavailableItemsPanel
        '
        Me.UnavailableItemsPanel.Controls.Add(Me.CreateUnavailableFoldePictureBox)
        Me.UnavailableItemsPanel.Controls.Add(Me.NoToCreateFolderForUnavailableItemOption)
        Me.UnavailableItemsPanel.Controls.Add(Me.YesToCreateFolderForUnavailableItemOption)
        Me.UnavailableItemsPanel.Location = New System.Drawing.Point(473, 85)
        Me.UnavailableItemsPanel.Name = "UnavailableItemsPanel"
        Me.UnavailableItemsPanel.Size = New System.Drawing.Size(126, 24)
        Me.UnavailableItemsPanel.TabIndex = 7
        '
        'NoToCreateFolderForUnavailableItemOption
        '
        Me.NoToCreateFolderForUnavailableItemOption.AutoSize = True
        Me.NoToCreateFolderForUnavailableItemOption.Location = New System.Drawing.Point(50, 3)
        Me.NoToCreateFolderForUnavailableItemOption.Name = "NoToCreateFolderForUnavailableItemOption"
        Me.NoToCreateFolderForUnavailableItemOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateFolderForUnavailableItemOption.TabIndex = 1
        Me.NoToCreateFolderForUnavailableItemOption.Text = "No"
        Me.NoToCreateFolderForUnavailableItemOption.UseVisualStyleBackColor = True
        '
        'YesToCreateFolderForUnavailableItemOption
        '
        Me.YesToCreateFolderForUnavailableItemOption.AutoSize = True
        Me.YesToCreateFolderForUnavailableItemOption.Checked = True
        Me.YesToCreateFolderForUnavailableItemOption.Location = New System.Drawing.Point(3, 3)
        Me.YesToCreateFolderForUnavailableItemOption.Name = "YesToCreateFolderForUnavailableItemOption"
        Me.YesToCreateFolderForUnavailableItemOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateFolderForUnavailableItemOption.TabIndex = 0
        Me.YesToCreateFolderForUnavailableItemOption.TabStop = True
        Me.YesToCreateFolderForUnavailableItemOption.Text = "Yes"
        Me.YesToCreateFolderForUnavailableItemOption.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(373, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Do you want to create a master folder for unavailable documents (if any)?"
        '
        'ExportFolderSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UnavailableItemsPanel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SearchFolderTagPictureBox)
        Me.Controls.Add(Me.AttachmentFolderTagPictureBox)
        Me.Controls.Add(Me.showSearchMacroBuilderDialogButton)
        Me.Controls.Add(Me.SearchFolderNameTextBox)
        Me.Controls.Add(Me.SearchFolderNameLabel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TopLevelFolderPanel)
        Me.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.Controls.Add(Me.AttachmentFolderLabel)
        Me.Controls.Add(Me.showAttachmentMacroBuilderDlgButton)
        Me.Controls.Add(Me.AttachmentFolderNameMaskTextBox)
        Me.Controls.Add(Me.UnavailableFolderPanel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TimestampFolderPanel)
        Me.Controls.Add(Me.Label1)
        Me.HelpString = "/doclibtarget.htm"
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlFolderOptions"
        Me.Size = New System.Drawing.Size(605, 268)
        Me.ViewTitle = "Folder Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnavailableFolderBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimestampFolderBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopLevelFolderBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AttachmentFolderTagPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SearchFolderTagPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateUnavailableFoldePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TimestampFolderPanel.ResumeLayout(False)
        Me.TimestampFolderPanel.PerformLayout()
        Me.UnavailableFolderPanel.ResumeLayout(False)
        Me.UnavailableFolderPanel.PerformLayout()
        Me.TopLevelFolderPanel.ResumeLayout(False)
        Me.TopLevelFolderPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.UnavailableItemsPanel.ResumeLayout(False)
        Me.UnavailableItemsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TimestampFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents YesToCreateTimestampFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents TimestampFolderBox As System.Windows.Forms.PictureBox
    Friend WithEvents NoToCreateTimestampFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UnavailableFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents YesToCreateUnavailableFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents UnavailableFolderBox As System.Windows.Forms.PictureBox
    Friend WithEvents NoToCreateUnavailableFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AttachmentFolderLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentFolderNameMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents showAttachmentMacroBuilderDlgButton As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TopLevelFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents TopLevelFolderBox As System.Windows.Forms.PictureBox
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents NoToCreateAttachmentFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToCreateAttachmentFolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents SearchFolderNameLabel As System.Windows.Forms.Label
    Friend WithEvents SearchFolderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents showSearchMacroBuilderDialogButton As System.Windows.Forms.Button
    Friend WithEvents AttachmentFolderTagPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SearchFolderTagPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UnavailableItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToCreateFolderForUnavailableItemOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToCreateFolderForUnavailableItemOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFoldePictureBox As System.Windows.Forms.PictureBox

End Class
End Namespace
