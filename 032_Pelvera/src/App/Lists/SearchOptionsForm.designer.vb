Namespace App.Lists
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchOptionsForm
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
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.ScopePanel = New System.Windows.Forms.Panel
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.SearchCurrentSiteOption = New System.Windows.Forms.RadioButton
        Me.AllContentIndexOption = New System.Windows.Forms.RadioButton
        Me.TrimDuplicatesCheckBox = New System.Windows.Forms.CheckBox
        Me.IncludeStemmingCheckBox = New System.Windows.Forms.CheckBox
        Me.IncludeRelevanceResultsCheckBox = New System.Windows.Forms.CheckBox
        Me.RelevancePanel = New System.Windows.Forms.Panel
        Me.RelevanceLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.EnumerationPanel = New System.Windows.Forms.Panel
        Me.AllResultsRadioButton = New System.Windows.Forms.RadioButton
        Me.ItemsRadioButton = New System.Windows.Forms.RadioButton
        Me.EnumerationLabel = New System.Windows.Forms.Label
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.KeywordQueryCheckBox = New System.Windows.Forms.CheckBox
        Me.KeywordPanel = New System.Windows.Forms.Panel
        Me.HeaderPanel.SuspendLayout()
        Me.ScopePanel.SuspendLayout()
        Me.RelevancePanel.SuspendLayout()
        Me.EnumerationPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.KeywordPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.DescriptionLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(392, 44)
        Me.HeaderPanel.TabIndex = 0
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(12, 7)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(381, 29)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Search Options"
        '
        'ScopePanel
        '
        Me.ScopePanel.Controls.Add(Me.ScopeLabel)
        Me.ScopePanel.Controls.Add(Me.SearchCurrentSiteOption)
        Me.ScopePanel.Controls.Add(Me.AllContentIndexOption)
        Me.ScopePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ScopePanel.Location = New System.Drawing.Point(0, 44)
        Me.ScopePanel.Name = "ScopePanel"
        Me.ScopePanel.Size = New System.Drawing.Size(392, 48)
        Me.ScopePanel.TabIndex = 1
        Me.ScopePanel.Visible = False
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScopeLabel.Location = New System.Drawing.Point(12, 8)
        Me.ScopeLabel.Name = "ScopeLabel"
        Me.ScopeLabel.Size = New System.Drawing.Size(82, 13)
        Me.ScopeLabel.TabIndex = 8
        Me.ScopeLabel.Text = "SCOPE LEVEL:"
        '
        'SearchCurrentSiteOption
        '
        Me.SearchCurrentSiteOption.AutoSize = True
        Me.SearchCurrentSiteOption.Checked = True
        Me.SearchCurrentSiteOption.Location = New System.Drawing.Point(101, 26)
        Me.SearchCurrentSiteOption.Name = "SearchCurrentSiteOption"
        Me.SearchCurrentSiteOption.Size = New System.Drawing.Size(272, 17)
        Me.SearchCurrentSiteOption.TabIndex = 7
        Me.SearchCurrentSiteOption.TabStop = True
        Me.SearchCurrentSiteOption.Text = "All SharePoint Sites (whole index / whole enterprise)"
        Me.SearchCurrentSiteOption.UseVisualStyleBackColor = True
        '
        'AllContentIndexOption
        '
        Me.AllContentIndexOption.AutoSize = True
        Me.AllContentIndexOption.Location = New System.Drawing.Point(101, 6)
        Me.AllContentIndexOption.Name = "AllContentIndexOption"
        Me.AllContentIndexOption.Size = New System.Drawing.Size(204, 17)
        Me.AllContentIndexOption.TabIndex = 6
        Me.AllContentIndexOption.Text = "Current SharePoint Site and its Subsites"
        Me.AllContentIndexOption.UseVisualStyleBackColor = True
        '
        'TrimDuplicatesCheckBox
        '
        Me.TrimDuplicatesCheckBox.AutoSize = True
        Me.TrimDuplicatesCheckBox.Checked = True
        Me.TrimDuplicatesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TrimDuplicatesCheckBox.Location = New System.Drawing.Point(101, 10)
        Me.TrimDuplicatesCheckBox.Name = "TrimDuplicatesCheckBox"
        Me.TrimDuplicatesCheckBox.Size = New System.Drawing.Size(162, 17)
        Me.TrimDuplicatesCheckBox.TabIndex = 4
        Me.TrimDuplicatesCheckBox.Text = "Include Relevance Results"
        Me.TrimDuplicatesCheckBox.UseVisualStyleBackColor = True
        '
        'IncludeStemmingCheckBox
        '
        Me.IncludeStemmingCheckBox.AutoSize = True
        Me.IncludeStemmingCheckBox.Location = New System.Drawing.Point(101, 32)
        Me.IncludeStemmingCheckBox.Name = "IncludeStemmingCheckBox"
        Me.IncludeStemmingCheckBox.Size = New System.Drawing.Size(144, 17)
        Me.IncludeStemmingCheckBox.TabIndex = 5
        Me.IncludeStemmingCheckBox.Text = "Include Stemming Rule"
        Me.IncludeStemmingCheckBox.UseVisualStyleBackColor = True
        '
        'IncludeRelevanceResultsCheckBox
        '
        Me.IncludeRelevanceResultsCheckBox.AutoSize = True
        Me.IncludeRelevanceResultsCheckBox.Checked = True
        Me.IncludeRelevanceResultsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeRelevanceResultsCheckBox.Location = New System.Drawing.Point(101, 54)
        Me.IncludeRelevanceResultsCheckBox.Name = "IncludeRelevanceResultsCheckBox"
        Me.IncludeRelevanceResultsCheckBox.Size = New System.Drawing.Size(169, 17)
        Me.IncludeRelevanceResultsCheckBox.TabIndex = 3
        Me.IncludeRelevanceResultsCheckBox.Text = "Include Duplicates Results"
        Me.IncludeRelevanceResultsCheckBox.UseVisualStyleBackColor = True
        '
        'RelevancePanel
        '
        Me.RelevancePanel.Controls.Add(Me.RelevanceLabel)
        Me.RelevancePanel.Controls.Add(Me.TrimDuplicatesCheckBox)
        Me.RelevancePanel.Controls.Add(Me.IncludeStemmingCheckBox)
        Me.RelevancePanel.Controls.Add(Me.IncludeRelevanceResultsCheckBox)
        Me.RelevancePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.RelevancePanel.Location = New System.Drawing.Point(0, 92)
        Me.RelevancePanel.Name = "RelevancePanel"
        Me.RelevancePanel.Size = New System.Drawing.Size(392, 74)
        Me.RelevancePanel.TabIndex = 2
        '
        'RelevanceLabel
        '
        Me.RelevanceLabel.AutoSize = True
        Me.RelevanceLabel.Location = New System.Drawing.Point(12, 10)
        Me.RelevanceLabel.Name = "RelevanceLabel"
        Me.RelevanceLabel.Size = New System.Drawing.Size(60, 13)
        Me.RelevanceLabel.TabIndex = 7
        Me.RelevanceLabel.Text = "SEARCH:"
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(229, 8)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 9
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(305, 8)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 10
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'EnumerationPanel
        '
        Me.EnumerationPanel.Controls.Add(Me.AllResultsRadioButton)
        Me.EnumerationPanel.Controls.Add(Me.ItemsRadioButton)
        Me.EnumerationPanel.Controls.Add(Me.EnumerationLabel)
        Me.EnumerationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.EnumerationPanel.Location = New System.Drawing.Point(0, 166)
        Me.EnumerationPanel.Name = "EnumerationPanel"
        Me.EnumerationPanel.Size = New System.Drawing.Size(392, 53)
        Me.EnumerationPanel.TabIndex = 4
        '
        'AllResultsRadioButton
        '
        Me.AllResultsRadioButton.AutoSize = True
        Me.AllResultsRadioButton.Location = New System.Drawing.Point(101, 31)
        Me.AllResultsRadioButton.Name = "AllResultsRadioButton"
        Me.AllResultsRadioButton.Size = New System.Drawing.Size(110, 17)
        Me.AllResultsRadioButton.TabIndex = 6
        Me.AllResultsRadioButton.Text = "Items Only Search"
        Me.AllResultsRadioButton.UseVisualStyleBackColor = True
        '
        'ItemsRadioButton
        '
        Me.ItemsRadioButton.AutoSize = True
        Me.ItemsRadioButton.Checked = True
        Me.ItemsRadioButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsRadioButton.Location = New System.Drawing.Point(101, 10)
        Me.ItemsRadioButton.Name = "ItemsRadioButton"
        Me.ItemsRadioButton.Size = New System.Drawing.Size(226, 17)
        Me.ItemsRadioButton.TabIndex = 5
        Me.ItemsRadioButton.TabStop = True
        Me.ItemsRadioButton.Text = "All Search Results (items and individual files)"
        Me.ItemsRadioButton.UseVisualStyleBackColor = True
        '
        'EnumerationLabel
        '
        Me.EnumerationLabel.AutoSize = True
        Me.EnumerationLabel.Location = New System.Drawing.Point(12, 10)
        Me.EnumerationLabel.Name = "EnumerationLabel"
        Me.EnumerationLabel.Size = New System.Drawing.Size(79, 13)
        Me.EnumerationLabel.TabIndex = 6
        Me.EnumerationLabel.Text = "ENUMERATE:"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CloseButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 258)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(392, 38)
        Me.ButtonPanel.TabIndex = 5
        '
        'KeywordQueryCheckBox
        '
        Me.KeywordQueryCheckBox.AutoSize = True
        Me.KeywordQueryCheckBox.Checked = True
        Me.KeywordQueryCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.KeywordQueryCheckBox.Location = New System.Drawing.Point(12, 10)
        Me.KeywordQueryCheckBox.Name = "KeywordQueryCheckBox"
        Me.KeywordQueryCheckBox.Size = New System.Drawing.Size(311, 17)
        Me.KeywordQueryCheckBox.TabIndex = 9
        Me.KeywordQueryCheckBox.Text = "Enable the query to be processed as a content management language."
        Me.KeywordQueryCheckBox.UseVisualStyleBackColor = True
        '
        'KeywordPanel
        '
        Me.KeywordPanel.Controls.Add(Me.KeywordQueryCheckBox)
        Me.KeywordPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KeywordPanel.Location = New System.Drawing.Point(0, 220)
        Me.KeywordPanel.Name = "KeywordPanel"
        Me.KeywordPanel.Size = New System.Drawing.Size(392, 38)
        Me.KeywordPanel.TabIndex = 6
        Me.KeywordPanel.Visible = False
        '
        'SearchOptionsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(392, 296)
        Me.Controls.Add(Me.KeywordPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.EnumerationPanel)
        Me.Controls.Add(Me.RelevancePanel)
        Me.Controls.Add(Me.ScopePanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchOptionsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search Options"
        Me.HeaderPanel.ResumeLayout(False)
        Me.ScopePanel.ResumeLayout(False)
        Me.ScopePanel.PerformLayout()
        Me.RelevancePanel.ResumeLayout(False)
        Me.RelevancePanel.PerformLayout()
        Me.EnumerationPanel.ResumeLayout(False)
        Me.EnumerationPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.KeywordPanel.ResumeLayout(False)
        Me.KeywordPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ScopePanel As System.Windows.Forms.Panel
    Friend WithEvents RelevancePanel As System.Windows.Forms.Panel
    Friend WithEvents IncludeRelevanceResultsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TrimDuplicatesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeStemmingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents SearchCurrentSiteOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllContentIndexOption As System.Windows.Forms.RadioButton
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents EnumerationPanel As System.Windows.Forms.Panel
    Friend WithEvents RelevanceLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ItemsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AllResultsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EnumerationLabel As System.Windows.Forms.Label
    Friend WithEvents KeywordQueryCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents KeywordPanel As System.Windows.Forms.Panel
End Class
End Namespace
