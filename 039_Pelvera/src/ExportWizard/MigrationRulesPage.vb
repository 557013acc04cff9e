' A wizard page that edits the migration conditions of an export task at four levels: web, list,
' folder and item. Each level has its own tab in MetadataTabs, a pair of radios (always or
' conditional), a rule box, an edit button and a status label. Load copies each level's settings
' and rule list from the shared TaskSettings into these controls. The edit buttons open
' RuleEditorForm on that same settings object and, on OK, refill the box from what it left there.
' Save turns the boxes back into MigrationRules lists and condition flags, with RuleItem and
' SubRuleData carrying each rule and its optional sub-rule between these steps. Load must run
' before Save, because the per-level settings fields are set only during loading.
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica


Namespace ExportWizard
Public Partial Class MigrationRulesPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPageView


    ''' <summary>
    ''' The one TaskSettings instance this page reads and writes. The edit dialogs receive the same
    ''' instance, which is why each box is refilled from it after a dialog closes with OK.
    ''' </summary>
    Private _migrationTaskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Per-level condition settings, taken from the task settings in PopulateMigrationSettings.
    ''' They stay Nothing until Load has run, and Save writes ApplyMigrationCondition through them.
    ''' </summary>
    Private _webRuleSettings As Pelvera.XPlica.Exporting.Model.WebRuleSettings
    Private _listRuleSettings As Pelvera.XPlica.Exporting.Model.ListRuleSettings
    Private _folderRuleSettings As Pelvera.XPlica.Exporting.Model.FolderRuleSettings

    Private _itemRuleSettings As Pelvera.XPlica.Exporting.Model.ItemRuleSettings

    ''' <summary>
    ''' The four rule lists as returned by the settings properties at construction time. Save
    ''' appends the rebuilt rules to these fields, while it clears the lists through the settings
    ''' properties.
    ''' </summary>
    Private m_webMetadataRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
    Private m_listMetadataRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
    Private m_folderMetadataRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)
    Private m_itemMetadataRules As List(Of Pelvera.XPlica.Exporting.Model.MigrationRules)

    ''' <summary>
    ''' Stores the settings object and its four rule lists; no control is filled here, because that
    ''' happens in Load. InitializeComponent runs first so the designer controls exist before any
    ''' field is used.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(name)
        InitializeComponent()
        _migrationTaskSettings = settings
        m_webMetadataRules = settings.WebMetadataRules
        m_listMetadataRules = settings.ListMetadataRules
        m_folderMetadataRules = settings.FolderMetadataRules
        m_itemMetadataRules = settings.ItemMetadataRules
    End Sub


    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' VB string equality treats Nothing as equal to "", so Finish is offered when NextViewName is
    ''' either Nothing or empty, that is, when there is no next view.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' The same Nothing-or-empty rule applies: Back is offered only when PreviousViewName holds at
    ''' least one character.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property
    ''' <summary>
    ''' This is exactly the negation of SupportsFinish's expression, so for a given navigator state
    ''' the page offers either Next or Finish, not both.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    ''' <summary>
    ''' Returns False, so this page asks for no validation when the user moves Back.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The four level settings are cached before populating, because the Populate methods and Save
    ''' read these fields rather than taskInfo. Each Populate call touches only its own tab's
    ''' controls, so their order has no effect on the result.
    ''' </summary>
    Private Sub PopulateMigrationSettings(ByVal taskInfo As Model.TaskSettings)
        _webRuleSettings = taskInfo.WebRuleSettings
        _listRuleSettings = taskInfo.ListRuleSettings
        _folderRuleSettings = taskInfo.FolderRuleSettings
        _itemRuleSettings = taskInfo.ItemRuleSettings

        PopulateWebRules()
        PopulateListRules()
        PopulateFolderRules()
        PopulateItemRules()


    End Sub
    ''' <summary>
    ''' Fills the web tab (TabPages index 0): it sets the radios, refills WebRulesBox from
    ''' WebMetadataRules, and picks the tab caption and status text by whether any rules exist. Only
    ''' DisplayRule and InternalRule go into each RuleItem, so SubItem stays Nothing for web rules
    ''' loaded here.
    ''' </summary>
    Private Sub PopulateWebRules()

        Try
            ' When GetTaskName returns nothing, the stored radio choice is ignored and the level
            ' defaults to copy-everything. The rule list below is still filled.
            If Not String.IsNullOrEmpty(_migrationTaskSettings.GetTaskName()) Then

                ' Setting Checked to a different value raises CheckedChanged, so this runs the web
                ' radio handler, which marks the page dirty and enables or disables the web
                ' controls to match.
                WebConditionalRadio.Checked = _webRuleSettings.ApplyMigrationCondition
                WebAlwaysRadio.Checked = Not _webRuleSettings.ApplyMigrationCondition


            Else
                WebAlwaysRadio.Checked = True
            End If
            ' The box is cleared first so that a repeated Load does not duplicate entries.
            Me.WebRulesBox.Items.Clear()
            ' With no rules, only the tab caption changes; the status label keeps whatever text it
            ' already had.
            If (_migrationTaskSettings.WebMetadataRules.Count > 0) Then
                Me.MetadataTabs.TabPages(0).Text = Strings2.gez
                Dim cnt As Int32 = 0
                For Each mdr As Model.MigrationRules In _migrationTaskSettings.WebMetadataRules
                    WebRulesBox.Items.Add(New RuleItem(mdr.DisplayRule, mdr.InternalRule))
                    cnt += 1
                Next
                ' The status text reflects MigrateIfRuleSatisfied, which this page displays but
                ' never writes.
                If _migrationTaskSettings.WebRuleSettings.MigrateIfRuleSatisfied Then
                    WebStatusLabel.Text = Strings2.gen
                Else
                    WebStatusLabel.Text = Strings2.jpo
                End If
            Else
                Me.MetadataTabs.TabPages(0).Text = Strings2.gfa
            End If


        Catch ex As System.Exception
            ' A failure is logged by its message only and then swallowed, which can leave this tab
            ' partly filled. PopulateMigrationSettings still goes on to the next level.
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.gfb, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Fills the list tab (TabPages index 1) the same way as the web tab, again without attaching
    ''' sub-rules to the RuleItems.
    ''' </summary>
    Private Sub PopulateListRules()

        Try
            If Not String.IsNullOrEmpty(_migrationTaskSettings.GetTaskName()) Then

                ListConditionalRadio.Checked = _listRuleSettings.ApplyMigrationCondition
                ListAlwaysRadio.Checked = Not _listRuleSettings.ApplyMigrationCondition

            Else
                ListAlwaysRadio.Checked = True
            End If
            Me.ListRulesBox.Items.Clear()
            If (_migrationTaskSettings.ListMetadataRules.Count > 0) Then
                Me.MetadataTabs.TabPages(1).Text = Strings2.gew
                Dim cnt As Int32 = 0
                For Each mdr As Model.MigrationRules In _migrationTaskSettings.ListMetadataRules
                    ListRulesBox.Items.Add(New RuleItem(mdr.DisplayRule, mdr.InternalRule))
                    cnt += 1
                Next
                If _migrationTaskSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                    ListStatusLabel.Text = Strings2.gea
                Else
                    ListStatusLabel.Text = Strings2.geb
                End If
            Else
                Me.MetadataTabs.TabPages(1).Text = Strings2.gex
            End If
        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.gey, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Fills the folder tab (TabPages index 2). Unlike the web and list tabs, each rule's SubRules,
    ''' when present, is copied field by field into a SubRuleData so that Save can write it back.
    ''' </summary>
    Private Sub PopulateFolderRules()
        Try
            If Not String.IsNullOrEmpty(_migrationTaskSettings.GetTaskName()) Then

                FolderConditionalRadio.Checked = _folderRuleSettings.ApplyMigrationCondition
                FolderAlwaysRadio.Checked = Not _folderRuleSettings.ApplyMigrationCondition


            Else
                FolderAlwaysRadio.Checked = True
            End If
            Me.FolderRulesBox.Items.Clear()
            If (_migrationTaskSettings.FolderMetadataRules.Count > 0) Then
                Me.MetadataTabs.TabPages(2).Text = Strings2.ges

                Dim cnt As Int32 = 0
                For Each mdr As Model.MigrationRules In _migrationTaskSettings.FolderMetadataRules
                    Dim migrationRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)
                    ' A rule without SubRules leaves SubItem as Nothing, and Save maps that back
                    ' to a MigrationRules with no SubRules.
                    If Not mdr.SubRules Is Nothing Then
                        migrationRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If
                    FolderRulesBox.Items.Add(migrationRule)
                    cnt += 1
                Next
                If _migrationTaskSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                    FolderStatusLabel.Text = Strings2.gea
                Else
                    FolderStatusLabel.Text = Strings2.geb
                End If
            Else
                Me.MetadataTabs.TabPages(2).Text = Strings2.geu
            End If

        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.gev, ex.Message)

        End Try


    End Sub
    ''' <summary>
    ''' Fills the item tab (TabPages index 3) in the same shape as the folder tab, sub-rules
    ''' included.
    ''' </summary>
    Private Sub PopulateItemRules()
        Try
            If Not String.IsNullOrEmpty(_migrationTaskSettings.GetTaskName()) Then

                ItemConditionalRadio.Checked = _itemRuleSettings.ApplyMigrationCondition
                ItemAlwaysRadio.Checked = Not _itemRuleSettings.ApplyMigrationCondition


            Else
                ItemAlwaysRadio.Checked = True
            End If
            Me.ItemRulesBox.Items.Clear()

            If (_migrationTaskSettings.ItemMetadataRules.Count > 0) Then
                Dim cnt As Int32 = 0
                Me.MetadataTabs.TabPages(3).Text = Strings2.gep
                For Each mdr As Model.MigrationRules In _migrationTaskSettings.ItemMetadataRules
                    Dim migrationRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)
                    If Not mdr.SubRules Is Nothing Then
                        migrationRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If

                    ItemRulesBox.Items.Add(migrationRule)
                    cnt += 1
                Next
                If _migrationTaskSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                    ItemStatusLabel.Text = Strings2.gea
                Else
                    ItemStatusLabel.Text = Strings2.geb
                End If
            Else
                Me.MetadataTabs.TabPages(3).Text = Strings2.geq
            End If
        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.ger, ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Base Load runs first, then the controls are refilled from the settings. Because every box is
    ''' cleared before filling, calling Load again resets the radios and boxes to what the settings
    ''' currently hold.
    ''' </summary>
    Public Overrides Sub Load()

        MyBase.Load()

        PopulateMigrationSettings(Me._migrationTaskSettings)

    End Sub
    ''' <summary>
    ''' The result comes from MyBase.Validate alone; the page adds no checks, so any combination of
    ''' radios and rules is accepted.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        Dim valid As Boolean = True

        If (Not MyBase.Validate()) Then
            Return False
        End If

        Return valid

    End Function

    ''' <summary>
    ''' Rebuilds the levels from the controls in the order web, list, folder, item. Each
    ''' MigrationRules is built from a RuleItem's DisplayName and Name, plus a MetadataSubRules when
    ''' SubItem is set. For web, list and folder, the condition is stored only when the conditional
    ''' radio is on and the box holds at least one rule. For example, conditional with an empty web
    ''' box saves ApplyMigrationCondition False and no web rules.
    ''' </summary>
    Public Overrides Sub Save()
        Dim itemRuleSettings As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing
        Dim listRuleSettings As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing
        Dim folderRuleSettings As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing
        Dim webRuleSettings As Pelvera.XPlica.Exporting.Model.MigrationRules = Nothing


        Try

            Me._migrationTaskSettings.WebMetadataRules.Clear()
            Me._webRuleSettings.ApplyMigrationCondition = False
            If (WebConditionalRadio.Checked And WebRulesBox.Items.Count > 0) Then
                ' Each level's ApplyMigrationCondition is reset to False before its list is
                ' rebuilt, so switching back to copy-everything stores False for that level.
                Me._webRuleSettings.ApplyMigrationCondition = True
                ' Every entry is read as a RuleItem; RuleItem objects are the only things the
                ' Populate methods and edit handlers add to the boxes.
                For Each migrationRule As RuleItem In WebRulesBox.Items
                    ' DisplayName becomes the model's first argument and Name its second, the
                    ' reverse of the DisplayRule/InternalRule mapping used when the boxes are
                    ' filled.
                    webRuleSettings = New Model.MigrationRules(migrationRule.DisplayName, migrationRule.Name)
                    If Not migrationRule.SubItem Is Nothing Then
                        webRuleSettings.SubRules = New Model.MetadataSubRules(migrationRule.SubItem.DisplayName, migrationRule.SubItem.InternalName, _
                                                    migrationRule.SubItem.Operator, migrationRule.SubItem.Value, _
                                                     migrationRule.SubItem.Type, migrationRule.SubItem.Relation)
                    End If

                    ' The rule is appended to the list field captured in the constructor, not
                    ' through the settings property cleared above.
                    Me.m_webMetadataRules.Add(webRuleSettings)
                Next
            End If
            Me._migrationTaskSettings.ListMetadataRules.Clear()
            Me._listRuleSettings.ApplyMigrationCondition = False
            If (ListConditionalRadio.Checked And ListRulesBox.Items.Count > 0) Then
                Me._listRuleSettings.ApplyMigrationCondition = True
                For Each migrationRule As RuleItem In ListRulesBox.Items
                    listRuleSettings = New Model.MigrationRules(migrationRule.DisplayName, migrationRule.Name)
                    If Not migrationRule.SubItem Is Nothing Then
                        listRuleSettings.SubRules = New Model.MetadataSubRules(migrationRule.SubItem.DisplayName, migrationRule.SubItem.InternalName, _
                                                    migrationRule.SubItem.Operator, migrationRule.SubItem.Value, _
                                                     migrationRule.SubItem.Type, migrationRule.SubItem.Relation)
                    End If

                    Me.m_listMetadataRules.Add(listRuleSettings)
                Next
            End If
            Me._migrationTaskSettings.FolderMetadataRules.Clear()
            Me._folderRuleSettings.ApplyMigrationCondition = False
            If (FolderConditionalRadio.Checked And FolderRulesBox.Items.Count > 0) Then
                Me._folderRuleSettings.ApplyMigrationCondition = True
                For Each migrationRule As RuleItem In FolderRulesBox.Items
                    folderRuleSettings = New Model.MigrationRules(migrationRule.DisplayName, migrationRule.Name)
                    If Not migrationRule.SubItem Is Nothing Then
                        folderRuleSettings.SubRules = New Model.MetadataSubRules(migrationRule.SubItem.DisplayName, migrationRule.SubItem.InternalName, _
                                                    migrationRule.SubItem.Operator, migrationRule.SubItem.Value, _
                                                     migrationRule.SubItem.Type, migrationRule.SubItem.Relation)
                    End If

                    Me.m_folderMetadataRules.Add(folderRuleSettings)
                Next
            End If
            Me._migrationTaskSettings.ItemMetadataRules.Clear()
            Me._itemRuleSettings.ApplyMigrationCondition = False
            ' The item level tests only the radio. With conditional chosen and an empty
            ' ItemRulesBox, it stores ApplyMigrationCondition True together with an empty rule
            ' list, where the other three levels would store False.
            If (ItemConditionalRadio.Checked) Then
                Me._itemRuleSettings.ApplyMigrationCondition = True
                For Each migrationRule As RuleItem In ItemRulesBox.Items
                    itemRuleSettings = New Model.MigrationRules(migrationRule.DisplayName, migrationRule.Name)
                    If Not migrationRule.SubItem Is Nothing Then
                        itemRuleSettings.SubRules = New Model.MetadataSubRules(migrationRule.SubItem.DisplayName, migrationRule.SubItem.InternalName, _
                                                    migrationRule.SubItem.Operator, migrationRule.SubItem.Value, _
                                                     migrationRule.SubItem.Type, migrationRule.SubItem.Relation)
                    End If

                    Me.m_itemMetadataRules.Add(itemRuleSettings)
                Next
            End If

        Catch ex As System.Exception
            ' A failure stops the rebuild at that point: earlier levels are saved, the failing
            ' level may already be cleared, and later levels keep their previous rules and flags.
            ' For example, if Load never ran, the web list is cleared and then _webRuleSettings
            ' being Nothing throws at once.
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.ehz, ex.Message)

        Finally
            ' MyBase.Save runs whether or not the rebuild above succeeded.
            MyBase.Save()
        End Try


    End Sub

    ''' <summary>
    ''' Shared by both web radios, with enabling following WebConditionalRadio. Choosing
    ''' copy-everything greys out the box, edit button and status label but keeps their contents for
    ''' a later switch back. IsDirty is set on every change, including changes made by
    ''' PopulateWebRules during Load.
    ''' </summary>
    Private Sub WebConditionalRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebConditionalRadio.CheckedChanged, WebAlwaysRadio.CheckedChanged
        IsDirty = True
        Me.WebRulesBox.Enabled = WebConditionalRadio.Checked
        Me.WebEditButton.Enabled = WebConditionalRadio.Checked
        Me.WebStatusLabel.Enabled = WebConditionalRadio.Checked

    End Sub
    ''' <summary>
    ''' Same pattern for the two list radios.
    ''' </summary>
    Private Sub ListConditionalRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListConditionalRadio.CheckedChanged, ListAlwaysRadio.CheckedChanged
        IsDirty = True
        Me.ListRulesBox.Enabled = ListConditionalRadio.Checked
        Me.ListEditButton.Enabled = ListConditionalRadio.Checked

        Me.ListStatusLabel.Enabled = ListConditionalRadio.Checked

    End Sub
    ''' <summary>
    ''' Wired only to ItemAlwaysRadio, so it reacts when that radio's Checked value changes; the
    ''' enabled state then follows ItemConditionalRadio.
    ''' </summary>
    Private Sub ItemAlwaysRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemAlwaysRadio.CheckedChanged
        IsDirty = True
        Me.ItemRulesBox.Enabled = ItemConditionalRadio.Checked
        Me.ItemEditButton.Enabled = ItemConditionalRadio.Checked
        Me.ItemStatusLabel.Enabled = ItemConditionalRadio.Checked

    End Sub
    ''' <summary>
    ''' Wired only to FolderAlwaysRadio; the enabled state follows FolderConditionalRadio in the
    ''' same way as the item handler.
    ''' </summary>
    Private Sub FolderAlwaysRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderAlwaysRadio.CheckedChanged
        IsDirty = True
        Me.FolderRulesBox.Enabled = FolderConditionalRadio.Checked
        Me.FolderEditButton.Enabled = FolderConditionalRadio.Checked
        Me.FolderStatusLabel.Enabled = FolderConditionalRadio.Checked

    End Sub

    ''' <summary>
    ''' Opens the rule editor on the shared settings with only the fourth flag True. After OK, the
    ''' result is read back from WebMetadataRules and WebRuleSettings rather than from the form, and
    ''' here sub-rules are attached, which PopulateWebRules does not do.
    ''' </summary>
    Private Sub WebEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebEditButton.Click
        Dim frm As ActivityLogExport.RuleEditorForm = Nothing
        Try
            frm = New ActivityLogExport.RuleEditorForm(Me._migrationTaskSettings, False, False, False, True)
            frm.FormTitle = Strings2.gel
            frm.BannerText = Strings2.gem
            frm.ImportLabelText = Strings2.gdz
            ' Any result other than OK leaves the box and label as they were. In neither case is
            ' the tab caption updated; it keeps the caption chosen from the rule count at Load.
            If (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

                Me.WebRulesBox.Items.Clear()

                For Each mdr As Model.MigrationRules In _migrationTaskSettings.WebMetadataRules

                    Dim newRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)

                    If Not mdr.SubRules Is Nothing Then
                        newRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If

                    Me.WebRulesBox.Items.Add(newRule)
                Next
                If _migrationTaskSettings.WebRuleSettings.MigrateIfRuleSatisfied Then
                    WebStatusLabel.Text = Strings2.gen
                Else
                    WebStatusLabel.Text = Strings2.jpo
                End If


            End If

        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.geo, ex.Message)

        Finally
            ' Disposed explicitly because a form shown with ShowDialog is hidden, not disposed,
            ' when it closes.
            If frm IsNot Nothing Then frm.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' The list editor is opened with only the first flag True; the box is then refilled from
    ''' ListMetadataRules, sub-rules included.
    ''' </summary>
    Private Sub ListEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListEditButton.Click
        Dim frm As ActivityLogExport.RuleEditorForm = Nothing
        Try
            frm = New ActivityLogExport.RuleEditorForm(Me._migrationTaskSettings, True, False, False, False)
            frm.FormTitle = Strings2.gei
            frm.BannerText = Strings2.gej
            frm.ImportLabelText = Strings2.gdz
            If (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

                Me.ListRulesBox.Items.Clear()

                For Each mdr As Model.MigrationRules In _migrationTaskSettings.ListMetadataRules

                    Dim newRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)

                    If Not mdr.SubRules Is Nothing Then
                        newRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If

                    Me.ListRulesBox.Items.Add(newRule)
                Next
                If _migrationTaskSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                    ListStatusLabel.Text = Strings2.gea
                Else
                    ListStatusLabel.Text = Strings2.geb
                End If

            End If

        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.gek, ex.Message)

        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The folder editor is opened with only the second flag True; the box is then refilled from
    ''' FolderMetadataRules.
    ''' </summary>
    Private Sub FolderEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderEditButton.Click
        Dim frm As ActivityLogExport.RuleEditorForm = Nothing
        Try
            frm = New ActivityLogExport.RuleEditorForm(Me._migrationTaskSettings, False, True, False, False)
            frm.FormTitle = Strings2.gee
            frm.BannerText = Strings2.gef
            frm.ImportLabelText = Strings2.gdz
            If (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

                Me.FolderRulesBox.Items.Clear()

                For Each mdr As Model.MigrationRules In _migrationTaskSettings.FolderMetadataRules

                    Dim newRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)

                    If Not mdr.SubRules Is Nothing Then
                        newRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If

                    Me.FolderRulesBox.Items.Add(newRule)
                Next
                If _migrationTaskSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                    FolderStatusLabel.Text = Strings2.gea
                Else
                    FolderStatusLabel.Text = Strings2.geb
                End If


            End If

        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.geg, Strings2.geh, ex.Message)

        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The item editor is opened with only the third flag True; the box is then refilled from
    ''' ItemMetadataRules.
    ''' </summary>
    Private Sub ItemEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemEditButton.Click
        Dim frm As ActivityLogExport.RuleEditorForm = Nothing
        Try
            frm = New ActivityLogExport.RuleEditorForm(Me._migrationTaskSettings, False, False, True, False)
            frm.FormTitle = Strings2.gdx
            frm.BannerText = Strings2.gdy
            frm.ImportLabelText = Strings2.gdz
            If (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

                Me.ItemRulesBox.Items.Clear()

                For Each mdr As Model.MigrationRules In _migrationTaskSettings.ItemMetadataRules

                    Dim newRule As New RuleItem(mdr.DisplayRule, mdr.InternalRule)

                    If Not mdr.SubRules Is Nothing Then
                        newRule.SubItem = New SubRuleData(mdr.SubRules.DisplayName, mdr.SubRules.InternalName, _
                                                    mdr.SubRules.Operator, mdr.SubRules.Value, _
                                                     mdr.SubRules.Type, mdr.SubRules.Relation)
                    End If

                    Me.ItemRulesBox.Items.Add(newRule)
                Next
                If _migrationTaskSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                    ItemStatusLabel.Text = Strings2.gea
                Else
                    ItemStatusLabel.Text = Strings2.geb
                End If

            End If

        Catch ex As System.Exception
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.gec, Strings2.ged, ex.Message)

        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' A plain holder for a sub-rule's six strings while its rule sits in a box. Its field order
    ''' matches the argument order of Model.MetadataSubRules as used in Save, so both conversions
    ''' copy the values position for position.
    ''' </summary>
    Private Class SubRuleData


#Region "///Member Variables///"
        Public DisplayName As String
        Public InternalName As String
        Public [Operator] As String
        Public Value As String
        Public [Type] As String
        Public Relation As String
#End Region

#Region "///Constructor///"

        ''' <summary>
        ''' The arguments are stored in order without checks, and Nothing is accepted for any of
        ''' them.
        ''' </summary>
        Public Sub New(ByVal dialogText As String, ByVal internalText As String, ByVal op As String, _
                        ByVal vl As String, ByVal typ As String, ByVal rel As String)
            DisplayName = dialogText
            InternalName = internalText
            [Operator] = op
            Value = vl
            [Type] = typ
            Relation = rel

        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The entry kept in each rule box: Name holds the internal rule and DisplayName the readable
    ''' text. Save reads only DisplayName, Name and SubItem from it.
    ''' </summary>
    Private Class RuleItem


#Region "///Member Variables1///"
        Public DisplayName As String
        Public Name As String
        Public [Operator] As String
        Public Value As String
        Public [Type] As String
        Public Relation As String
        Public SubItem As SubRuleData = Nothing
#End Region

#Region "///Constructor1///"

        ''' <summary>
        ''' Leaves the other four strings and SubItem as Nothing; callers attach a SubRuleData
        ''' separately when the model rule has sub-rules.
        ''' </summary>
        Public Sub New(ByVal displayText As String, ByVal internalText As String)
            DisplayName = displayText
            Name = internalText

        End Sub

        ''' <summary>
        ''' Sets the six fields and also builds SubItem from the same six values, so an entry made
        ''' this way always carries a sub-rule equal to its own fields.
        ''' </summary>
        Public Sub New(ByVal displayText As String, ByVal internalText As String, ByVal op As String, _
                        ByVal vl As String, ByVal typ As String, ByVal rel As String)
            DisplayName = displayText
            Name = internalText
            [Operator] = op
            Value = vl
            [Type] = typ
            Relation = rel
            SubItem = New SubRuleData(displayText, internalText, op, vl, typ, rel)
        End Sub

#End Region

#Region "///Public Methods1///"
        ''' <summary>
        ''' Returning DisplayName makes list controls that render items through ToString show the
        ''' readable rule text instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
#End Region
    End Class

End Class
End Namespace
