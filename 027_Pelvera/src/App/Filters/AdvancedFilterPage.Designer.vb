Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AdvancedFilterPage
    Inherits WizardFramework.WizardPageBase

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedFilterPage))
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DontApplyRadioButton = New System.Windows.Forms.RadioButton
        Me.ApplyRadioButton = New System.Windows.Forms.RadioButton
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.RulesPanel = New System.Windows.Forms.Panel
        Me.FolderRuleListBox = New System.Windows.Forms.ListBox
        Me.FileRuleListBox = New System.Windows.Forms.ListBox
        Me.FolderCondition = New System.Windows.Forms.Button
        Me.FileCondition = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.RulesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "Update.ico")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "ReplaceIfEntryExceedsMaximumAccess.ico")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "ReplaceIfEntryHasFewerAccessibility.ico")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "NumericFolderFilters.ico")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "NumericFileFilters.ico")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "PropertyFilters.ico")
        '
        'DontApplyRadioButton
        '
        Me.DontApplyRadioButton.AutoSize = True
        Me.DontApplyRadioButton.Checked = True
        Me.DontApplyRadioButton.Location = New System.Drawing.Point(7, 0)
        Me.DontApplyRadioButton.Name = "DontApplyRadioButton"
        Me.DontApplyRadioButton.Size = New System.Drawing.Size(191, 17)
        Me.DontApplyRadioButton.TabIndex = 0
        Me.DontApplyRadioButton.TabStop = True
        Me.DontApplyRadioButton.Text = "Don't Apply Conflict Resolution Rules"
        Me.DontApplyRadioButton.UseVisualStyleBackColor = True
        '
        'ApplyRadioButton
        '
        Me.ApplyRadioButton.AutoSize = True
        Me.ApplyRadioButton.Location = New System.Drawing.Point(235, 0)
        Me.ApplyRadioButton.Name = "ApplyRadioButton"
        Me.ApplyRadioButton.Size = New System.Drawing.Size(200, 17)
        Me.ApplyRadioButton.TabIndex = 1
        Me.ApplyRadioButton.Text = "Apply Conflict Resolution Rules"
        Me.ApplyRadioButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(5, 2)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(633, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 56
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'RulesPanel
        '
        Me.RulesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesPanel.Controls.Add(Me.FolderRuleListBox)
        Me.RulesPanel.Controls.Add(Me.FileRuleListBox)
        Me.RulesPanel.Controls.Add(Me.FolderCondition)
        Me.RulesPanel.Controls.Add(Me.FileCondition)
        Me.RulesPanel.Controls.Add(Me.Label2)
        Me.RulesPanel.Controls.Add(Me.Label1)
        Me.RulesPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.RulesPanel.Location = New System.Drawing.Point(0, 23)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(642, 320)
        Me.RulesPanel.TabIndex = 2
        '
        'FolderRuleListBox
        '
        Me.FolderRuleListBox.FormattingEnabled = True
        Me.FolderRuleListBox.Location = New System.Drawing.Point(7, 34)
        Me.FolderRuleListBox.Name = "FolderRuleListBox"
        Me.FolderRuleListBox.Size = New System.Drawing.Size(306, 251)
        Me.FolderRuleListBox.TabIndex = 64
        '
        'FileRuleListBox
        '
        Me.FileRuleListBox.FormattingEnabled = True
        Me.FileRuleListBox.Location = New System.Drawing.Point(319, 34)
        Me.FileRuleListBox.Name = "FileRuleListBox"
        Me.FileRuleListBox.Size = New System.Drawing.Size(306, 251)
        Me.FileRuleListBox.TabIndex = 63
        '
        'FolderCondition
        '
        Me.FolderCondition.Location = New System.Drawing.Point(7, 291)
        Me.FolderCondition.Name = "FolderCondition"
        Me.FolderCondition.Size = New System.Drawing.Size(123, 26)
        Me.FolderCondition.TabIndex = 62
        Me.FolderCondition.Text = "Add Folder Rule"
        Me.FolderCondition.UseVisualStyleBackColor = True
        '
        'FileCondition
        '
        Me.FileCondition.Location = New System.Drawing.Point(492, 291)
        Me.FileCondition.Name = "FileCondition"
        Me.FileCondition.Size = New System.Drawing.Size(133, 26)
        Me.FileCondition.TabIndex = 61
        Me.FileCondition.Text = "Add File Rule"
        Me.FileCondition.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 13)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "Conflict Rules At Folder :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(316, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Conflict Rules At Files :"
        '
        'AdvancedFilterPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RulesPanel)
        Me.Controls.Add(Me.DontApplyRadioButton)
        Me.Controls.Add(Me.ApplyRadioButton)
        Me.HeaderFormat = "Header1"
        Me.IsOptionalPage = True
        Me.Name = "ConflictWhileImportingLib"
        Me.Size = New System.Drawing.Size(643, 346)
        Me.Title = "Conflict Resolution"
        Me.RulesPanel.ResumeLayout(False)
        Me.RulesPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents DontApplyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderCondition As System.Windows.Forms.Button
    Friend WithEvents FileCondition As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FolderRuleListBox As System.Windows.Forms.ListBox
    Friend WithEvents FileRuleListBox As System.Windows.Forms.ListBox
End Class
End Namespace
