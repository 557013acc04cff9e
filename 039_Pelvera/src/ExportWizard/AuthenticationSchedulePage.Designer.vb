Namespace ExportWizard
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class AuthenticationSchedulePage
        Inherits WizardViews.WizardPageBase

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
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AuthenticationSchedulePage))
            Me.TaskNameTextBox = New System.Windows.Forms.TextBox()
            Me.ManualRunRadio = New System.Windows.Forms.RadioButton()
            Me.ScheduledRunRadio = New System.Windows.Forms.RadioButton()
            Me.NoScheduleRadio = New System.Windows.Forms.RadioButton()
            Me.TaskNameLabel = New System.Windows.Forms.Label()
            Me.ContinueWithWarningsCheck = New System.Windows.Forms.CheckBox()
            Me.RunModeGroup = New System.Windows.Forms.GroupBox()
            Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.FederatedAuthGroup = New System.Windows.Forms.GroupBox()
            Me.FederatedPanel = New System.Windows.Forms.FlowLayoutPanel()
            Me.FederatedLoginRadio = New System.Windows.Forms.RadioButton()
            Me.SiteInfoLinkLabel = New System.Windows.Forms.LinkLabel()
            Me.AuthenticationPanel = New System.Windows.Forms.Panel()
            Me.ScheduleSettingsGroup = New System.Windows.Forms.GroupBox()
            Me.ScheduleSettingsPanel = New System.Windows.Forms.Panel()
            Me.RunTypeLabel = New System.Windows.Forms.Label()
            Me.MonthlyOptionsGroup = New System.Windows.Forms.GroupBox()
            Me.MonthlyDetailsButton = New System.Windows.Forms.Button()
            Me.WeekDayLabel = New System.Windows.Forms.Label()
            Me.WeekDayCombo = New System.Windows.Forms.ComboBox()
            Me.WeekPartCombo = New System.Windows.Forms.ComboBox()
            Me.WeekPartRadio = New System.Windows.Forms.RadioButton()
            Me.DayOfMonthLabel = New System.Windows.Forms.Label()
            Me.DayOfMonthNumeric = New System.Windows.Forms.NumericUpDown()
            Me.DayOfMonthRadio = New System.Windows.Forms.RadioButton()
            Me.RecurrenceLabel = New System.Windows.Forms.Label()
            Me.StartTimeLabel = New System.Windows.Forms.Label()
            Me.DailyOptionsGroup = New System.Windows.Forms.GroupBox()
            Me.DaysIntervalNumeric = New System.Windows.Forms.NumericUpDown()
            Me.DailyEveryLabel = New System.Windows.Forms.Label()
            Me.DaysLabel = New System.Windows.Forms.Label()
            Me.StartTimePicker = New System.Windows.Forms.DateTimePicker()
            Me.StartTimeSettingsButton = New System.Windows.Forms.Button()
            Me.ScheduleRunTypeCombo = New System.Windows.Forms.ComboBox()
            Me.IdleOptionsGroup = New System.Windows.Forms.GroupBox()
            Me.IdleUnitLabel = New System.Windows.Forms.Label()
            Me.IdleIntervalNumeric = New System.Windows.Forms.NumericUpDown()
            Me.IdleDescriptionLabel = New System.Windows.Forms.Label()
            Me.CredentialsButton = New System.Windows.Forms.Button()
            Me.ScheduleSummaryLabel = New System.Windows.Forms.Label()
            Me.WeeklyOptionsGroup = New System.Windows.Forms.GroupBox()
            Me.SundayCheck = New System.Windows.Forms.CheckBox()
            Me.SaturdayCheck = New System.Windows.Forms.CheckBox()
            Me.FridayCheck = New System.Windows.Forms.CheckBox()
            Me.ThursdayCheck = New System.Windows.Forms.CheckBox()
            Me.WednesdayCheck = New System.Windows.Forms.CheckBox()
            Me.TuesdayCheck = New System.Windows.Forms.CheckBox()
            Me.MondayCheck = New System.Windows.Forms.CheckBox()
            Me.WeeksLabel = New System.Windows.Forms.Label()
            Me.WeeksIntervalNumeric = New System.Windows.Forms.NumericUpDown()
            Me.WeeklyEveryLabel = New System.Windows.Forms.Label()
            Me.OneTimeOptionsGroup = New System.Windows.Forms.GroupBox()
            Me.OneTimeDatePicker = New System.Windows.Forms.DateTimePicker()
            Me.OneTimeDateLabel = New System.Windows.Forms.Label()
            Me.ScheduleUserNameTextBox = New System.Windows.Forms.TextBox()
            Me.CredentialsGroup = New System.Windows.Forms.GroupBox()
            Me.CustomCredentialsPanel = New System.Windows.Forms.Panel()
            Me.SourceAccountLabel = New System.Windows.Forms.Label()
            Me.DestinationWarningIcon = New System.Windows.Forms.PictureBox()
            Me.DestinationAccountLabel = New System.Windows.Forms.Label()
            Me.SourceWarningIcon = New System.Windows.Forms.PictureBox()
            Me.SourceAccountCombo = New System.Windows.Forms.ComboBox()
            Me.DestinationAccountButton = New System.Windows.Forms.Button()
            Me.DestinationAccountCombo = New System.Windows.Forms.ComboBox()
            Me.SourceAccountButton = New System.Windows.Forms.Button()
            Me.CustomUserRadio = New System.Windows.Forms.RadioButton()
            Me.CurrentUserRadio = New System.Windows.Forms.RadioButton()
            Me.MixedCredentialsGroup = New System.Windows.Forms.GroupBox()
            Me.MixedWarningIcon = New System.Windows.Forms.PictureBox()
            Me.MixedCurrentUserRadio = New System.Windows.Forms.RadioButton()
            Me.MixedAccountCombo = New System.Windows.Forms.ComboBox()
            Me.MixedAccountButton = New System.Windows.Forms.Button()
            Me.MixedCustomUserRadio = New System.Windows.Forms.RadioButton()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.RunModeGroup.SuspendLayout()
            Me.FederatedAuthGroup.SuspendLayout()
            Me.FederatedPanel.SuspendLayout()
            Me.AuthenticationPanel.SuspendLayout()
            Me.ScheduleSettingsGroup.SuspendLayout()
            Me.ScheduleSettingsPanel.SuspendLayout()
            Me.MonthlyOptionsGroup.SuspendLayout()
            CType(Me.DayOfMonthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.DailyOptionsGroup.SuspendLayout()
            CType(Me.DaysIntervalNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.IdleOptionsGroup.SuspendLayout()
            CType(Me.IdleIntervalNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.WeeklyOptionsGroup.SuspendLayout()
            CType(Me.WeeksIntervalNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.OneTimeOptionsGroup.SuspendLayout()
            Me.CredentialsGroup.SuspendLayout()
            Me.CustomCredentialsPanel.SuspendLayout()
            CType(Me.DestinationWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SourceWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.MixedCredentialsGroup.SuspendLayout()
            CType(Me.MixedWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'TaskNameTextBox
            '
            Me.TaskNameTextBox.Location = New System.Drawing.Point(111, 3)
            Me.TaskNameTextBox.Name = Strings2.fto()
            Me.TaskNameTextBox.Size = New System.Drawing.Size(316, 20)
            Me.TaskNameTextBox.TabIndex = 62
            '
            'ManualRunRadio
            '
            Me.ManualRunRadio.AutoSize = True
            Me.ManualRunRadio.Checked = True
            Me.ManualRunRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ManualRunRadio.Location = New System.Drawing.Point(14, 50)
            Me.ManualRunRadio.Name = Strings2.ftp()
            Me.ManualRunRadio.Size = New System.Drawing.Size(74, 18)
            Me.ManualRunRadio.TabIndex = 64
            Me.ManualRunRadio.TabStop = True
            Me.ManualRunRadio.Text = Strings2.ftq()
            '
            'ScheduledRunRadio
            '
            Me.ScheduledRunRadio.AutoSize = True
            Me.ScheduledRunRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ScheduledRunRadio.Location = New System.Drawing.Point(14, 74)
            Me.ScheduledRunRadio.Name = Strings2.ftr()
            Me.ScheduledRunRadio.Size = New System.Drawing.Size(76, 18)
            Me.ScheduledRunRadio.TabIndex = 66
            Me.ScheduledRunRadio.Text = Strings2.fts()
            '
            'NoScheduleRadio
            '
            Me.NoScheduleRadio.AutoSize = True
            Me.NoScheduleRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.NoScheduleRadio.Location = New System.Drawing.Point(14, 26)
            Me.NoScheduleRadio.Name = Strings2.ftt()
            Me.NoScheduleRadio.Size = New System.Drawing.Size(74, 18)
            Me.NoScheduleRadio.TabIndex = 65
            Me.NoScheduleRadio.Text = Strings2.ftu()
            '
            'TaskNameLabel
            '
            Me.TaskNameLabel.AutoSize = True
            Me.TaskNameLabel.Location = New System.Drawing.Point(14, 6)
            Me.TaskNameLabel.Name = Strings2.ftv()
            Me.TaskNameLabel.Size = New System.Drawing.Size(65, 13)
            Me.TaskNameLabel.TabIndex = 61
            Me.TaskNameLabel.Text = Strings2.ftw()
            Me.TaskNameLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'ContinueWithWarningsCheck
            '
            Me.ContinueWithWarningsCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
            Me.ContinueWithWarningsCheck.Checked = True
            Me.ContinueWithWarningsCheck.CheckState = System.Windows.Forms.CheckState.Checked
            Me.ContinueWithWarningsCheck.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.ContinueWithWarningsCheck.Location = New System.Drawing.Point(0, 327)
            Me.ContinueWithWarningsCheck.Name = Strings2.ftx()
            Me.ContinueWithWarningsCheck.Size = New System.Drawing.Size(686, 33)
            Me.ContinueWithWarningsCheck.TabIndex = 0
            Me.ContinueWithWarningsCheck.Text = resources.GetString(Strings2.fty())
            Me.ContinueWithWarningsCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.ContinueWithWarningsCheck.UseVisualStyleBackColor = True
            '
            'RunModeGroup
            '
            Me.RunModeGroup.Controls.Add(Me.ManualRunRadio)
            Me.RunModeGroup.Controls.Add(Me.ScheduledRunRadio)
            Me.RunModeGroup.Controls.Add(Me.NoScheduleRadio)
            Me.RunModeGroup.Location = New System.Drawing.Point(7, 29)
            Me.RunModeGroup.Name = Strings2.ftz()
            Me.RunModeGroup.Size = New System.Drawing.Size(91, 108)
            Me.RunModeGroup.TabIndex = 85
            Me.RunModeGroup.TabStop = False
            Me.RunModeGroup.Text = Strings2.fua()
            '
            'HintToolTip
            '
            Me.HintToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
            Me.HintToolTip.ToolTipTitle = Strings2.ªҖ()
            '
            'FederatedAuthGroup
            '
            Me.FederatedAuthGroup.Controls.Add(Me.FederatedPanel)
            Me.FederatedAuthGroup.Dock = System.Windows.Forms.DockStyle.Top
            Me.FederatedAuthGroup.Location = New System.Drawing.Point(0, 0)
            Me.FederatedAuthGroup.Name = Strings2.fub()
            Me.FederatedAuthGroup.Size = New System.Drawing.Size(579, 47)
            Me.FederatedAuthGroup.TabIndex = 87
            Me.FederatedAuthGroup.TabStop = False
            Me.FederatedAuthGroup.Text = Strings2.fuc()
            Me.FederatedAuthGroup.Visible = False
            '
            'FederatedPanel
            '
            Me.FederatedPanel.Controls.Add(Me.FederatedLoginRadio)
            Me.FederatedPanel.Controls.Add(Me.SiteInfoLinkLabel)
            Me.FederatedPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.FederatedPanel.Location = New System.Drawing.Point(3, 16)
            Me.FederatedPanel.Name = Strings2.fud()
            Me.FederatedPanel.Padding = New System.Windows.Forms.Padding(5, 2, 0, 0)
            Me.FederatedPanel.Size = New System.Drawing.Size(573, 28)
            Me.FederatedPanel.TabIndex = 7
            '
            'FederatedLoginRadio
            '
            Me.FederatedLoginRadio.AutoSize = True
            Me.FederatedLoginRadio.Checked = True
            Me.FederatedLoginRadio.Location = New System.Drawing.Point(8, 5)
            Me.FederatedLoginRadio.Name = Strings2.fue()
            Me.FederatedLoginRadio.Size = New System.Drawing.Size(304, 17)
            Me.FederatedLoginRadio.TabIndex = 0
            Me.FederatedLoginRadio.TabStop = True
            Me.FederatedLoginRadio.Text = Strings2.fuf()
            Me.FederatedLoginRadio.UseVisualStyleBackColor = True
            '
            'SiteInfoLinkLabel
            '
            Me.SiteInfoLinkLabel.AutoSize = True
            Me.SiteInfoLinkLabel.LinkArea = New System.Windows.Forms.LinkArea(24, 17)
            Me.SiteInfoLinkLabel.Location = New System.Drawing.Point(318, 2)
            Me.SiteInfoLinkLabel.Name = Strings2.fug()
            Me.SiteInfoLinkLabel.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
            Me.SiteInfoLinkLabel.Size = New System.Drawing.Size(235, 21)
            Me.SiteInfoLinkLabel.TabIndex = 6
            Me.SiteInfoLinkLabel.TabStop = True
            Me.SiteInfoLinkLabel.Text = Strings2.fuh()
            Me.SiteInfoLinkLabel.UseCompatibleTextRendering = True
            '
            'AuthenticationPanel
            '
            Me.AuthenticationPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AuthenticationPanel.Controls.Add(Me.ScheduleSettingsGroup)
            Me.AuthenticationPanel.Controls.Add(Me.CredentialsGroup)
            Me.AuthenticationPanel.Controls.Add(Me.MixedCredentialsGroup)
            Me.AuthenticationPanel.Controls.Add(Me.FederatedAuthGroup)
            Me.AuthenticationPanel.Location = New System.Drawing.Point(104, 29)
            Me.AuthenticationPanel.Name = Strings2.fui()
            Me.AuthenticationPanel.Size = New System.Drawing.Size(579, 331)
            Me.AuthenticationPanel.TabIndex = 88
            '
            'ScheduleSettingsGroup
            '
            Me.ScheduleSettingsGroup.Controls.Add(Me.ScheduleSettingsPanel)
            Me.ScheduleSettingsGroup.Dock = System.Windows.Forms.DockStyle.Top
            Me.ScheduleSettingsGroup.Enabled = False
            Me.ScheduleSettingsGroup.Location = New System.Drawing.Point(0, 239)
            Me.ScheduleSettingsGroup.Name = Strings2.fuj()
            Me.ScheduleSettingsGroup.Size = New System.Drawing.Size(579, 200)
            Me.ScheduleSettingsGroup.TabIndex = 89
            Me.ScheduleSettingsGroup.TabStop = False
            Me.ScheduleSettingsGroup.Text = Strings2.fuk()
            '
            'ScheduleSettingsPanel
            '
            Me.ScheduleSettingsPanel.Controls.Add(Me.RunTypeLabel)
            Me.ScheduleSettingsPanel.Controls.Add(Me.MonthlyOptionsGroup)
            Me.ScheduleSettingsPanel.Controls.Add(Me.RecurrenceLabel)
            Me.ScheduleSettingsPanel.Controls.Add(Me.StartTimeLabel)
            Me.ScheduleSettingsPanel.Controls.Add(Me.DailyOptionsGroup)
            Me.ScheduleSettingsPanel.Controls.Add(Me.StartTimePicker)
            Me.ScheduleSettingsPanel.Controls.Add(Me.StartTimeSettingsButton)
            Me.ScheduleSettingsPanel.Controls.Add(Me.ScheduleRunTypeCombo)
            Me.ScheduleSettingsPanel.Controls.Add(Me.IdleOptionsGroup)
            Me.ScheduleSettingsPanel.Controls.Add(Me.CredentialsButton)
            Me.ScheduleSettingsPanel.Controls.Add(Me.ScheduleSummaryLabel)
            Me.ScheduleSettingsPanel.Controls.Add(Me.WeeklyOptionsGroup)
            Me.ScheduleSettingsPanel.Controls.Add(Me.OneTimeOptionsGroup)
            Me.ScheduleSettingsPanel.Controls.Add(Me.ScheduleUserNameTextBox)
            Me.ScheduleSettingsPanel.Location = New System.Drawing.Point(6, 20)
            Me.ScheduleSettingsPanel.Name = Strings2.ful()
            Me.ScheduleSettingsPanel.Size = New System.Drawing.Size(498, 176)
            Me.ScheduleSettingsPanel.TabIndex = 89
            '
            'RunTypeLabel
            '
            Me.RunTypeLabel.AutoSize = True
            Me.RunTypeLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.RunTypeLabel.Location = New System.Drawing.Point(3, 2)
            Me.RunTypeLabel.Name = Strings2.elu()
            Me.RunTypeLabel.Size = New System.Drawing.Size(45, 13)
            Me.RunTypeLabel.TabIndex = 67
            Me.RunTypeLabel.Text = Strings2.fum()
            Me.RunTypeLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'MonthlyOptionsGroup
            '
            Me.MonthlyOptionsGroup.Controls.Add(Me.MonthlyDetailsButton)
            Me.MonthlyOptionsGroup.Controls.Add(Me.WeekDayLabel)
            Me.MonthlyOptionsGroup.Controls.Add(Me.WeekDayCombo)
            Me.MonthlyOptionsGroup.Controls.Add(Me.WeekPartCombo)
            Me.MonthlyOptionsGroup.Controls.Add(Me.WeekPartRadio)
            Me.MonthlyOptionsGroup.Controls.Add(Me.DayOfMonthLabel)
            Me.MonthlyOptionsGroup.Controls.Add(Me.DayOfMonthNumeric)
            Me.MonthlyOptionsGroup.Controls.Add(Me.DayOfMonthRadio)
            Me.MonthlyOptionsGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.MonthlyOptionsGroup.Location = New System.Drawing.Point(3, 56)
            Me.MonthlyOptionsGroup.Name = Strings2.fun()
            Me.MonthlyOptionsGroup.Size = New System.Drawing.Size(492, 80)
            Me.MonthlyOptionsGroup.TabIndex = 78
            Me.MonthlyOptionsGroup.TabStop = False
            Me.MonthlyOptionsGroup.Text = Strings2.fuo()
            Me.MonthlyOptionsGroup.Visible = False
            '
            'MonthlyDetailsButton
            '
            Me.MonthlyDetailsButton.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.MonthlyDetailsButton.Location = New System.Drawing.Point(376, 48)
            Me.MonthlyDetailsButton.Name = Strings2.fup()
            Me.MonthlyDetailsButton.Size = New System.Drawing.Size(111, 23)
            Me.MonthlyDetailsButton.TabIndex = 7
            Me.MonthlyDetailsButton.Text = Strings2.fuq()
            '
            'WeekDayLabel
            '
            Me.WeekDayLabel.AutoSize = True
            Me.WeekDayLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WeekDayLabel.Location = New System.Drawing.Point(292, 52)
            Me.WeekDayLabel.Name = Strings2.deu()
            Me.WeekDayLabel.Size = New System.Drawing.Size(77, 13)
            Me.WeekDayLabel.TabIndex = 6
            Me.WeekDayLabel.Text = Strings2.fur()
            '
            'WeekDayCombo
            '
            Me.WeekDayCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.WeekDayCombo.Items.AddRange(New Object() {Strings2.ªҲ(), Strings2.ªҳ(), Strings2.ªҸ(), Strings2.ªҹ(), Strings2.ªҺ(), Strings2.ªһ(), Strings2.ªҰ()})
            Me.WeekDayCombo.Location = New System.Drawing.Point(172, 48)
            Me.WeekDayCombo.Name = Strings2.fus()
            Me.WeekDayCombo.Size = New System.Drawing.Size(116, 21)
            Me.WeekDayCombo.TabIndex = 5
            '
            'WeekPartCombo
            '
            Me.WeekPartCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.WeekPartCombo.Items.AddRange(New Object() {Strings2.fut(), Strings2.fuu(), Strings2.fuv(), Strings2.fuw(), Strings2.fux()})
            Me.WeekPartCombo.Location = New System.Drawing.Point(64, 48)
            Me.WeekPartCombo.Name = Strings2.fuy()
            Me.WeekPartCombo.Size = New System.Drawing.Size(104, 21)
            Me.WeekPartCombo.TabIndex = 4
            '
            'WeekPartRadio
            '
            Me.WeekPartRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WeekPartRadio.Location = New System.Drawing.Point(20, 48)
            Me.WeekPartRadio.Name = Strings2.fuz()
            Me.WeekPartRadio.Size = New System.Drawing.Size(48, 24)
            Me.WeekPartRadio.TabIndex = 3
            Me.WeekPartRadio.Text = Strings2.fva()
            '
            'DayOfMonthLabel
            '
            Me.DayOfMonthLabel.AutoSize = True
            Me.DayOfMonthLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.DayOfMonthLabel.Location = New System.Drawing.Point(128, 24)
            Me.DayOfMonthLabel.Name = Strings2.fvb()
            Me.DayOfMonthLabel.Size = New System.Drawing.Size(77, 13)
            Me.DayOfMonthLabel.TabIndex = 2
            Me.DayOfMonthLabel.Text = Strings2.fur()
            '
            'DayOfMonthNumeric
            '
            Me.DayOfMonthNumeric.Location = New System.Drawing.Point(64, 24)
            Me.DayOfMonthNumeric.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
            Me.DayOfMonthNumeric.Name = Strings2.fvc()
            Me.DayOfMonthNumeric.Size = New System.Drawing.Size(56, 20)
            Me.DayOfMonthNumeric.TabIndex = 1
            Me.DayOfMonthNumeric.Tag = Strings2.fvd()
            '
            'DayOfMonthRadio
            '
            Me.DayOfMonthRadio.Checked = True
            Me.DayOfMonthRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.DayOfMonthRadio.Location = New System.Drawing.Point(20, 24)
            Me.DayOfMonthRadio.Name = Strings2.fve()
            Me.DayOfMonthRadio.Size = New System.Drawing.Size(48, 15)
            Me.DayOfMonthRadio.TabIndex = 0
            Me.DayOfMonthRadio.TabStop = True
            Me.DayOfMonthRadio.Text = Strings2.fvf()
            '
            'RecurrenceLabel
            '
            Me.RecurrenceLabel.AutoSize = True
            Me.RecurrenceLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.RecurrenceLabel.Location = New System.Drawing.Point(3, 29)
            Me.RecurrenceLabel.Name = Strings2.fvg()
            Me.RecurrenceLabel.Size = New System.Drawing.Size(55, 13)
            Me.RecurrenceLabel.TabIndex = 70
            Me.RecurrenceLabel.Text = Strings2.fvh()
            Me.RecurrenceLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'StartTimeLabel
            '
            Me.StartTimeLabel.AutoSize = True
            Me.StartTimeLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.StartTimeLabel.Location = New System.Drawing.Point(212, 29)
            Me.StartTimeLabel.Name = Strings2.dsm()
            Me.StartTimeLabel.Size = New System.Drawing.Size(54, 13)
            Me.StartTimeLabel.TabIndex = 72
            Me.StartTimeLabel.Text = Strings2.fvi()
            Me.StartTimeLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'DailyOptionsGroup
            '
            Me.DailyOptionsGroup.Controls.Add(Me.DaysIntervalNumeric)
            Me.DailyOptionsGroup.Controls.Add(Me.DailyEveryLabel)
            Me.DailyOptionsGroup.Controls.Add(Me.DaysLabel)
            Me.DailyOptionsGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.DailyOptionsGroup.ForeColor = System.Drawing.SystemColors.ControlText
            Me.DailyOptionsGroup.Location = New System.Drawing.Point(3, 56)
            Me.DailyOptionsGroup.Name = Strings2.fvj()
            Me.DailyOptionsGroup.Size = New System.Drawing.Size(292, 80)
            Me.DailyOptionsGroup.TabIndex = 76
            Me.DailyOptionsGroup.TabStop = False
            Me.DailyOptionsGroup.Text = Strings2.fvk()
            Me.DailyOptionsGroup.Visible = False
            '
            'DaysIntervalNumeric
            '
            Me.DaysIntervalNumeric.Location = New System.Drawing.Point(65, 24)
            Me.DaysIntervalNumeric.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
            Me.DaysIntervalNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.DaysIntervalNumeric.Name = Strings2.fvl()
            Me.DaysIntervalNumeric.Size = New System.Drawing.Size(64, 20)
            Me.DaysIntervalNumeric.TabIndex = 1
            Me.DaysIntervalNumeric.Tag = Strings2.fvm()
            Me.DaysIntervalNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
            '
            'DailyEveryLabel
            '
            Me.DailyEveryLabel.AutoSize = True
            Me.DailyEveryLabel.BackColor = System.Drawing.SystemColors.Control
            Me.DailyEveryLabel.Cursor = System.Windows.Forms.Cursors.Default
            Me.DailyEveryLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.DailyEveryLabel.ForeColor = System.Drawing.SystemColors.ControlText
            Me.DailyEveryLabel.Location = New System.Drawing.Point(20, 24)
            Me.DailyEveryLabel.Name = Strings2.fvn()
            Me.DailyEveryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.DailyEveryLabel.Size = New System.Drawing.Size(34, 13)
            Me.DailyEveryLabel.TabIndex = 0
            Me.DailyEveryLabel.Text = Strings2.fvo()
            '
            'DaysLabel
            '
            Me.DaysLabel.AutoSize = True
            Me.DaysLabel.BackColor = System.Drawing.SystemColors.Control
            Me.DaysLabel.Cursor = System.Windows.Forms.Cursors.Default
            Me.DaysLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.DaysLabel.ForeColor = System.Drawing.SystemColors.ControlText
            Me.DaysLabel.Location = New System.Drawing.Point(137, 24)
            Me.DaysLabel.Name = Strings2.fvp()
            Me.DaysLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.DaysLabel.Size = New System.Drawing.Size(35, 13)
            Me.DaysLabel.TabIndex = 2
            Me.DaysLabel.Text = Strings2.fvq()
            '
            'StartTimePicker
            '
            Me.StartTimePicker.CustomFormat = ""
            Me.StartTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
            Me.StartTimePicker.Location = New System.Drawing.Point(273, 29)
            Me.StartTimePicker.Name = Strings2.fvr()
            Me.StartTimePicker.ShowUpDown = True
            Me.StartTimePicker.Size = New System.Drawing.Size(100, 20)
            Me.StartTimePicker.TabIndex = 73
            Me.StartTimePicker.Value = New Date(2006, 8, 8, 11, 32, 0, 0)
            '
            'StartTimeSettingsButton
            '
            Me.StartTimeSettingsButton.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.StartTimeSettingsButton.Location = New System.Drawing.Point(379, 29)
            Me.StartTimeSettingsButton.Name = Strings2.fvs()
            Me.StartTimeSettingsButton.Size = New System.Drawing.Size(111, 23)
            Me.StartTimeSettingsButton.TabIndex = 74
            Me.StartTimeSettingsButton.Text = Strings2.fvt()
            '
            'ScheduleRunTypeCombo
            '
            Me.ScheduleRunTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ScheduleRunTypeCombo.Items.AddRange(New Object() {Strings2.ªү(), Strings2.ªҮ(), Strings2.ªң(), Strings2.ªӘ(), Strings2.ªә(), Strings2.ªӨ(), Strings2.ªө()})
            Me.ScheduleRunTypeCombo.Location = New System.Drawing.Point(66, 29)
            Me.ScheduleRunTypeCombo.Name = Strings2.fvu()
            Me.ScheduleRunTypeCombo.Size = New System.Drawing.Size(140, 21)
            Me.ScheduleRunTypeCombo.TabIndex = 71
            '
            'IdleOptionsGroup
            '
            Me.IdleOptionsGroup.Controls.Add(Me.IdleUnitLabel)
            Me.IdleOptionsGroup.Controls.Add(Me.IdleIntervalNumeric)
            Me.IdleOptionsGroup.Controls.Add(Me.IdleDescriptionLabel)
            Me.IdleOptionsGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.IdleOptionsGroup.Location = New System.Drawing.Point(3, 56)
            Me.IdleOptionsGroup.Name = Strings2.fvv()
            Me.IdleOptionsGroup.Size = New System.Drawing.Size(352, 80)
            Me.IdleOptionsGroup.TabIndex = 80
            Me.IdleOptionsGroup.TabStop = False
            Me.IdleOptionsGroup.Text = Strings2.fvw()
            Me.IdleOptionsGroup.Visible = False
            '
            'IdleUnitLabel
            '
            Me.IdleUnitLabel.AutoSize = True
            Me.IdleUnitLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.IdleUnitLabel.Location = New System.Drawing.Point(276, 24)
            Me.IdleUnitLabel.Name = Strings2.fvx()
            Me.IdleUnitLabel.Size = New System.Drawing.Size(49, 13)
            Me.IdleUnitLabel.TabIndex = 2
            Me.IdleUnitLabel.Text = Strings2.fvy()
            '
            'IdleIntervalNumeric
            '
            Me.IdleIntervalNumeric.Location = New System.Drawing.Point(212, 24)
            Me.IdleIntervalNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
            Me.IdleIntervalNumeric.Name = Strings2.fvz()
            Me.IdleIntervalNumeric.Size = New System.Drawing.Size(56, 20)
            Me.IdleIntervalNumeric.TabIndex = 1
            Me.IdleIntervalNumeric.Tag = Strings2.fwa()
            '
            'IdleDescriptionLabel
            '
            Me.IdleDescriptionLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.IdleDescriptionLabel.Location = New System.Drawing.Point(20, 24)
            Me.IdleDescriptionLabel.Name = Strings2.fwb()
            Me.IdleDescriptionLabel.Size = New System.Drawing.Size(208, 23)
            Me.IdleDescriptionLabel.TabIndex = 0
            Me.IdleDescriptionLabel.Text = Strings2.fwc()
            '
            'CredentialsButton
            '
            Me.CredentialsButton.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CredentialsButton.Location = New System.Drawing.Point(379, 2)
            Me.CredentialsButton.Name = Strings2.fwd()
            Me.CredentialsButton.Size = New System.Drawing.Size(111, 23)
            Me.CredentialsButton.TabIndex = 69
            Me.CredentialsButton.Text = Strings2.fwe()
            '
            'ScheduleSummaryLabel
            '
            Me.ScheduleSummaryLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ScheduleSummaryLabel.Location = New System.Drawing.Point(3, 140)
            Me.ScheduleSummaryLabel.Name = Strings2.fwf()
            Me.ScheduleSummaryLabel.Size = New System.Drawing.Size(492, 33)
            Me.ScheduleSummaryLabel.TabIndex = 75
            Me.ScheduleSummaryLabel.Text = Strings2.fwg()
            '
            'WeeklyOptionsGroup
            '
            Me.WeeklyOptionsGroup.Controls.Add(Me.SundayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.SaturdayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.FridayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.ThursdayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.WednesdayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.TuesdayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.MondayCheck)
            Me.WeeklyOptionsGroup.Controls.Add(Me.WeeksLabel)
            Me.WeeklyOptionsGroup.Controls.Add(Me.WeeksIntervalNumeric)
            Me.WeeklyOptionsGroup.Controls.Add(Me.WeeklyEveryLabel)
            Me.WeeklyOptionsGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WeeklyOptionsGroup.Location = New System.Drawing.Point(3, 56)
            Me.WeeklyOptionsGroup.Name = Strings2.fwh()
            Me.WeeklyOptionsGroup.Size = New System.Drawing.Size(492, 80)
            Me.WeeklyOptionsGroup.TabIndex = 77
            Me.WeeklyOptionsGroup.TabStop = False
            Me.WeeklyOptionsGroup.Text = Strings2.fwi()
            Me.WeeklyOptionsGroup.Visible = False
            '
            'SundayCheck
            '
            Me.SundayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.SundayCheck.Location = New System.Drawing.Point(328, 44)
            Me.SundayCheck.Name = Strings2.fwj()
            Me.SundayCheck.Size = New System.Drawing.Size(44, 16)
            Me.SundayCheck.TabIndex = 9
            Me.SundayCheck.Text = Strings2.fwk()
            '
            'SaturdayCheck
            '
            Me.SaturdayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.SaturdayCheck.Location = New System.Drawing.Point(276, 44)
            Me.SaturdayCheck.Name = Strings2.jpm()
            Me.SaturdayCheck.Size = New System.Drawing.Size(44, 16)
            Me.SaturdayCheck.TabIndex = 8
            Me.SaturdayCheck.Text = Strings2.fwl()
            '
            'FridayCheck
            '
            Me.FridayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.FridayCheck.Location = New System.Drawing.Point(220, 44)
            Me.FridayCheck.Name = Strings2.fwm()
            Me.FridayCheck.Size = New System.Drawing.Size(44, 16)
            Me.FridayCheck.TabIndex = 7
            Me.FridayCheck.Text = Strings2.fwn()
            '
            'ThursdayCheck
            '
            Me.ThursdayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ThursdayCheck.Location = New System.Drawing.Point(376, 24)
            Me.ThursdayCheck.Name = Strings2.fwo()
            Me.ThursdayCheck.Size = New System.Drawing.Size(44, 16)
            Me.ThursdayCheck.TabIndex = 6
            Me.ThursdayCheck.Text = Strings2.fwp()
            '
            'WednesdayCheck
            '
            Me.WednesdayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WednesdayCheck.Location = New System.Drawing.Point(328, 24)
            Me.WednesdayCheck.Name = Strings2.fwq()
            Me.WednesdayCheck.Size = New System.Drawing.Size(48, 16)
            Me.WednesdayCheck.TabIndex = 5
            Me.WednesdayCheck.Text = Strings2.fwr()
            '
            'TuesdayCheck
            '
            Me.TuesdayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.TuesdayCheck.Location = New System.Drawing.Point(276, 24)
            Me.TuesdayCheck.Name = Strings2.fws()
            Me.TuesdayCheck.Size = New System.Drawing.Size(44, 16)
            Me.TuesdayCheck.TabIndex = 4
            Me.TuesdayCheck.Text = Strings2.fwt()
            '
            'MondayCheck
            '
            Me.MondayCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.MondayCheck.Location = New System.Drawing.Point(220, 24)
            Me.MondayCheck.Name = Strings2.fwu()
            Me.MondayCheck.Size = New System.Drawing.Size(44, 16)
            Me.MondayCheck.TabIndex = 3
            Me.MondayCheck.Text = Strings2.fwv()
            '
            'WeeksLabel
            '
            Me.WeeksLabel.AutoSize = True
            Me.WeeksLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WeeksLabel.Location = New System.Drawing.Point(145, 24)
            Me.WeeksLabel.Name = Strings2.fww()
            Me.WeeksLabel.Size = New System.Drawing.Size(59, 13)
            Me.WeeksLabel.TabIndex = 2
            Me.WeeksLabel.Text = Strings2.fwx()
            '
            'WeeksIntervalNumeric
            '
            Me.WeeksIntervalNumeric.Location = New System.Drawing.Point(65, 24)
            Me.WeeksIntervalNumeric.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
            Me.WeeksIntervalNumeric.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.WeeksIntervalNumeric.Name = Strings2.fwy()
            Me.WeeksIntervalNumeric.Size = New System.Drawing.Size(76, 20)
            Me.WeeksIntervalNumeric.TabIndex = 1
            Me.WeeksIntervalNumeric.Tag = Strings2.fvm()
            Me.WeeksIntervalNumeric.Value = New Decimal(New Integer() {1, 0, 0, 0})
            '
            'WeeklyEveryLabel
            '
            Me.WeeklyEveryLabel.AutoSize = True
            Me.WeeklyEveryLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.WeeklyEveryLabel.Location = New System.Drawing.Point(20, 24)
            Me.WeeklyEveryLabel.Name = Strings2.fwz()
            Me.WeeklyEveryLabel.Size = New System.Drawing.Size(34, 13)
            Me.WeeklyEveryLabel.TabIndex = 0
            Me.WeeklyEveryLabel.Text = Strings2.fvo()
            '
            'OneTimeOptionsGroup
            '
            Me.OneTimeOptionsGroup.Controls.Add(Me.OneTimeDatePicker)
            Me.OneTimeOptionsGroup.Controls.Add(Me.OneTimeDateLabel)
            Me.OneTimeOptionsGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.OneTimeOptionsGroup.Location = New System.Drawing.Point(3, 56)
            Me.OneTimeOptionsGroup.Name = Strings2.fxa()
            Me.OneTimeOptionsGroup.Size = New System.Drawing.Size(316, 80)
            Me.OneTimeOptionsGroup.TabIndex = 79
            Me.OneTimeOptionsGroup.TabStop = False
            Me.OneTimeOptionsGroup.Text = Strings2.fxb()
            Me.OneTimeOptionsGroup.Visible = False
            '
            'OneTimeDatePicker
            '
            Me.OneTimeDatePicker.Location = New System.Drawing.Point(64, 24)
            Me.OneTimeDatePicker.Name = Strings2.fxc()
            Me.OneTimeDatePicker.Size = New System.Drawing.Size(192, 20)
            Me.OneTimeDatePicker.TabIndex = 1
            '
            'OneTimeDateLabel
            '
            Me.OneTimeDateLabel.AutoSize = True
            Me.OneTimeDateLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.OneTimeDateLabel.Location = New System.Drawing.Point(20, 24)
            Me.OneTimeDateLabel.Name = Strings2.fxd()
            Me.OneTimeDateLabel.Size = New System.Drawing.Size(45, 13)
            Me.OneTimeDateLabel.TabIndex = 0
            Me.OneTimeDateLabel.Text = Strings2.fxe()
            '
            'ScheduleUserNameTextBox
            '
            Me.ScheduleUserNameTextBox.Location = New System.Drawing.Point(66, 2)
            Me.ScheduleUserNameTextBox.Name = Strings2.fxf()
            Me.ScheduleUserNameTextBox.ReadOnly = True
            Me.ScheduleUserNameTextBox.Size = New System.Drawing.Size(307, 20)
            Me.ScheduleUserNameTextBox.TabIndex = 68
            '
            'CredentialsGroup
            '
            Me.CredentialsGroup.Controls.Add(Me.CustomCredentialsPanel)
            Me.CredentialsGroup.Controls.Add(Me.CustomUserRadio)
            Me.CredentialsGroup.Controls.Add(Me.CurrentUserRadio)
            Me.CredentialsGroup.Dock = System.Windows.Forms.DockStyle.Top
            Me.CredentialsGroup.Location = New System.Drawing.Point(0, 123)
            Me.CredentialsGroup.Name = Strings2.fxg()
            Me.CredentialsGroup.Size = New System.Drawing.Size(579, 116)
            Me.CredentialsGroup.TabIndex = 91
            Me.CredentialsGroup.TabStop = False
            Me.CredentialsGroup.Text = Strings2.fxh()
            Me.CredentialsGroup.Visible = False
            '
            'CustomCredentialsPanel
            '
            Me.CustomCredentialsPanel.Controls.Add(Me.SourceAccountLabel)
            Me.CustomCredentialsPanel.Controls.Add(Me.DestinationWarningIcon)
            Me.CustomCredentialsPanel.Controls.Add(Me.DestinationAccountLabel)
            Me.CustomCredentialsPanel.Controls.Add(Me.SourceWarningIcon)
            Me.CustomCredentialsPanel.Controls.Add(Me.SourceAccountCombo)
            Me.CustomCredentialsPanel.Controls.Add(Me.DestinationAccountButton)
            Me.CustomCredentialsPanel.Controls.Add(Me.DestinationAccountCombo)
            Me.CustomCredentialsPanel.Controls.Add(Me.SourceAccountButton)
            Me.CustomCredentialsPanel.Enabled = False
            Me.CustomCredentialsPanel.Location = New System.Drawing.Point(66, 40)
            Me.CustomCredentialsPanel.Name = Strings2.fxi()
            Me.CustomCredentialsPanel.Size = New System.Drawing.Size(363, 51)
            Me.CustomCredentialsPanel.TabIndex = 15
            '
            'SourceAccountLabel
            '
            Me.SourceAccountLabel.AutoSize = True
            Me.SourceAccountLabel.Location = New System.Drawing.Point(3, 6)
            Me.SourceAccountLabel.Name = Strings2.fxj()
            Me.SourceAccountLabel.Size = New System.Drawing.Size(44, 13)
            Me.SourceAccountLabel.TabIndex = 7
            Me.SourceAccountLabel.Text = Strings2.drt()
            '
            'DestinationWarningIcon
            '
            Me.DestinationWarningIcon.Location = New System.Drawing.Point(327, 30)
            Me.DestinationWarningIcon.Name = Strings2.fxk()
            Me.DestinationWarningIcon.Size = New System.Drawing.Size(16, 16)
            Me.DestinationWarningIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.DestinationWarningIcon.TabIndex = 14
            Me.DestinationWarningIcon.TabStop = False
            Me.DestinationWarningIcon.Visible = False
            '
            'DestinationAccountLabel
            '
            Me.DestinationAccountLabel.AutoSize = True
            Me.DestinationAccountLabel.Location = New System.Drawing.Point(3, 30)
            Me.DestinationAccountLabel.Name = Strings2.fxl()
            Me.DestinationAccountLabel.Size = New System.Drawing.Size(63, 13)
            Me.DestinationAccountLabel.TabIndex = 8
            Me.DestinationAccountLabel.Text = Strings2.drs()
            '
            'SourceWarningIcon
            '
            Me.SourceWarningIcon.Location = New System.Drawing.Point(327, 6)
            Me.SourceWarningIcon.Name = Strings2.fxm()
            Me.SourceWarningIcon.Size = New System.Drawing.Size(16, 16)
            Me.SourceWarningIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.SourceWarningIcon.TabIndex = 13
            Me.SourceWarningIcon.TabStop = False
            Me.SourceWarningIcon.Visible = False
            '
            'SourceAccountCombo
            '
            Me.SourceAccountCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Me.SourceAccountCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
            Me.SourceAccountCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.SourceAccountCombo.FormattingEnabled = True
            Me.SourceAccountCombo.Items.AddRange(New Object() {Strings2.fxn(), Strings2.fxo()})
            Me.SourceAccountCombo.Location = New System.Drawing.Point(78, 3)
            Me.SourceAccountCombo.Name = Strings2.fhf()
            Me.SourceAccountCombo.Size = New System.Drawing.Size(203, 21)
            Me.SourceAccountCombo.TabIndex = 9
            '
            'DestinationAccountButton
            '
            Me.DestinationAccountButton.Location = New System.Drawing.Point(287, 26)
            Me.DestinationAccountButton.Name = Strings2.fxp()
            Me.DestinationAccountButton.Size = New System.Drawing.Size(34, 23)
            Me.DestinationAccountButton.TabIndex = 12
            Me.DestinationAccountButton.Text = Strings2.evz()
            Me.DestinationAccountButton.UseVisualStyleBackColor = True
            '
            'DestinationAccountCombo
            '
            Me.DestinationAccountCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Me.DestinationAccountCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
            Me.DestinationAccountCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.DestinationAccountCombo.FormattingEnabled = True
            Me.DestinationAccountCombo.Items.AddRange(New Object() {Strings2.fxn(), Strings2.fxo()})
            Me.DestinationAccountCombo.Location = New System.Drawing.Point(78, 27)
            Me.DestinationAccountCombo.Name = Strings2.fgr()
            Me.DestinationAccountCombo.Size = New System.Drawing.Size(203, 21)
            Me.DestinationAccountCombo.TabIndex = 10
            '
            'SourceAccountButton
            '
            Me.SourceAccountButton.Location = New System.Drawing.Point(287, 2)
            Me.SourceAccountButton.Name = Strings2.jpn()
            Me.SourceAccountButton.Size = New System.Drawing.Size(34, 23)
            Me.SourceAccountButton.TabIndex = 11
            Me.SourceAccountButton.Text = Strings2.evz()
            Me.SourceAccountButton.UseVisualStyleBackColor = True
            '
            'CustomUserRadio
            '
            Me.CustomUserRadio.AutoSize = True
            Me.CustomUserRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CustomUserRadio.Location = New System.Drawing.Point(7, 21)
            Me.CustomUserRadio.Name = Strings2.fxq()
            Me.CustomUserRadio.Size = New System.Drawing.Size(93, 18)
            Me.CustomUserRadio.TabIndex = 6
            Me.CustomUserRadio.Text = Strings2.fxr()
            '
            'CurrentUserRadio
            '
            Me.CurrentUserRadio.AutoSize = True
            Me.CurrentUserRadio.Checked = True
            Me.CurrentUserRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CurrentUserRadio.Location = New System.Drawing.Point(7, 90)
            Me.CurrentUserRadio.Name = Strings2.fxs()
            Me.CurrentUserRadio.Size = New System.Drawing.Size(232, 18)
            Me.CurrentUserRadio.TabIndex = 5
            Me.CurrentUserRadio.TabStop = True
            Me.CurrentUserRadio.Text = Strings2.fsi()
            '
            'MixedCredentialsGroup
            '
            Me.MixedCredentialsGroup.Controls.Add(Me.MixedWarningIcon)
            Me.MixedCredentialsGroup.Controls.Add(Me.MixedCurrentUserRadio)
            Me.MixedCredentialsGroup.Controls.Add(Me.MixedAccountCombo)
            Me.MixedCredentialsGroup.Controls.Add(Me.MixedAccountButton)
            Me.MixedCredentialsGroup.Controls.Add(Me.MixedCustomUserRadio)
            Me.MixedCredentialsGroup.Dock = System.Windows.Forms.DockStyle.Top
            Me.MixedCredentialsGroup.Location = New System.Drawing.Point(0, 47)
            Me.MixedCredentialsGroup.Name = Strings2.fxt()
            Me.MixedCredentialsGroup.Size = New System.Drawing.Size(579, 76)
            Me.MixedCredentialsGroup.TabIndex = 90
            Me.MixedCredentialsGroup.TabStop = False
            Me.MixedCredentialsGroup.Text = Strings2.fxu()
            Me.MixedCredentialsGroup.Visible = False
            '
            'MixedWarningIcon
            '
            Me.MixedWarningIcon.Location = New System.Drawing.Point(285, 23)
            Me.MixedWarningIcon.Name = Strings2.fxv()
            Me.MixedWarningIcon.Size = New System.Drawing.Size(16, 16)
            Me.MixedWarningIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.MixedWarningIcon.TabIndex = 6
            Me.MixedWarningIcon.TabStop = False
            Me.MixedWarningIcon.Visible = False
            '
            'MixedCurrentUserRadio
            '
            Me.MixedCurrentUserRadio.AutoSize = True
            Me.MixedCurrentUserRadio.Checked = True
            Me.MixedCurrentUserRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.MixedCurrentUserRadio.Location = New System.Drawing.Point(9, 49)
            Me.MixedCurrentUserRadio.Name = Strings2.fxw()
            Me.MixedCurrentUserRadio.Size = New System.Drawing.Size(232, 18)
            Me.MixedCurrentUserRadio.TabIndex = 4
            Me.MixedCurrentUserRadio.TabStop = True
            Me.MixedCurrentUserRadio.Text = Strings2.fsi()
            '
            'MixedAccountCombo
            '
            Me.MixedAccountCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Me.MixedAccountCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
            Me.MixedAccountCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.MixedAccountCombo.Enabled = False
            Me.MixedAccountCombo.FormattingEnabled = True
            Me.MixedAccountCombo.Items.AddRange(New Object() {Strings2.fxn(), Strings2.fxo()})
            Me.MixedAccountCombo.Location = New System.Drawing.Point(80, 21)
            Me.MixedAccountCombo.Name = Strings2.GetProfileComboName()
            Me.MixedAccountCombo.Size = New System.Drawing.Size(203, 21)
            Me.MixedAccountCombo.TabIndex = 2
            '
            'MixedAccountButton
            '
            Me.MixedAccountButton.Enabled = False
            Me.MixedAccountButton.Location = New System.Drawing.Point(302, 20)
            Me.MixedAccountButton.Name = Strings2.fxx()
            Me.MixedAccountButton.Size = New System.Drawing.Size(111, 23)
            Me.MixedAccountButton.TabIndex = 3
            Me.MixedAccountButton.Text = Strings2.fxy()
            Me.MixedAccountButton.UseVisualStyleBackColor = True
            '
            'MixedCustomUserRadio
            '
            Me.MixedCustomUserRadio.AutoSize = True
            Me.MixedCustomUserRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.MixedCustomUserRadio.Location = New System.Drawing.Point(9, 21)
            Me.MixedCustomUserRadio.Name = Strings2.fxz()
            Me.MixedCustomUserRadio.Size = New System.Drawing.Size(77, 18)
            Me.MixedCustomUserRadio.TabIndex = 1
            Me.MixedCustomUserRadio.Text = Strings2.fya()
            '
            'AuthenticationSchedulePage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.ContinueWithWarningsCheck)
            Me.Controls.Add(Me.TaskNameLabel)
            Me.Controls.Add(Me.TaskNameTextBox)
            Me.Controls.Add(Me.RunModeGroup)
            Me.Controls.Add(Me.AuthenticationPanel)
            Me.__n7fc9f99984959c3a45b80cfe(Strings2.fyb())
            Me.Font = New System.Drawing.Font(Strings2.ffq(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = Strings2.ªҐ()
            Me.Size = New System.Drawing.Size(686, 360)
            Me.BYMBGZ(Strings2.fyc())
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.RunModeGroup.ResumeLayout(False)
            Me.RunModeGroup.PerformLayout()
            Me.FederatedAuthGroup.ResumeLayout(False)
            Me.FederatedPanel.ResumeLayout(False)
            Me.FederatedPanel.PerformLayout()
            Me.AuthenticationPanel.ResumeLayout(False)
            Me.ScheduleSettingsGroup.ResumeLayout(False)
            Me.ScheduleSettingsPanel.ResumeLayout(False)
            Me.ScheduleSettingsPanel.PerformLayout()
            Me.MonthlyOptionsGroup.ResumeLayout(False)
            Me.MonthlyOptionsGroup.PerformLayout()
            CType(Me.DayOfMonthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
            Me.DailyOptionsGroup.ResumeLayout(False)
            Me.DailyOptionsGroup.PerformLayout()
            CType(Me.DaysIntervalNumeric, System.ComponentModel.ISupportInitialize).EndInit()
            Me.IdleOptionsGroup.ResumeLayout(False)
            Me.IdleOptionsGroup.PerformLayout()
            CType(Me.IdleIntervalNumeric, System.ComponentModel.ISupportInitialize).EndInit()
            Me.WeeklyOptionsGroup.ResumeLayout(False)
            Me.WeeklyOptionsGroup.PerformLayout()
            CType(Me.WeeksIntervalNumeric, System.ComponentModel.ISupportInitialize).EndInit()
            Me.OneTimeOptionsGroup.ResumeLayout(False)
            Me.OneTimeOptionsGroup.PerformLayout()
            Me.CredentialsGroup.ResumeLayout(False)
            Me.CredentialsGroup.PerformLayout()
            Me.CustomCredentialsPanel.ResumeLayout(False)
            Me.CustomCredentialsPanel.PerformLayout()
            CType(Me.DestinationWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SourceWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
            Me.MixedCredentialsGroup.ResumeLayout(False)
            Me.MixedCredentialsGroup.PerformLayout()
            CType(Me.MixedWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents TaskNameTextBox As System.Windows.Forms.TextBox
        Friend WithEvents ManualRunRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ScheduledRunRadio As System.Windows.Forms.RadioButton
        Friend WithEvents NoScheduleRadio As System.Windows.Forms.RadioButton
        Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
        Friend WithEvents ContinueWithWarningsCheck As System.Windows.Forms.CheckBox
        Friend WithEvents RunModeGroup As System.Windows.Forms.GroupBox
        Friend WithEvents ExtraToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents FederatedAuthGroup As System.Windows.Forms.GroupBox
        Friend WithEvents AuthenticationPanel As System.Windows.Forms.Panel
        Friend WithEvents FederatedLoginRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ScheduleSettingsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents ScheduleSettingsPanel As System.Windows.Forms.Panel
        Friend WithEvents RunTypeLabel As System.Windows.Forms.Label
        Friend WithEvents MonthlyOptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents MonthlyDetailsButton As System.Windows.Forms.Button
        Friend WithEvents WeekDayLabel As System.Windows.Forms.Label
        Friend WithEvents WeekDayCombo As System.Windows.Forms.ComboBox
        Friend WithEvents WeekPartCombo As System.Windows.Forms.ComboBox
        Friend WithEvents WeekPartRadio As System.Windows.Forms.RadioButton
        Friend WithEvents DayOfMonthLabel As System.Windows.Forms.Label
        Friend WithEvents DayOfMonthNumeric As System.Windows.Forms.NumericUpDown
        Friend WithEvents DayOfMonthRadio As System.Windows.Forms.RadioButton
        Friend WithEvents RecurrenceLabel As System.Windows.Forms.Label
        Friend WithEvents StartTimeLabel As System.Windows.Forms.Label
        Friend WithEvents DailyOptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents DaysIntervalNumeric As System.Windows.Forms.NumericUpDown
        Friend WithEvents DailyEveryLabel As System.Windows.Forms.Label
        Friend WithEvents DaysLabel As System.Windows.Forms.Label
        Friend WithEvents StartTimePicker As System.Windows.Forms.DateTimePicker
        Friend WithEvents StartTimeSettingsButton As System.Windows.Forms.Button
        Friend WithEvents ScheduleRunTypeCombo As System.Windows.Forms.ComboBox
        Friend WithEvents IdleOptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents IdleUnitLabel As System.Windows.Forms.Label
        Friend WithEvents IdleIntervalNumeric As System.Windows.Forms.NumericUpDown
        Friend WithEvents IdleDescriptionLabel As System.Windows.Forms.Label
        Friend WithEvents CredentialsButton As System.Windows.Forms.Button
        Friend WithEvents ScheduleSummaryLabel As System.Windows.Forms.Label
        Friend WithEvents WeeklyOptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents SundayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents SaturdayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents FridayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents ThursdayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents WednesdayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents TuesdayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents MondayCheck As System.Windows.Forms.CheckBox
        Friend WithEvents WeeksLabel As System.Windows.Forms.Label
        Friend WithEvents WeeksIntervalNumeric As System.Windows.Forms.NumericUpDown
        Friend WithEvents WeeklyEveryLabel As System.Windows.Forms.Label
        Friend WithEvents OneTimeOptionsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents OneTimeDatePicker As System.Windows.Forms.DateTimePicker
        Friend WithEvents OneTimeDateLabel As System.Windows.Forms.Label
        Friend WithEvents ScheduleUserNameTextBox As System.Windows.Forms.TextBox
        Friend WithEvents MixedCredentialsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents MixedWarningIcon As System.Windows.Forms.PictureBox
        Friend WithEvents MixedCurrentUserRadio As System.Windows.Forms.RadioButton
        Friend WithEvents MixedAccountCombo As System.Windows.Forms.ComboBox
        Friend WithEvents MixedAccountButton As System.Windows.Forms.Button
        Friend WithEvents MixedCustomUserRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CredentialsGroup As System.Windows.Forms.GroupBox
        Friend WithEvents CustomUserRadio As System.Windows.Forms.RadioButton
        Friend WithEvents CurrentUserRadio As System.Windows.Forms.RadioButton
        Friend WithEvents DestinationAccountButton As System.Windows.Forms.Button
        Friend WithEvents SourceAccountButton As System.Windows.Forms.Button
        Friend WithEvents DestinationAccountCombo As System.Windows.Forms.ComboBox
        Friend WithEvents SourceAccountCombo As System.Windows.Forms.ComboBox
        Friend WithEvents DestinationAccountLabel As System.Windows.Forms.Label
        Friend WithEvents SourceAccountLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationWarningIcon As System.Windows.Forms.PictureBox
        Friend WithEvents SourceWarningIcon As System.Windows.Forms.PictureBox
        Friend WithEvents SiteInfoLinkLabel As System.Windows.Forms.LinkLabel
        Friend WithEvents CustomCredentialsPanel As System.Windows.Forms.Panel
        Friend WithEvents FederatedPanel As System.Windows.Forms.FlowLayoutPanel
    End Class
End Namespace
