Namespace AllListUpdatingWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateOptionsView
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateOptionsView))
        Me.UpdateWithVersionOption = New System.Windows.Forms.RadioButton
        Me.UpdateWithoutVersionOption = New System.Windows.Forms.RadioButton
        Me.CreateAsNewListItem = New System.Windows.Forms.RadioButton
        Me.OverwriteExistingItemOption = New System.Windows.Forms.RadioButton
        Me.ImportActionPanel = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.WarningPanel = New System.Windows.Forms.Panel
        Me.UpdateWithoutVersionOptionBox = New System.Windows.Forms.PictureBox
        Me.WarningLinkMoreInfoLabel = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label
        Me.TimestampFolderBox = New System.Windows.Forms.PictureBox
        Me.ManageCheckInPanel = New System.Windows.Forms.Panel
        Me.FailSafePanel = New System.Windows.Forms.Panel
        Me.ErrorOptionComboBox = New System.Windows.Forms.ComboBox
        Me.ErrorLabel = New System.Windows.Forms.Label
        Me.SkipTheItemCheckbox = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.WarningToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CreateUnavailableFolderCheckBox = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportActionPanel.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.WarningPanel.SuspendLayout()
        CType(Me.UpdateWithoutVersionOptionBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.TimestampFolderBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ManageCheckInPanel.SuspendLayout()
        Me.FailSafePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UpdateWithVersionOption
        '
        Me.UpdateWithVersionOption.AutoSize = True
        Me.UpdateWithVersionOption.Location = New System.Drawing.Point(148, 48)
        Me.UpdateWithVersionOption.Name = "UpdateWithVersionOption"
        Me.UpdateWithVersionOption.Size = New System.Drawing.Size(128, 17)
        Me.UpdateWithVersionOption.TabIndex = 2
        Me.UpdateWithVersionOption.Text = "Add a new version"
        Me.UpdateWithVersionOption.UseVisualStyleBackColor = True
        '
        'UpdateWithoutVersionOption
        '
        Me.UpdateWithoutVersionOption.AutoSize = True
        Me.UpdateWithoutVersionOption.Location = New System.Drawing.Point(148, 96)
        Me.UpdateWithoutVersionOption.Name = "UpdateWithoutVersionOption"
        Me.UpdateWithoutVersionOption.Size = New System.Drawing.Size(267, 17)
        Me.UpdateWithoutVersionOption.TabIndex = 4
        Me.UpdateWithoutVersionOption.Text = "Overwrite the existing item, without version history"
        Me.UpdateWithoutVersionOption.UseVisualStyleBackColor = True
        '
        'CreateAsNewListItem
        '
        Me.CreateAsNewListItem.AutoSize = True
        Me.CreateAsNewListItem.Checked = True
        Me.CreateAsNewListItem.Location = New System.Drawing.Point(148, 24)
        Me.CreateAsNewListItem.Name = "CreateAsNewListItem"
        Me.CreateAsNewListItem.Size = New System.Drawing.Size(128, 17)
        Me.CreateAsNewListItem.TabIndex = 1
        Me.CreateAsNewListItem.TabStop = True
        Me.CreateAsNewListItem.Text = "Create a new item"
        Me.CreateAsNewListItem.UseVisualStyleBackColor = True
        '
        'OverwriteExistingItemOption
        '
        Me.OverwriteExistingItemOption.AutoSize = True
        Me.OverwriteExistingItemOption.Location = New System.Drawing.Point(148, 72)
        Me.OverwriteExistingItemOption.Name = "OverwriteExistingItemOption"
        Me.OverwriteExistingItemOption.Size = New System.Drawing.Size(219, 17)
        Me.OverwriteExistingItemOption.TabIndex = 3
        Me.OverwriteExistingItemOption.Text = "Overwrite the existing item, with version"
        Me.OverwriteExistingItemOption.UseVisualStyleBackColor = True
        '
        'ImportActionPanel
        '
        Me.ImportActionPanel.Controls.Add(Me.Panel5)
        Me.ImportActionPanel.Controls.Add(Me.Panel4)
        Me.ImportActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImportActionPanel.Location = New System.Drawing.Point(0, 0)
        Me.ImportActionPanel.Name = "ImportActionPanel"
        Me.ImportActionPanel.Size = New System.Drawing.Size(643, 169)
        Me.ImportActionPanel.TabIndex = 37
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 34)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(643, 135)
        Me.Panel5.TabIndex = 64
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.WarningPanel)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.UpdateWithoutVersionOption)
        Me.Panel3.Controls.Add(Me.UpdateWithVersionOption)
        Me.Panel3.Controls.Add(Me.OverwriteExistingItemOption)
        Me.Panel3.Controls.Add(Me.CreateAsNewListItem)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(643, 135)
        Me.Panel3.TabIndex = 62
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(ResourceStrings.bux(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, -1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(236, 13)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = "Action to be taken if pending item is available"
        '
        'WarningPanel
        '
        Me.WarningPanel.Controls.Add(Me.UpdateWithoutVersionOptionBox)
        Me.WarningPanel.Controls.Add(Me.WarningLinkMoreInfoLabel)
        Me.WarningPanel.Location = New System.Drawing.Point(430, 93)
        Me.WarningPanel.Name = "WarningPanel"
        Me.WarningPanel.Size = New System.Drawing.Size(181, 23)
        Me.WarningPanel.TabIndex = 61
        Me.WarningToolTip.SetToolTip(Me.WarningPanel, resources.GetString("WarningPanel.ToolTip"))
        Me.WarningPanel.Visible = False
        '
        'UpdateWithoutVersionOptionBox
        '
        Me.UpdateWithoutVersionOptionBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateWithoutVersionOptionBox.Location = New System.Drawing.Point(7, 4)
        Me.UpdateWithoutVersionOptionBox.Name = "UpdateWithoutVersionOptionBox"
        Me.UpdateWithoutVersionOptionBox.Size = New System.Drawing.Size(16, 16)
        Me.UpdateWithoutVersionOptionBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UpdateWithoutVersionOptionBox.TabIndex = 59
        Me.UpdateWithoutVersionOptionBox.TabStop = False
        Me.WarningToolTip.SetToolTip(Me.UpdateWithoutVersionOptionBox, resources.GetString("UpdateWithoutVersionOptionBox.ToolTip"))
        '
        'WarningLinkMoreInfoLabel
        '
        Me.WarningLinkMoreInfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningLinkMoreInfoLabel.AutoSize = True
        Me.WarningLinkMoreInfoLabel.Location = New System.Drawing.Point(24, 5)
        Me.WarningLinkMoreInfoLabel.Name = "WarningLinkMoreInfoLabel"
        Me.WarningLinkMoreInfoLabel.Size = New System.Drawing.Size(149, 13)
        Me.WarningLinkMoreInfoLabel.TabIndex = 60
        Me.WarningLinkMoreInfoLabel.TabStop = True
        Me.WarningLinkMoreInfoLabel.Text = "Action will not be performed"
        Me.WarningToolTip.SetToolTip(Me.WarningLinkMoreInfoLabel, resources.GetString("WarningLinkMoreInfoLabel.ToolTip"))
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(36, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Update options"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.GroupBox3)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.ReferenceColumnLabel)
        Me.Panel4.Controls.Add(Me.TimestampFolderBox)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(643, 34)
        Me.Panel4.TabIndex = 63
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 26)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(645, 2)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "SharePoint binding"
        '
        'ReferenceColumnLabel
        '
        Me.ReferenceColumnLabel.AutoSize = True
        Me.ReferenceColumnLabel.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(145, 4)
        Me.ReferenceColumnLabel.Name = "ReferenceColumnLabel"
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(32, 13)
        Me.ReferenceColumnLabel.TabIndex = 40
        Me.ReferenceColumnLabel.Text = "none"
        '
        'TimestampFolderBox
        '
        Me.TimestampFolderBox.Location = New System.Drawing.Point(183, 5)
        Me.TimestampFolderBox.Name = "TimestampFolderBox"
        Me.TimestampFolderBox.Size = New System.Drawing.Size(16, 16)
        Me.TimestampFolderBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TimestampFolderBox.TabIndex = 58
        Me.TimestampFolderBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.TimestampFolderBox, resources.GetString("TimestampFolderBox.ToolTip"))
        Me.TimestampFolderBox.Visible = False
        '
        'ManageCheckInPanel
        '
        Me.ManageCheckInPanel.Controls.Add(Me.CreateUnavailableFolderCheckBox)
        Me.ManageCheckInPanel.Controls.Add(Me.Label1)
        Me.ManageCheckInPanel.Controls.Add(Me.FailSafePanel)
        Me.ManageCheckInPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ManageCheckInPanel.Location = New System.Drawing.Point(0, 169)
        Me.ManageCheckInPanel.Name = "ManageCheckInPanel"
        Me.ManageCheckInPanel.Size = New System.Drawing.Size(643, 139)
        Me.ManageCheckInPanel.TabIndex = 38
        '
        'FailSafePanel
        '
        Me.FailSafePanel.Controls.Add(Me.ErrorOptionComboBox)
        Me.FailSafePanel.Controls.Add(Me.ErrorLabel)
        Me.FailSafePanel.Controls.Add(Me.SkipTheItemCheckbox)
        Me.FailSafePanel.Controls.Add(Me.Label5)
        Me.FailSafePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FailSafePanel.Location = New System.Drawing.Point(0, 89)
        Me.FailSafePanel.Name = "FailSafePanel"
        Me.FailSafePanel.Size = New System.Drawing.Size(643, 50)
        Me.FailSafePanel.TabIndex = 78
        Me.FailSafePanel.Visible = False
        '
        'ErrorOptionComboBox
        '
        Me.ErrorOptionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorOptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorOptionComboBox.FormattingEnabled = True
        Me.ErrorOptionComboBox.Items.AddRange(New Object() {"an error", "a warning"})
        Me.ErrorOptionComboBox.Location = New System.Drawing.Point(445, 26)
        Me.ErrorOptionComboBox.Name = "ErrorOptionComboBox"
        Me.ErrorOptionComboBox.Size = New System.Drawing.Size(124, 21)
        Me.ErrorOptionComboBox.TabIndex = 3
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Location = New System.Drawing.Point(108, 29)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(307, 13)
        Me.ErrorLabel.TabIndex = 2
        Me.ErrorLabel.Text = "Count the item as an error in the log file. Preset this item to indicate"
        '
        'SkipTheItemCheckbox
        '
        Me.SkipTheItemCheckbox.AutoSize = True
        Me.SkipTheItemCheckbox.Location = New System.Drawing.Point(111, 6)
        Me.SkipTheItemCheckbox.Name = "SkipTheItemCheckbox"
        Me.SkipTheItemCheckbox.Size = New System.Drawing.Size(367, 17)
        Me.SkipTheItemCheckbox.TabIndex = 1
        Me.SkipTheItemCheckbox.Text = "Stop processing the item, and continue with the next item in the list. "
        Me.SkipTheItemCheckbox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Error handling"
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 1
        Me.BalloonToolTip.ShowAlways = True
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Information"
        '
        'WarningToolTip
        '
        Me.WarningToolTip.AutomaticDelay = 1
        Me.WarningToolTip.AutoPopDelay = 10000
        Me.WarningToolTip.InitialDelay = 1
        Me.WarningToolTip.IsBalloon = True
        Me.WarningToolTip.ReshowDelay = 0
        Me.WarningToolTip.ShowAlways = True
        Me.WarningToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
        Me.WarningToolTip.ToolTipTitle = "Warning"
        '
        'CreateUnavailableFolderCheckBox
        '
        Me.CreateUnavailableFolderCheckBox.AutoSize = True
        Me.CreateUnavailableFolderCheckBox.Location = New System.Drawing.Point(27, 31)
        Me.CreateUnavailableFolderCheckBox.Name = "CreateUnavailableFolderCheckBox"
        Me.CreateUnavailableFolderCheckBox.Size = New System.Drawing.Size(380, 17)
        Me.CreateUnavailableFolderCheckBox.TabIndex = 81
        Me.CreateUnavailableFolderCheckBox.Text = "Create all the unavailable folders under the document library before uploading fil" & _
            "es  "
        Me.CreateUnavailableFolderCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 13)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "Manage folders in SharePoint"
        '
        'UpdateOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ManageCheckInPanel)
        Me.Controls.Add(Me.ImportActionPanel)
        Me.Description = "Specify the binding details and the error-handling method. "
        Me.Name = "Frm_UpdateActiontaskSettings"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = "About updating files and items in SharePoint"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportActionPanel.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.WarningPanel.ResumeLayout(False)
        Me.WarningPanel.PerformLayout()
        CType(Me.UpdateWithoutVersionOptionBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.TimestampFolderBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ManageCheckInPanel.ResumeLayout(False)
        Me.ManageCheckInPanel.PerformLayout()
        Me.FailSafePanel.ResumeLayout(False)
        Me.FailSafePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpdateWithVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateWithoutVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateAsNewListItem As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteExistingItemOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ManageCheckInPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents TimestampFolderBox As System.Windows.Forms.PictureBox
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents UpdateWithoutVersionOptionBox As System.Windows.Forms.PictureBox
    Friend WithEvents WarningLinkMoreInfoLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents WarningPanel As System.Windows.Forms.Panel
    Friend WithEvents WarningToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents FailSafePanel As System.Windows.Forms.Panel
    Friend WithEvents ErrorOptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents SkipTheItemCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFolderCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
