Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PostMigrationSettingsPage
    Inherits Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserCredentialPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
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
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.UserCredentialPanel.SuspendLayout()
        Me.MovePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = Global.My.Resources.Dialogs.CSSUploader
        Me.ExternalMetadataFileSelectorDialog.Title = Global.My.Resources.Dialogs.CSSToUpload
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = Global.My.Resources.Dialogs.ImportCustomProfileImportSourceLoactionSettingsDialog
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = Global.My.Resources.Dialogs.ExcelUnicodeTextTypeName
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CSVToolStripMenuItem.Text = Global.My.Resources.Dialogs.CSV
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = Global.My.Resources.Dialogs.ManageCustomProfileImportSourceLoactionSettingsDialog
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ExcelToolStripMenuItem.Text = Global.My.Resources.Dialogs.Excel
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
        Me.UserCredentialPanel.Name = Global.My.Resources.Dialogs.ОбСтраницаПодключения
        Me.UserCredentialPanel.Size = New System.Drawing.Size(630, 307)
        Me.UserCredentialPanel.TabIndex = 20
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(215, 15)
        Me.GroupBox1.Name = Global.My.Resources.Dialogs.GenericSource
        Me.GroupBox1.Size = New System.Drawing.Size(416, 3)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        '
        'MoveNo
        '
        Me.MoveNo.AutoSize = True
        Me.MoveNo.Location = New System.Drawing.Point(405, 30)
        Me.MoveNo.Name = Global.My.Resources.Dialogs.LibraryOutlookDropDown
        Me.MoveNo.Size = New System.Drawing.Size(39, 17)
        Me.MoveNo.TabIndex = 10
        Me.MoveNo.TabStop = True
        Me.MoveNo.Text = Global.My.Resources.Dialogs.No
        Me.MoveNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(Global.My.Resources.Dialogs.MSSans, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = Global.My.Resources.Dialogs.DescriptionLabel
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = Global.My.Resources.Dialogs.AutomaticFileLocation
        '
        'MoveYes
        '
        Me.MoveYes.AutoSize = True
        Me.MoveYes.Location = New System.Drawing.Point(351, 30)
        Me.MoveYes.Name = Global.My.Resources.Dialogs.LibraryDocItlDropDown
        Me.MoveYes.Size = New System.Drawing.Size(43, 17)
        Me.MoveYes.TabIndex = 8
        Me.MoveYes.TabStop = True
        Me.MoveYes.Text = Global.My.Resources.Dialogs.Yes
        Me.MoveYes.UseVisualStyleBackColor = True
        '
        'MoveLabel
        '
        Me.MoveLabel.Location = New System.Drawing.Point(3, 32)
        Me.MoveLabel.Name = Global.My.Resources.Dialogs.ManageCustomImportFileImportSourceDialog
        Me.MoveLabel.Size = New System.Drawing.Size(464, 13)
        Me.MoveLabel.TabIndex = 7
        Me.MoveLabel.Text = Global.My.Resources.Dialogs.MoveMigrateFileLabel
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
        Me.MovePanel.Name = Global.My.Resources.Dialogs.nextPanel
        Me.MovePanel.Size = New System.Drawing.Size(630, 83)
        Me.MovePanel.TabIndex = 9
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(92, 61)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = Global.My.Resources.Dialogs.AllowtoDeleteTheFileAlreadyExists
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(272, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 8
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = Global.My.Resources.Dialogs.TimeStampFolder
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(436, 30)
        Me.FolderBrowserButton.Name = Global.My.Resources.Dialogs.NewItemCreationDialogImageBrowse
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 6
        Me.FolderBrowserButton.Text = Global.My.Resources.Dialogs.Ellipses
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtTargetLocation.Location = New System.Drawing.Point(92, 32)
        Me.txtTargetLocation.Name = Global.My.Resources.Dialogs.CustomImportSourceSettingsTargetLocation
        Me.txtTargetLocation.ReadOnly = True
        Me.txtTargetLocation.Size = New System.Drawing.Size(339, 20)
        Me.txtTargetLocation.TabIndex = 5
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font(Global.My.Resources.Dialogs.MSSans, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(5, 37)
        Me.lblTarget.Name = Global.My.Resources.Dialogs.BackupDestinationPathLabel
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 12
        Me.lblTarget.Text = Global.My.Resources.Dialogs.TargetLocation
        '
        'cboFileOption
        '
        Me.cboFileOption.DropDownHeight = 108
        Me.cboFileOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFileOption.FormattingEnabled = True
        Me.cboFileOption.IntegralHeight = False
        Me.cboFileOption.Items.AddRange(New Object(){Global.My.Resources.Dialogs.Access, Global.My.Resources.Dialogs.Moved, Global.My.Resources.Dialogs.MovedWithDate})
        Me.cboFileOption.Location = New System.Drawing.Point(92, 5)
        Me.cboFileOption.Name = Global.My.Resources.Dialogs.CROP
        Me.cboFileOption.Size = New System.Drawing.Size(339, 21)
        Me.cboFileOption.TabIndex = 4
        '
        'lblMoveOption
        '
        Me.lblMoveOption.AutoSize = True
        Me.lblMoveOption.Location = New System.Drawing.Point(5, 8)
        Me.lblMoveOption.Name = Global.My.Resources.Dialogs.FileConnectorProperties
        Me.lblMoveOption.Size = New System.Drawing.Size(76, 13)
        Me.lblMoveOption.TabIndex = 10
        Me.lblMoveOption.Text = Global.My.Resources.Dialogs.AfterMigration
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'PostMigrationSettingsPage
        '
        Me.Controls.Add(Me.UserCredentialPanel)
        Me.Description = Global.My.Resources.Dialogs.FileConnectorSettingsFormDescription
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = Global.My.Resources.Dialogs.ОбСтраницаПодключения
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = Global.My.Resources.Dialogs.FileConnectorSettingsFormTitle
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents GroupBox1 As GroupBox
End Class
End Namespace
