Namespace ActivityExport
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SearchCurrentSiteAndItsSubsiteOption = New System.Windows.Forms.RadioButton()
        Me.AllContentIndexOption = New System.Windows.Forms.RadioButton()
        Me.TrimDuplicatesCheckBox = New System.Windows.Forms.CheckBox()
        Me.IncludeStemmingCheckBox = New System.Windows.Forms.CheckBox()
        Me.IncludeRelevanceResultsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.RowLimitComboBox = New System.Windows.Forms.ComboBox()
        Me.RowLimitLabel = New System.Windows.Forms.Label()
        Me.AllResultsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ItemsRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.KeywordQueryOption = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DescriptionLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(392, 44)
        Me.Panel1.TabIndex = 0
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(12, 7)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(381, 29)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "Configure the items that are returned by search. When a number of results are re" & _
            "turned by search, they are grouped into batches, which are processed individuall" & _
            "y."
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.SearchCurrentSiteAndItsSubsiteOption)
        Me.Panel2.Controls.Add(Me.AllContentIndexOption)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 44)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(392, 48)
        Me.Panel2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Search Scope"
        '
        'SearchCurrentSiteAndItsSubsiteOption
        '
        Me.SearchCurrentSiteAndItsSubsiteOption.AutoSize = True
        Me.SearchCurrentSiteAndItsSubsiteOption.Location = New System.Drawing.Point(101, 26)
        Me.SearchCurrentSiteAndItsSubsiteOption.Name = "SearchCurrentSiteAndItsSubsiteOption"
        Me.SearchCurrentSiteAndItsSubsiteOption.Size = New System.Drawing.Size(272, 17)
        Me.SearchCurrentSiteAndItsSubsiteOption.TabIndex = 2
        Me.SearchCurrentSiteAndItsSubsiteOption.Text = "Search current Site and its subsites"
        Me.SearchCurrentSiteAndItsSubsiteOption.UseVisualStyleBackColor = True
        '
        'AllContentIndexOption
        '
        Me.AllContentIndexOption.AutoSize = True
        Me.AllContentIndexOption.Location = New System.Drawing.Point(101, 6)
        Me.AllContentIndexOption.Name = "AllContentIndexOption"
        Me.AllContentIndexOption.Size = New System.Drawing.Size(204, 17)
        Me.AllContentIndexOption.TabIndex = 1
        Me.AllContentIndexOption.Text = "Search all content in index"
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
        Me.TrimDuplicatesCheckBox.TabIndex = 1
        Me.TrimDuplicatesCheckBox.Text = "Exclude Duplicate Results"
        Me.TrimDuplicatesCheckBox.UseVisualStyleBackColor = True
        '
        'IncludeStemmingCheckBox
        '
        Me.IncludeStemmingCheckBox.AutoSize = True
        Me.IncludeStemmingCheckBox.Location = New System.Drawing.Point(101, 32)
        Me.IncludeStemmingCheckBox.Name = "IncludeStemmingCheckBox"
        Me.IncludeStemmingCheckBox.Size = New System.Drawing.Size(144, 17)
        Me.IncludeStemmingCheckBox.TabIndex = 2
        Me.IncludeStemmingCheckBox.Text = "Include Word Stemming"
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
        Me.IncludeRelevanceResultsCheckBox.Text = "Include Relevance Results"
        Me.IncludeRelevanceResultsCheckBox.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.TrimDuplicatesCheckBox)
        Me.Panel3.Controls.Add(Me.IncludeStemmingCheckBox)
        Me.Panel3.Controls.Add(Me.IncludeRelevanceResultsCheckBox)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 92)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(392, 74)
        Me.Panel3.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Result Type"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(229, 8)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(305, 8)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "&Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RowLimitComboBox)
        Me.Panel4.Controls.Add(Me.RowLimitLabel)
        Me.Panel4.Controls.Add(Me.AllResultsRadioButton)
        Me.Panel4.Controls.Add(Me.ItemsRadioButton)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 166)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(392, 53)
        Me.Panel4.TabIndex = 3
        '
        'RowLimitComboBox
        '
        Me.RowLimitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RowLimitComboBox.FormattingEnabled = True
        Me.RowLimitComboBox.Items.AddRange(New Object() {"100", "500", "2000", "10000"})
        Me.RowLimitComboBox.Location = New System.Drawing.Point(101, 55)
        Me.RowLimitComboBox.Name = "RowLimitComboBox"
        Me.RowLimitComboBox.Size = New System.Drawing.Size(162, 21)
        Me.RowLimitComboBox.TabIndex = 4
        Me.RowLimitComboBox.Visible = False
        '
        'RowLimitLabel
        '
        Me.RowLimitLabel.AutoSize = True
        Me.RowLimitLabel.Location = New System.Drawing.Point(12, 58)
        Me.RowLimitLabel.Name = "RowLimitLabel"
        Me.RowLimitLabel.Size = New System.Drawing.Size(56, 13)
        Me.RowLimitLabel.TabIndex = 3
        Me.RowLimitLabel.Text = "Row Limit"
        Me.RowLimitLabel.Visible = False
        '
        'AllResultsRadioButton
        '
        Me.AllResultsRadioButton.AutoSize = True
        Me.AllResultsRadioButton.Location = New System.Drawing.Point(101, 31)
        Me.AllResultsRadioButton.Name = "AllResultsRadioButton"
        Me.AllResultsRadioButton.Size = New System.Drawing.Size(110, 17)
        Me.AllResultsRadioButton.TabIndex = 2
        Me.AllResultsRadioButton.Text = "All Search Results"
        Me.AllResultsRadioButton.UseVisualStyleBackColor = True
        '
        'ItemsRadioButton
        '
        Me.ItemsRadioButton.AutoSize = True
        Me.ItemsRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsRadioButton.Location = New System.Drawing.Point(101, 10)
        Me.ItemsRadioButton.Name = "ItemsRadioButton"
        Me.ItemsRadioButton.Size = New System.Drawing.Size(226, 17)
        Me.ItemsRadioButton.TabIndex = 1
        Me.ItemsRadioButton.Text = "Only Items (Primary Search Result Type)"
        Me.ItemsRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Result Sources"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.CloseButton)
        Me.Panel5.Controls.Add(Me.OKButton)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 255)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(392, 38)
        Me.Panel5.TabIndex = 5
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.KeywordQueryOption)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 219)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(392, 36)
        Me.Panel6.TabIndex = 4
        '
        'KeywordQueryOption
        '
        Me.KeywordQueryOption.AutoSize = True
        Me.KeywordQueryOption.Checked = True
        Me.KeywordQueryOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.KeywordQueryOption.Location = New System.Drawing.Point(12, 13)
        Me.KeywordQueryOption.Name = "KeywordQueryOption"
        Me.KeywordQueryOption.Size = New System.Drawing.Size(311, 17)
        Me.KeywordQueryOption.TabIndex = 0
        Me.KeywordQueryOption.Text = "Use keyword syntax  (Surround terms with quotes for Phrases)"
        Me.KeywordQueryOption.UseVisualStyleBackColor = True
        '
        'SearchOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(392, 293)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchRuleSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search Rule Configuration"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents IncludeRelevanceResultsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TrimDuplicatesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeStemmingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents SearchCurrentSiteAndItsSubsiteOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllContentIndexOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ItemsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AllResultsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents KeywordQueryOption As System.Windows.Forms.CheckBox
    Friend WithEvents RowLimitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RowLimitLabel As System.Windows.Forms.Label
End Class
End Namespace
