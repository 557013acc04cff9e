Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingOptions
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingOptions))
        Me.LookupFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipManager = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlBody = New System.Windows.Forms.Panel()
        Me.AllowFillinPanel = New System.Windows.Forms.Panel()
        Me.AllowFillInSettingsPanel = New System.Windows.Forms.Panel()
        Me.FillinPanel = New System.Windows.Forms.Panel()
        Me.DoNotAddNewValuesOption = New System.Windows.Forms.RadioButton()
        Me.AddNewValuesRegardlessOption = New System.Windows.Forms.RadioButton()
        Me.AddNewValuesOnlyFillInChoiceEnabled = New System.Windows.Forms.RadioButton()
        Me.Fillinheader = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DateTimePanel = New System.Windows.Forms.Panel()
        Me.DateTimeFormatLabel = New System.Windows.Forms.Label()
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.AttachmentPanel = New System.Windows.Forms.Panel()
        Me.AttachmentLabel = New System.Windows.Forms.Label()
        Me.AttachmentComboBox = New System.Windows.Forms.ComboBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.ActionComboBox = New System.Windows.Forms.ComboBox()
        Me.ReferencePanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ReferenceLabel = New System.Windows.Forms.Label()
        Me.ReferenceComboBox = New System.Windows.Forms.ComboBox()
        Me.ssoPanel = New System.Windows.Forms.Panel()
        Me.onLineCheckbox = New System.Windows.Forms.CheckBox()
        Me.FileNamePanel = New System.Windows.Forms.Panel()
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button()
        Me.BatchReferencePanel = New System.Windows.Forms.Panel()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.PnlBody.SuspendLayout()
        Me.AllowFillinPanel.SuspendLayout()
        Me.AllowFillInSettingsPanel.SuspendLayout()
        Me.FillinPanel.SuspendLayout()
        Me.Fillinheader.SuspendLayout()
        Me.DateTimePanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ReferencePanel.SuspendLayout()
        Me.ssoPanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.BatchReferencePanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'LookupFileSelectorDialog
        '
        Me.LookupFileSelectorDialog.Filter = Global.My.Resources.Resource1.strFileSelectorFilterText1
        Me.LookupFileSelectorDialog.Title = Global.My.Resources.Resource1.strSelectCSVorExcelFile
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = Global.My.Resources.Resource1.ContextMenuStrip1
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(111, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = Global.My.Resources.Resource1.CSVToolStripMenuItem
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.CSVToolStripMenuItem.Text = Global.My.Resources.Resource1.CSV
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = Global.My.Resources.Resource1.ExcelToolStripMenuItem
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ExcelToolStripMenuItem.Text = Global.My.Resources.Resource1.Excel
        '
        'PnlBody
        '
        Me.PnlBody.Controls.Add(Me.AllowFillinPanel)
        Me.PnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBody.Location = New System.Drawing.Point(0, 0)
        Me.PnlBody.Name = Global.My.Resources.Resource1.PnlBody
        Me.PnlBody.Size = New System.Drawing.Size(650, 360)
        Me.PnlBody.TabIndex = 64
        '
        'AllowFillinPanel
        '
        Me.AllowFillinPanel.Controls.Add(Me.AllowFillInSettingsPanel)
        Me.AllowFillinPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllowFillinPanel.Location = New System.Drawing.Point(0, 0)
        Me.AllowFillinPanel.Name = Global.My.Resources.Resource1.AllowFillinPanel
        Me.AllowFillinPanel.Size = New System.Drawing.Size(650, 360)
        Me.AllowFillinPanel.TabIndex = 78
        '
        'AllowFillInSettingsPanel
        '
        Me.AllowFillInSettingsPanel.Controls.Add(Me.FillinPanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Fillinheader)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Panel2)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.DateTimePanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.AttachmentPanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.ActionPanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.ReferencePanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.ssoPanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.FileNamePanel)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Panel1)
        Me.AllowFillInSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllowFillInSettingsPanel.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllowFillInSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me.AllowFillInSettingsPanel.Name = Global.My.Resources.Resource1.AllowFillInSettingsPanel
        Me.AllowFillInSettingsPanel.Size = New System.Drawing.Size(650, 360)
        Me.AllowFillInSettingsPanel.TabIndex = 74
        '
        'FillinPanel
        '
        Me.FillinPanel.Controls.Add(Me.DoNotAddNewValuesOption)
        Me.FillinPanel.Controls.Add(Me.AddNewValuesRegardlessOption)
        Me.FillinPanel.Controls.Add(Me.AddNewValuesOnlyFillInChoiceEnabled)
        Me.FillinPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FillinPanel.Enabled = False
        Me.FillinPanel.Location = New System.Drawing.Point(0, 258)
        Me.FillinPanel.Name = Global.My.Resources.Resource1.FillinPanel
        Me.FillinPanel.Size = New System.Drawing.Size(650, 102)
        Me.FillinPanel.TabIndex = 100
        '
        'DoNotAddNewValuesOption
        '
        Me.DoNotAddNewValuesOption.AutoSize = True
        Me.DoNotAddNewValuesOption.Location = New System.Drawing.Point(11, 6)
        Me.DoNotAddNewValuesOption.Name = Global.My.Resources.Resource1.DoNotAddNewValuesOption
        Me.DoNotAddNewValuesOption.Size = New System.Drawing.Size(250, 17)
        Me.DoNotAddNewValuesOption.TabIndex = 57
        Me.DoNotAddNewValuesOption.Text = Global.My.Resources.Resource1.ToolTip4
        Me.DoNotAddNewValuesOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesRegardlessOption
        '
        Me.AddNewValuesRegardlessOption.AutoSize = True
        Me.AddNewValuesRegardlessOption.Location = New System.Drawing.Point(11, 25)
        Me.AddNewValuesRegardlessOption.Name = Global.My.Resources.Resource1.AddNewValuesRegardlessOption
        Me.AddNewValuesRegardlessOption.Size = New System.Drawing.Size(531, 17)
        Me.AddNewValuesRegardlessOption.TabIndex = 58
        Me.AddNewValuesRegardlessOption.Text = Global.My.Resources.Resource1.ToolTip5
        Me.AddNewValuesRegardlessOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesOnlyFillInChoiceEnabled
        '
        Me.AddNewValuesOnlyFillInChoiceEnabled.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Location = New System.Drawing.Point(11, 43)
        Me.AddNewValuesOnlyFillInChoiceEnabled.Name = Global.My.Resources.Resource1.ReusableSettings1
        Me.AddNewValuesOnlyFillInChoiceEnabled.Size = New System.Drawing.Size(605, 17)
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabIndex = 59
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabStop = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Text = Global.My.Resources.Resource1.ToolTip6
        Me.AddNewValuesOnlyFillInChoiceEnabled.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.UseVisualStyleBackColor = True
        '
        'Fillinheader
        '
        Me.Fillinheader.Controls.Add(Me.Label9)
        Me.Fillinheader.Controls.Add(Me.GroupBox6)
        Me.Fillinheader.Dock = System.Windows.Forms.DockStyle.Top
        Me.Fillinheader.Enabled = False
        Me.Fillinheader.Location = New System.Drawing.Point(0, 232)
        Me.Fillinheader.Name = Global.My.Resources.Resource1.Panel4
        Me.Fillinheader.Size = New System.Drawing.Size(650, 26)
        Me.Fillinheader.TabIndex = 99
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 8)
        Me.Label9.Name = Global.My.Resources.Resource1.Label9
        Me.Label9.Size = New System.Drawing.Size(456, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = Global.My.Resources.Resource1.Fill_in_Metadata_Settings
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(109, 14)
        Me.GroupBox6.Name = Global.My.Resources.Resource1.GroupBox6
        Me.GroupBox6.Size = New System.Drawing.Size(525, 3)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 222)
        Me.Panel2.Name = Global.My.Resources.Resource1.Panel2
        Me.Panel2.Size = New System.Drawing.Size(650, 10)
        Me.Panel2.TabIndex = 97
        '
        'DateTimePanel
        '
        Me.DateTimePanel.Controls.Add(Me.DateTimeFormatLabel)
        Me.DateTimePanel.Controls.Add(Me.cboTimeFormat)
        Me.DateTimePanel.Controls.Add(Me.cboDateFormat)
        Me.DateTimePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateTimePanel.Enabled = False
        Me.DateTimePanel.Location = New System.Drawing.Point(0, 192)
        Me.DateTimePanel.Name = Global.My.Resources.Resource1.DateTimePanel
        Me.DateTimePanel.Size = New System.Drawing.Size(650, 30)
        Me.DateTimePanel.TabIndex = 96
        '
        'DateTimeFormatLabel
        '
        Me.DateTimeFormatLabel.AutoSize = True
        Me.DateTimeFormatLabel.Location = New System.Drawing.Point(108, 8)
        Me.DateTimeFormatLabel.Name = Global.My.Resources.Resource1.DateTimeFormatLabel
        Me.DateTimeFormatLabel.Size = New System.Drawing.Size(115, 13)
        Me.DateTimeFormatLabel.TabIndex = 0
        Me.DateTimeFormatLabel.Text = Global.My.Resources.Resource1.DateandTimeFormat
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {Global.My.Resources.Resource1.Time, Global.My.Resources.Resource1.hhcolonmm, Global.My.Resources.Resource1.hhcolonmmcolonss, Global.My.Resources.Resource1.hhspaceAMPMcolonmmcolonss, Global.My.Resources.Resource1.hhspaceAMPMcolonmm, Global.My.Resources.Resource1.kkcolonmm, Global.My.Resources.Resource1.kkcolonmmcolonss, Global.My.Resources.Resource1.Hcolonmm, Global.My.Resources.Resource1.Hcolonmmcolonss, Global.My.Resources.Resource1.hcolonmmspaceAMPM, Global.My.Resources.Resource1.hcolonmmcolonssspaceAMPM, Global.My.Resources.Resource1.kcolonmmspaceAMPM})
        Me.cboTimeFormat.Location = New System.Drawing.Point(356, 5)
        Me.cboTimeFormat.Name = Global.My.Resources.Resource1.cboTime
        Me.cboTimeFormat.Size = New System.Drawing.Size(90, 21)
        Me.cboTimeFormat.TabIndex = 2
        '
        'cboDateFormat
        '
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {Global.My.Resources.Resource1.Date, Global.My.Resources.Resource1.dmmmyyyy, Global.My.Resources.Resource1.dmmmmyyyy, Global.My.Resources.Resource1.dmmmmyy, Global.My.Resources.Resource1.dcolonmmcolonyyyy, Global.My.Resources.Resource1.ddashmmdashyyyy, Global.My.Resources.Resource1.ddotmmdotyyyy, Global.My.Resources.Resource1.mmmmdyyyy, Global.My.Resources.Resource1.mmmmdyy, Global.My.Resources.Resource1.mmmmd, Global.My.Resources.Resource1.mmmmcommadyyyy, Global.My.Resources.Resource1.mmmmcommadyy, Global.My.Resources.Resource1.mmmmcommayyyy, Global.My.Resources.Resource1.mmmmcommayy, Global.My.Resources.Resource1.mcolondcolonyyyy, Global.My.Resources.Resource1.mdashddashyyyy, Global.My.Resources.Resource1.mdotddotyyyy, Global.My.Resources.Resource1.yyyymmmmd, Global.My.Resources.Resource1.yyyymcolondcolonyyyy, Global.My.Resources.Resource1.yyyymdashddashyyyy, Global.My.Resources.Resource1.yyyymdotddotyyyy, Global.My.Resources.Resource1.yyyymUddashdeg, Global.My.Resources.Resource1.DateFormatItem23})
        Me.cboDateFormat.Location = New System.Drawing.Point(245, 5)
        Me.cboDateFormat.Name = Global.My.Resources.Resource1.cboDate
        Me.cboDateFormat.Size = New System.Drawing.Size(104, 21)
        Me.cboDateFormat.TabIndex = 1
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AttachmentLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentComboBox)
        Me.AttachmentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttachmentPanel.Enabled = False
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 162)
        Me.AttachmentPanel.Name = Global.My.Resources.Resource1.AttachmentPanel
        Me.AttachmentPanel.Size = New System.Drawing.Size(650, 30)
        Me.AttachmentPanel.TabIndex = 95
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.AutoSize = True
        Me.AttachmentLabel.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentLabel.Location = New System.Drawing.Point(108, 8)
        Me.AttachmentLabel.Name = Global.My.Resources.Resource1.AttachmentLabel
        Me.AttachmentLabel.Size = New System.Drawing.Size(132, 13)
        Me.AttachmentLabel.TabIndex = 2
        Me.AttachmentLabel.Text = Global.My.Resources.Resource1.Attachment_Column2
        '
        'AttachmentComboBox
        '
        Me.AttachmentComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AttachmentComboBox.FormattingEnabled = True
        Me.AttachmentComboBox.Items.AddRange(New Object() {Global.My.Resources.Resource1.ListItem6})
        Me.AttachmentComboBox.Location = New System.Drawing.Point(245, 5)
        Me.AttachmentComboBox.Name = Global.My.Resources.Resource1.cboAttachment
        Me.AttachmentComboBox.Size = New System.Drawing.Size(200, 21)
        Me.AttachmentComboBox.TabIndex = 3
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionLabel)
        Me.ActionPanel.Controls.Add(Me.ActionComboBox)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Enabled = False
        Me.ActionPanel.Location = New System.Drawing.Point(0, 132)
        Me.ActionPanel.Name = Global.My.Resources.Resource1.ActionPanel
        Me.ActionPanel.Size = New System.Drawing.Size(650, 30)
        Me.ActionPanel.TabIndex = 94
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(108, 8)
        Me.ActionLabel.Name = Global.My.Resources.Resource1.ActionLabel
        Me.ActionLabel.Size = New System.Drawing.Size(106, 13)
        Me.ActionLabel.TabIndex = 2
        Me.ActionLabel.Text = Global.My.Resources.Resource1.Action_columnmark
        '
        'ActionComboBox
        '
        Me.ActionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionComboBox.FormattingEnabled = True
        Me.ActionComboBox.Location = New System.Drawing.Point(245, 5)
        Me.ActionComboBox.Name = Global.My.Resources.Resource1.cboAction
        Me.ActionComboBox.Size = New System.Drawing.Size(200, 21)
        Me.ActionComboBox.TabIndex = 3
        '
        'ReferencePanel
        '
        Me.ReferencePanel.Controls.Add(Me.Label2)
        Me.ReferencePanel.Controls.Add(Me.Label1)
        Me.ReferencePanel.Controls.Add(Me.ReferenceLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceComboBox)
        Me.ReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferencePanel.Enabled = False
        Me.ReferencePanel.Location = New System.Drawing.Point(0, 102)
        Me.ReferencePanel.Name = Global.My.Resources.Resource1.ReferencePanel
        Me.ReferencePanel.Size = New System.Drawing.Size(650, 30)
        Me.ReferencePanel.TabIndex = 93
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(451, 8)
        Me.Label2.Name = Global.My.Resources.Resource1.Label2
        Me.Label2.Size = New System.Drawing.Size(191, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = Global.My.Resources.Resource1._5_character_Min_required_
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = Global.My.Resources.Resource1.Label1
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = Global.My.Resources.Resource1.MappingIntegrity
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceLabel.Location = New System.Drawing.Point(108, 8)
        Me.ReferenceLabel.Name = Global.My.Resources.Resource1.ReferenceLabel
        Me.ReferenceLabel.Size = New System.Drawing.Size(126, 13)
        Me.ReferenceLabel.TabIndex = 5
        Me.ReferenceLabel.Text = Global.My.Resources.Resource1.Items_Referenced_By
        '
        'ReferenceComboBox
        '
        Me.ReferenceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceComboBox.FormattingEnabled = True
        Me.ReferenceComboBox.Location = New System.Drawing.Point(245, 5)
        Me.ReferenceComboBox.Name = Global.My.Resources.Resource1.cboReference
        Me.ReferenceComboBox.Size = New System.Drawing.Size(200, 21)
        Me.ReferenceComboBox.TabIndex = 6
        '
        'ssoPanel
        '
        Me.ssoPanel.Controls.Add(Me.onLineCheckbox)
        Me.ssoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ssoPanel.Enabled = False
        Me.ssoPanel.Location = New System.Drawing.Point(0, 78)
        Me.ssoPanel.Name = Global.My.Resources.Resource1.ssoPanel
        Me.ssoPanel.Size = New System.Drawing.Size(650, 24)
        Me.ssoPanel.TabIndex = 92
        Me.ssoPanel.Visible = False
        '
        'onLineCheckbox
        '
        Me.onLineCheckbox.AutoSize = True
        Me.onLineCheckbox.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.onLineCheckbox.Location = New System.Drawing.Point(111, 5)
        Me.onLineCheckbox.Name = Global.My.Resources.Resource1.onLineCheckbox
        Me.onLineCheckbox.Size = New System.Drawing.Size(361, 17)
        Me.onLineCheckbox.TabIndex = 1
        Me.onLineCheckbox.Text = Global.My.Resources.Resource1.Can_t_find_a_Find_Server_URL_button_on_your_form_
        Me.onLineCheckbox.UseVisualStyleBackColor = True
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.ViewSampleMetadataButton)
        Me.FileNamePanel.Controls.Add(Me.BatchReferencePanel)
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 22)
        Me.FileNamePanel.Name = Global.My.Resources.Resource1.FileNamePanel
        Me.FileNamePanel.Size = New System.Drawing.Size(650, 56)
        Me.FileNamePanel.TabIndex = 91
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Image = CType(resources.GetObject(Global.My.Resources.Resource1.ViewSampleMetadataButton_Image), System.Drawing.Image)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(607, 2)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = Global.My.Resources.Resource1.ViewSampleMetadataButton
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(35, 24)
        Me.ViewSampleMetadataButton.TabIndex = 3
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'BatchReferencePanel
        '
        Me.BatchReferencePanel.Controls.Add(Me.SheetNamePanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsPanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsSeperator)
        Me.BatchReferencePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BatchReferencePanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchReferencePanel.Name = Global.My.Resources.Resource1.BatchReferencePanel
        Me.BatchReferencePanel.Size = New System.Drawing.Size(650, 29)
        Me.BatchReferencePanel.TabIndex = 78
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = Global.My.Resources.Resource1.SheetNamePanel
        Me.SheetNamePanel.Size = New System.Drawing.Size(484, 27)
        Me.SheetNamePanel.TabIndex = 0
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Enabled = False
        Me.HiddenSheetButton.Location = New System.Drawing.Point(452, 2)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = Global.My.Resources.Resource1.HiddenSheetButton
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 2
        Me.HiddenSheetButton.Text = Global.My.Resources.Resource1.Dots
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(111, 3)
        Me.cboSheetName.Name = Global.My.Resources.Resource1.cboSheetName
        Me.cboSheetName.Size = New System.Drawing.Size(334, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = Global.My.Resources.Resource1.Label4
        Me.lblSheetName.Size = New System.Drawing.Size(100, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = Global.My.Resources.Resource1.Sheet_name
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(484, 0)
        Me.ButtonsPanel.Name = Global.My.Resources.Resource1.ButtonsPanel
        Me.ButtonsPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = Global.My.Resources.Resource1.StatusLabel
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(84, 3)
        Me.cmdClear.Name = Global.My.Resources.Resource1.cmdClear
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = Global.My.Resources.Resource1.Clear
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(3, 3)
        Me.cmdViewExtractedMetadata.Name = Global.My.Resources.Resource1.cmdViewExtractedMetadata
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = Global.My.Resources.Resource1.View
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 27)
        Me.ButtonsSeperator.Name = Global.My.Resources.Resource1.ButtonsSeperator
        Me.ButtonsSeperator.Size = New System.Drawing.Size(650, 2)
        Me.ButtonsSeperator.TabIndex = 9
        Me.ButtonsSeperator.TabStop = False
        Me.ButtonsSeperator.Visible = False
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(3, 6)
        Me.lblFileName.Name = Global.My.Resources.Resource1.lblFileName
        Me.lblFileName.Size = New System.Drawing.Size(90, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = Global.My.Resources.Resource1.File_name
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(111, 3)
        Me.txtFileName.Name = Global.My.Resources.Resource1.txtFileName
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(458, 21)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(575, 3)
        Me.cmdBrowse.Name = Global.My.Resources.Resource1.cmdBrowse
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = Global.My.Resources.Resource1.Dots
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.My.Resources.Resource1.Panel1
        Me.Panel1.Size = New System.Drawing.Size(650, 22)
        Me.Panel1.TabIndex = 90
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Controls.Add(Me.GroupBox1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = Global.My.Resources.Resource1.Panel6
        Me.Panel6.Size = New System.Drawing.Size(650, 19)
        Me.Panel6.TabIndex = 31
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font(Global.My.Resources.Resource1.MicrosoftSansSerif, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 2)
        Me.Label6.Name = Global.My.Resources.Resource1.Label6
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = Global.My.Resources.Resource1.Data_Source
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(96, 8)
        Me.GroupBox1.Name = Global.My.Resources.Resource1.GroupBox1
        Me.GroupBox1.Size = New System.Drawing.Size(538, 3)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'MappingOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PnlBody)
        Me.Description = resources.GetString(Global.My.Resources.Resource1.GridView4Description)
        Me.Name = Global.My.Resources.Resource1.MappingOptions
        Me.Size = New System.Drawing.Size(650, 360)
        Me.Title = Global.My.Resources.Resource1.Choose_a_lookup_file
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.PnlBody.ResumeLayout(False)
        Me.AllowFillinPanel.ResumeLayout(False)
        Me.AllowFillInSettingsPanel.ResumeLayout(False)
        Me.FillinPanel.ResumeLayout(False)
        Me.FillinPanel.PerformLayout()
        Me.Fillinheader.ResumeLayout(False)
        Me.Fillinheader.PerformLayout()
        Me.DateTimePanel.ResumeLayout(False)
        Me.DateTimePanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.ReferencePanel.ResumeLayout(False)
        Me.ReferencePanel.PerformLayout()
        Me.ssoPanel.ResumeLayout(False)
        Me.ssoPanel.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.BatchReferencePanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LookupFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTipManager As System.Windows.Forms.ToolTip
    Friend WithEvents PnlBody As System.Windows.Forms.Panel
    Friend WithEvents AllowFillinPanel As System.Windows.Forms.Panel
    Friend WithEvents AllowFillInSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimePanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimeFormatLabel As System.Windows.Forms.Label
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents ActionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ssoPanel As System.Windows.Forms.Panel
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents BatchReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents onLineCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FillinPanel As System.Windows.Forms.Panel
    Friend WithEvents DoNotAddNewValuesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesRegardlessOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesOnlyFillInChoiceEnabled As System.Windows.Forms.RadioButton
    Friend WithEvents Fillinheader As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
End Class
End Namespace
