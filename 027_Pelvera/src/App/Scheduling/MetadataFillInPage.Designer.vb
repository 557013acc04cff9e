Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataFillInPage
    Inherits Controls2.WizardPageBase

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataFillInPage))
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog
        Me.mappingPanel = New System.Windows.Forms.Panel
        Me.panelmapping = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.ColumnMappingPanel = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.AllowFillInSettingsPanel = New System.Windows.Forms.Panel
        Me.Panel20 = New System.Windows.Forms.Panel
        Me.DoNotAddNewValuesOption = New System.Windows.Forms.RadioButton
        Me.AddNewValuesRegardlessOption = New System.Windows.Forms.RadioButton
        Me.AddNewValuesOnlyFillInChoiceEnabled = New System.Windows.Forms.RadioButton
        Me.Panel21 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.FailSafeSettingsGroupBox = New System.Windows.Forms.GroupBox
        Me.MigrateWithErrorsOrWaningsCheckbox = New System.Windows.Forms.CheckBox
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.Panel18 = New System.Windows.Forms.Panel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.DateFormatPanel = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox
        Me.cboDateFormat = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.SheetNamePanel = New System.Windows.Forms.Panel
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.HiddenSheetButton = New System.Windows.Forms.Button
        Me.cboSheetName = New System.Windows.Forms.ComboBox
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button
        Me.pnlUseBatchAsMetadata = New System.Windows.Forms.Panel
        Me.UseBatchFileAsMetadataCheckBox = New System.Windows.Forms.CheckBox
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.AboutSaveCredentialPictureBox = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SpecifiedCredentialRadioButton = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.CurrentlyLoggedOnUserRadioButton = New System.Windows.Forms.RadioButton
        Me.SourceConnectionLabel = New System.Windows.Forms.Label
        Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mappingPanel.SuspendLayout()
        Me.panelmapping.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.ColumnMappingPanel.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.AllowFillInSettingsPanel.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.FailSafeSettingsGroupBox.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.DateFormatPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.pnlUseBatchAsMetadata.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.AboutSaveCredentialPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = Global.My.Resources.FrameworkMessages.FileSelector_Filter_Command
        Me.ExternalMetadataFileSelectorDialog.Title = Global.My.Resources.FrameworkMessages.External_Metadata_File_Command
        '
        'mappingPanel
        '
        Me.mappingPanel.Controls.Add(Me.panelmapping)
        Me.mappingPanel.Controls.Add(Me.AboutSaveCredentialPictureBox)
        Me.mappingPanel.Controls.Add(Me.Label2)
        Me.mappingPanel.Controls.Add(Me.Label4)
        Me.mappingPanel.Controls.Add(Me.SpecifiedCredentialRadioButton)
        Me.mappingPanel.Controls.Add(Me.Label3)
        Me.mappingPanel.Controls.Add(Me.CurrentlyLoggedOnUserRadioButton)
        Me.mappingPanel.Controls.Add(Me.SourceConnectionLabel)
        Me.mappingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mappingPanel.Location = New System.Drawing.Point(0, 0)
        Me.mappingPanel.Name = Global.My.Resources.FrameworkName.MetadataFillInPage_mappingPanel_Name
        Me.mappingPanel.Size = New System.Drawing.Size(636, 324)
        Me.mappingPanel.TabIndex = 20
        Me.mappingPanel.Visible = False
        '
        'panelmapping
        '
        Me.panelmapping.Controls.Add(Me.Panel1)
        Me.panelmapping.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelmapping.Location = New System.Drawing.Point(0, 0)
        Me.panelmapping.Name = Global.My.Resources.FrameworkName.Import_Mapping_Label_Name
        Me.panelmapping.Size = New System.Drawing.Size(636, 324)
        Me.panelmapping.TabIndex = 59
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.My.Resources.FrameworkName.Map_Source_Label_Name
        Me.Panel1.Size = New System.Drawing.Size(636, 324)
        Me.Panel1.TabIndex = 59
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel2.Name = Global.My.Resources.FrameworkName.Import_Settings_Panel_Name
        Me.Panel2.Size = New System.Drawing.Size(636, 324)
        Me.Panel2.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = Global.My.Resources.FrameworkName.Map_Fields_Panel_Name
        Me.Panel3.Size = New System.Drawing.Size(636, 324)
        Me.Panel3.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Panel10)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = Global.My.Resources.FrameworkName.Map_TargetLabel_Panel_Name
        Me.Panel4.Size = New System.Drawing.Size(636, 324)
        Me.Panel4.TabIndex = 0
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Panel5)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Name = Global.My.Resources.FrameworkName.Click_Here_To_Add_Field_Label_Name
        Me.Panel10.Size = New System.Drawing.Size(636, 324)
        Me.Panel10.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel12)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = Global.My.Resources.FrameworkName.Column_Mapping_Table_Panel_Name
        Me.Panel5.Size = New System.Drawing.Size(636, 324)
        Me.Panel5.TabIndex = 0
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.ColumnMappingPanel)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = Global.My.Resources.FrameworkName.Save_IDX_Panel_Name
        Me.Panel12.Size = New System.Drawing.Size(636, 324)
        Me.Panel12.TabIndex = 0
        '
        'ColumnMappingPanel
        '
        Me.ColumnMappingPanel.Controls.Add(Me.Panel7)
        Me.ColumnMappingPanel.Controls.Add(Me.Panel14)
        Me.ColumnMappingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColumnMappingPanel.Location = New System.Drawing.Point(0, 0)
        Me.ColumnMappingPanel.Name = Global.My.Resources.FrameworkName.Migration_Columns_Settings_Panel_Name
        Me.ColumnMappingPanel.Size = New System.Drawing.Size(636, 324)
        Me.ColumnMappingPanel.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel15)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = Global.My.Resources.FrameworkName.Migration_Parallel_Panel_Name_PG_One
        Me.Panel7.Size = New System.Drawing.Size(636, 319)
        Me.Panel7.TabIndex = 0
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.AllowFillInSettingsPanel)
        Me.Panel15.Controls.Add(Me.Panel8)
        Me.Panel15.Controls.Add(Me.Panel17)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel15.Location = New System.Drawing.Point(0, 0)
        Me.Panel15.Name = Global.My.Resources.FrameworkName.Format_Date_Value_01
        Me.Panel15.Size = New System.Drawing.Size(636, 319)
        Me.Panel15.TabIndex = 0
        '
        'AllowFillInSettingsPanel
        '
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Panel20)
        Me.AllowFillInSettingsPanel.Controls.Add(Me.Panel21)
        Me.AllowFillInSettingsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AllowFillInSettingsPanel.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllowFillInSettingsPanel.Location = New System.Drawing.Point(0, 123)
        Me.AllowFillInSettingsPanel.Name = Global.My.Resources.FrameworkName.FillIn_Panel_Name
        Me.AllowFillInSettingsPanel.Size = New System.Drawing.Size(636, 109)
        Me.AllowFillInSettingsPanel.TabIndex = 26
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.DoNotAddNewValuesOption)
        Me.Panel20.Controls.Add(Me.AddNewValuesRegardlessOption)
        Me.Panel20.Controls.Add(Me.AddNewValuesOnlyFillInChoiceEnabled)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel20.Location = New System.Drawing.Point(0, 26)
        Me.Panel20.Name = Global.My.Resources.FrameworkName.Format_Date_Value
        Me.Panel20.Size = New System.Drawing.Size(636, 83)
        Me.Panel20.TabIndex = 23
        '
        'DoNotAddNewValuesOption
        '
        Me.DoNotAddNewValuesOption.AutoSize = True
        Me.DoNotAddNewValuesOption.Location = New System.Drawing.Point(4, 3)
        Me.DoNotAddNewValuesOption.Name = Global.My.Resources.FrameworkName.Ignore_Missing_Values_Check_Box_Name
        Me.DoNotAddNewValuesOption.Size = New System.Drawing.Size(250, 17)
        Me.DoNotAddNewValuesOption.TabIndex = 24
        Me.DoNotAddNewValuesOption.Text = Global.My.Resources.FrameworkMessages.Do_Not_Add_New_Values_Option
        Me.DoNotAddNewValuesOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesRegardlessOption
        '
        Me.AddNewValuesRegardlessOption.AutoSize = True
        Me.AddNewValuesRegardlessOption.Location = New System.Drawing.Point(4, 22)
        Me.AddNewValuesRegardlessOption.Name = Global.My.Resources.FrameworkName.Add_New_Values_Regardless_Option
        Me.AddNewValuesRegardlessOption.Size = New System.Drawing.Size(531, 17)
        Me.AddNewValuesRegardlessOption.TabIndex = 58
        Me.AddNewValuesRegardlessOption.Text = Global.My.Resources.FrameworkMessages.Add_New_Values_Regardless_Option
        Me.AddNewValuesRegardlessOption.UseVisualStyleBackColor = True
        '
        'AddNewValuesOnlyFillInChoiceEnabled
        '
        Me.AddNewValuesOnlyFillInChoiceEnabled.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Location = New System.Drawing.Point(4, 40)
        Me.AddNewValuesOnlyFillInChoiceEnabled.Name = Global.My.Resources.FrameworkName.Add_New_Values_Only_FillIn_Choice_Enabled_Option
        Me.AddNewValuesOnlyFillInChoiceEnabled.Size = New System.Drawing.Size(605, 30)
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabIndex = 59
        Me.AddNewValuesOnlyFillInChoiceEnabled.TabStop = True
        Me.AddNewValuesOnlyFillInChoiceEnabled.Text = Global.My.Resources.FrameworkMessages.Add_New_Values_Only_Fillin_Choice_Enabled_Option
        Me.AddNewValuesOnlyFillInChoiceEnabled.UseVisualStyleBackColor = True
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.Label9)
        Me.Panel21.Controls.Add(Me.GroupBox6)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 0)
        Me.Panel21.Name = Global.My.Resources.FrameworkName.Panel21_Name
        Me.Panel21.Size = New System.Drawing.Size(636, 26)
        Me.Panel21.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 8)
        Me.Label9.Name = Global.My.Resources.FrameworkName.Add_New_Values_For_Fillin_Fields
        Me.Label9.Size = New System.Drawing.Size(456, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = Global.My.Resources.FrameworkMessages.Add_New_Values_For_Fillin_Fields_Label_Text
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(109, 14)
        Me.GroupBox6.Name = Global.My.Resources.FrameworkName.GroupBox8_Name
        Me.GroupBox6.Size = New System.Drawing.Size(525, 3)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.FailSafeSettingsGroupBox)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(0, 123)
        Me.Panel8.Name = Global.My.Resources.FrameworkName.Panel_Label_One_Name
        Me.Panel8.Size = New System.Drawing.Size(636, 196)
        Me.Panel8.TabIndex = 24
        '
        'FailSafeSettingsGroupBox
        '
        Me.FailSafeSettingsGroupBox.Controls.Add(Me.MigrateWithErrorsOrWaningsCheckbox)
        Me.FailSafeSettingsGroupBox.Location = New System.Drawing.Point(10, 114)
        Me.FailSafeSettingsGroupBox.Name = Global.My.Resources.FrameworkName.FailSafe_Settings_Group_Name
        Me.FailSafeSettingsGroupBox.Size = New System.Drawing.Size(615, 65)
        Me.FailSafeSettingsGroupBox.TabIndex = 26
        Me.FailSafeSettingsGroupBox.TabStop = False
        Me.FailSafeSettingsGroupBox.Text = Global.My.Resources.FrameworkMessages.FailSafe_Import_Settings_Label_Text
        Me.FailSafeSettingsGroupBox.Visible = False
        '
        'MigrateWithErrorsOrWaningsCheckbox
        '
        Me.MigrateWithErrorsOrWaningsCheckbox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.MigrateWithErrorsOrWaningsCheckbox.Location = New System.Drawing.Point(16, 26)
        Me.MigrateWithErrorsOrWaningsCheckbox.Name = Global.My.Resources.FrameworkName.Migrate_With_Errors_Or_Warnings_CheckBox_Name
        Me.MigrateWithErrorsOrWaningsCheckbox.Size = New System.Drawing.Size(593, 31)
        Me.MigrateWithErrorsOrWaningsCheckbox.TabIndex = 1
        Me.MigrateWithErrorsOrWaningsCheckbox.Text = resources.GetString("MigrateWithErrorsOrWaningsCheckbox.Text")
        Me.MigrateWithErrorsOrWaningsCheckbox.UseVisualStyleBackColor = True
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Panel18)
        Me.Panel17.Controls.Add(Me.Panel6)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 0)
        Me.Panel17.Name = Global.My.Resources.FrameworkName.Panel_One_Name
        Me.Panel17.Size = New System.Drawing.Size(636, 123)
        Me.Panel17.TabIndex = 0
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Panel9)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel18.Location = New System.Drawing.Point(0, 19)
        Me.Panel18.Name = Global.My.Resources.FrameworkName.Panel_Two_Name
        Me.Panel18.Size = New System.Drawing.Size(636, 104)
        Me.Panel18.TabIndex = 4
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.DateFormatPanel)
        Me.Panel9.Controls.Add(Me.ActionPanel)
        Me.Panel9.Controls.Add(Me.pnlUseBatchAsMetadata)
        Me.Panel9.Controls.Add(Me.Panel16)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = Global.My.Resources.FrameworkName.Panel_Three_Name
        Me.Panel9.Size = New System.Drawing.Size(636, 104)
        Me.Panel9.TabIndex = 0
        '
        'DateFormatPanel
        '
        Me.DateFormatPanel.Controls.Add(Me.Label8)
        Me.DateFormatPanel.Controls.Add(Me.cboTimeFormat)
        Me.DateFormatPanel.Controls.Add(Me.cboDateFormat)
        Me.DateFormatPanel.Controls.Add(Me.Label1)
        Me.DateFormatPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateFormatPanel.Enabled = False
        Me.DateFormatPanel.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateFormatPanel.Location = New System.Drawing.Point(0, 72)
        Me.DateFormatPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DateFormatPanel.Name = Global.My.Resources.FrameworkName.Panel_Five_Name
        Me.DateFormatPanel.Size = New System.Drawing.Size(636, 27)
        Me.DateFormatPanel.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(230, 7)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = Global.My.Resources.FrameworkName.Label_Four_Name
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = Global.My.Resources.FrameworkMessages.Time_Format_Label_Text
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {Global.My.Resources.FrameworkMessages.Extensive_Label_Text, Global.My.Resources.FrameworkMessages.short_Label_Text, Global.My.Resources.FrameworkMessages.short_12_hour_Label_Text, Global.My.Resources.FrameworkMessages.short_24_hour_Label_Text, Global.My.Resources.FrameworkMessages.short_day_of_the_yearTime_Format_Option, Global.My.Resources.FrameworkMessages.hour_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_12_hour_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_24_hour_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_time_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_time_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_duration_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_duration_Time_Format_Label_Text, Global.My.Resources.FrameworkMessages.month_and_dayTime_Format_Label_Text, Global.My.Resources.FrameworkMessages.yearTime_Format_Label_Text})
        Me.cboTimeFormat.Location = New System.Drawing.Point(305, 4)
        Me.cboTimeFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboTimeFormat.Name = Global.My.Resources.FrameworkName.Time_Format_Combo_Box
        Me.cboTimeFormat.Size = New System.Drawing.Size(118, 21)
        Me.cboTimeFormat.TabIndex = 14
        '
        'cboDateFormat
        '
        Me.cboDateFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {Global.My.Resources.FrameworkMessages.Extensive_Label_Text, Global.My.Resources.FrameworkMessages.short_Label_Text, Global.My.Resources.FrameworkMessages.short_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_yyyymmdd_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_ddmmyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_mmddyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_yyyyddmm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_ddyyyymm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_mmyyyydd_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_yyyymmm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_ddmmmyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_day_of_the_year_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.short_day_of_the_yearly_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_yyyymmdd_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_ddmmyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_mmddyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_yyyyddmm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_ddyyyymm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_mmyyyydd_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_yyyymmm_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_ddmmmyyyy_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_day_of_the_year_Date_Format_Label_Text, Global.My.Resources.FrameworkMessages.long_day_of_the_yearly_Date_Format_Label_Text})
        Me.cboDateFormat.Location = New System.Drawing.Point(74, 4)
        Me.cboDateFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboDateFormat.Name = Global.My.Resources.FrameworkName.Date_Format_Combo_Box
        Me.cboDateFormat.Size = New System.Drawing.Size(131, 21)
        Me.cboDateFormat.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = Global.My.Resources.FrameworkName.Date_Format_Label
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = Global.My.Resources.FrameworkMessages.Date_Format_Label_Text
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 45)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ActionPanel.Name = Global.My.Resources.FrameworkName.Time_Format_Panel_Name
        Me.ActionPanel.Size = New System.Drawing.Size(636, 27)
        Me.ActionPanel.TabIndex = 6
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.Panel11)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetNamePanel.Name = Global.My.Resources.FrameworkName.Save_Sheet_Name_Panel_Name
        Me.SheetNamePanel.Size = New System.Drawing.Size(463, 27)
        Me.SheetNamePanel.TabIndex = 6
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.HiddenSheetButton)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel11.Location = New System.Drawing.Point(432, 0)
        Me.Panel11.Name = Global.My.Resources.FrameworkName.Panel11_Name
        Me.Panel11.Size = New System.Drawing.Size(31, 27)
        Me.Panel11.TabIndex = 71
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Location = New System.Drawing.Point(3, 1)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = Global.My.Resources.FrameworkName.Hide_Or_Unhide_Sheet_Button_Name
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 8
        Me.HiddenSheetButton.Text = Global.My.Resources.FrameworkMessages.Browse_Button
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(74, 3)
        Me.cboSheetName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboSheetName.Name = Global.My.Resources.FrameworkName.Sheet_Name_Combo_Box_Name
        Me.cboSheetName.Size = New System.Drawing.Size(349, 21)
        Me.cboSheetName.TabIndex = 7
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(2, 6)
        Me.lblSheetName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSheetName.Name = Global.My.Resources.FrameworkName.Sheet_Name_Label_Name
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = Global.My.Resources.FrameworkMessages.SheetName_Label_Text
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonsPanel.Location = New System.Drawing.Point(463, 0)
        Me.ButtonsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ButtonsPanel.Name = Global.My.Resources.FrameworkName.Save_Sheet_Name_Button_Panel_Name
        Me.ButtonsPanel.Size = New System.Drawing.Size(173, 27)
        Me.ButtonsPanel.TabIndex = 9
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(236, 7)
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StatusLabel.Name = Global.My.Resources.FrameworkName.Status_Label_Name
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(85, 1)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdClear.Name = Global.My.Resources.FrameworkName.Clear_Button_Name
        Me.cmdClear.Size = New System.Drawing.Size(77, 23)
        Me.cmdClear.TabIndex = 11
        Me.cmdClear.Text = Global.My.Resources.FrameworkMessages.Clear_Metadata_Button
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(4, 1)
        Me.cmdViewExtractedMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdViewExtractedMetadata.Name = Global.My.Resources.FrameworkName.View_Extracted_Metadata_Button
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(77, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 10
        Me.cmdViewExtractedMetadata.Text = Global.My.Resources.FrameworkMessages.Vew_Metadata_Button
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'pnlUseBatchAsMetadata
        '
        Me.pnlUseBatchAsMetadata.Controls.Add(Me.UseBatchFileAsMetadataCheckBox)
        Me.pnlUseBatchAsMetadata.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUseBatchAsMetadata.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlUseBatchAsMetadata.Location = New System.Drawing.Point(0, 27)
        Me.pnlUseBatchAsMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.pnlUseBatchAsMetadata.Name = Global.My.Resources.FrameworkName.Use_BatchFile_As_Metadata_Panel_Name
        Me.pnlUseBatchAsMetadata.Size = New System.Drawing.Size(636, 18)
        Me.pnlUseBatchAsMetadata.TabIndex = 4
        '
        'UseBatchFileAsMetadataCheckBox
        '
        Me.UseBatchFileAsMetadataCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseBatchFileAsMetadataCheckBox.AutoSize = True
        Me.UseBatchFileAsMetadataCheckBox.Location = New System.Drawing.Point(74, 0)
        Me.UseBatchFileAsMetadataCheckBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UseBatchFileAsMetadataCheckBox.Name = Global.My.Resources.FrameworkName.Use_BatchFile_As_Metadata_Check_Box_Name
        Me.UseBatchFileAsMetadataCheckBox.Size = New System.Drawing.Size(171, 17)
        Me.UseBatchFileAsMetadataCheckBox.TabIndex = 5
        Me.UseBatchFileAsMetadataCheckBox.Text = Global.My.Resources.FrameworkMessages.Use_Batch_File_As_Metadata_Label
        Me.UseBatchFileAsMetadataCheckBox.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.ViewSampleMetadataButton)
        Me.Panel16.Controls.Add(Me.lblFileName)
        Me.Panel16.Controls.Add(Me.txtFileName)
        Me.Panel16.Controls.Add(Me.cmdBrowse)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel16.Name = Global.My.Resources.FrameworkName.Panel16_Name
        Me.Panel16.Size = New System.Drawing.Size(636, 27)
        Me.Panel16.TabIndex = 0
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Image = CType(resources.GetObject("ViewSampleMetadataButton.Image"), System.Drawing.Image)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(501, 2)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = Global.My.Resources.FrameworkName.View_Sample_Metadata_Button_Name
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(35, 24)
        Me.ViewSampleMetadataButton.TabIndex = 3
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(2, 6)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = Global.My.Resources.FrameworkName.File_Name_Label_Name
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = Global.My.Resources.FrameworkMessages.File__Label_Text
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(74, 3)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtFileName.Name = Global.My.Resources.FrameworkName.File_Name_Text_Box_Name
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(392, 21)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(470, 2)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdBrowse.Name = Global.My.Resources.FrameworkName.Browse_Button_Name
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = Global.My.Resources.FrameworkMessages.Browse_Button
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Controls.Add(Me.GroupBox1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = Global.My.Resources.FrameworkName.Panel_Seven_Name
        Me.Panel6.Size = New System.Drawing.Size(636, 19)
        Me.Panel6.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 2)
        Me.Label6.Name = Global.My.Resources.FrameworkName.Label
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = Global.My.Resources.FrameworkMessages.Metadata_Extraction_Label_Text
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(96, 8)
        Me.GroupBox1.Name = Global.My.Resources.FrameworkName.Group_Box_One_Name
        Me.GroupBox1.Size = New System.Drawing.Size(538, 3)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Panel14
        '
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel14.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel14.Location = New System.Drawing.Point(0, 319)
        Me.Panel14.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel14.Name = Global.My.Resources.FrameworkName.about_SI_Panel_Name
        Me.Panel14.Size = New System.Drawing.Size(636, 5)
        Me.Panel14.TabIndex = 83
        '
        'AboutSaveCredentialPictureBox
        '
        Me.AboutSaveCredentialPictureBox.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.AboutSaveCredentialPictureBox.Location = New System.Drawing.Point(300, 114)
        Me.AboutSaveCredentialPictureBox.Name = Global.My.Resources.FrameworkName.AboutSaveCredentialPictureBox
        Me.AboutSaveCredentialPictureBox.Size = New System.Drawing.Size(18, 17)
        Me.AboutSaveCredentialPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AboutSaveCredentialPictureBox.TabIndex = 46
        Me.AboutSaveCredentialPictureBox.TabStop = False
        Me.AboutSaveCredentialPictureBox.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(22, 206)
        Me.Label2.Name = Global.My.Resources.FrameworkName.Label_Nine_Name
        Me.Label2.Size = New System.Drawing.Size(612, 26)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = Global.My.Resources.FrameworkMessages.Use_This_Accounts_To_Acces_Source_Info_Paths
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(22, 88)
        Me.Label4.Name = Global.My.Resources.FrameworkName.Label_Seven_Name
        Me.Label4.Size = New System.Drawing.Size(603, 45)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'SpecifiedCredentialRadioButton
        '
        Me.SpecifiedCredentialRadioButton.AutoSize = True
        Me.SpecifiedCredentialRadioButton.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecifiedCredentialRadioButton.Location = New System.Drawing.Point(5, 67)
        Me.SpecifiedCredentialRadioButton.Name = Global.My.Resources.FrameworkName.Specified_Credential_Radio_Button_Name
        Me.SpecifiedCredentialRadioButton.Size = New System.Drawing.Size(324, 17)
        Me.SpecifiedCredentialRadioButton.TabIndex = 47
        Me.SpecifiedCredentialRadioButton.Text = Global.My.Resources.FrameworkMessages.Use_This_Specified_Credential
        Me.SpecifiedCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 44)
        Me.Label3.Name = Global.My.Resources.FrameworkName.Label_Eight_Name
        Me.Label3.Size = New System.Drawing.Size(313, 13)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = Global.My.Resources.FrameworkMessages.By_Default_Use_The_Currently_Logged_On_User_Line_Two
        '
        'CurrentlyLoggedOnUserRadioButton
        '
        Me.CurrentlyLoggedOnUserRadioButton.AutoSize = True
        Me.CurrentlyLoggedOnUserRadioButton.Checked = True
        Me.CurrentlyLoggedOnUserRadioButton.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentlyLoggedOnUserRadioButton.Location = New System.Drawing.Point(5, 24)
        Me.CurrentlyLoggedOnUserRadioButton.Name = Global.My.Resources.FrameworkName.Currently_Logged_On_User_Radio_Button_Name
        Me.CurrentlyLoggedOnUserRadioButton.Size = New System.Drawing.Size(377, 17)
        Me.CurrentlyLoggedOnUserRadioButton.TabIndex = 45
        Me.CurrentlyLoggedOnUserRadioButton.TabStop = True
        Me.CurrentlyLoggedOnUserRadioButton.Text = Global.My.Resources.FrameworkMessages.By_Default_Use_The_Currently_Logged_On_User_Line_One
        Me.CurrentlyLoggedOnUserRadioButton.UseVisualStyleBackColor = True
        '
        'SourceConnectionLabel
        '
        Me.SourceConnectionLabel.AutoSize = True
        Me.SourceConnectionLabel.Font = New System.Drawing.Font(My.Resources.FrameworkName.Segoe_UI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceConnectionLabel.Location = New System.Drawing.Point(2, 3)
        Me.SourceConnectionLabel.Name = Global.My.Resources.FrameworkName.TargetImportLabel
        Me.SourceConnectionLabel.Size = New System.Drawing.Size(140, 13)
        Me.SourceConnectionLabel.TabIndex = 5
        Me.SourceConnectionLabel.Text = Global.My.Resources.FrameworkMessages.Specify_Target_Connection_Info_Line_Two
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = Global.My.Resources.FrameworkName.CSVToolStripMenuItem
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CSVToolStripMenuItem.Text = Global.My.Resources.FrameworkMessages.CSVToolStripMenuItem_Text
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = Global.My.Resources.FrameworkName.ExcelToolStripMenuItem
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ExcelToolStripMenuItem.Text = Global.My.Resources.FrameworkMessages.ExcelToolStripMenuItem_Text
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = Global.My.Resources.FrameworkName.Context_Menu_Strip_Name
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'MetadataFillInPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.mappingPanel)
        Me.PageTitle = Global.My.Resources.FrameworkMessages.Metadata_Page_Title
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = Global.My.Resources.FrameworkName.MetadataFillInPage_Name
        Me.Size = New System.Drawing.Size(636, 324)
        Me.VersionCompatibility = VersionFeature.AsOf85
        Me.mappingPanel.ResumeLayout(False)
        Me.mappingPanel.PerformLayout()
        Me.panelmapping.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.ColumnMappingPanel.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.AllowFillInSettingsPanel.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.FailSafeSettingsGroupBox.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.DateFormatPanel.ResumeLayout(False)
        Me.DateFormatPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.pnlUseBatchAsMetadata.ResumeLayout(False)
        Me.pnlUseBatchAsMetadata.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.AboutSaveCredentialPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mappingPanel As System.Windows.Forms.Panel
    Friend WithEvents AboutSaveCredentialPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents SpecifiedCredentialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents CurrentlyLoggedOnUserRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SourceConnectionLabel As System.Windows.Forms.Label
    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents panelmapping As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents ColumnMappingPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents DateFormatPanel As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents pnlUseBatchAsMetadata As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileAsMetadataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents AllowFillInSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents DoNotAddNewValuesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesRegardlessOption As System.Windows.Forms.RadioButton
    Friend WithEvents AddNewValuesOnlyFillInChoiceEnabled As System.Windows.Forms.RadioButton
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents FailSafeSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MigrateWithErrorsOrWaningsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
End Class
End Namespace
