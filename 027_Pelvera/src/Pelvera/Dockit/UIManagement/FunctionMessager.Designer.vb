Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FunctionMessager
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
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.SuggestionPanel = New System.Windows.Forms.Panel
        Me.DetailsButton = New System.Windows.Forms.Button
        Me.FunctionShower = New System.Windows.Forms.ComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.HelpPanel = New System.Windows.Forms.TableLayoutPanel
        Me.tabSyntax = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.syntaxContentPanel = New System.Windows.Forms.Panel
        Me.lblFourValue = New System.Windows.Forms.Label
        Me.lblThreeValue = New System.Windows.Forms.Label
        Me.lblFour = New System.Windows.Forms.Label
        Me.lblThree = New System.Windows.Forms.Label
        Me.lblTwoValue = New System.Windows.Forms.Label
        Me.lblOneValue = New System.Windows.Forms.Label
        Me.lblTwo = New System.Windows.Forms.Label
        Me.lblOne = New System.Windows.Forms.Label
        Me.lblFormula = New System.Windows.Forms.Label
        Me.tabDescription = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.descriptionContentPanel = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.tabExample = New System.Windows.Forms.TabControl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.exampleContentPanel = New System.Windows.Forms.Panel
        Me.lblResult = New System.Windows.Forms.Label
        Me.lblResultValue = New System.Windows.Forms.Label
        Me.lblExample = New System.Windows.Forms.Label
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuggestionPanel.SuspendLayout()
        Me.HelpPanel.SuspendLayout()
        Me.tabSyntax.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.syntaxContentPanel.SuspendLayout()
        Me.tabDescription.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.descriptionContentPanel.SuspendLayout()
        Me.tabExample.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.exampleContentPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.SuggestionPanel)
        Me.FlowLayoutPanel1.Controls.Add(Me.HelpPanel)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(443, 386)
        Me.FlowLayoutPanel1.TabIndex = 8
        '
        'SuggestionPanel
        '
        Me.SuggestionPanel.Controls.Add(Me.DetailsButton)
        Me.SuggestionPanel.Controls.Add(Me.FunctionShower)
        Me.SuggestionPanel.Controls.Add(Me.lblSelect)
        Me.SuggestionPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SuggestionPanel.Location = New System.Drawing.Point(3, 3)
        Me.SuggestionPanel.Name = "SuggestionPanel"
        Me.SuggestionPanel.Size = New System.Drawing.Size(437, 37)
        Me.SuggestionPanel.TabIndex = 0
        '
        'DetailsButton
        '
        Me.DetailsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.DetailsButton.Image = My.Resources.Resources.Go1
        Me.DetailsButton.Location = New System.Drawing.Point(399, 9)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(31, 21)
        Me.DetailsButton.TabIndex = 5
        Me.DetailsButton.UseVisualStyleBackColor = True
        '
        'FunctionShower
        '
        Me.FunctionShower.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FunctionShower.FormattingEnabled = True
        Me.FunctionShower.Location = New System.Drawing.Point(178, 9)
        Me.FunctionShower.Name = "FunctionShower"
        Me.FunctionShower.Size = New System.Drawing.Size(215, 21)
        Me.FunctionShower.TabIndex = 5
        '
        'lblSelect
        '
        Me.lblSelect.Location = New System.Drawing.Point(9, 6)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(163, 31)
        Me.lblSelect.TabIndex = 0
        Me.lblSelect.Text = "Search formula name from the list"
        '
        'HelpPanel
        '
        Me.HelpPanel.BackColor = System.Drawing.SystemColors.Control
        Me.HelpPanel.ColumnCount = 1
        Me.HelpPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HelpPanel.Controls.Add(Me.tabSyntax, 0, 0)
        Me.HelpPanel.Controls.Add(Me.tabDescription, 0, 1)
        Me.HelpPanel.Controls.Add(Me.tabExample, 0, 2)
        Me.HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.HelpPanel.Location = New System.Drawing.Point(3, 46)
        Me.HelpPanel.Name = "HelpPanel"
        Me.HelpPanel.RowCount = 3
        Me.HelpPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.HelpPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.HelpPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.HelpPanel.Size = New System.Drawing.Size(437, 337)
        Me.HelpPanel.TabIndex = 9
        Me.HelpPanel.Visible = False
        '
        'tabSyntax
        '
        Me.tabSyntax.Controls.Add(Me.TabPage1)
        Me.tabSyntax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSyntax.ItemSize = New System.Drawing.Size(70, 20)
        Me.tabSyntax.Location = New System.Drawing.Point(3, 3)
        Me.tabSyntax.Name = "tabSyntax"
        Me.tabSyntax.SelectedIndex = 0
        Me.tabSyntax.Size = New System.Drawing.Size(431, 150)
        Me.tabSyntax.TabIndex = 0
        Me.tabSyntax.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.syntaxContentPanel)
        Me.TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage1.Size = New System.Drawing.Size(423, 122)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "SYNTAX"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'syntaxContentPanel
        '
        Me.syntaxContentPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.syntaxContentPanel.BackColor = System.Drawing.SystemColors.Control
        Me.syntaxContentPanel.Controls.Add(Me.lblFourValue)
        Me.syntaxContentPanel.Controls.Add(Me.lblThreeValue)
        Me.syntaxContentPanel.Controls.Add(Me.lblFour)
        Me.syntaxContentPanel.Controls.Add(Me.lblThree)
        Me.syntaxContentPanel.Controls.Add(Me.lblTwoValue)
        Me.syntaxContentPanel.Controls.Add(Me.lblOneValue)
        Me.syntaxContentPanel.Controls.Add(Me.lblTwo)
        Me.syntaxContentPanel.Controls.Add(Me.lblOne)
        Me.syntaxContentPanel.Controls.Add(Me.lblFormula)
        Me.syntaxContentPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.syntaxContentPanel.Location = New System.Drawing.Point(6, 6)
        Me.syntaxContentPanel.Name = "syntaxContentPanel"
        Me.syntaxContentPanel.Size = New System.Drawing.Size(411, 109)
        Me.syntaxContentPanel.TabIndex = 0
        '
        'lblFourValue
        '
        Me.lblFourValue.AutoSize = True
        Me.lblFourValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFourValue.Location = New System.Drawing.Point(168, 82)
        Me.lblFourValue.Name = "lblFourValue"
        Me.lblFourValue.Size = New System.Drawing.Size(38, 13)
        Me.lblFourValue.TabIndex = 8
        Me.lblFourValue.Text = "Label5"
        Me.lblFourValue.Visible = False
        '
        'lblThreeValue
        '
        Me.lblThreeValue.AutoSize = True
        Me.lblThreeValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThreeValue.Location = New System.Drawing.Point(168, 64)
        Me.lblThreeValue.Name = "lblThreeValue"
        Me.lblThreeValue.Size = New System.Drawing.Size(38, 13)
        Me.lblThreeValue.TabIndex = 7
        Me.lblThreeValue.Text = "Label4"
        Me.lblThreeValue.Visible = False
        '
        'lblFour
        '
        Me.lblFour.AutoSize = True
        Me.lblFour.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFour.Location = New System.Drawing.Point(6, 82)
        Me.lblFour.Name = "lblFour"
        Me.lblFour.Size = New System.Drawing.Size(44, 13)
        Me.lblFour.TabIndex = 6
        Me.lblFour.Text = "Label4"
        Me.lblFour.Visible = False
        '
        'lblThree
        '
        Me.lblThree.AutoSize = True
        Me.lblThree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThree.Location = New System.Drawing.Point(6, 64)
        Me.lblThree.Name = "lblThree"
        Me.lblThree.Size = New System.Drawing.Size(88, 13)
        Me.lblThree.TabIndex = 5
        Me.lblThree.Text = "Other Paramters"
        Me.lblThree.Visible = False
        '
        'lblTwoValue
        '
        Me.lblTwoValue.AutoSize = True
        Me.lblTwoValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTwoValue.Location = New System.Drawing.Point(168, 48)
        Me.lblTwoValue.Name = "lblTwoValue"
        Me.lblTwoValue.Size = New System.Drawing.Size(38, 13)
        Me.lblTwoValue.TabIndex = 4
        Me.lblTwoValue.Text = "Label2"
        Me.lblTwoValue.Visible = False
        '
        'lblOneValue
        '
        Me.lblOneValue.AutoSize = True
        Me.lblOneValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOneValue.Location = New System.Drawing.Point(168, 31)
        Me.lblOneValue.Name = "lblOneValue"
        Me.lblOneValue.Size = New System.Drawing.Size(38, 13)
        Me.lblOneValue.TabIndex = 3
        Me.lblOneValue.Text = "Label1"
        Me.lblOneValue.Visible = False
        '
        'lblTwo
        '
        Me.lblTwo.AutoSize = True
        Me.lblTwo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTwo.Location = New System.Drawing.Point(7, 48)
        Me.lblTwo.Name = "lblTwo"
        Me.lblTwo.Size = New System.Drawing.Size(40, 13)
        Me.lblTwo.TabIndex = 2
        Me.lblTwo.Text = "label2"
        Me.lblTwo.Visible = False
        '
        'lblOne
        '
        Me.lblOne.AutoSize = True
        Me.lblOne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOne.Location = New System.Drawing.Point(7, 31)
        Me.lblOne.Name = "lblOne"
        Me.lblOne.Size = New System.Drawing.Size(68, 13)
        Me.lblOne.TabIndex = 1
        Me.lblOne.Text = "STARTDATE:"
        Me.lblOne.Visible = False
        '
        'lblFormula
        '
        Me.lblFormula.AutoSize = True
        Me.lblFormula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormula.Location = New System.Drawing.Point(7, 9)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(55, 13)
        Me.lblFormula.TabIndex = 0
        Me.lblFormula.Text = "lblFormula"
        '
        'tabDescription
        '
        Me.tabDescription.Controls.Add(Me.TabPage3)
        Me.tabDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabDescription.ItemSize = New System.Drawing.Size(80, 20)
        Me.tabDescription.Location = New System.Drawing.Point(3, 159)
        Me.tabDescription.Name = "tabDescription"
        Me.tabDescription.SelectedIndex = 0
        Me.tabDescription.Size = New System.Drawing.Size(431, 75)
        Me.tabDescription.TabIndex = 1
        Me.tabDescription.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.descriptionContentPanel)
        Me.TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage3.Size = New System.Drawing.Size(423, 47)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "DESCRIPTION"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'descriptionContentPanel
        '
        Me.descriptionContentPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.descriptionContentPanel.BackColor = System.Drawing.SystemColors.Control
        Me.descriptionContentPanel.Controls.Add(Me.lblDescription)
        Me.descriptionContentPanel.Location = New System.Drawing.Point(6, 6)
        Me.descriptionContentPanel.Name = "descriptionContentPanel"
        Me.descriptionContentPanel.Size = New System.Drawing.Size(411, 35)
        Me.descriptionContentPanel.TabIndex = 0
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(7, 10)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(70, 13)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "lblDescription"
        '
        'tabExample
        '
        Me.tabExample.Controls.Add(Me.TabPage5)
        Me.tabExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabExample.ItemSize = New System.Drawing.Size(70, 20)
        Me.tabExample.Location = New System.Drawing.Point(3, 240)
        Me.tabExample.Name = "tabExample"
        Me.tabExample.SelectedIndex = 0
        Me.tabExample.Size = New System.Drawing.Size(431, 91)
        Me.tabExample.TabIndex = 2
        Me.tabExample.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.exampleContentPanel)
        Me.TabPage5.Location = New System.Drawing.Point(4, 24)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(10)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(10)
        Me.TabPage5.Size = New System.Drawing.Size(423, 63)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "EXAMPLE"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'exampleContentPanel
        '
        Me.exampleContentPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.exampleContentPanel.BackColor = System.Drawing.SystemColors.Control
        Me.exampleContentPanel.Controls.Add(Me.lblResult)
        Me.exampleContentPanel.Controls.Add(Me.lblResultValue)
        Me.exampleContentPanel.Controls.Add(Me.lblExample)
        Me.exampleContentPanel.Location = New System.Drawing.Point(6, 6)
        Me.exampleContentPanel.Name = "exampleContentPanel"
        Me.exampleContentPanel.Size = New System.Drawing.Size(411, 51)
        Me.exampleContentPanel.TabIndex = 0
        '
        'lblResult
        '
        Me.lblResult.AutoSize = True
        Me.lblResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResult.Location = New System.Drawing.Point(7, 32)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(46, 13)
        Me.lblResult.TabIndex = 2
        Me.lblResult.Text = "Result:"
        '
        'lblResultValue
        '
        Me.lblResultValue.AutoSize = True
        Me.lblResultValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResultValue.Location = New System.Drawing.Point(59, 32)
        Me.lblResultValue.Name = "lblResultValue"
        Me.lblResultValue.Size = New System.Drawing.Size(47, 13)
        Me.lblResultValue.TabIndex = 1
        Me.lblResultValue.Text = "lblResult"
        '
        'lblExample
        '
        Me.lblExample.AutoSize = True
        Me.lblExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExample.Location = New System.Drawing.Point(7, 10)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(57, 13)
        Me.lblExample.TabIndex = 0
        Me.lblExample.Text = "lblExample"
        '
        'FunctionMessager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(443, 386)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FunctionMessager"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pelvera DocKit - Formula Details"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.SuggestionPanel.ResumeLayout(False)
        Me.HelpPanel.ResumeLayout(False)
        Me.tabSyntax.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.syntaxContentPanel.ResumeLayout(False)
        Me.syntaxContentPanel.PerformLayout()
        Me.tabDescription.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.descriptionContentPanel.ResumeLayout(False)
        Me.descriptionContentPanel.PerformLayout()
        Me.tabExample.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.exampleContentPanel.ResumeLayout(False)
        Me.exampleContentPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SuggestionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
    Friend WithEvents FunctionShower As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents HelpPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tabSyntax As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents syntaxContentPanel As System.Windows.Forms.Panel
    Friend WithEvents lblFourValue As System.Windows.Forms.Label
    Friend WithEvents lblThreeValue As System.Windows.Forms.Label
    Friend WithEvents lblFour As System.Windows.Forms.Label
    Friend WithEvents lblThree As System.Windows.Forms.Label
    Friend WithEvents lblTwoValue As System.Windows.Forms.Label
    Friend WithEvents lblOneValue As System.Windows.Forms.Label
    Friend WithEvents lblTwo As System.Windows.Forms.Label
    Friend WithEvents lblOne As System.Windows.Forms.Label
    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents tabDescription As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents descriptionContentPanel As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents tabExample As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents exampleContentPanel As System.Windows.Forms.Panel
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents lblResultValue As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label

End Class
End Namespace
