Namespace Pelvera.SharePoint.Remoting.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SPQueryControl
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
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Me.ContainerLayout = New System.Windows.Forms.TableLayoutPanel
        Me.QueryView = New System.Windows.Forms.TreeView
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.cmdOr = New System.Windows.Forms.Button
        Me.cmdAnd = New System.Windows.Forms.Button
        Me.cboOperator = New System.Windows.Forms.ComboBox
        Me.ValuePanel = New System.Windows.Forms.Panel
        Me.cmbBoolean = New System.Windows.Forms.ComboBox
        Me.dtValue = New System.Windows.Forms.DateTimePicker
        Me.txtValue = New System.Windows.Forms.TextBox
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Me.ContainerLayout.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(3, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(60, 13)
        Label1.TabIndex = 1
        Label1.Text = "Field Name"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(160, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(48, 13)
        Label2.TabIndex = 2
        Label2.Text = "Operator"
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(278, 0)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(34, 13)
        Label3.TabIndex = 3
        Label3.Text = "Value"
        '
        'ContainerLayout
        '
        Me.ContainerLayout.ColumnCount = 3
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ContainerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ContainerLayout.Controls.Add(Me.QueryView, 0, 3)
        Me.ContainerLayout.Controls.Add(Label2, 1, 0)
        Me.ContainerLayout.Controls.Add(Label3, 2, 0)
        Me.ContainerLayout.Controls.Add(Me.cboField, 0, 1)
        Me.ContainerLayout.Controls.Add(Me.ActionPanel, 2, 2)
        Me.ContainerLayout.Controls.Add(Me.cboOperator, 1, 1)
        Me.ContainerLayout.Controls.Add(Label1, 0, 0)
        Me.ContainerLayout.Controls.Add(Me.ValuePanel, 2, 1)
        Me.ContainerLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerLayout.Location = New System.Drawing.Point(0, 0)
        Me.ContainerLayout.Name = "ContainerLayout"
        Me.ContainerLayout.RowCount = 4
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ContainerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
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
        Me.QueryView.Name = "QueryView"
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
        Me.cboField.Name = "cboField"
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
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(155, 24)
        Me.ActionPanel.TabIndex = 9
        '
        'cmdOr
        '
        Me.cmdOr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOr.Location = New System.Drawing.Point(82, 1)
        Me.cmdOr.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.cmdOr.Name = "cmdOr"
        Me.cmdOr.Size = New System.Drawing.Size(73, 23)
        Me.cmdOr.TabIndex = 9
        Me.cmdOr.Text = "Or"
        Me.cmdOr.UseVisualStyleBackColor = True
        '
        'cmdAnd
        '
        Me.cmdAnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnd.Location = New System.Drawing.Point(3, 1)
        Me.cmdAnd.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.cmdAnd.Name = "cmdAnd"
        Me.cmdAnd.Size = New System.Drawing.Size(73, 23)
        Me.cmdAnd.TabIndex = 8
        Me.cmdAnd.Text = "And"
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
        Me.cboOperator.Name = "cboOperator"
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
        Me.ValuePanel.Name = "ValuePanel"
        Me.ValuePanel.Size = New System.Drawing.Size(152, 21)
        Me.ValuePanel.TabIndex = 11
        '
        'cmbBoolean
        '
        Me.cmbBoolean.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbBoolean.FormattingEnabled = True
        Me.cmbBoolean.Items.AddRange(New Object() {"True", "False"})
        Me.cmbBoolean.Location = New System.Drawing.Point(0, 0)
        Me.cmbBoolean.Name = "cmbBoolean"
        Me.cmbBoolean.Size = New System.Drawing.Size(152, 21)
        Me.cmbBoolean.TabIndex = 11
        Me.cmbBoolean.Visible = False
        '
        'dtValue
        '
        Me.dtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtValue.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtValue.Location = New System.Drawing.Point(0, 0)
        Me.dtValue.Name = "dtValue"
        Me.dtValue.Size = New System.Drawing.Size(152, 20)
        Me.dtValue.TabIndex = 10
        Me.dtValue.Visible = False
        '
        'txtValue
        '
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtValue.Location = New System.Drawing.Point(0, 0)
        Me.txtValue.Margin = New System.Windows.Forms.Padding(0)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(152, 20)
        Me.txtValue.TabIndex = 9
        '
        'SPQueryControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContainerLayout)
        Me.Name = "SPQueryControl"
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
