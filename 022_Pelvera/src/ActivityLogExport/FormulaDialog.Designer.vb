Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormulaDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormulaDialog))
        Me.ConcatenateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RTrimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LTrimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetStringToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetFolderNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormulaMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GetDateDiffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetDayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetMonthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetYearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.QuestionImage = New System.Windows.Forms.PictureBox()
        Me.lblColumnName = New System.Windows.Forms.Label()
        Me.FunctionButton = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.textEditor = New SharedControls.FormulaTextEditor()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.FormulaMenuStrip.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.QuestionImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ConcatenateToolStripMenuItem
        '
        Me.ConcatenateToolStripMenuItem.Image = CType(resources.GetObject("ConcatenateToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConcatenateToolStripMenuItem.Name = "ConcatenateToolStripMenuItem"
        Me.ConcatenateToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ConcatenateToolStripMenuItem.Tag = "Concatenate"
        Me.ConcatenateToolStripMenuItem.Text = "Concatenate"
        '
        'RightToolStripMenuItem
        '
        Me.RightToolStripMenuItem.Image = CType(resources.GetObject("RightToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RightToolStripMenuItem.Name = "RightToolStripMenuItem"
        Me.RightToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.RightToolStripMenuItem.Tag = "Right"
        Me.RightToolStripMenuItem.Text = "Right"
        '
        'LeftToolStripMenuItem
        '
        Me.LeftToolStripMenuItem.Image = CType(resources.GetObject("LeftToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LeftToolStripMenuItem.Name = "LeftToolStripMenuItem"
        Me.LeftToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.LeftToolStripMenuItem.Tag = "Left"
        Me.LeftToolStripMenuItem.Text = "Left"
        '
        'RTrimToolStripMenuItem
        '
        Me.RTrimToolStripMenuItem.Image = CType(resources.GetObject("RTrimToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RTrimToolStripMenuItem.Name = "RTrimToolStripMenuItem"
        Me.RTrimToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.RTrimToolStripMenuItem.Tag = "RTrim"
        Me.RTrimToolStripMenuItem.Text = "RTrim"
        '
        'LTrimToolStripMenuItem
        '
        Me.LTrimToolStripMenuItem.Image = CType(resources.GetObject("LTrimToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LTrimToolStripMenuItem.Name = "LTrimToolStripMenuItem"
        Me.LTrimToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.LTrimToolStripMenuItem.Tag = "LTrim"
        Me.LTrimToolStripMenuItem.Text = "LTrim"
        '
        'GetStringToolStripMenuItem
        '
        Me.GetStringToolStripMenuItem.Image = CType(resources.GetObject("GetStringToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetStringToolStripMenuItem.Name = "GetStringToolStripMenuItem"
        Me.GetStringToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetStringToolStripMenuItem.Tag = "GetString"
        Me.GetStringToolStripMenuItem.Text = "GetString"
        '
        'GetFolderNameToolStripMenuItem
        '
        Me.GetFolderNameToolStripMenuItem.Image = CType(resources.GetObject("GetFolderNameToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetFolderNameToolStripMenuItem.Name = "GetFolderNameToolStripMenuItem"
        Me.GetFolderNameToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetFolderNameToolStripMenuItem.Tag = "GetFolderName"
        Me.GetFolderNameToolStripMenuItem.Text = "GetFolderName"
        '
        'FormulaMenuStrip
        '
        Me.FormulaMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConcatenateToolStripMenuItem, Me.GetDateDiffToolStripMenuItem, Me.GetDayToolStripMenuItem, Me.GetFolderNameToolStripMenuItem, Me.GetMonthToolStripMenuItem, Me.GetStringToolStripMenuItem, Me.GetTimeToolStripMenuItem, Me.GetYearToolStripMenuItem, Me.IfToolStripMenuItem, Me.LeftToolStripMenuItem, Me.LTrimToolStripMenuItem, Me.RightToolStripMenuItem, Me.RTrimToolStripMenuItem, Me.SplitToolStripMenuItem})
        Me.FormulaMenuStrip.Name = "FormulaMenuStrip"
        Me.FormulaMenuStrip.Size = New System.Drawing.Size(158, 312)
        '
        'GetDateDiffToolStripMenuItem
        '
        Me.GetDateDiffToolStripMenuItem.Image = CType(resources.GetObject("GetDateDiffToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetDateDiffToolStripMenuItem.Name = "GetDateDiffToolStripMenuItem"
        Me.GetDateDiffToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetDateDiffToolStripMenuItem.Tag = "GetDateDiff"
        Me.GetDateDiffToolStripMenuItem.Text = "GetDateDiff"
        '
        'GetDayToolStripMenuItem
        '
        Me.GetDayToolStripMenuItem.Image = CType(resources.GetObject("GetDayToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetDayToolStripMenuItem.Name = "GetDayToolStripMenuItem"
        Me.GetDayToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetDayToolStripMenuItem.Tag = "GetDay"
        Me.GetDayToolStripMenuItem.Text = "GetDay"
        '
        'GetMonthToolStripMenuItem
        '
        Me.GetMonthToolStripMenuItem.Image = CType(resources.GetObject("GetMonthToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetMonthToolStripMenuItem.Name = "GetMonthToolStripMenuItem"
        Me.GetMonthToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetMonthToolStripMenuItem.Tag = "GetMonth"
        Me.GetMonthToolStripMenuItem.Text = "GetMonth"
        '
        'GetTimeToolStripMenuItem
        '
        Me.GetTimeToolStripMenuItem.Image = CType(resources.GetObject("GetTimeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetTimeToolStripMenuItem.Name = "GetTimeToolStripMenuItem"
        Me.GetTimeToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetTimeToolStripMenuItem.Tag = "GetTime"
        Me.GetTimeToolStripMenuItem.Text = "GetTime"
        '
        'GetYearToolStripMenuItem
        '
        Me.GetYearToolStripMenuItem.Image = CType(resources.GetObject("GetYearToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GetYearToolStripMenuItem.Name = "GetYearToolStripMenuItem"
        Me.GetYearToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.GetYearToolStripMenuItem.Tag = "GetYear"
        Me.GetYearToolStripMenuItem.Text = "GetYear"
        '
        'IfToolStripMenuItem
        '
        Me.IfToolStripMenuItem.Image = CType(resources.GetObject("IfToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IfToolStripMenuItem.Name = "IfToolStripMenuItem"
        Me.IfToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.IfToolStripMenuItem.Tag = "If"
        Me.IfToolStripMenuItem.Text = "If"
        '
        'SplitToolStripMenuItem
        '
        Me.SplitToolStripMenuItem.Image = CType(resources.GetObject("SplitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SplitToolStripMenuItem.Name = "SplitToolStripMenuItem"
        Me.SplitToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SplitToolStripMenuItem.Tag = "Split"
        Me.SplitToolStripMenuItem.Text = "Split"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.QuestionImage)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblColumnName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FunctionButton)
        Me.SplitContainer1.Panel1MinSize = 20
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(454, 174)
        Me.SplitContainer1.SplitterDistance = 35
        Me.SplitContainer1.TabIndex = 2
        '
        'QuestionImage
        '
        Me.QuestionImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.QuestionImage.Location = New System.Drawing.Point(342, 7)
        Me.QuestionImage.Name = "QuestionImage"
        Me.QuestionImage.Size = New System.Drawing.Size(23, 23)
        Me.QuestionImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.QuestionImage.TabIndex = 11
        Me.QuestionImage.TabStop = False
        '
        'lblColumnName
        '
        Me.lblColumnName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblColumnName.AutoSize = True
        Me.lblColumnName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblColumnName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColumnName.Location = New System.Drawing.Point(3, 10)
        Me.lblColumnName.Name = "lblColumnName"
        Me.lblColumnName.Size = New System.Drawing.Size(47, 14)
        Me.lblColumnName.TabIndex = 10
        Me.lblColumnName.Text = "Formula"
        '
        'FunctionButton
        '
        Me.FunctionButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FunctionButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FunctionButton.Location = New System.Drawing.Point(371, 7)
        Me.FunctionButton.Name = "FunctionButton"
        Me.FunctionButton.Size = New System.Drawing.Size(75, 23)
        Me.FunctionButton.TabIndex = 9
        Me.FunctionButton.Text = "Functions"
        Me.FunctionButton.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.textEditor)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.OKButton)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CancelButton)
        Me.SplitContainer2.Size = New System.Drawing.Size(454, 135)
        Me.SplitContainer2.SplitterDistance = 101
        Me.SplitContainer2.TabIndex = 0
        '
        'textEditor
        '
        Me.textEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.textEditor.Location = New System.Drawing.Point(0, 0)
        Me.textEditor.Name = "textEditor"
        Me.textEditor.Size = New System.Drawing.Size(454, 101)
        Me.textEditor.TabIndex = 0
        Me.textEditor.Text = "="
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.Location = New System.Drawing.Point(290, 4)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(371, 4)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'FormulaDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 174)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ColumnFormulaEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formula"
        Me.FormulaMenuStrip.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.QuestionImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConcatenateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RTrimToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LTrimToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetStringToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetFolderNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormulaMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents FunctionButton As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents GetTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetDayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetMonthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetYearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetDateDiffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblColumnName As System.Windows.Forms.Label
    Friend WithEvents textEditor As SharedControls.FormulaTextEditor
    Friend WithEvents QuestionImage As System.Windows.Forms.PictureBox
End Class
End Namespace
