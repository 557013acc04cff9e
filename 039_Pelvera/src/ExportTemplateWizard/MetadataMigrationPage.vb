' Wizard page that shows and edits the metadata migration conditions of an export task in three
' parallel sections (list, folder and item). Each section has a None/Apply radio pair, a rule list
' box, a status label, an edit button and a tab in RuleTabs at index 0, 1 or 2. Load copies the
' three rule-setting objects from the TaskSettings given to the constructor and fills each box
' from that object's metadata rule collections. The edit buttons open RuleEditorDialog on the same
' TaskSettings and rebuild the box from it afterwards, and Save clears each collection and writes
' back the box contents of sections whose Apply radio is checked. Load has to run before Save,
' because only Load sets the rule-setting fields that Save writes to.
Namespace ExportTemplateWizard
Public Partial Class MetadataMigrationPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPageView

    ''' <summary>
    ''' Keeps the TaskSettings for every later step and captures its three metadata rule
    ''' collections, which Save later appends to. The three rule-setting fields stay Nothing until
    ''' Load runs.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal taskSetting As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me._TaskSettings = taskSetting

        Me._listMigrationRules = taskSetting.ListMetadataRules
        Me._folderMigrationRules = taskSetting.FolderMetadataRules
        Me._itemMigrationRules = taskSetting.ItemMetadataRules
    End Sub


#Region "XPLica Mandatory functions performs Navigations and default tings Like 'Finish' 'next' 'Previous' 'Cancel'"

    ''' <summary>
    ''' Cancel option is always available
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish option is available only on the last view
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            ' The VB = operator on strings treats Nothing as equal to String.Empty, so a navigator
            ' whose next view name is either empty or Nothing offers Finish. SupportsNext below is
            ' the exact negation of this test.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Back option is available when there is a previous view
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            ' Back is offered whenever a previous view name is present; the same rule that Nothing
            ' equals empty applies here.
            Return Not (Me.Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Next option is available when there is a next view
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Return Not (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' validation of Current View(Required/ Bad entry)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            Return False 'On Back Direction Validation is disabled.
        End Get
    End Property

#End Region

#Region "Local variables to used in the current View"
    ''' <summary>
    ''' The three rule-setting objects are assigned only in LoadTaskCondition. The loaders read
    ''' their ApplyMigrationCondition, and Save writes it.
    ''' </summary>
    Private _listMigrationResourceSetting As Pelvera.XPlica.Exporting.Model.ListRuleSettings
    Private _folderMigrationResourceSetting As Pelvera.XPlica.Exporting.Model.FolderRuleSettings
    Private _itemMigrationResourceSetting As Pelvera.XPlica.Exporting.Model.ItemRuleSettings
    Private _TaskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' These collections are captured in the constructor, and Save appends the rules rebuilt from
    ''' each list box to them.
    ''' </summary>
    Private _listMigrationRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
    Private _folderMigrationRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
    Private _itemMigrationRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
#End Region

#Region "Load the Task-Condition settings to View"

    ''' <summary>
    ''' Load the Task-Condition setting to View
    ''' </summary>
    ''' <param name="taskSettings"></param>
    ''' <remarks></remarks>
    Private Sub LoadTaskCondition(ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        ' These fields must be assigned before the three loaders run, because each loader reads
        ' ApplyMigrationCondition from them, and a Nothing here would be caught and logged as a
        ' load error.
        Me._listMigrationResourceSetting = taskSettings.ListRuleSettings
        Me._folderMigrationResourceSetting = taskSettings.FolderRuleSettings
        Me._itemMigrationResourceSetting = taskSettings.ItemRuleSettings

        ' Each loader has its own Try, so a failure in one section is logged and the other two
        ' sections still load.
        Me.LoadListCondition()
        Me.LoadFolderCondition()
        Me.LoadItemCondition()
    End Sub

    ''' <summary>
    ''' Load the default Task-Condition to list with Rule Values.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadListCondition()
        Try

            'Selecting the option based on Task-Condition setting
            If Not String.IsNullOrEmpty(Me._TaskSettings.GetTaskName()) Then
                ' Both radios are set explicitly. A change of Checked raises CheckedChanged, whose
                ' handlers enable or disable the section controls and set IsDirty, so loading can
                ' leave the page marked dirty.
                Me.ListApplyRadio.Checked = Me._listMigrationResourceSetting.ApplyMigrationCondition
                Me.ListNoneRadio.Checked = Not Me._listMigrationResourceSetting.ApplyMigrationCondition
            Else
                ' When GetTaskName() returns null or empty, the stored ApplyMigrationCondition is
                ' ignored and None is forced.
                Me.ListNoneRadio.Checked = True
            End If

            'Clearing existing task condition data
            Me.ListRulesBox.Items.Clear()

            ' The tab caption depends only on whether the stored collection holds any rules: fqs
            ' when it holds at least one, fqt when it is empty. In the empty case the status label
            ' text is left as it was.
            If Me._TaskSettings.ListMetadataRules.Count > 0 Then

                Me.RuleTabs.TabPages(0).Text = ReportStrings.fqs

                Dim count As Integer = 0
                'Adding rules from TaskSettings.ListMetadataRules to ListRulesBox.Items(List of Rule)
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.ListMetadataRules
                    ' Unlike the folder and item loaders, this loader attaches no SubRule, so list
                    ' entries carry only display and internal rule text; only the edit button path
                    ' attaches sub-rules for list entries.
                    Me.ListRulesBox.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule))
                    count += 1
                Next

                'Setting the Migration Rule Label text based on Task-Condition setting
                If Me._TaskSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                    ' MigrateIfRuleSatisfied picks the label text: fqc when True, fqd when False.
                    ' Every section and every edit handler uses this same pair.
                    Me.ListStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.ListStatusLabel.Text = ReportStrings.fqd
                End If

            Else
                Me.RuleTabs.TabPages(0).Text = ReportStrings.fqt
            End If

        Catch ex As Exception
            ' The error is logged with ex.Message only and then swallowed, which can leave this
            ' section's box partly filled.
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.fqu, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as LoadListCondition, for the folder section on tab 1. Each rule's
    ''' SubRules, when present, is copied into a SubRuleData, with Operator becoming Criteria and
    ''' Type becoming ValueType.
    ''' </summary>
    Private Sub LoadFolderCondition()
        Try

            'Selecting the option based on Task-Condition setting
            If Not String.IsNullOrEmpty(Me._TaskSettings.GetTaskName()) Then
                Me.FolderApplyRadio.Checked = Me._folderMigrationResourceSetting.ApplyMigrationCondition
                Me.FolderNoneRadio.Checked = Not Me._folderMigrationResourceSetting.ApplyMigrationCondition
            Else
                Me.FolderNoneRadio.Checked = True
            End If

            'Clearing existing task condition data
            Me.FolderRulesBox.Items.Clear()

            If Me._TaskSettings.FolderMetadataRules.Count > 0 Then

                ' The caption is jaa when folder rules exist and fqq when the collection is empty.
                Me.RuleTabs.TabPages(1).Text = ReportStrings.jaa

                Dim count As Integer = 0

                Dim listItem As RuleListItem

                'Adding rules from TaskSettings.FolderMetadataRules(List of Rule)
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.FolderMetadataRules
                    listItem = New RuleListItem(rule.DisplayRule, rule.InternalRule)
                    If (Not rule.SubRules Is Nothing) Then listItem.SubRule = New SubRuleData(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                    Me.FolderRulesBox.Items.Add(listItem)
                    count += 1
                Next

                'Setting the Migration Rule Label text based on Task-Condition setting
                If Me._TaskSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                    Me.FolderStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.FolderStatusLabel.Text = ReportStrings.fqd
                End If

            Else
                Me.RuleTabs.TabPages(1).Text = ReportStrings.fqq
            End If

        Catch ex As Exception
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.fqr, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps for the item section on tab 2, including the SubRules copy. The
    ''' captions are fqn when rules exist and fqo when there are none.
    ''' </summary>
    Private Sub LoadItemCondition()
        Try
            'Selecting the option based on Task-Condition setting
            If Not String.IsNullOrEmpty(Me._TaskSettings.GetTaskName()) Then
                Me.ItemApplyRadio.Checked = Me._itemMigrationResourceSetting.ApplyMigrationCondition
                Me.ItemNoneRadio.Checked = Not Me._itemMigrationResourceSetting.ApplyMigrationCondition
            Else
                Me.ItemNoneRadio.Checked = True
            End If

            'Clearing existing task condition data
            Me.ItemRulesBox.Items.Clear()
            If Me._TaskSettings.ItemMetadataRules.Count > 0 Then
                Dim count As Integer = 0
                Me.RuleTabs.TabPages(2).Text = ReportStrings.fqn

                Dim listItem As RuleListItem

                'Adding rules from TaskSettings.ItemMetadataRules(List of Rule)
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.ItemMetadataRules
                    listItem = New RuleListItem(rule.DisplayRule, rule.InternalRule)
                    If (Not rule.SubRules Is Nothing) Then listItem.SubRule = New SubRuleData(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                    Me.ItemRulesBox.Items.Add(listItem)
                    count += 1
                Next

                'Setting the Migration Rule Label text based on Task-Condition setting
                If Me._TaskSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                    Me.ItemStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.ItemStatusLabel.Text = ReportStrings.fqd
                End If

            Else
                Me.RuleTabs.TabPages(2).Text = ReportStrings.fqo
            End If
        Catch ex As Exception
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.fqp, ex.Message)
        End Try
    End Sub


#End Region

#Region "Load and Validate the View"

    ''' <summary>
    ''' Load TaskSettings to View
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        ' The base load runs first, and then the page fills from the TaskSettings passed to the
        ' constructor. This is the only path that sets the rule-setting fields that Save depends
        ' on.
        MyBase.Load()
        Me.LoadTaskCondition(Me._TaskSettings)
    End Sub

    ''' <summary>
    ''' Validating the inputs, For Validation returned false will STOP current process
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean

        ' The result is always that of the base validation, because this page adds no checks of
        ' its own.
        Dim isValid As Boolean = True


        'Base validation
        If Not MyBase.Validate() Then Return False

        Return isValid
    End Function
#End Region

#Region "Save user selected rules to TaskSettings"

    ''' <summary>
    ''' Save user selected rule data to TaskSettings
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        ' Each section follows the same order: clear the TaskSettings collection, then, when its
        ' Apply radio is checked, set ApplyMigrationCondition to True and append one
        ' MigrationRules per box entry to the captured collection, in box order.
        Dim listRule As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing
        Dim folderRule As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing
        ' With None checked, or with Apply checked and an empty list or folder box, that section's
        ' collection is left empty. ApplyMigrationCondition is not written in that case, so it
        ' keeps the value read at load.
        Try

            'Clearing the old collections 
            Me._TaskSettings.ListMetadataRules.Clear()

            'Checking Task-Condition is enabled and rules are exists
            If Me.ListApplyRadio.Checked And Me.ListRulesBox.Items.Count > 0 Then

                'Setting Criteria Handling to Task-Condition level property 
                Me._listMigrationResourceSetting.ApplyMigrationCondition = ListApplyRadio.Checked
                'Adding rules to TaskSettings
                For Each boxItem As RuleListItem In Me.ListRulesBox.Items
                    ' The SubRuleData fields go back to the MetadataSubRules constructor in the
                    ' order they were loaded: DisplayName, InternalName, Criteria, Value,
                    ' ValueType, Relation.
                    listRule = New Pelvera.XPlica.Exporting.Model.MigrationRules(boxItem.DisplayRule, boxItem.InternalRule)
                    If boxItem.SubRule IsNot Nothing Then
                        listRule.SubRules = New Pelvera.XPlica.Exporting.Model.MetadataSubRules(boxItem.SubRule.DisplayName, boxItem.SubRule.InternalName, boxItem.SubRule.Criteria, boxItem.SubRule.Value, boxItem.SubRule.ValueType, boxItem.SubRule.Relation)
                    End If
                    ' The rule is appended to the reference captured in the constructor from
                    ' ListMetadataRules.
                    Me._listMigrationRules.Add(listRule)
                Next

            End If
            'Clearing the old collections  
            Me._TaskSettings.FolderMetadataRules.Clear()

            'Checking Task-Condition is enabled and rules are exists
            If Me.FolderApplyRadio.Checked And Me.FolderRulesBox.Items.Count > 0 Then

                'Setting Criteria Handling to Task-Condition level property 
                Me._folderMigrationResourceSetting.ApplyMigrationCondition = FolderApplyRadio.Checked
                'Adding rules to TaskSettings
                For Each boxItem As RuleListItem In Me.FolderRulesBox.Items
                    folderRule = New Pelvera.XPlica.Exporting.Model.MigrationRules(boxItem.DisplayRule, boxItem.InternalRule)
                    If boxItem.SubRule IsNot Nothing Then
                        folderRule.SubRules = New Pelvera.XPlica.Exporting.Model.MetadataSubRules(boxItem.SubRule.DisplayName, boxItem.SubRule.InternalName, boxItem.SubRule.Criteria, boxItem.SubRule.Value, boxItem.SubRule.ValueType, boxItem.SubRule.Relation)
                    End If
                    ' Example: two folder entries, where only the second has a SubRule, become two
                    ' MigrationRules in the same order, and only the second has SubRules set.
                    Me._folderMigrationRules.Add(folderRule)
                Next
            End If

            'Clearing the old collections 
            Me._TaskSettings.ItemMetadataRules.Clear()

            'Checking Task-Condition is enabled
            If Me.ItemApplyRadio.Checked Then

                'Setting Criteria Handling to Task-Condition level property 
                Me._itemMigrationResourceSetting.ApplyMigrationCondition = ItemApplyRadio.Checked
                'Adding rules to TaskSettings
                For Each boxItem As RuleListItem In Me.ItemRulesBox.Items
                    ' The item section has no count check, so Apply with an empty box still sets
                    ' ApplyMigrationCondition to True and adds no rules.
                    Dim itemRule As Pelvera.XPlica.Exporting.Model.MigrationRules = New Pelvera.XPlica.Exporting.Model.MigrationRules(boxItem.DisplayRule, boxItem.InternalRule)
                    If boxItem.SubRule IsNot Nothing Then
                        itemRule.SubRules = New Pelvera.XPlica.Exporting.Model.MetadataSubRules(boxItem.SubRule.DisplayName, boxItem.SubRule.InternalName, boxItem.SubRule.Criteria, boxItem.SubRule.Value, boxItem.SubRule.ValueType, boxItem.SubRule.Relation)
                    End If
                    Me._itemMigrationRules.Add(itemRule)
                Next

            End If
        Catch ex As Exception
            ' A failure part way through leaves the collections cleared and partly refilled. The
            ' error is logged and not rethrown.
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.dzj, ex.Message)
        Finally
            ' The base Save runs in Finally, so it is reached whether or not the copy above
            ' succeeded.
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region "Option and Edit button handlers"

    ''' <summary>
    ''' Handles both list radios. The controls follow ListApplyRadio.Checked, so None disables the
    ''' box, the edit button and the label. IsDirty is set on every change, including changes made
    ''' by the loaders.
    ''' </summary>
    Private Sub ListConditionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListNoneRadio.CheckedChanged, ListApplyRadio.CheckedChanged
        IsDirty = True
        Me.ListRulesBox.Enabled = Me.ListApplyRadio.Checked
        Me.ListEditButton.Enabled = Me.ListApplyRadio.Checked
        Me.ListStatusLabel.Enabled = Me.ListApplyRadio.Checked
    End Sub

    ''' <summary>
    ''' Wired only to ItemNoneRadio's event but reads ItemApplyRadio.Checked, so it updates the item
    ''' controls whenever the None radio's state changes.
    ''' </summary>
    Private Sub ItemConditionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemNoneRadio.CheckedChanged
        IsDirty = True
        Me.ItemRulesBox.Enabled = Me.ItemApplyRadio.Checked
        Me.ItemEditButton.Enabled = Me.ItemApplyRadio.Checked
        Me.ItemStatusLabel.Enabled = Me.ItemApplyRadio.Checked
    End Sub

    ''' <summary>
    ''' Same pattern as the item handler, for the folder section: it is wired only to
    ''' FolderNoneRadio and reads FolderApplyRadio.Checked.
    ''' </summary>
    Private Sub FolderConditionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderNoneRadio.CheckedChanged
        IsDirty = True
        Me.FolderRulesBox.Enabled = Me.FolderApplyRadio.Checked
        Me.FolderEditButton.Enabled = Me.FolderApplyRadio.Checked
        Me.FolderStatusLabel.Enabled = Me.FolderApplyRadio.Checked
    End Sub

    ''' <summary>
    ''' Edit the list rules and reload them to View
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ListEditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListEditButton.Click
        Dim ruleEditor As ActivityLogReports.RuleEditorDialog = Nothing
        Dim listItem As RuleListItem
        Try
            ' The three flags differ per button: (True, False, False) here, (False, True, False)
            ' for folders and (False, False, True) for items. Each dialog receives the whole
            ' TaskSettings.
            ruleEditor = New ActivityLogReports.RuleEditorDialog(Me._TaskSettings, True, False, False)
            ruleEditor.EditorTitle = ReportStrings.fqk
            ruleEditor.EditorBanner = ReportStrings.fql
            ruleEditor.ImportCaption = ReportStrings.fqb
            ' The box is rebuilt only on OK, and it is rebuilt from
            ' Me._TaskSettings.ListMetadataRules, so what that collection holds after the dialog
            ' is what the page shows. Any other result leaves the box and the label unchanged.
            If ruleEditor.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.ListRulesBox.Items.Clear()
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.ListMetadataRules
                    listItem = New RuleListItem(rule.DisplayRule, rule.InternalRule)
                    ' Unlike LoadListCondition, this path attaches a SubRule when the rule has
                    ' one, so list sub-rules reach Save only after an OK edit.
                    If (Not rule.SubRules Is Nothing) Then listItem.SubRule = New SubRuleData(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                    Me.ListRulesBox.Items.Add(listItem)
                Next

                ' The status label is refreshed with the same fqc/fqd choice used at load. The tab
                ' caption is not updated here, even if the collection went from empty to
                ' non-empty.
                If Me._TaskSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                    Me.ListStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.ListStatusLabel.Text = ReportStrings.fqd
                End If
            End If
        Catch ex As Exception
            ' The error is logged and swallowed, so a dialog or rebuild failure leaves the box as
            ' far as it got.
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.fqm, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Edit the folder rules and reload them to View
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FolderEditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderEditButton.Click
        Dim ruleEditor As ActivityLogReports.RuleEditorDialog = Nothing
        Dim listItem As RuleListItem
        Try
            ' The folder dialog is built the same way, with the folder flag set and with fqg and
            ' fqh as its title and banner.
            ruleEditor = New ActivityLogReports.RuleEditorDialog(Me._TaskSettings, False, True, False)
            ruleEditor.EditorTitle = ReportStrings.fqg
            ruleEditor.EditorBanner = ReportStrings.fqh
            ruleEditor.ImportCaption = ReportStrings.fqb
            If ruleEditor.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.FolderRulesBox.Items.Clear()
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.FolderMetadataRules
                    listItem = New RuleListItem(rule.DisplayRule, rule.InternalRule)
                    If (Not rule.SubRules Is Nothing) Then listItem.SubRule = New SubRuleData(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                    Me.FolderRulesBox.Items.Add(listItem)
                Next

                If Me._TaskSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                    Me.FolderStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.FolderStatusLabel.Text = ReportStrings.fqd
                End If
            End If
        Catch ex As Exception
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqi, ReportStrings.fqj, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Edit the item rules and reload them to View
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ItemEditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemEditButton.Click
        Dim ruleEditor As ActivityLogReports.RuleEditorDialog = Nothing
        Dim listItem As RuleListItem
        Try
            ' The item dialog is built the same way, with the item flag set and with fpz and fqa
            ' as its title and banner.
            ruleEditor = New ActivityLogReports.RuleEditorDialog(Me._TaskSettings, False, False, True)
            ruleEditor.EditorTitle = ReportStrings.fpz
            ruleEditor.EditorBanner = ReportStrings.fqa
            ruleEditor.ImportCaption = ReportStrings.fqb
            If ruleEditor.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.ItemRulesBox.Items.Clear()
                For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In Me._TaskSettings.ItemMetadataRules
                    listItem = New RuleListItem(rule.DisplayRule, rule.InternalRule)
                    If (Not rule.SubRules Is Nothing) Then listItem.SubRule = New SubRuleData(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                    Me.ItemRulesBox.Items.Add(listItem)
                Next

                If Me._TaskSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                    Me.ItemStatusLabel.Text = ReportStrings.fqc
                Else
                    Me.ItemStatusLabel.Text = ReportStrings.fqd
                End If
            End If
        Catch ex As Exception
            ' This handler logs with fqe as its first argument, where the other handlers in this
            ' page pass fqi.
            Logging.LogService.GetErrorLogWriter.WriteToLog(ReportStrings.fqe, ReportStrings.fqf, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Holds a copy of one sub-rule's six strings for a box entry. Save passes them back in the
    ''' same order to MetadataSubRules.
    ''' </summary>
    Private Class SubRuleData

        Public Sub New(ByVal displayRoot As String, ByVal internalRoot As String, ByVal criteria As String, ByVal value As String, ByVal type As String, ByVal relation As String)
            Me.DisplayName = displayRoot
            Me.InternalName = internalRoot
            Me.Criteria = criteria
            Me.Value = value
            Me.ValueType = type
            Me.Relation = relation
        End Sub

        Public DisplayName As String
        Public InternalName As String
        Public Criteria As String
        Public Value As String
        Public ValueType As String
        Public Relation As String
    End Class

    ''' <summary>
    ''' Entry stored in each rules box. ToString returns DisplayRule, which is the text the box
    ''' shows. SubRule stays Nothing unless a loader, an edit handler or the six-argument
    ''' constructor sets it.
    ''' </summary>
    Private Class RuleListItem
        Public Overrides Function ToString() As String
            Return Me.DisplayRule
        End Function
        Public SubRule As SubRuleData = Nothing

        Public Sub New(ByVal displayRoot As String, ByVal internalRoot As String)
            Me.DisplayRule = displayRoot
            Me.InternalRule = internalRoot
        End Sub

        ''' <summary>
        ''' Builds SubRuleData by position: displayRoot and internalRoot become its names,
        ''' displaySubRoot its Criteria, internalSubRoot its Value, criteria its ValueType and
        ''' condition its Relation.
        ''' </summary>
        Public Sub New(ByVal displayRoot As String, ByVal internalRoot As String, ByVal displaySubRoot As String, ByVal internalSubRoot As String, ByVal criteria As String, ByVal condition As String)
            Me.DisplayRule = displayRoot
            Me.InternalRule = internalRoot
            Me.DisplaySubRule = displaySubRoot
            Me.InternalSubRule = internalSubRoot
            Me.Criteria = criteria
            Me.Condition = condition
            Me.SubRule = New SubRuleData(displayRoot, internalRoot, displaySubRoot, internalSubRoot, criteria, condition)
        End Sub

        ''' <summary>
        ''' Save reads only DisplayRule, InternalRule and SubRule. DisplaySubRule, InternalSubRule,
        ''' Criteria and Condition are set only by the six-argument constructor.
        ''' </summary>
        Public InternalRule As String
        Public DisplaySubRule As String
        Public InternalSubRule As String
        Public Criteria As String
        Public Condition As String
        Public DisplayRule As String
    End Class

End Class
End Namespace
