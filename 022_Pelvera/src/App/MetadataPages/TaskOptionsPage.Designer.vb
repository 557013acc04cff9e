Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskOptionsPage
    Inherits WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskOptionsPage))
        Me.RadioKeepVersion = New System.Windows.Forms.RadioButton
        Me.RadioSuppressVersion = New System.Windows.Forms.RadioButton
        Me.RadioCheckedOutDiscard = New System.Windows.Forms.RadioButton
        Me.RadioCheckedOutKeep = New System.Windows.Forms.RadioButton
        Me.RadioCheckedOutCheckIn = New System.Windows.Forms.RadioButton
        Me.CheckedOutGroup = New System.Windows.Forms.GroupBox
        Me.RadioDefaultAction = New System.Windows.Forms.RadioButton
        Me.RadioOverwriteAction = New System.Windows.Forms.RadioButton
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionsLabel = New System.Windows.Forms.Label
        Me.ErrorHintPanel = New System.Windows.Forms.Panel
        Me.ErrorIcon = New System.Windows.Forms.PictureBox
        Me.HelpLink = New System.Windows.Forms.LinkLabel
        Me.ActionHeadingLabel = New System.Windows.Forms.Label
        Me.MetadataPanel = New System.Windows.Forms.Panel
        Me.SeparatorGroup = New System.Windows.Forms.GroupBox
        Me.DatesHeadingLabel = New System.Windows.Forms.Label
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label
        Me.ReferenceInfoIcon = New System.Windows.Forms.PictureBox
        Me.BodyPanel = New System.Windows.Forms.Panel
        Me.CountPanel = New System.Windows.Forms.Panel
        Me.ResultComboBox = New System.Windows.Forms.ComboBox
        Me.ResultHintLabel = New System.Windows.Forms.Label
        Me.ContinueWarningsCheckBox = New System.Windows.Forms.CheckBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.BodyHeadingLabel = New System.Windows.Forms.Label
        Me.InfoToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.WarningToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CheckedOutGroup.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ErrorHintPanel.SuspendLayout()
        CType(Me.ErrorIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetadataPanel.SuspendLayout()
        CType(Me.ReferenceInfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BodyPanel.SuspendLayout()
        Me.CountPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioKeepVersion
        '
        Me.RadioKeepVersion.AutoSize = True
        Me.RadioKeepVersion.Location = New System.Drawing.Point(148, 48)
        Me.RadioKeepVersion.Name = "RadioKeepVersion"
        Me.RadioKeepVersion.Size = New System.Drawing.Size(128, 17)
        Me.RadioKeepVersion.TabIndex = 2
        Me.RadioKeepVersion.Text = "Remove attachments"
        Me.RadioKeepVersion.UseVisualStyleBackColor = True
        '
        'RadioSuppressVersion
        '
        Me.RadioSuppressVersion.AutoSize = True
        Me.RadioSuppressVersion.Location = New System.Drawing.Point(148, 96)
        Me.RadioSuppressVersion.Name = "RadioSuppressVersion"
        Me.RadioSuppressVersion.Size = New System.Drawing.Size(267, 17)
        Me.RadioSuppressVersion.TabIndex = 4
        Me.RadioSuppressVersion.Text = "Remove attachments without versioning validations"
        Me.RadioSuppressVersion.UseVisualStyleBackColor = True
        '
        'RadioCheckedOutDiscard
        '
        Me.RadioCheckedOutDiscard.AutoSize = True
        Me.RadioCheckedOutDiscard.Location = New System.Drawing.Point(288, 23)
        Me.RadioCheckedOutDiscard.Name = "RadioCheckedOutDiscard"
        Me.RadioCheckedOutDiscard.Size = New System.Drawing.Size(181, 17)
        Me.RadioCheckedOutDiscard.TabIndex = 2
        Me.RadioCheckedOutDiscard.TabStop = True
        Me.RadioCheckedOutDiscard.Text = "Undo checkout for all other users"
        Me.RadioCheckedOutDiscard.UseVisualStyleBackColor = True
        '
        'RadioCheckedOutKeep
        '
        Me.RadioCheckedOutKeep.AutoSize = True
        Me.RadioCheckedOutKeep.Checked = True
        Me.RadioCheckedOutKeep.Location = New System.Drawing.Point(11, 23)
        Me.RadioCheckedOutKeep.Name = "RadioCheckedOutKeep"
        Me.RadioCheckedOutKeep.Size = New System.Drawing.Size(79, 17)
        Me.RadioCheckedOutKeep.TabIndex = 0
        Me.RadioCheckedOutKeep.TabStop = True
        Me.RadioCheckedOutKeep.Text = "Do nothing"
        Me.RadioCheckedOutKeep.UseVisualStyleBackColor = True
        '
        'RadioCheckedOutCheckIn
        '
        Me.RadioCheckedOutCheckIn.AutoSize = True
        Me.RadioCheckedOutCheckIn.Location = New System.Drawing.Point(114, 23)
        Me.RadioCheckedOutCheckIn.Name = "RadioCheckedOutCheckIn"
        Me.RadioCheckedOutCheckIn.Size = New System.Drawing.Size(143, 17)
        Me.RadioCheckedOutCheckIn.TabIndex = 1
        Me.RadioCheckedOutCheckIn.TabStop = True
        Me.RadioCheckedOutCheckIn.Text = "Undo checkout for myself"
        Me.RadioCheckedOutCheckIn.UseVisualStyleBackColor = True
        '
        'CheckedOutGroup
        '
        Me.CheckedOutGroup.Controls.Add(Me.RadioCheckedOutDiscard)
        Me.CheckedOutGroup.Controls.Add(Me.RadioCheckedOutCheckIn)
        Me.CheckedOutGroup.Controls.Add(Me.RadioCheckedOutKeep)
        Me.CheckedOutGroup.Location = New System.Drawing.Point(36, 26)
        Me.CheckedOutGroup.Name = "CheckedOutGroup"
        Me.CheckedOutGroup.Size = New System.Drawing.Size(490, 51)
        Me.CheckedOutGroup.TabIndex = 35
        Me.CheckedOutGroup.TabStop = False
        Me.CheckedOutGroup.Text = "Checked-out user options"
        '
        'RadioDefaultAction
        '
        Me.RadioDefaultAction.AutoSize = True
        Me.RadioDefaultAction.Checked = True
        Me.RadioDefaultAction.Location = New System.Drawing.Point(148, 24)
        Me.RadioDefaultAction.Name = "RadioDefaultAction"
        Me.RadioDefaultAction.Size = New System.Drawing.Size(128, 17)
        Me.RadioDefaultAction.TabIndex = 1
        Me.RadioDefaultAction.TabStop = True
        Me.RadioDefaultAction.Text = "Do nothing. Default "
        Me.RadioDefaultAction.UseVisualStyleBackColor = True
        '
        'RadioOverwriteAction
        '
        Me.RadioOverwriteAction.AutoSize = True
        Me.RadioOverwriteAction.Location = New System.Drawing.Point(148, 72)
        Me.RadioOverwriteAction.Name = "RadioOverwriteAction"
        Me.RadioOverwriteAction.Size = New System.Drawing.Size(219, 17)
        Me.RadioOverwriteAction.TabIndex = 3
        Me.RadioOverwriteAction.Text = "Delete item after synchronization is complete"
        Me.RadioOverwriteAction.UseVisualStyleBackColor = True
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.ContentPanel)
        Me.HeaderPanel.Controls.Add(Me.MetadataPanel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(643, 169)
        Me.HeaderPanel.TabIndex = 37
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.ActionPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 34)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(643, 135)
        Me.ContentPanel.TabIndex = 64
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionsLabel)
        Me.ActionPanel.Controls.Add(Me.ErrorHintPanel)
        Me.ActionPanel.Controls.Add(Me.ActionHeadingLabel)
        Me.ActionPanel.Controls.Add(Me.RadioSuppressVersion)
        Me.ActionPanel.Controls.Add(Me.RadioKeepVersion)
        Me.ActionPanel.Controls.Add(Me.RadioOverwriteAction)
        Me.ActionPanel.Controls.Add(Me.RadioDefaultAction)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActionPanel.Location = New System.Drawing.Point(0, 0)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(643, 135)
        Me.ActionPanel.TabIndex = 62
        '
        'ActionsLabel
        '
        Me.ActionsLabel.AutoSize = True
        Me.ActionsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionsLabel.Location = New System.Drawing.Point(3, -1)
        Me.ActionsLabel.Name = "ActionsLabel"
        Me.ActionsLabel.Size = New System.Drawing.Size(236, 13)
        Me.ActionsLabel.TabIndex = 62
        Me.ActionsLabel.Text = "Document Attachments Update Options"
        '
        'ErrorHintPanel
        '
        Me.ErrorHintPanel.Controls.Add(Me.ErrorIcon)
        Me.ErrorHintPanel.Controls.Add(Me.HelpLink)
        Me.ErrorHintPanel.Location = New System.Drawing.Point(430, 93)
        Me.ErrorHintPanel.Name = "ErrorHintPanel"
        Me.ErrorHintPanel.Size = New System.Drawing.Size(181, 23)
        Me.ErrorHintPanel.TabIndex = 61
        Me.WarningToolTip.SetToolTip(Me.ErrorHintPanel, resources.GetString("eeu.ToolTip"))
        Me.ErrorHintPanel.Visible = False
        '
        'ErrorIcon
        '
        Me.ErrorIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorIcon.Location = New System.Drawing.Point(7, 4)
        Me.ErrorIcon.Name = "ErrorIcon"
        Me.ErrorIcon.Size = New System.Drawing.Size(16, 16)
        Me.ErrorIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ErrorIcon.TabIndex = 59
        Me.ErrorIcon.TabStop = False
        Me.WarningToolTip.SetToolTip(Me.ErrorIcon, resources.GetString("ees.ToolTip"))
        '
        'HelpLink
        '
        Me.HelpLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpLink.AutoSize = True
        Me.HelpLink.Location = New System.Drawing.Point(24, 5)
        Me.HelpLink.Name = "HelpLink"
        Me.HelpLink.Size = New System.Drawing.Size(149, 13)
        Me.HelpLink.TabIndex = 60
        Me.HelpLink.TabStop = True
        Me.HelpLink.Text = "Enable versioning settings   "
        Me.WarningToolTip.SetToolTip(Me.HelpLink, resources.GetString("eet.ToolTip"))
        '
        'ActionHeadingLabel
        '
        Me.ActionHeadingLabel.AutoSize = True
        Me.ActionHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionHeadingLabel.Location = New System.Drawing.Point(36, 26)
        Me.ActionHeadingLabel.Name = "ActionHeadingLabel"
        Me.ActionHeadingLabel.Size = New System.Drawing.Size(92, 13)
        Me.ActionHeadingLabel.TabIndex = 38
        Me.ActionHeadingLabel.Text = "What do you do?"
        '
        'MetadataPanel
        '
        Me.MetadataPanel.Controls.Add(Me.SeparatorGroup)
        Me.MetadataPanel.Controls.Add(Me.DatesHeadingLabel)
        Me.MetadataPanel.Controls.Add(Me.ReferenceColumnLabel)
        Me.MetadataPanel.Controls.Add(Me.ReferenceInfoIcon)
        Me.MetadataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetadataPanel.Location = New System.Drawing.Point(0, 0)
        Me.MetadataPanel.Name = "MetadataPanel"
        Me.MetadataPanel.Size = New System.Drawing.Size(643, 34)
        Me.MetadataPanel.TabIndex = 63
        '
        'SeparatorGroup
        '
        Me.SeparatorGroup.Location = New System.Drawing.Point(0, 26)
        Me.SeparatorGroup.Name = "SeparatorGroup"
        Me.SeparatorGroup.Size = New System.Drawing.Size(645, 2)
        Me.SeparatorGroup.TabIndex = 63
        Me.SeparatorGroup.TabStop = False
        '
        'DatesHeadingLabel
        '
        Me.DatesHeadingLabel.AutoSize = True
        Me.DatesHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatesHeadingLabel.Location = New System.Drawing.Point(13, 4)
        Me.DatesHeadingLabel.Name = "DatesHeadingLabel"
        Me.DatesHeadingLabel.Size = New System.Drawing.Size(113, 13)
        Me.DatesHeadingLabel.TabIndex = 39
        Me.DatesHeadingLabel.Text = "Column used to find"
        '
        'ReferenceColumnLabel
        '
        Me.ReferenceColumnLabel.AutoSize = True
        Me.ReferenceColumnLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(145, 4)
        Me.ReferenceColumnLabel.Name = "ReferenceColumnLabel"
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(32, 13)
        Me.ReferenceColumnLabel.TabIndex = 40
        Me.ReferenceColumnLabel.Text = "Name"
        '
        'ReferenceInfoIcon
        '
        Me.ReferenceInfoIcon.Location = New System.Drawing.Point(183, 5)
        Me.ReferenceInfoIcon.Name = "ReferenceInfoIcon"
        Me.ReferenceInfoIcon.Size = New System.Drawing.Size(16, 16)
        Me.ReferenceInfoIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ReferenceInfoIcon.TabIndex = 58
        Me.ReferenceInfoIcon.TabStop = False
        Me.InfoToolTip.SetToolTip(Me.ReferenceInfoIcon, resources.GetString("eeq.ToolTip"))
        Me.ReferenceInfoIcon.Visible = False
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.CountPanel)
        Me.BodyPanel.Controls.Add(Me.BodyHeadingLabel)
        Me.BodyPanel.Controls.Add(Me.CheckedOutGroup)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 169)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Size = New System.Drawing.Size(643, 139)
        Me.BodyPanel.TabIndex = 38
        '
        'CountPanel
        '
        Me.CountPanel.Controls.Add(Me.ResultComboBox)
        Me.CountPanel.Controls.Add(Me.ResultHintLabel)
        Me.CountPanel.Controls.Add(Me.ContinueWarningsCheckBox)
        Me.CountPanel.Controls.Add(Me.ResultLabel)
        Me.CountPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CountPanel.Location = New System.Drawing.Point(0, 89)
        Me.CountPanel.Name = "CountPanel"
        Me.CountPanel.Size = New System.Drawing.Size(643, 50)
        Me.CountPanel.TabIndex = 78
        Me.CountPanel.Visible = False
        '
        'ResultComboBox
        '
        Me.ResultComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResultComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResultComboBox.FormattingEnabled = True
        Me.ResultComboBox.Items.AddRange(New Object() {"Error", "Warning"})
        Me.ResultComboBox.Location = New System.Drawing.Point(445, 26)
        Me.ResultComboBox.Name = "ResultComboBox"
        Me.ResultComboBox.Size = New System.Drawing.Size(124, 21)
        Me.ResultComboBox.TabIndex = 3
        '
        'ResultHintLabel
        '
        Me.ResultHintLabel.AutoSize = True
        Me.ResultHintLabel.Location = New System.Drawing.Point(108, 29)
        Me.ResultHintLabel.Name = "ResultHintLabel"
        Me.ResultHintLabel.Size = New System.Drawing.Size(307, 13)
        Me.ResultHintLabel.TabIndex = 2
        Me.ResultHintLabel.Text = "Stop synchronization if  this condition failed for any attachment"
        '
        'ContinueWarningsCheckBox
        '
        Me.ContinueWarningsCheckBox.AutoSize = True
        Me.ContinueWarningsCheckBox.Location = New System.Drawing.Point(111, 6)
        Me.ContinueWarningsCheckBox.Name = "ContinueWarningsCheckBox"
        Me.ContinueWarningsCheckBox.Size = New System.Drawing.Size(367, 17)
        Me.ContinueWarningsCheckBox.TabIndex = 1
        Me.ContinueWarningsCheckBox.Text = "Continue synchronization even if this condition failed for any attachment"
        Me.ContinueWarningsCheckBox.UseVisualStyleBackColor = True
        '
        'ResultLabel
        '
        Me.ResultLabel.AutoSize = True
        Me.ResultLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.Location = New System.Drawing.Point(3, 5)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(95, 13)
        Me.ResultLabel.TabIndex = 0
        Me.ResultLabel.Text = "Flag as problem"
        '
        'BodyHeadingLabel
        '
        Me.BodyHeadingLabel.AutoSize = True
        Me.BodyHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BodyHeadingLabel.Location = New System.Drawing.Point(15, 4)
        Me.BodyHeadingLabel.Name = "BodyHeadingLabel"
        Me.BodyHeadingLabel.Size = New System.Drawing.Size(230, 13)
        Me.BodyHeadingLabel.TabIndex = 37
        Me.BodyHeadingLabel.Text = "Document Set Attachments Update Options"
        '
        'InfoToolTip
        '
        Me.InfoToolTip.AutoPopDelay = 10000
        Me.InfoToolTip.InitialDelay = 100
        Me.InfoToolTip.IsBalloon = True
        Me.InfoToolTip.ReshowDelay = 1
        Me.InfoToolTip.ShowAlways = True
        Me.InfoToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.InfoToolTip.ToolTipTitle = "Information"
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
        'TaskOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.SetTitle(MessageText.PageTitle())
        Me.Name = "TaskOptionsPage"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.SetDescription(MessageText.PageDescription())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CheckedOutGroup.ResumeLayout(False)
        Me.CheckedOutGroup.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.ErrorHintPanel.ResumeLayout(False)
        Me.ErrorHintPanel.PerformLayout()
        CType(Me.ErrorIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetadataPanel.ResumeLayout(False)
        Me.MetadataPanel.PerformLayout()
        CType(Me.ReferenceInfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BodyPanel.ResumeLayout(False)
        Me.BodyPanel.PerformLayout()
        Me.CountPanel.ResumeLayout(False)
        Me.CountPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioKeepVersion As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSuppressVersion As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCheckedOutDiscard As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCheckedOutKeep As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCheckedOutCheckIn As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RadioDefaultAction As System.Windows.Forms.RadioButton
    Friend WithEvents RadioOverwriteAction As System.Windows.Forms.RadioButton
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents BodyHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents ActionHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents DatesHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceInfoIcon As System.Windows.Forms.PictureBox
    Friend WithEvents InfoToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ErrorHintPanel As System.Windows.Forms.Panel
    Friend WithEvents WarningToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MetadataPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionsLabel As System.Windows.Forms.Label
    Friend WithEvents SeparatorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CountPanel As System.Windows.Forms.Panel
    Friend WithEvents ResultComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ResultHintLabel As System.Windows.Forms.Label
    Friend WithEvents ContinueWarningsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResultLabel As System.Windows.Forms.Label
End Class
End Namespace
