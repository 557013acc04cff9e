Imports SharePointDefinition

Namespace App.Lists
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Query_LMOff365
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ContainerLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.QueryView = New System.Windows.Forms.TreeView()
        Me.cboField = New System.Windows.Forms.ComboBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.cmdOr = New System.Windows.Forms.Button()
        Me.cmdAnd = New System.Windows.Forms.Button()
        Me.cboOperator = New System.Windows.Forms.ComboBox()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.cmbBoolean = New System.Windows.Forms.ComboBox()
        Me.dtValue = New System.Windows.Forms.DateTimePicker()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Dim lblField As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim lblOperator As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim lblValue As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Me.ContainerLayout.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblField
        '
        lblField.AutoSize = True
        lblField.Location = New System.Drawing.Point(3, 0)
        lblField.Name = ResourceStrings.fid()
        lblField.Size = New System.Drawing.Size(60, 13)
        lblField.TabIndex = 1
        lblField.Text = ResourceStrings.fsj()
        '
        'lblOperator
        '
        lblOperator.AutoSize = True
        lblOperator.Location = New System.Drawing.Point(160, 0)
        lblOperator.Name = ResourceStrings.fsk()
        lblOperator.Size = New System.Drawing.Size(48, 13)
        lblOperator.TabIndex = 2
        lblOperator.Text = ResourceStrings.frd()
        '
        'lblValue
        '
        lblValue.AutoSize = True
        lblValue.Location = New System.Drawing.Point(278, 0)
        lblValue.Name = ResourceStrings.fsl()
        lblValue.Size = New System.Drawing.Size(34, 13)
        lblValue.TabIndex = 3
        lblValue.Text = ResourceStrings.fma()
        '
        'ContainerLayout
        '
        Me.ContainerLayout.ColumnCount = 3
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ContainerLayout.Controls.Add(Me.QueryView, 0, 3)
        Me.ContainerLayout.Controls.Add(lblOperator, 1, 0)
        Me.ContainerLayout.Controls.Add(lblValue, 2, 0)
        Me.ContainerLayout.Controls.Add(Me.cboField, 0, 1)
        Me.ContainerLayout.Controls.Add(Me.ActionPanel, 2, 2)
        Me.ContainerLayout.Controls.Add(Me.cboOperator, 1, 1)
        Me.ContainerLayout.Controls.Add(lblField, 0, 0)
        Me.ContainerLayout.Controls.Add(Me.ValuePanel, 2, 1)
        Me.ContainerLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerLayout.Location = New System.Drawing.Point(0, 0)
        Me.ContainerLayout.Name = ResourceStrings.fsm()
        Me.ContainerLayout.RowCount = 4
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ContainerLayout.Size = New System.Drawing.Size(433, 233)
        Me.ContainerLayout.TabIndex = 0
        '
        'QueryView
        '
        Me.ContainerLayout.SetColumnSpan(Me.QueryView, 3)
        Me.QueryView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QueryView.HideSelection = False
        Me.QueryView.Location = New System.Drawing.Point(3, 67)
        Me.QueryView.Name = ResourceStrings.fsn()
        Me.QueryView.Size = New System.Drawing.Size(427, 163)
        Me.QueryView.TabIndex = 10
        '
        'cboField
        '
        Me.cboField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboField.FormattingEnabled = True
        Me.cboField.Location = New System.Drawing.Point(3, 16)
        Me.cboField.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.cboField.Name = ResourceStrings.fso()
        Me.cboField.Size = New System.Drawing.Size(151, 21)
        Me.cboField.TabIndex = 6
        '
        'ActionPanel
        '
        Me.ActionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionPanel.AutoSize = True
        Me.ActionPanel.Controls.Add(Me.cmdOr)
        Me.ActionPanel.Controls.Add(Me.cmdAnd)
        Me.ActionPanel.Location = New System.Drawing.Point(275, 39)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(0, 1, 3, 1)
        Me.ActionPanel.Name = ResourceStrings.fhc()
        Me.ActionPanel.Size = New System.Drawing.Size(155, 24)
        Me.ActionPanel.TabIndex = 9
        '
        'cmdOr
        '
        Me.cmdOr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOr.Location = New System.Drawing.Point(82, 1)
        Me.cmdOr.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.cmdOr.Name = ResourceStrings.fsp()
        Me.cmdOr.Size = New System.Drawing.Size(73, 23)
        Me.cmdOr.TabIndex = 9
        Me.cmdOr.Text = ResourceStrings.frp()
        Me.cmdOr.UseVisualStyleBackColor = True
        '
        'cmdAnd
        '
        Me.cmdAnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnd.Location = New System.Drawing.Point(3, 1)
        Me.cmdAnd.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.cmdAnd.Name = ResourceStrings.jwl()
        Me.cmdAnd.Size = New System.Drawing.Size(73, 23)
        Me.cmdAnd.TabIndex = 8
        Me.cmdAnd.Text = ResourceStrings.frq()
        Me.cmdAnd.UseVisualStyleBackColor = True
        '
        'cboOperator
        '
        Me.cboOperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperator.FormattingEnabled = True
        Me.cboOperator.Location = New System.Drawing.Point(160, 16)
        Me.cboOperator.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.cboOperator.Name = ResourceStrings.fsq()
        Me.cboOperator.Size = New System.Drawing.Size(112, 21)
        Me.cboOperator.TabIndex = 7
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.cmbBoolean)
        Me.ValuePanel.Controls.Add(Me.dtValue)
        Me.ValuePanel.Controls.Add(Me.txtValue)
        Me.ValuePanel.Location = New System.Drawing.Point(278, 16)
        Me.ValuePanel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.ValuePanel.Name = ResourceStrings.fsr()
        Me.ValuePanel.Size = New System.Drawing.Size(152, 21)
        Me.ValuePanel.TabIndex = 11
        '
        'cmbBoolean
        '
        Me.cmbBoolean.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbBoolean.FormattingEnabled = True
        Me.cmbBoolean.Items.AddRange(New Object() {ResourceStrings.dyn(), ResourceStrings.dyo()})
        Me.cmbBoolean.Location = New System.Drawing.Point(0, 0)
        Me.cmbBoolean.Name = ResourceStrings.fss()
        Me.cmbBoolean.Size = New System.Drawing.Size(152, 21)
        Me.cmbBoolean.TabIndex = 11
        Me.cmbBoolean.Visible = False
        '
        'dtValue
        '
        Me.dtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtValue.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtValue.Location = New System.Drawing.Point(0, 0)
        Me.dtValue.Name = ResourceStrings.fst()
        Me.dtValue.Size = New System.Drawing.Size(152, 20)
        Me.dtValue.TabIndex = 10
        Me.dtValue.Visible = False
        '
        'txtValue
        '
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtValue.Location = New System.Drawing.Point(0, 0)
        Me.txtValue.Margin = New System.Windows.Forms.Padding(0)
        Me.txtValue.Name = ResourceStrings.fsu()
        Me.txtValue.Size = New System.Drawing.Size(152, 20)
        Me.txtValue.TabIndex = 9
        '
        'Query_LMOff365
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContainerLayout)
        Me.Name = ResourceStrings.fsv()
        Me.Size = New System.Drawing.Size(433, 233)
        Me.ContainerLayout.ResumeLayout(False)
        Me.ContainerLayout.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContainerLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboOperator As System.Windows.Forms.ComboBox
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdOr As System.Windows.Forms.Button
    Friend WithEvents cmdAnd As System.Windows.Forms.Button
    Friend WithEvents QueryView As System.Windows.Forms.TreeView
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents dtValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbBoolean As System.Windows.Forms.ComboBox

End Class
End Namespace
