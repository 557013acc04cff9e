Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileVersionStatusView
    Inherits Pelvera.Windows.Application.UI.FormView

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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileVersionStatusView))
        Me.UpdateWithVersionOption = New System.Windows.Forms.RadioButton()
        Me.UpdateWithoutVersionOption = New System.Windows.Forms.RadioButton()
        Me.CreateAsNewListItem = New System.Windows.Forms.RadioButton()
        Me.OverwriteExistingItemOption = New System.Windows.Forms.RadioButton()
        Me.ImportActionPanel = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WarningPanel = New System.Windows.Forms.Panel()
        Me.UpdateWithoutVersionOptionBox = New System.Windows.Forms.PictureBox()
        Me.WarningLinkMoreInfoLabel = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label()
        Me.TimestampFolderBox = New System.Windows.Forms.PictureBox()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.WarningToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ImportActionPanel.SuspendLayout
        Me.Panel5.SuspendLayout
        Me.Panel3.SuspendLayout
        Me.WarningPanel.SuspendLayout
        CType(Me.UpdateWithoutVersionOptionBox,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel4.SuspendLayout
        CType(Me.TimestampFolderBox,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'UpdateWithVersionOption
        '
        Me.UpdateWithVersionOption.AutoSize = true
        Me.UpdateWithVersionOption.Location = New System.Drawing.Point(148, 48)
        Me.UpdateWithVersionOption.Name = Global.ResourceLiterals.UpdateWithVersionOptionName
        Me.UpdateWithVersionOption.Size = New System.Drawing.Size(128, 17)
        Me.UpdateWithVersionOption.TabIndex = 2
        Me.UpdateWithVersionOption.Text = Global.ResourceLiterals.UpdateWithVersionOptionText
        Me.UpdateWithVersionOption.UseVisualStyleBackColor = true
        '
        'UpdateWithoutVersionOption
        '
        Me.UpdateWithoutVersionOption.AutoSize = true
        Me.UpdateWithoutVersionOption.Location = New System.Drawing.Point(148, 96)
        Me.UpdateWithoutVersionOption.Name = Global.ResourceLiterals.UpdateWithoutVersionOptionName
        Me.UpdateWithoutVersionOption.Size = New System.Drawing.Size(267, 17)
        Me.UpdateWithoutVersionOption.TabIndex = 4
        Me.UpdateWithoutVersionOption.Text = Global.ResourceLiterals.UpdateWithoutVersionOptionText
        Me.UpdateWithoutVersionOption.UseVisualStyleBackColor = true
        '
        'CreateAsNewListItem
        '
        Me.CreateAsNewListItem.AutoSize = true
        Me.CreateAsNewListItem.Checked = true
        Me.CreateAsNewListItem.Location = New System.Drawing.Point(148, 24)
        Me.CreateAsNewListItem.Name = Global.ResourceLiterals.CreateAsNewListItemName
        Me.CreateAsNewListItem.Size = New System.Drawing.Size(128, 17)
        Me.CreateAsNewListItem.TabIndex = 1
        Me.CreateAsNewListItem.TabStop = true
        Me.CreateAsNewListItem.Text = Global.ResourceLiterals.CreateAsNewListItemText
        Me.CreateAsNewListItem.UseVisualStyleBackColor = true
        '
        'OverwriteExistingItemOption
        '
        Me.OverwriteExistingItemOption.AutoSize = true
        Me.OverwriteExistingItemOption.Location = New System.Drawing.Point(148, 72)
        Me.OverwriteExistingItemOption.Name = Global.ResourceLiterals.OverwriteExistingItemOptionName
        Me.OverwriteExistingItemOption.Size = New System.Drawing.Size(219, 17)
        Me.OverwriteExistingItemOption.TabIndex = 3
        Me.OverwriteExistingItemOption.Text = Global.ResourceLiterals.OverwriteExistingItemOptionText
        Me.OverwriteExistingItemOption.UseVisualStyleBackColor = true
        '
        'ImportActionPanel
        '
        Me.ImportActionPanel.Controls.Add(Me.Panel5)
        Me.ImportActionPanel.Controls.Add(Me.Panel4)
        Me.ImportActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImportActionPanel.Location = New System.Drawing.Point(0, 0)
        Me.ImportActionPanel.Name = Global.ResourceLiterals.ImportActionPanelName
        Me.ImportActionPanel.Size = New System.Drawing.Size(643, 169)
        Me.ImportActionPanel.TabIndex = 37
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 34)
        Me.Panel5.Name = Global.ResourceLiterals.Panel5Name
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
        Me.Panel3.Name = Global.ResourceLiterals.Panel3Name
        Me.Panel3.Size = New System.Drawing.Size(643, 135)
        Me.Panel3.TabIndex = 62
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font(Global.ResourceLiterals.Label4FontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(3, -1)
        Me.Label4.Name = Global.ResourceLiterals.Label4Name
        Me.Label4.Size = New System.Drawing.Size(236, 13)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = Global.ResourceLiterals.Label4Text
        '
        'WarningPanel
        '
        Me.WarningPanel.Controls.Add(Me.UpdateWithoutVersionOptionBox)
        Me.WarningPanel.Controls.Add(Me.WarningLinkMoreInfoLabel)
        Me.WarningPanel.Location = New System.Drawing.Point(430, 93)
        Me.WarningPanel.Name = Global.ResourceLiterals.WarningPanelName
        Me.WarningPanel.Size = New System.Drawing.Size(181, 23)
        Me.WarningPanel.TabIndex = 61
        Me.WarningToolTip.SetToolTip(Me.WarningPanel, resources.GetString(Global.ResourceLiterals.WarningPanelToolTipKey))
        Me.WarningPanel.Visible = false
        '
        'UpdateWithoutVersionOptionBox
        '
        Me.UpdateWithoutVersionOptionBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.UpdateWithoutVersionOptionBox.Location = New System.Drawing.Point(7, 4)
        Me.UpdateWithoutVersionOptionBox.Name = Global.ResourceLiterals.UpdateWithoutVersionOptionBoxName
        Me.UpdateWithoutVersionOptionBox.Size = New System.Drawing.Size(16, 16)
        Me.UpdateWithoutVersionOptionBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UpdateWithoutVersionOptionBox.TabIndex = 59
        Me.UpdateWithoutVersionOptionBox.TabStop = false
        Me.WarningToolTip.SetToolTip(Me.UpdateWithoutVersionOptionBox, resources.GetString(Global.ResourceLiterals.UpdateWithoutVersionOptionBoxToolTipKey))
        '
        'WarningLinkMoreInfoLabel
        '
        Me.WarningLinkMoreInfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.WarningLinkMoreInfoLabel.AutoSize = true
        Me.WarningLinkMoreInfoLabel.Location = New System.Drawing.Point(24, 5)
        Me.WarningLinkMoreInfoLabel.Name = Global.ResourceLiterals.WarningLinkMoreInfoLabelName
        Me.WarningLinkMoreInfoLabel.Size = New System.Drawing.Size(149, 13)
        Me.WarningLinkMoreInfoLabel.TabIndex = 60
        Me.WarningLinkMoreInfoLabel.TabStop = true
        Me.WarningLinkMoreInfoLabel.Text = Global.ResourceLiterals.WarningLinkMoreInfoLabelText
        Me.WarningToolTip.SetToolTip(Me.WarningLinkMoreInfoLabel, resources.GetString(Global.ResourceLiterals.WarningLinkMoreInfoLabelToolTipKey))
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Font = New System.Drawing.Font(Global.ResourceLiterals.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(36, 26)
        Me.Label2.Name = Global.ResourceLiterals.Label2Name
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = Global.ResourceLiterals.Label2Text
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.GroupBox3)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.ReferenceColumnLabel)
        Me.Panel4.Controls.Add(Me.TimestampFolderBox)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = Global.ResourceLiterals.Panel4Name
        Me.Panel4.Size = New System.Drawing.Size(643, 34)
        Me.Panel4.TabIndex = 63
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(0, 26)
        Me.GroupBox3.Name = Global.ResourceLiterals.GroupBox3Name
        Me.GroupBox3.Size = New System.Drawing.Size(645, 2)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = false
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font(Global.ResourceLiterals.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 4)
        Me.Label3.Name = Global.ResourceLiterals.Label3Name
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = Global.ResourceLiterals.Label3Text
        '
        'ReferenceColumnLabel
        '
        Me.ReferenceColumnLabel.AutoSize = true
        Me.ReferenceColumnLabel.Font = New System.Drawing.Font(Global.ResourceLiterals.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(145, 4)
        Me.ReferenceColumnLabel.Name = Global.ResourceLiterals.ReferenceColumnLabelName
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(32, 13)
        Me.ReferenceColumnLabel.TabIndex = 40
        Me.ReferenceColumnLabel.Text = Global.ResourceLiterals.FileNameColumnText
        '
        'TimestampFolderBox
        '
        Me.TimestampFolderBox.Location = New System.Drawing.Point(183, 5)
        Me.TimestampFolderBox.Name = Global.ResourceLiterals.TimestampFolderBoxName
        Me.TimestampFolderBox.Size = New System.Drawing.Size(16, 16)
        Me.TimestampFolderBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TimestampFolderBox.TabIndex = 58
        Me.TimestampFolderBox.TabStop = false
        Me.BalloonToolTip.SetToolTip(Me.TimestampFolderBox, resources.GetString(Global.ResourceLiterals.TimestampFolderBoxToolTipKey))
        Me.TimestampFolderBox.Visible = false
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 10000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = true
        Me.BalloonToolTip.ReshowDelay = 1
        Me.BalloonToolTip.ShowAlways = true
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = Global.ResourceLiterals.BalloonToolTipTitle
        '
        'WarningToolTip
        '
        Me.WarningToolTip.AutomaticDelay = 1
        Me.WarningToolTip.AutoPopDelay = 10000
        Me.WarningToolTip.InitialDelay = 1
        Me.WarningToolTip.IsBalloon = true
        Me.WarningToolTip.ReshowDelay = 0
        Me.WarningToolTip.ShowAlways = true
        Me.WarningToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
        Me.WarningToolTip.ToolTipTitle = Global.ResourceLiterals.WarningToolTipTitle
        '
        'FileVersionStatusView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ImportActionPanel)
        Me.Description = Global.ResourceLiterals.FileVersionStatusViewDescription
        Me.Name = Global.ResourceLiterals.FileVersionStatusViewName
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = Global.ResourceLiterals.FileVersionStatusViewTitle
        CType(Me.FormViewError,System.ComponentModel.ISupportInitialize).EndInit
        Me.ImportActionPanel.ResumeLayout(false)
        Me.Panel5.ResumeLayout(false)
        Me.Panel3.ResumeLayout(false)
        Me.Panel3.PerformLayout
        Me.WarningPanel.ResumeLayout(false)
        Me.WarningPanel.PerformLayout
        CType(Me.UpdateWithoutVersionOptionBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel4.ResumeLayout(false)
        Me.Panel4.PerformLayout
        CType(Me.TimestampFolderBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents UpdateWithVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateWithoutVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateAsNewListItem As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteExistingItemOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportActionPanel As System.Windows.Forms.Panel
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
End Class
End Namespace
