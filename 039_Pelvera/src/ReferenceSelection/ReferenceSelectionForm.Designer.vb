Namespace ReferenceSelection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReferenceSelectionForm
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
        Me.ListUrlRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReferenceLabel = New System.Windows.Forms.Label()
        Me.SiteUrlRadioButton = New System.Windows.Forms.RadioButton()
        Me.SelectedUrlButton = New System.Windows.Forms.Button()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ReferenceGroupBox = New System.Windows.Forms.GroupBox()
        Me.ListUrlPanel = New System.Windows.Forms.Panel()
        Me.AvailableFieldsListBox = New System.Windows.Forms.ListBox()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.SourceFieldsLabel = New System.Windows.Forms.Label()
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label()
        Me.ListUrlTextBox = New System.Windows.Forms.TextBox()
        Me.ReferenceFieldTextBox = New System.Windows.Forms.TextBox()
        Me.ListUrlLabel = New System.Windows.Forms.Label()
        Me.SetReferenceButton = New System.Windows.Forms.Button()
        Me.SiteUrlPanel = New System.Windows.Forms.Panel()
        Me.SiteUrlLabel = New System.Windows.Forms.Label()
        Me.SiteUrlTextBox = New System.Windows.Forms.TextBox()
        Me.SiteReferenceColumnLabel = New System.Windows.Forms.Label()
        Me.SiteReferenceColumnTextBox = New System.Windows.Forms.TextBox()
        Me.ApplyToSiteAndSubSitesCheckBox = New System.Windows.Forms.CheckBox()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ReferenceGroupBox.SuspendLayout()
        Me.ListUrlPanel.SuspendLayout()
        Me.SiteUrlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListUrlRadioButton
        '
        Me.ListUrlRadioButton.AutoSize = True
        Me.ListUrlRadioButton.Checked = True
        Me.ListUrlRadioButton.Location = New System.Drawing.Point(223, 19)
        Me.ListUrlRadioButton.Name = "ListUrlRadioButton"
        Me.ListUrlRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.ListUrlRadioButton.TabIndex = 2
        Me.ListUrlRadioButton.TabStop = True
        Me.ListUrlRadioButton.Text = "List URL"
        Me.ListUrlRadioButton.UseVisualStyleBackColor = True
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Location = New System.Drawing.Point(7, 19)
        Me.ReferenceLabel.Name = "ReferenceLabel"
        Me.ReferenceLabel.Size = New System.Drawing.Size(124, 13)
        Me.ReferenceLabel.TabIndex = 0
        Me.ReferenceLabel.Text = " Reference Field Source"
        '
        'SiteUrlRadioButton
        '
        Me.SiteUrlRadioButton.AutoSize = True
        Me.SiteUrlRadioButton.Location = New System.Drawing.Point(145, 19)
        Me.SiteUrlRadioButton.Name = "SiteUrlRadioButton"
        Me.SiteUrlRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.SiteUrlRadioButton.TabIndex = 1
        Me.SiteUrlRadioButton.TabStop = True
        Me.SiteUrlRadioButton.Text = "Site URL"
        Me.SiteUrlRadioButton.UseVisualStyleBackColor = True
        '
        'SelectedUrlButton
        '
        Me.SelectedUrlButton.Location = New System.Drawing.Point(6, 10)
        Me.SelectedUrlButton.Name = "SelectedUrlButton"
        Me.SelectedUrlButton.Size = New System.Drawing.Size(157, 23)
        Me.SelectedUrlButton.TabIndex = 0
        Me.SelectedUrlButton.Text = "Add selected items to reference"
        Me.SelectedUrlButton.UseVisualStyleBackColor = True
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(462, 28)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.AutoSize = True
        Me.BannerLabel.Location = New System.Drawing.Point(7, 9)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(309, 13)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify the field from which the reference should be obtained. "
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SelectedUrlButton)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 279)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(462, 41)
        Me.ActionPanel.TabIndex = 2
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(293, 10)
        Me.OkButton.Name = "OKButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(378, 10)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ReferenceGroupBox
        '
        Me.ReferenceGroupBox.Controls.Add(Me.ListUrlRadioButton)
        Me.ReferenceGroupBox.Controls.Add(Me.ReferenceLabel)
        Me.ReferenceGroupBox.Controls.Add(Me.SiteUrlRadioButton)
        Me.ReferenceGroupBox.Controls.Add(Me.ListUrlPanel)
        Me.ReferenceGroupBox.Controls.Add(Me.SiteUrlPanel)
        Me.ReferenceGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferenceGroupBox.Location = New System.Drawing.Point(0, 28)
        Me.ReferenceGroupBox.Name = "ReferenceGroupBox"
        Me.ReferenceGroupBox.Size = New System.Drawing.Size(462, 255)
        Me.ReferenceGroupBox.TabIndex = 1
        Me.ReferenceGroupBox.TabStop = False
        '
        'ListUrlPanel
        '
        Me.ListUrlPanel.Controls.Add(Me.AvailableFieldsListBox)
        Me.ListUrlPanel.Controls.Add(Me.GoButton)
        Me.ListUrlPanel.Controls.Add(Me.SourceFieldsLabel)
        Me.ListUrlPanel.Controls.Add(Me.ReferenceColumnLabel)
        Me.ListUrlPanel.Controls.Add(Me.ListUrlTextBox)
        Me.ListUrlPanel.Controls.Add(Me.ReferenceFieldTextBox)
        Me.ListUrlPanel.Controls.Add(Me.ListUrlLabel)
        Me.ListUrlPanel.Controls.Add(Me.SetReferenceButton)
        Me.ListUrlPanel.Location = New System.Drawing.Point(3, 42)
        Me.ListUrlPanel.Name = "ListUrlPanel"
        Me.ListUrlPanel.Size = New System.Drawing.Size(454, 205)
        Me.ListUrlPanel.TabIndex = 7
        '
        'AvailableFieldsListBox
        '
        Me.AvailableFieldsListBox.ColumnWidth = 10
        Me.AvailableFieldsListBox.FormattingEnabled = True
        Me.AvailableFieldsListBox.Location = New System.Drawing.Point(119, 33)
        Me.AvailableFieldsListBox.Name = "AvailableFieldsListBox"
        Me.AvailableFieldsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.AvailableFieldsListBox.Size = New System.Drawing.Size(331, 108)
        Me.AvailableFieldsListBox.Sorted = True
        Me.AvailableFieldsListBox.TabIndex = 4
        '
        'GoButton
        '
        Me.GoButton.Location = New System.Drawing.Point(419, 4)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(31, 23)
        Me.GoButton.TabIndex = 2
        Me.GoButton.Text = "Go"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'SourceFieldsLabel
        '
        Me.SourceFieldsLabel.AutoSize = True
        Me.SourceFieldsLabel.Location = New System.Drawing.Point(4, 33)
        Me.SourceFieldsLabel.Name = "SourceFieldsLabel"
        Me.SourceFieldsLabel.Size = New System.Drawing.Size(95, 13)
        Me.SourceFieldsLabel.TabIndex = 3
        Me.SourceFieldsLabel.Text = "Available Source Fields"
        '
        'ReferenceColumnLabel
        '
        Me.ReferenceColumnLabel.AutoSize = True
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(4, 182)
        Me.ReferenceColumnLabel.Name = "ReferenceColumnLabel"
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(110, 13)
        Me.ReferenceColumnLabel.TabIndex = 6
        Me.ReferenceColumnLabel.Text = "Reference Column"
        '
        'ListUrlTextBox
        '
        Me.ListUrlTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ListUrlTextBox.Location = New System.Drawing.Point(119, 5)
        Me.ListUrlTextBox.Name = "ListURLTextBox"
        Me.ListUrlTextBox.Size = New System.Drawing.Size(297, 21)
        Me.ListUrlTextBox.TabIndex = 1
        '
        'ReferenceFieldTextBox
        '
        Me.ReferenceFieldTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ReferenceFieldTextBox.Location = New System.Drawing.Point(119, 179)
        Me.ReferenceFieldTextBox.Name = "ReferenceFieldTextBox"
        Me.ReferenceFieldTextBox.ReadOnly = True
        Me.ReferenceFieldTextBox.Size = New System.Drawing.Size(331, 21)
        Me.ReferenceFieldTextBox.TabIndex = 7
        '
        'ListUrlLabel
        '
        Me.ListUrlLabel.AutoSize = True
        Me.ListUrlLabel.Location = New System.Drawing.Point(4, 9)
        Me.ListUrlLabel.Name = "ListUrlLabel"
        Me.ListUrlLabel.Size = New System.Drawing.Size(52, 13)
        Me.ListUrlLabel.TabIndex = 0
        Me.ListUrlLabel.Text = "List URL"
        '
        'SetReferenceButton
        '
        Me.SetReferenceButton.Location = New System.Drawing.Point(335, 147)
        Me.SetReferenceButton.Name = "SetReferenceButton"
        Me.SetReferenceButton.Size = New System.Drawing.Size(115, 23)
        Me.SetReferenceButton.TabIndex = 5
        Me.SetReferenceButton.Text = "Set Reference"
        Me.SetReferenceButton.UseVisualStyleBackColor = True
        '
        'SiteUrlPanel
        '
        Me.SiteUrlPanel.Controls.Add(Me.SiteUrlLabel)
        Me.SiteUrlPanel.Controls.Add(Me.SiteUrlTextBox)
        Me.SiteUrlPanel.Controls.Add(Me.SiteReferenceColumnLabel)
        Me.SiteUrlPanel.Controls.Add(Me.SiteReferenceColumnTextBox)
        Me.SiteUrlPanel.Controls.Add(Me.ApplyToSiteAndSubSitesCheckBox)
        Me.SiteUrlPanel.Location = New System.Drawing.Point(3, 91)
        Me.SiteUrlPanel.Name = "SiteUrlPanel"
        Me.SiteUrlPanel.Size = New System.Drawing.Size(454, 81)
        Me.SiteUrlPanel.TabIndex = 4
        '
        'SiteUrlLabel
        '
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.Location = New System.Drawing.Point(4, 9)
        Me.SiteUrlLabel.Name = "SiteUrlLabel"
        Me.SiteUrlLabel.Size = New System.Drawing.Size(51, 13)
        Me.SiteUrlLabel.TabIndex = 0
        Me.SiteUrlLabel.Text = "Site URL"
        '
        'SiteUrlTextBox
        '
        Me.SiteUrlTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SiteUrlTextBox.Location = New System.Drawing.Point(116, 6)
        Me.SiteUrlTextBox.Name = "SiteUrlTextBox"
        Me.SiteUrlTextBox.Size = New System.Drawing.Size(334, 21)
        Me.SiteUrlTextBox.TabIndex = 1
        '
        'SiteReferenceColumnLabel
        '
        Me.SiteReferenceColumnLabel.AutoSize = True
        Me.SiteReferenceColumnLabel.Location = New System.Drawing.Point(4, 36)
        Me.SiteReferenceColumnLabel.Name = "Site_ReferenceColumnLabel"
        Me.SiteReferenceColumnLabel.Size = New System.Drawing.Size(110, 13)
        Me.SiteReferenceColumnLabel.TabIndex = 2
        Me.SiteReferenceColumnLabel.Text = "Reference Column"
        '
        'SiteReferenceColumnTextBox
        '
        Me.SiteReferenceColumnTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SiteReferenceColumnTextBox.Location = New System.Drawing.Point(116, 33)
        Me.SiteReferenceColumnTextBox.Name = "Site_ReferenceColumnTextBox"
        Me.SiteReferenceColumnTextBox.Size = New System.Drawing.Size(334, 21)
        Me.SiteReferenceColumnTextBox.TabIndex = 3
        '
        'ApplyToSiteAndSubSitesCheckBox
        '
        Me.ApplyToSiteAndSubSitesCheckBox.AutoSize = True
        Me.ApplyToSiteAndSubSitesCheckBox.Location = New System.Drawing.Point(116, 60)
        Me.ApplyToSiteAndSubSitesCheckBox.Name = "ApplyToSiteAndSubSitesCheckBox"
        Me.ApplyToSiteAndSubSitesCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.ApplyToSiteAndSubSitesCheckBox.TabIndex = 4
        Me.ApplyToSiteAndSubSitesCheckBox.Text = "Traverse through subsites and siteε"
        Me.ApplyToSiteAndSubSitesCheckBox.UseVisualStyleBackColor = True
        '
        'ReferenceSelectionForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(462, 320)
        Me.Controls.Add(Me.ReferenceGroupBox)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReferenceListItemSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ReferenceListItemSetting"
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ReferenceGroupBox.ResumeLayout(False)
        Me.ReferenceGroupBox.PerformLayout()
        Me.ListUrlPanel.ResumeLayout(False)
        Me.ListUrlPanel.PerformLayout()
        Me.SiteUrlPanel.ResumeLayout(False)
        Me.SiteUrlPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SiteUrlRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ListUrlRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedUrlButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ReferenceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ListUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents AvailableFieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents SourceFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ListUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReferenceFieldTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ListUrlLabel As System.Windows.Forms.Label
    Friend WithEvents SetReferenceButton As System.Windows.Forms.Button
    Friend WithEvents SiteUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteUrlLabel As System.Windows.Forms.Label
    Friend WithEvents SiteUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SiteReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents SiteReferenceColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ApplyToSiteAndSubSitesCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
