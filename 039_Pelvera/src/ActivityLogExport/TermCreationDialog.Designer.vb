Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TermCreationDialog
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
        Me.TopGroupBox = New System.Windows.Forms.GroupBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.CancelCommand = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.TypePanel = New System.Windows.Forms.Panel()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.SourceColumnLabel = New System.Windows.Forms.Label()
        Me.SourceColumnBox = New System.Windows.Forms.TextBox()
        Me.ContentTypeBox = New System.Windows.Forms.ComboBox()
        Me.ContentTypeLabel = New System.Windows.Forms.Label()
        Me.TaxPanel = New System.Windows.Forms.Panel()
        Me.GroupLabel = New System.Windows.Forms.Label()
        Me.TermStoreLabel = New System.Windows.Forms.Label()
        Me.ListLabel = New System.Windows.Forms.Label()
        Me.TargetTermSetBox = New System.Windows.Forms.TextBox()
        Me.GroupNameBox = New System.Windows.Forms.TextBox()
        Me.TermStoreNameBox = New System.Windows.Forms.TextBox()
        Me.LookupPanel = New System.Windows.Forms.Panel()
        Me.ListHintLabel = New System.Windows.Forms.Label()
        Me.ShowFieldLabel = New System.Windows.Forms.Label()
        Me.ShowFieldBox = New System.Windows.Forms.TextBox()
        Me.LookupListLabel = New System.Windows.Forms.Label()
        Me.TargetListBox = New System.Windows.Forms.TextBox()

        Me.ButtonPanel.SuspendLayout
        Me.TypePanel.SuspendLayout
        Me.TaxPanel.SuspendLayout
        Me.LookupPanel.SuspendLayout
        Me.SuspendLayout
        '
        'TopGroupBox
        '
        Me.TopGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.TopGroupBox.Name = Global.ExportWizard.Strings2.GetActionSeparatorName
        Me.TopGroupBox.Size = New System.Drawing.Size(302, 10)
        Me.TopGroupBox.TabIndex = 0
        Me.TopGroupBox.TabStop = False
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelCommand)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.TopGroupBox)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 171)
        Me.ButtonPanel.Name = Global.ExportWizard.Strings2.GetButtonPanelName
        Me.ButtonPanel.Size = New System.Drawing.Size(302, 38)
        Me.ButtonPanel.TabIndex = 1
        '
        'CancelCommand
        '
        Me.CancelCommand.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCommand.Location = New System.Drawing.Point(225, 12)
        Me.CancelCommand.Name = Global.ExportWizard.Strings2.GetCancelButtonName
        Me.CancelCommand.Size = New System.Drawing.Size(75, 23)
        Me.CancelCommand.TabIndex = 2
        Me.CancelCommand.Text = Global.ExportWizard.Strings2.GetCancelText
        Me.CancelCommand.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(146, 12)
        Me.OkButton.Name = Global.ExportWizard.Strings2.GetOkButtonName
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = Global.ExportWizard.Strings2.GetOkText
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TypePanel
        '
        Me.TypePanel.Controls.Add(Me.HeaderLabel)
        Me.TypePanel.Controls.Add(Me.SourceColumnLabel)
        Me.TypePanel.Controls.Add(Me.SourceColumnBox)
        Me.TypePanel.Controls.Add(Me.ContentTypeBox)
        Me.TypePanel.Controls.Add(Me.ContentTypeLabel)
        Me.TypePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TypePanel.Location = New System.Drawing.Point(0, 0)
        Me.TypePanel.Name = Global.ExportWizard.Strings2.GetTypePanelName
        Me.TypePanel.Size = New System.Drawing.Size(302, 92)
        Me.TypePanel.TabIndex = 2
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.White
        Me.HeaderLabel.Location = New System.Drawing.Point(3, 5)
        Me.HeaderLabel.Name = Global.ExportWizard.Strings2.GetUrlLabelName
        Me.HeaderLabel.Size = New System.Drawing.Size(297, 19)
        Me.HeaderLabel.TabIndex = 13
        Me.HeaderLabel.Text = Global.ExportWizard.Strings2.GetHeaderText
        '
        'SourceColumnLabel
        '
        Me.SourceColumnLabel.AutoSize = True
        Me.SourceColumnLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SourceColumnLabel.Location = New System.Drawing.Point(17, 69)
        Me.SourceColumnLabel.Name = Global.ExportWizard.Strings2.GetSourceColumnLabelName
        Me.SourceColumnLabel.Size = New System.Drawing.Size(76, 13)
        Me.SourceColumnLabel.TabIndex = 12
        Me.SourceColumnLabel.Text = Global.ExportWizard.Strings2.GetSourceColumnLabelText
        '
        'SourceColumnBox
        '
        Me.SourceColumnBox.Location = New System.Drawing.Point(98, 68)
        Me.SourceColumnBox.Name = Global.ExportWizard.Strings2.GetSourceColumnBoxName
        Me.SourceColumnBox.Size = New System.Drawing.Size(200, 20)
        Me.SourceColumnBox.TabIndex = 7
        '
        'ContentTypeBox
        '
        Me.ContentTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ContentTypeBox.FormattingEnabled = true
        Me.ContentTypeBox.Items.AddRange(New Object() {Global.ExportWizard.Strings2.GetLookupItem, Global.ExportWizard.Strings2.GetTaxonomyItem, Global.ExportWizard.Strings2.GetListItem})
        Me.ContentTypeBox.Location = New System.Drawing.Point(98, 39)
        Me.ContentTypeBox.Name = Global.ExportWizard.Strings2.GetContentTypeBoxName
        Me.ContentTypeBox.Size = New System.Drawing.Size(197, 21)
        Me.ContentTypeBox.TabIndex = 6
        '
        'ContentTypeLabel
        '
        Me.ContentTypeLabel.AutoSize = True
        Me.ContentTypeLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ContentTypeLabel.Location = New System.Drawing.Point(21, 42)
        Me.ContentTypeLabel.Name = Global.ExportWizard.Strings2.GetTypeLabelName
        Me.ContentTypeLabel.Size = New System.Drawing.Size(73, 13)
        Me.ContentTypeLabel.TabIndex = 5
        Me.ContentTypeLabel.Text = Global.ExportWizard.Strings2.GetContentTypeLabelText
        '
        'TaxPanel
        '
        Me.TaxPanel.Controls.Add(Me.GroupLabel)
        Me.TaxPanel.Controls.Add(Me.TermStoreLabel)
        Me.TaxPanel.Controls.Add(Me.ListLabel)
        Me.TaxPanel.Controls.Add(Me.TargetTermSetBox)
        Me.TaxPanel.Controls.Add(Me.GroupNameBox)
        Me.TaxPanel.Controls.Add(Me.TermStoreNameBox)
        Me.TaxPanel.Location = New System.Drawing.Point(0, 93)
        Me.TaxPanel.Name = Global.ExportWizard.Strings2.GetTaxPanelName
        Me.TaxPanel.Size = New System.Drawing.Size(302, 83)
        Me.TaxPanel.TabIndex = 3
        Me.TaxPanel.Visible = false
        '
        'GroupLabel
        '
        Me.GroupLabel.AutoSize = True
        Me.GroupLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupLabel.Location = New System.Drawing.Point(12, 61)
        Me.GroupLabel.Name = Global.ExportWizard.Strings2.GetGroupLabelName
        Me.GroupLabel.Size = New System.Drawing.Size(81, 13)
        Me.GroupLabel.TabIndex = 15
        Me.GroupLabel.Text = Global.ExportWizard.Strings2.GetGroupLabelText
        '
        'TermStoreLabel
        '
        Me.TermStoreLabel.AutoSize = True
        Me.TermStoreLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TermStoreLabel.Location = New System.Drawing.Point(23, 31)
        Me.TermStoreLabel.Name = Global.ExportWizard.Strings2.GetTermStoreLabelName
        Me.TermStoreLabel.Size = New System.Drawing.Size(70, 13)
        Me.TermStoreLabel.TabIndex = 14
        Me.TermStoreLabel.Text = Global.ExportWizard.Strings2.GetTermStoreLabelText
        '
        'ListLabel
        '
        Me.ListLabel.AutoSize = True
        Me.ListLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ListLabel.Location = New System.Drawing.Point(3, 3)
        Me.ListLabel.Name = Global.ExportWizard.Strings2.GetListLabelName
        Me.ListLabel.Size = New System.Drawing.Size(91, 13)
        Me.ListLabel.TabIndex = 13
        Me.ListLabel.Text = Global.ExportWizard.Strings2.GetListLabelText
        '
        'TargetTermSetBox
        '
        Me.TargetTermSetBox.Location = New System.Drawing.Point(98, 58)
        Me.TargetTermSetBox.Name = Global.ExportWizard.Strings2.GetTargetTermSetBoxName
        Me.TargetTermSetBox.Size = New System.Drawing.Size(200, 20)
        Me.TargetTermSetBox.TabIndex = 2
        '
        'GroupNameBox
        '
        Me.GroupNameBox.Location = New System.Drawing.Point(98, 30)
        Me.GroupNameBox.Name = Global.ExportWizard.Strings2.GetGroupNameBoxName
        Me.GroupNameBox.Size = New System.Drawing.Size(200, 20)
        Me.GroupNameBox.TabIndex = 1
        '
        'TermStoreNameBox
        '
        Me.TermStoreNameBox.Location = New System.Drawing.Point(98, 2)
        Me.TermStoreNameBox.Name = Global.ExportWizard.Strings2.GetTermStoreNameBoxName
        Me.TermStoreNameBox.Size = New System.Drawing.Size(200, 20)
        Me.TermStoreNameBox.TabIndex = 0
        '
        'LookupPanel
        '
        Me.LookupPanel.Controls.Add(Me.ListHintLabel)
        Me.LookupPanel.Controls.Add(Me.ShowFieldLabel)
        Me.LookupPanel.Controls.Add(Me.ShowFieldBox)
        Me.LookupPanel.Controls.Add(Me.LookupListLabel)
        Me.LookupPanel.Controls.Add(Me.TargetListBox)
        Me.LookupPanel.Location = New System.Drawing.Point(0, 93)
        Me.LookupPanel.Name = Global.ExportWizard.Strings2.GetLookupPanelName
        Me.LookupPanel.Size = New System.Drawing.Size(302, 57)
        Me.LookupPanel.TabIndex = 4
        Me.LookupPanel.Visible = false
        '
        'ListHintLabel
        '
        Me.ListHintLabel.AutoSize = True
        Me.ListHintLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ListHintLabel.Location = New System.Drawing.Point(15, 6)
        Me.ListHintLabel.Name = Global.ExportWizard.Strings2.GetListHintLabelName
        Me.ListHintLabel.Size = New System.Drawing.Size(77, 13)
        Me.ListHintLabel.TabIndex = 5
        Me.ListHintLabel.Text = Global.ExportWizard.Strings2.GetListHintLabelText
        Me.ListHintLabel.Visible = false
        '
        'ShowFieldLabel
        '
        Me.ShowFieldLabel.AutoSize = True
        Me.ShowFieldLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ShowFieldLabel.Location = New System.Drawing.Point(33, 31)
        Me.ShowFieldLabel.Name = Global.ExportWizard.Strings2.GetShowFieldLabelName
        Me.ShowFieldLabel.Size = New System.Drawing.Size(62, 13)
        Me.ShowFieldLabel.TabIndex = 13
        Me.ShowFieldLabel.Text = Global.ExportWizard.Strings2.GetShowFieldLabelText
        '
        'ShowFieldBox
        '
        Me.ShowFieldBox.Location = New System.Drawing.Point(97, 28)
        Me.ShowFieldBox.Name = Global.ExportWizard.Strings2.GetShowFieldBoxName
        Me.ShowFieldBox.Size = New System.Drawing.Size(200, 20)
        Me.ShowFieldBox.TabIndex = 12
        '
        'LookupListLabel
        '
        Me.LookupListLabel.AutoSize = True
        Me.LookupListLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LookupListLabel.Location = New System.Drawing.Point(28, 6)
        Me.LookupListLabel.Name = Global.ExportWizard.Strings2.GetLookupListLabelName
        Me.LookupListLabel.Size = New System.Drawing.Size(64, 13)
        Me.LookupListLabel.TabIndex = 10
        Me.LookupListLabel.Text = Global.ExportWizard.Strings2.GetLookupListLabelText
        '
        'TargetListBox
        '
        Me.TargetListBox.Location = New System.Drawing.Point(98, 3)
        Me.TargetListBox.Name = Global.ExportWizard.Strings2.GetTargetListBoxName
        Me.TargetListBox.Size = New System.Drawing.Size(200, 20)
        Me.TargetListBox.TabIndex = 1
        '
        'TermCreationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCommand
        Me.ClientSize = New System.Drawing.Size(302, 209)
        Me.Controls.Add(Me.LookupPanel)
        Me.Controls.Add(Me.TaxPanel)
        Me.Controls.Add(Me.TypePanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = Global.ExportWizard.Strings2.GetDialogName
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.ExportWizard.Strings2.GetDialogTitle
        Me.ButtonPanel.ResumeLayout(false)
        Me.TypePanel.ResumeLayout(false)
        Me.TypePanel.PerformLayout
        Me.TaxPanel.ResumeLayout(false)
        Me.TaxPanel.PerformLayout
        Me.LookupPanel.ResumeLayout(false)
        Me.LookupPanel.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents TopGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents TypePanel As System.Windows.Forms.Panel
    Friend WithEvents ContentTypeBox As System.Windows.Forms.ComboBox
    Friend WithEvents TaxPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupNameBox As System.Windows.Forms.TextBox
    Friend WithEvents TermStoreNameBox As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TargetTermSetBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceColumnBox As System.Windows.Forms.TextBox
    Friend WithEvents LookupPanel As System.Windows.Forms.Panel
    Friend WithEvents TargetListBox As System.Windows.Forms.TextBox
    Friend WithEvents CancelCommand As System.Windows.Forms.Button
    Friend WithEvents SourceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ContentTypeLabel As System.Windows.Forms.Label
    Friend WithEvents GroupLabel As System.Windows.Forms.Label
    Friend WithEvents TermStoreLabel As System.Windows.Forms.Label
    Friend WithEvents ListLabel As System.Windows.Forms.Label
    Friend WithEvents LookupListLabel As System.Windows.Forms.Label
    Friend WithEvents ShowFieldLabel As System.Windows.Forms.Label
    Friend WithEvents ShowFieldBox As System.Windows.Forms.TextBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ListHintLabel As System.Windows.Forms.Label
End Class
End Namespace
