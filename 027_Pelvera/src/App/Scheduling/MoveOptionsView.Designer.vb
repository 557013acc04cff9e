Imports TaskWizard

Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveOptionsView

    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserCredentialPanel = New System.Windows.Forms.Panel()
        Me.MoveNo = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MoveYes = New System.Windows.Forms.RadioButton()
        Me.MoveLabel = New System.Windows.Forms.Label()
        Me.MovePanel = New System.Windows.Forms.Panel()
        Me.DeleteTheFileAlreadyExistsCheckbox = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserButton = New System.Windows.Forms.Button()
        Me.txtTargetLocation = New System.Windows.Forms.TextBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.cboFileOption = New System.Windows.Forms.ComboBox()
        Me.lblMoveOption = New System.Windows.Forms.Label()
        Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MoveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.UserCredentialPanel.SuspendLayout()
        Me.MovePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = ResourceStrings.COMMON_OPEN_DIALOG_FILTER
        Me.ExternalMetadataFileSelectorDialog.Title = ResourceStrings.COMMON_OPEN_DIALOG_FILE_TITLE
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = ResourceStrings.COMMON_DB_READER_CON_MENU
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = ResourceStrings.CSV_MENU_ITEM_NAME
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CSVToolStripMenuItem.Text = ResourceStrings.COMMON_CSV
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = ResourceStrings.EXCEL_MENU_ITEM_NAME
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ExcelToolStripMenuItem.Text = ResourceStrings.EXCEL
        '
        'UserCredentialPanel
        '
        Me.UserCredentialPanel.Controls.Add(Me.GroupBox1)
        Me.UserCredentialPanel.Controls.Add(Me.MoveNo)
        Me.UserCredentialPanel.Controls.Add(Me.Label1)
        Me.UserCredentialPanel.Controls.Add(Me.MoveYes)
        Me.UserCredentialPanel.Controls.Add(Me.MoveLabel)
        Me.UserCredentialPanel.Controls.Add(Me.MovePanel)
        Me.UserCredentialPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserCredentialPanel.Location = New System.Drawing.Point(0, 0)
        Me.UserCredentialPanel.Name = ResourceStrings.COMMON_USER_CRED_PANEL
        Me.UserCredentialPanel.Size = New System.Drawing.Size(630, 307)
        Me.UserCredentialPanel.TabIndex = 20
        '
        'MoveNo
        '
        Me.MoveNo.AutoSize = True
        Me.MoveNo.Location = New System.Drawing.Point(375, 30)
        Me.MoveNo.Name = ResourceStrings.MOVE_NO
        Me.MoveNo.Size = New System.Drawing.Size(38, 17)
        Me.MoveNo.TabIndex = 10
        Me.MoveNo.TabStop = True
        Me.MoveNo.Text = ResourceStrings.LBL_NO
        Me.MoveNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ResourceStrings.MICROSOFT_SAN_SERIF, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = ResourceStrings.LCMS_LABEL
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = ResourceStrings.LBL_TEXT_MOVE
        '
        'MoveYes
        '
        Me.MoveYes.AutoSize = True
        Me.MoveYes.Location = New System.Drawing.Point(320, 30)
        Me.MoveYes.Name = ResourceStrings.MOVE_YES
        Me.MoveYes.Size = New System.Drawing.Size(42, 17)
        Me.MoveYes.TabIndex = 8
        Me.MoveYes.TabStop = True
        Me.MoveYes.Text = ResourceStrings.LBL_YES
        Me.MoveYes.UseVisualStyleBackColor = True
        '
        'MoveLabel
        '
        Me.MoveLabel.Location = New System.Drawing.Point(3, 32)
        Me.MoveLabel.Name = ResourceStrings.MOVE_LABEL
        Me.MoveLabel.Size = New System.Drawing.Size(464, 13)
        Me.MoveLabel.TabIndex = 7
        Me.MoveLabel.Text = ResourceStrings.LBL_MOVE_AFTER
        '
        'MovePanel
        '
        Me.MovePanel.Controls.Add(Me.DeleteTheFileAlreadyExistsCheckbox)
        Me.MovePanel.Controls.Add(Me.FolderBrowserButton)
        Me.MovePanel.Controls.Add(Me.txtTargetLocation)
        Me.MovePanel.Controls.Add(Me.lblTarget)
        Me.MovePanel.Controls.Add(Me.cboFileOption)
        Me.MovePanel.Controls.Add(Me.lblMoveOption)
        Me.MovePanel.Enabled = False
        Me.MovePanel.Location = New System.Drawing.Point(-2, 55)
        Me.MovePanel.Name = ResourceStrings.MOVE_PANEL
        Me.MovePanel.Size = New System.Drawing.Size(630, 83)
        Me.MovePanel.TabIndex = 9
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(92, 61)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = ResourceStrings.DELETE_FILE_ALREADY_EXISTS
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(284, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 8
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = ResourceStrings.DELETE_FILE_AFTER
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(436, 30)
        Me.FolderBrowserButton.Name = ResourceStrings.FOLDER_BROWSER_BTN_NAME
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 6
        Me.FolderBrowserButton.Text = ResourceStrings.CMD_BTN_BROWSE
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.Location = New System.Drawing.Point(92, 32)
        Me.txtTargetLocation.Name = ResourceStrings.TARGET_LOCATION
        Me.txtTargetLocation.Size = New System.Drawing.Size(339, 21)
        Me.txtTargetLocation.TabIndex = 5
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font(ResourceStrings.MICROSOFT_SAN_SERIF, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(5, 37)
        Me.lblTarget.Name = ResourceStrings.LCMS_LABEL_TARGET
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 12
        Me.lblTarget.Text = ResourceStrings.LBL_TARGET
        '
        'cboFileOption
        '
        Me.cboFileOption.DropDownHeight = 108
        Me.cboFileOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFileOption.FormattingEnabled = True
        Me.cboFileOption.IntegralHeight = False
        Me.cboFileOption.Items.AddRange(New Object() {ResourceStrings.SOURCE_LEAVE, ResourceStrings.SOURCE_OVERWRITE, ResourceStrings.SOURCE_APPEND})
        Me.cboFileOption.Location = New System.Drawing.Point(92, 5)
        Me.cboFileOption.Name = ResourceStrings.CBO_FILE_OPTION
        Me.cboFileOption.Size = New System.Drawing.Size(339, 21)
        Me.cboFileOption.TabIndex = 4
        '
        'lblMoveOption
        '
        Me.lblMoveOption.AutoSize = True
        Me.lblMoveOption.Location = New System.Drawing.Point(5, 8)
        Me.lblMoveOption.Name = ResourceStrings.MOVE_OPTION
        Me.lblMoveOption.Size = New System.Drawing.Size(77, 13)
        Me.lblMoveOption.TabIndex = 10
        Me.lblMoveOption.Text = ResourceStrings.LBL_MOVE_OPTION
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(215, 15)
        Me.GroupBox1.Name = ResourceStrings.GROUPBOX_TWO
        Me.GroupBox1.Size = New System.Drawing.Size(416, 3)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        '
        'MoveOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.UserCredentialPanel)
        Me.Description = ResourceStrings.DESCRIPTION
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = ResourceStrings.VIEW_NAME
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = ResourceStrings.VIEW_TITLE
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.UserCredentialPanel.ResumeLayout(False)
        Me.UserCredentialPanel.PerformLayout()
        Me.MovePanel.ResumeLayout(False)
        Me.MovePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents MoveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MoveYes As System.Windows.Forms.RadioButton
    Friend WithEvents MoveLabel As System.Windows.Forms.Label
    Friend WithEvents MovePanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteTheFileAlreadyExistsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserButton As System.Windows.Forms.Button
    Friend WithEvents txtTargetLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Private WithEvents cboFileOption As System.Windows.Forms.ComboBox
    Private WithEvents lblMoveOption As System.Windows.Forms.Label
    Friend WithEvents MoveNo As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
End Namespace
