Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CharacterMappingPage
    Inherits Pelvera.DocKIT.Controls.Page

    'Dialog overrides dispose to clean up the component list.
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
        Me.optDonotApply = New System.Windows.Forms.RadioButton()
        Me.optApply = New System.Windows.Forms.RadioButton()
        Me.ApplyOptionsPanel = New System.Windows.Forms.Panel()
        Me.cboFolderOptions = New System.Windows.Forms.ComboBox()
        Me.lblFolderOptions = New System.Windows.Forms.Label()
        Me.cboFileOptions = New System.Windows.Forms.ComboBox()
        Me.lblFileOptions = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MaxFolderNameLengthTextBox = New System.Windows.Forms.TextBox()
        Me.MaxFolderNameLengthCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MaxFileNameLengthTextBox = New System.Windows.Forms.TextBox()
        Me.MaxFileNameLengthCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ApplyOptionsPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optDonotApply
        '
        Me.optDonotApply.AutoSize = True
        Me.optDonotApply.Checked = True
        Me.optDonotApply.Location = New System.Drawing.Point(3, 3)
        Me.optDonotApply.Name = Global.My.Resources.Dialogs.ctc
        Me.optDonotApply.Size = New System.Drawing.Size(144, 17)
        Me.optDonotApply.TabIndex = 0
        Me.optDonotApply.TabStop = True
        Me.optDonotApply.Text = Global.My.Resources.Dialogs.ctd
        Me.optDonotApply.UseVisualStyleBackColor = True
        '
        'optApply
        '
        Me.optApply.AutoSize = True
        Me.optApply.Location = New System.Drawing.Point(3, 26)
        Me.optApply.Name = Global.My.Resources.Dialogs.cte
        Me.optApply.Size = New System.Drawing.Size(170, 17)
        Me.optApply.TabIndex = 1
        Me.optApply.Text = Global.My.Resources.Dialogs.ctf
        Me.optApply.UseVisualStyleBackColor = True
        '
        'ApplyOptionsPanel
        '
        Me.ApplyOptionsPanel.Controls.Add(Me.cboFolderOptions)
        Me.ApplyOptionsPanel.Controls.Add(Me.lblFolderOptions)
        Me.ApplyOptionsPanel.Controls.Add(Me.cboFileOptions)
        Me.ApplyOptionsPanel.Controls.Add(Me.lblFileOptions)
        Me.ApplyOptionsPanel.Enabled = False
        Me.ApplyOptionsPanel.Location = New System.Drawing.Point(35, 51)
        Me.ApplyOptionsPanel.Name = Global.My.Resources.Dialogs.ctg
        Me.ApplyOptionsPanel.Size = New System.Drawing.Size(306, 58)
        Me.ApplyOptionsPanel.TabIndex = 2
        '
        'cboFolderOptions
        '
        Me.cboFolderOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFolderOptions.FormattingEnabled = True
        Me.cboFolderOptions.Location = New System.Drawing.Point(156, 2)
        Me.cboFolderOptions.Name = Global.My.Resources.Dialogs.cix
        Me.cboFolderOptions.Size = New System.Drawing.Size(121, 21)
        Me.cboFolderOptions.TabIndex = 1
        '
        'lblFolderOptions
        '
        Me.lblFolderOptions.AutoSize = True
        Me.lblFolderOptions.Location = New System.Drawing.Point(3, 5)
        Me.lblFolderOptions.Name = Global.My.Resources.Dialogs.cth
        Me.lblFolderOptions.Size = New System.Drawing.Size(147, 13)
        Me.lblFolderOptions.TabIndex = 0
        Me.lblFolderOptions.Text = Global.My.Resources.Dialogs.cti
        '
        'cboFileOptions
        '
        Me.cboFileOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOptions.FormattingEnabled = True
        Me.cboFileOptions.Location = New System.Drawing.Point(156, 29)
        Me.cboFileOptions.Name = Global.My.Resources.Dialogs.ciw
        Me.cboFileOptions.Size = New System.Drawing.Size(121, 21)
        Me.cboFileOptions.TabIndex = 3
        '
        'lblFileOptions
        '
        Me.lblFileOptions.AutoSize = True
        Me.lblFileOptions.Location = New System.Drawing.Point(3, 29)
        Me.lblFileOptions.Name = Global.My.Resources.Dialogs.ctj
        Me.lblFileOptions.Size = New System.Drawing.Size(136, 13)
        Me.lblFileOptions.TabIndex = 2
        Me.lblFileOptions.Text = Global.My.Resources.Dialogs.ctk
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.MaxFolderNameLengthTextBox)
        Me.GroupBox1.Controls.Add(Me.MaxFolderNameLengthCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.MaxFileNameLengthTextBox)
        Me.GroupBox1.Controls.Add(Me.MaxFileNameLengthCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 122)
        Me.GroupBox1.Name = Global.My.Resources.Dialogs.ћ
        Me.GroupBox1.Size = New System.Drawing.Size(417, 77)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = Global.My.Resources.Dialogs.ctl
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(328, 23)
        Me.Label2.Name = Global.My.Resources.Dialogs.ni
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = Global.My.Resources.Dialogs.ctm
        '
        'MaxFolderNameLengthTextBox
        '
        Me.MaxFolderNameLengthTextBox.Enabled = False
        Me.MaxFolderNameLengthTextBox.Location = New System.Drawing.Point(247, 20)
        Me.MaxFolderNameLengthTextBox.Name = Global.My.Resources.Dialogs.ctn
        Me.MaxFolderNameLengthTextBox.Size = New System.Drawing.Size(75, 21)
        Me.MaxFolderNameLengthTextBox.TabIndex = 1
        Me.MaxFolderNameLengthTextBox.Text = Global.My.Resources.Dialogs.cio
        '
        'MaxFolderNameLengthCheckBox
        '
        Me.MaxFolderNameLengthCheckBox.AutoSize = True
        Me.MaxFolderNameLengthCheckBox.Location = New System.Drawing.Point(38, 20)
        Me.MaxFolderNameLengthCheckBox.Name = Global.My.Resources.Dialogs.cto
        Me.MaxFolderNameLengthCheckBox.Size = New System.Drawing.Size(205, 17)
        Me.MaxFolderNameLengthCheckBox.TabIndex = 0
        Me.MaxFolderNameLengthCheckBox.Text = Global.My.Resources.Dialogs.ctp
        Me.MaxFolderNameLengthCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(328, 48)
        Me.Label1.Name = Global.My.Resources.Dialogs.ң
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = Global.My.Resources.Dialogs.ctm
        '
        'MaxFileNameLengthTextBox
        '
        Me.MaxFileNameLengthTextBox.Enabled = False
        Me.MaxFileNameLengthTextBox.Location = New System.Drawing.Point(247, 45)
        Me.MaxFileNameLengthTextBox.Name = Global.My.Resources.Dialogs.ctq
        Me.MaxFileNameLengthTextBox.Size = New System.Drawing.Size(75, 21)
        Me.MaxFileNameLengthTextBox.TabIndex = 4
        Me.MaxFileNameLengthTextBox.Text = Global.My.Resources.Dialogs.cio
        '
        'MaxFileNameLengthCheckBox
        '
        Me.MaxFileNameLengthCheckBox.AutoSize = True
        Me.MaxFileNameLengthCheckBox.Location = New System.Drawing.Point(38, 45)
        Me.MaxFileNameLengthCheckBox.Name = Global.My.Resources.Dialogs.ctr
        Me.MaxFileNameLengthCheckBox.Size = New System.Drawing.Size(192, 17)
        Me.MaxFileNameLengthCheckBox.TabIndex = 3
        Me.MaxFileNameLengthCheckBox.Text = Global.My.Resources.Dialogs.cts
        Me.MaxFileNameLengthCheckBox.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(347, 51)
        Me.Label3.Name = Global.My.Resources.Dialogs.nk
        Me.Label3.Size = New System.Drawing.Size(219, 58)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = Global.My.Resources.Dialogs.ctt
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(343, 43)
        Me.NavigatorSeperatorGroupBox.Name = Global.My.Resources.Dialogs.bjq
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(2, 67)
        Me.NavigatorSeperatorGroupBox.TabIndex = 5
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'CharacterMappingPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.optApply)
        Me.Controls.Add(Me.ApplyOptionsPanel)
        Me.Controls.Add(Me.optDonotApply)
        Me.Description = Global.My.Resources.Dialogs.ctu
        Me.Name = Global.My.Resources.Dialogs.ªџ
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = Global.My.Resources.Dialogs.ctv
        Me.ApplyOptionsPanel.ResumeLayout(False)
        Me.ApplyOptionsPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optDonotApply As System.Windows.Forms.RadioButton
    Friend WithEvents optApply As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents cboFolderOptions As System.Windows.Forms.ComboBox
    Friend WithEvents lblFolderOptions As System.Windows.Forms.Label
    Friend WithEvents cboFileOptions As System.Windows.Forms.ComboBox
    Friend WithEvents lblFileOptions As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MaxFolderNameLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxFolderNameLengthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MaxFileNameLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxFileNameLengthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox

End Class
End Namespace
