' Lets the user set the migration filter conditions for the site, list, folder and item levels, in
' either a basic or an advanced mode. In basic mode each level is a free-text query kept in the
' FilterQuery of that level's rule settings. In advanced mode each level is a list of
' MigrationRules shown in an owner-drawn ListBox. Load copies the shared TaskSettings into the
' controls, the Rule buttons open dialogs that edit those settings, and Save writes the active
' mode back. The basic/advanced radio buttons switch which controls are visible, and Save reads
' the textbox visibility when deciding what to store.
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
    Public Class ConditionPageView
        Inherits FormView
        Implements IWizardViewTransition

        ''' <summary>
        ''' The rule-list references are taken from the settings here, once, and Save later adds the
        ''' rebuilt rules through them. Each list is emptied through _taskSettings first, then
        ''' refilled through these fields.
        ''' </summary>
        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)

            InitializeComponent()

            _taskSettings = settings
            _webMetadataRules = settings.WebMetadataRules
            _metadataRules = settings.ListMetadataRules
            _folderMetadataRules = settings.FolderMetadataRules
            _itemMetadataRules = settings.ItemMetadataRules


            ' Owner drawing sends every row to ConditionListBox_DrawItem. That handler renders the
            ' empty placeholder row at index 0 as an image instead of text.
            WebConditionListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            ListConditionListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            ItemConditionListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            FolderConditionListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Sub
#Region "IWizardViewTransition"
        Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                ' Or is not short-circuiting, so both sides are always evaluated. Finish is
                ' offered on the last page, where NextViewName is empty. It is also offered on any
                ' page when the wizard object is not new, for example when editing an existing
                ' task that still has later pages.
                Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
            End Get
        End Property
        Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                ' Back is available whenever the navigator names a previous view.
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                ' Next is available whenever the navigator names a following view.
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property
        Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                ' Returning False tells the wizard that moving back from this page does not need
                ' this page to validate first.
                Return False
            End Get
        End Property
#End Region

#Region "Classes Used for GUI rule representation"

        ''' <summary>
        ''' Copy of one MigrationRules.SubRules entry, held in a ListBox row. Save turns it back
        ''' into a MetadataSubRules with the same six values in the same order.
        ''' </summary>
        Private Class SubRuleInfo
            Public DisplayName As String
            Public InternalName As String
            Public RuleOperator As String
            Public Value As String
            Public Type As String
            Public Relation As String


            Public Sub New(ByVal subDisplayName As String, ByVal subInternalName As String, _
                ByVal subOperator As String, ByVal fieldValue As String, _
                ByVal fieldType As String, ByVal relationalOperator As String)
                Me.DisplayName = subDisplayName

                Me.InternalName = subInternalName

                Me.RuleOperator = subOperator

                Me.Value = fieldValue

                Me.Type = fieldType

                Me.Relation = relationalOperator
            End Sub
        End Class

        ''' <summary>
        ''' One ListBox row. An instance with empty DisplayRule and InternalRule is the placeholder
        ''' row, which Save skips and DrawItem draws as an image.
        ''' </summary>
        Private Class RuleInfo
            Public DisplayRule As String

            Public InternalRule As String

            Public RuleOperator As String

            Public FieldValue As String

            Public FieldType As String

            Public Relation As String

            Public SubRule As SubRuleInfo = Nothing


            Public Sub New(ByVal displayName As String, ByVal internalName As String)
                DisplayRule = displayName

                InternalRule = internalName
            End Sub

            ''' <summary>
            ''' This overload also builds a SubRule from the same six values, so the row and its
            ''' sub-rule start out identical. The load paths use the two-argument overload and
            ''' attach a sub-rule only when the source rule has one.
            ''' </summary>
            Public Sub New(ByVal displayName As String, _
                ByVal internalName As String, ByVal operatorText As String, _
                ByVal valueText As String, ByVal typeText As String, _
                ByVal relationalOperator As String)
                DisplayRule = displayName

                InternalRule = internalName

                Me.RuleOperator = operatorText

                Me.FieldValue = valueText

                Me.FieldType = typeText

                Relation = relationalOperator

                SubRule = New SubRuleInfo(displayName, internalName, operatorText, valueText, typeText, relationalOperator)
            End Sub

            ''' <summary>
            ''' The ListBox shows this text, and DrawItem compares it with the empty string to find
            ''' the placeholder row.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return DisplayRule
            End Function
        End Class

        ''' <summary>
        ''' Caches the four per-level rule settings and restores the saved mode. The radio buttons
        ''' must be set before the four loaders run, because each loader branches on
        ''' btnAdvanced.Checked. Setting Checked also raises btnBasic_CheckedChanged, which shows
        ''' the matching controls.
        ''' </summary>
        Private Sub LoadRules(ByVal settings As TaskSettings)

            _webMetadataRuleSettings = settings.WebRuleSettings
            _metadataRuleSettings = settings.ListRuleSettings
            _folderRuleSettings = settings.FolderRuleSettings
            _itemRuleSettings = settings.ItemRuleSettings
            btnBasic.Checked = _taskSettings.IsBasicFilter
            btnAdvanced.Checked = Not _taskSettings.IsBasicFilter
            LoadWebMigrationRules()
            LoadListMigrationRules()
            LoadFolderMigrationRules()
            LoadListItemMigrationRules()
        End Sub


        ''' <summary>
        ''' In advanced mode the site ListBox is rebuilt from WebMetadataRules. In basic mode only
        ''' the stored query is shown. A failure is logged and not rethrown, so the page still
        ''' opens.
        ''' </summary>
        Private Sub LoadWebMigrationRules()
            Dim count As Integer
            Try
                If btnAdvanced.Checked Then
                    WebConditionListBox.Items.Clear()
                    If _taskSettings.WebMetadataRules.Count > 0 Then
                        ' When rules exist but MigrateIfRuleSatisfied is False, an empty
                        ' placeholder row goes first, at index 0. For example, two rules with the
                        ' flag False give three rows: placeholder, rule 1, rule 2.
                        If Not _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied Then WebConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        count = 0
                        For Each migrationRule As MigrationRules In _taskSettings.WebMetadataRules
                            Dim ruleInfoDTO As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            ' The sub-rule is copied field by field, so later edits to the row do
                            ' not touch the MigrationRules in the settings.
                            If Not migrationRule.SubRules Is Nothing Then ruleInfoDTO.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            WebConditionListBox.Items.Add(ruleInfoDTO)
                            count += 1
                        Next
                    End If
                Else
                    ' An empty stored site query empties WebMetadataRules, so basic mode with no
                    ' query leaves no site rules behind.
                    tbSiteQuery.Text = _taskSettings.WebRuleSettings.FilterQuery
                    If tbSiteQuery.Text = String.Empty Then
                        _taskSettings.WebMetadataRules.Clear()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.brk(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same steps as LoadWebMigrationRules, applied to the list level: ListConditionListBox,
        ''' ListMetadataRules, ListRuleSettings and tbListQuery.
        ''' </summary>
        Private Sub LoadListMigrationRules()
            Dim count As Integer
            Try
                If btnAdvanced.Checked Then
                    ListConditionListBox.Items.Clear()
                    If _taskSettings.ListMetadataRules.Count > 0 Then
                        ' Placeholder row at index 0 when list rules exist and
                        ' MigrateIfRuleSatisfied is False.
                        If Not _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied Then ListConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        count = 0
                        For Each migrationRule As MigrationRules In _taskSettings.ListMetadataRules
                            Dim ruleInfoDTO As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then ruleInfoDTO.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            ListConditionListBox.Items.Add(ruleInfoDTO)
                            count += 1
                        Next
                    End If
                Else
                    ' An empty list-level query empties ListMetadataRules.
                    tbListQuery.Text = _taskSettings.ListRuleSettings.FilterQuery
                    If tbListQuery.Text = String.Empty Then
                        _taskSettings.ListMetadataRules.Clear()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.brj(), ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Same steps for the folder level: FolderConditionListBox, FolderMetadataRules and
        ''' tbFolderQuery.
        ''' </summary>
        Private Sub LoadFolderMigrationRules()
            Dim ruleInfoDTO As RuleInfo
            Dim count As Integer

            Try
                If btnAdvanced.Checked Then
                    FolderConditionListBox.Items.Clear()
                    If _taskSettings.FolderMetadataRules.Count > 0 Then
                        ' Placeholder row at index 0 when folder rules exist and
                        ' MigrateIfRuleSatisfied is False.
                        If Not _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then FolderConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        count = 0
                        For Each migrationRule As MigrationRules In _taskSettings.FolderMetadataRules
                            ruleInfoDTO = New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then ruleInfoDTO.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            FolderConditionListBox.Items.Add(ruleInfoDTO)
                            count += 1
                        Next
                    End If
                Else
                    ' An empty folder-level query empties FolderMetadataRules.
                    tbFolderQuery.Text = _taskSettings.FolderRuleSettings.FilterQuery
                    If tbFolderQuery.Text = String.Empty Then
                        _taskSettings.FolderMetadataRules.Clear()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.bri(), ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Same steps for the item level: ItemConditionListBox, ItemMetadataRules and tbItemQuery.
        ''' </summary>
        Private Sub LoadListItemMigrationRules()
            Dim ruleInfoDTO As RuleInfo
            Dim count As Integer

            Try
                If btnAdvanced.Checked Then
                    ItemConditionListBox.Items.Clear()
                    If _taskSettings.ItemMetadataRules.Count > 0 Then
                        count = 0
                        ' Placeholder row at index 0 when item rules exist and
                        ' MigrateIfRuleSatisfied is False.
                        If Not _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then ItemConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        For Each migrationRule As MigrationRules In _taskSettings.ItemMetadataRules
                            ruleInfoDTO = New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then ruleInfoDTO.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            ItemConditionListBox.Items.Add(ruleInfoDTO)
                            count += 1
                        Next
                    End If
                Else
                    ' An empty item-level query empties ItemMetadataRules.
                    tbItemQuery.Text = _taskSettings.ItemRuleSettings.FilterQuery
                    If tbItemQuery.Text = String.Empty Then
                        _taskSettings.ItemMetadataRules.Clear()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.brh(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The base load runs first, then the controls are filled from the settings passed to the
        ''' constructor.
        ''' </summary>
        Public Overrides Sub Load()
            MyBase.Load()
            LoadRules(_taskSettings)
        End Sub
#End Region


        ''' <summary>
        ''' Adds no checks of its own, so the page is valid exactly when the base view says so.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            Dim valid As Boolean = True

            If Not MyBase.Validate() Then
                Return False
            End If

            Return valid

        End Function
        ''' <summary>
        ''' Writes only the active mode back. Advanced mode replaces the four rule lists and leaves
        ''' each FilterQuery as it was. Basic mode replaces the four FilterQuery values and leaves
        ''' the rule lists as they were. IsBasicFilter records which mode was saved, and LoadRules
        ''' reads it next time.
        ''' </summary>
        Public Overrides Sub Save()
            Dim webMetadataRuleInfo As MigrationRules = Nothing
            Dim metadataRuleInfo As MigrationRules = Nothing
            Dim folderMetadataRuleInfo As MigrationRules = Nothing
            Dim itemMetadataRuleInfo As MigrationRules


            Try


                ' Each level's list is cleared before the loop, so the saved rules exactly match
                ' the ListBox rows, minus the placeholder.
                If btnAdvanced.Checked Then
                    _taskSettings.WebMetadataRules.Clear()
                    If WebConditionListBox.Items.Count > 0 Then
                        'Saving Web metadata rules 
                        For Each item As RuleInfo In WebConditionListBox.Items
                            ' Skips the placeholder row, whose DisplayRule and InternalRule are
                            ' both empty. A row with either name set is kept.
                            If Not String.IsNullOrEmpty(item.DisplayRule) OrElse Not String.IsNullOrEmpty(item.InternalRule) Then
                                webMetadataRuleInfo = New MigrationRules(item.DisplayRule, item.InternalRule)
                                ' A new MetadataSubRules is built from the row's copy only when
                                ' the row has a sub-rule. Otherwise SubRules is left as the
                                ' MigrationRules constructor sets it.
                                If Not item.SubRule Is Nothing Then webMetadataRuleInfo.SubRules = New MetadataSubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation)
                                _webMetadataRules.Add(webMetadataRuleInfo)
                            End If
                        Next
                    End If

                    _taskSettings.ListMetadataRules.Clear()

                    ' List-level rows, with the same placeholder skip and sub-rule copy as the
                    ' site level.
                    If ListConditionListBox.Items.Count > 0 Then
                        'Saving List metadata rules 
                        For Each item As RuleInfo In ListConditionListBox.Items
                            If Not String.IsNullOrEmpty(item.DisplayRule) OrElse Not String.IsNullOrEmpty(item.InternalRule) Then
                                metadataRuleInfo = New MigrationRules(item.DisplayRule, item.InternalRule)
                                If Not item.SubRule Is Nothing Then metadataRuleInfo.SubRules = New MetadataSubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation)

                                _metadataRules.Add(metadataRuleInfo)
                            End If
                        Next
                    End If
                    _taskSettings.FolderMetadataRules.Clear()
                    ' Folder-level rows, handled the same way.
                    If FolderConditionListBox.Items.Count > 0 Then
                        'Saving Folder metadata rules 
                        For Each item As RuleInfo In FolderConditionListBox.Items
                            If Not String.IsNullOrEmpty(item.DisplayRule) OrElse Not String.IsNullOrEmpty(item.InternalRule) Then
                                folderMetadataRuleInfo = New MigrationRules(item.DisplayRule, item.InternalRule)
                                If Not item.SubRule Is Nothing Then folderMetadataRuleInfo.SubRules = New MetadataSubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation)
                                _folderMetadataRules.Add(folderMetadataRuleInfo)
                            End If
                        Next
                    End If
                    _taskSettings.ItemMetadataRules.Clear()
                    ' Item-level rows, handled the same way.
                    If ItemConditionListBox.Items.Count > 0 Then
                        'Saving Item metadata rules 
                        For Each item As RuleInfo In ItemConditionListBox.Items
                            If Not String.IsNullOrEmpty(item.DisplayRule) OrElse Not String.IsNullOrEmpty(item.InternalRule) Then
                                itemMetadataRuleInfo = New MigrationRules(item.DisplayRule, item.InternalRule)
                                If Not item.SubRule Is Nothing Then itemMetadataRuleInfo.SubRules = New MetadataSubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation)
                                _itemMetadataRules.Add(itemMetadataRuleInfo)
                            End If
                        Next
                    End If
                    _taskSettings.IsBasicFilter = False
                Else
                    ' A query is stored only if its textbox is visible. A hidden textbox stores an
                    ' empty query, which in turn empties that level's rules on the next load.
                    If tbItemQuery.Visible Then
                        _taskSettings.ItemRuleSettings.FilterQuery = tbItemQuery.Text
                    Else
                        _taskSettings.ItemRuleSettings.FilterQuery = String.Empty
                    End If
                    If tbFolderQuery.Visible Then
                        _taskSettings.FolderRuleSettings.FilterQuery = tbFolderQuery.Text
                    Else
                        _taskSettings.FolderRuleSettings.FilterQuery = String.Empty
                    End If
                    If tbListQuery.Visible Then
                        _taskSettings.ListRuleSettings.FilterQuery = tbListQuery.Text
                    Else
                        _taskSettings.ListRuleSettings.FilterQuery = String.Empty
                    End If
                    If tbSiteQuery.Visible Then
                        _taskSettings.WebRuleSettings.FilterQuery = tbSiteQuery.Text
                    Else
                        _taskSettings.WebRuleSettings.FilterQuery = String.Empty
                    End If
                    _taskSettings.IsBasicFilter = True
                End If

            Catch ex As Exception
                ' The exception is logged, and the Finally block still runs the base Save. Any
                ' levels written before the failure keep their new values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.wf(), ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub

#Region "Button Events"

        ''' <summary>
        ''' In advanced mode this opens MigrationConditionsDialog, and in basic mode SiteConditions.
        ''' After an OK, the site ListBox is rebuilt from _taskSettings.WebMetadataRules rather than
        ''' from anything returned by the dialog.
        ''' </summary>
        Private Sub WebRuleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WebRuleButton.Click
            If btnAdvanced.Checked Then
                Try
                    Dim dialog As MigrationConditionsDialog

                    ' Only the fourth flag is True here. The list, folder and item buttons each
                    ' set a different single flag among the first three.
                    dialog = New MigrationConditionsDialog(_taskSettings, False, False, False, True)
                    dialog.Title = ba.bre()
                    dialog.BannerText = ba.brf()
                    dialog.FooterText = ba.bqu()

                    If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        WebConditionListBox.Items.Clear()


                        ' Uses the same placeholder rule as the loaders: an empty first row only
                        ' when rules exist and MigrateIfRuleSatisfied is False.
                        If Not _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied AndAlso _taskSettings.WebMetadataRules.Count > 0 Then WebConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))


                        For Each migrationRule As MigrationRules In _taskSettings.WebMetadataRules

                            Dim rule As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then
                                rule.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            End If
                            WebConditionListBox.Items.Add(rule)
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.brg(), ex.Message)
                End Try
            Else
                ' Cancelling leaves the textbox and its visibility unchanged. An OK forces the
                ' textbox to be shown so that Save will store the query.
                Using listDialog As New SiteConditions(_taskSettings)
                    If listDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        tbSiteQuery.Visible = True
                        WebConditionListBox.Visible = False
                        tbSiteQuery.Text = listDialog.Query
                    End If
                End Using
            End If

        End Sub
        ''' <summary>
        ''' Same flow as WebRuleButton_Click for the list level. Basic mode uses
        ''' ListConditionDialog.
        ''' </summary>
        Private Sub ListRuleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListRuleButton.Click

            If btnAdvanced.Checked Then
                Try
                    Dim dialog As MigrationConditionsDialog

                    dialog = New MigrationConditionsDialog(_taskSettings, True, False, False, False)
                    dialog.Title = ba.brb()
                    dialog.BannerText = ba.brc()
                    dialog.FooterText = ba.bqu()

                    If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        ListConditionListBox.Items.Clear()


                        ' Placeholder row first when list rules exist and MigrateIfRuleSatisfied
                        ' is False.
                        If Not _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied AndAlso _taskSettings.ListMetadataRules.Count > 0 Then ListConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))


                        For Each migrationRule As MigrationRules In _taskSettings.ListMetadataRules

                            Dim rule As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then
                                rule.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            End If
                            ListConditionListBox.Items.Add(rule)
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.brd(), ex.Message)
                End Try
            Else
                ' On OK the list query textbox replaces the list ListBox and receives the dialog's
                ' Query.
                Using listDialog As New ListConditionDialog(_taskSettings)
                    If listDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        tbListQuery.Visible = True
                        ListConditionListBox.Visible = False
                        tbListQuery.Text = listDialog.Query
                    End If
                End Using
            End If

        End Sub
        ''' <summary>
        ''' Same flow for the folder level. Basic mode uses BuildConditionDialog with True as its
        ''' first argument.
        ''' </summary>
        Private Sub FolderRuleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderRuleButton.Click
            If btnAdvanced.Checked Then
                Try
                    Dim dialog As MigrationConditionsDialog

                    dialog = New MigrationConditionsDialog(_taskSettings, False, True, False, False)
                    dialog.Title = ba.bqx()
                    dialog.BannerText = ba.bqy()
                    dialog.FooterText = ba.bqu()
                    If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        FolderConditionListBox.Items.Clear()

                        ' Placeholder row first when folder rules exist and MigrateIfRuleSatisfied
                        ' is False.
                        If Not _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied AndAlso _taskSettings.FolderMetadataRules.Count > 0 Then FolderConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))


                        For Each migrationRule As MigrationRules In _taskSettings.FolderMetadataRules

                            Dim rule As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then
                                rule.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            End If
                            FolderConditionListBox.Items.Add(rule)
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqz(), ba.bra(), ex.Message)
                End Try
            Else
                ' The item button opens the same dialog type with False, so the first argument is
                ' the only difference between the two levels.
                Using listDialog As New BuildConditionDialog(True, _taskSettings)
                    If listDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        tbFolderQuery.Visible = True
                        FolderConditionListBox.Visible = False
                        tbFolderQuery.Text = listDialog.Query
                    End If
                End Using
            End If
        End Sub
        ''' <summary>
        ''' Same flow for the item level. Basic mode uses BuildConditionDialog with False.
        ''' </summary>
        Private Sub ItemRuleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ItemRuleButton.Click

            If btnAdvanced.Checked Then
                Try
                    Dim dialog As MigrationConditionsDialog

                    dialog = New MigrationConditionsDialog(_taskSettings, False, False, True, False)
                    dialog.Title = ba.bqs()
                    dialog.BannerText = ba.bqt()
                    dialog.FooterText = ba.bqu()

                    If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        ItemConditionListBox.Items.Clear()


                        ' Placeholder row first when item rules exist and MigrateIfRuleSatisfied
                        ' is False.
                        If Not _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied AndAlso _taskSettings.ItemMetadataRules.Count > 0 Then ItemConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))


                        For Each migrationRule As MigrationRules In _taskSettings.ItemMetadataRules
                            Dim rule As New RuleInfo(migrationRule.DisplayRule, migrationRule.InternalRule)
                            If Not migrationRule.SubRules Is Nothing Then
                                rule.SubRule = New SubRuleInfo(migrationRule.SubRules.DisplayName, migrationRule.SubRules.InternalName, migrationRule.SubRules.Operator, migrationRule.SubRules.Value, migrationRule.SubRules.Type, migrationRule.SubRules.Relation)
                            End If
                            ItemConditionListBox.Items.Add(rule)
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bqv(), ba.bqw(), ex.Message)
                End Try
            Else
                Using listDialog As New BuildConditionDialog(False, _taskSettings)
                    If listDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        tbItemQuery.Visible = True
                        ItemConditionListBox.Visible = False
                        tbItemQuery.Text = listDialog.Query
                    End If
                End Using
            End If

        End Sub

#End Region

        ''' <summary>
        ''' One handler draws the rows of all four ListBoxes. An index of -1 is ignored, so nothing
        ''' is drawn when there is no item to paint.
        ''' </summary>
        Private Sub ConditionListBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ItemConditionListBox.DrawItem, FolderConditionListBox.DrawItem, ListConditionListBox.DrawItem, WebConditionListBox.DrawItem
            Dim conditionListBox As ListBox = DirectCast(sender, ListBox)
            If Not e.Index = -1 Then
                ' Only row 0 with empty text is drawn as the Not_Equal_To image. An empty row at
                ' any other index is drawn as blank text.
                If e.Index = 0 AndAlso String.Equals(conditionListBox.Items(e.Index).ToString, String.Empty, StringComparison.InvariantCultureIgnoreCase) Then
                    e.DrawBackground()
                    With e.Graphics
                        ' The row is filled white after DrawBackground, so selected rows are not
                        ' shown highlighted; only the focus rectangle marks them.
                        .FillRectangle(Brushes.White, e.Bounds)
                        .DrawImage(My.Resources.Not_Equal_To, New PointF(e.Bounds.X, e.Bounds.Y))
                    End With
                    e.DrawFocusRectangle()
                Else
                    e.DrawBackground()
                    With e.Graphics
                        .FillRectangle(Brushes.White, e.Bounds)
                        .DrawString(conditionListBox.Items(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
                    End With
                    e.DrawFocusRectangle()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles both radio buttons, so the handler runs once for the button that turns on and
        ''' once for the one that turns off. Each run gives the same result. Textboxes are shown for
        ''' basic mode and ListBoxes for advanced mode. Save's basic branch depends on the textbox
        ''' visibility set here.
        ''' </summary>
        Private Sub btnBasic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBasic.CheckedChanged, btnAdvanced.CheckedChanged
            tbFolderQuery.Visible = btnBasic.Checked
            tbItemQuery.Visible = btnBasic.Checked
            tbListQuery.Visible = btnBasic.Checked
            tbSiteQuery.Visible = btnBasic.Checked
            WebConditionListBox.Visible = btnAdvanced.Checked
            ListConditionListBox.Visible = btnAdvanced.Checked
            FolderConditionListBox.Visible = btnAdvanced.Checked
            ItemConditionListBox.Visible = btnAdvanced.Checked
        End Sub

#Region "Fields"
        ''' <summary>
        ''' Shared settings object. The dialogs edit it, the loaders read it, and Save writes it.
        ''' </summary>
        Private _taskSettings As TaskSettings

        ''' <summary>
        ''' List-level rule settings, set by LoadRules.
        ''' </summary>
        Private _metadataRuleSettings As ListRuleSettings

        Private _webMetadataRuleSettings As WebRuleSettings


        Private _folderRuleSettings As FolderRuleSettings

        Private _itemRuleSettings As ItemRuleSettings

        ''' <summary>
        ''' List-level rule list taken from the settings in the constructor. Save adds the rebuilt
        ''' list rules here.
        ''' </summary>
        Private _metadataRules As Generic.List(Of MigrationRules)

        ''' <summary>
        ''' Site-level rule list. Save refills it in advanced mode.
        ''' </summary>
        Private _webMetadataRules As Generic.List(Of MigrationRules)

        ''' <summary>
        ''' Folder-level rule list. Save refills it in advanced mode.
        ''' </summary>
        Private _folderMetadataRules As Generic.List(Of MigrationRules)

        ''' <summary>
        ''' Item-level rule list. Save refills it in advanced mode.
        ''' </summary>
        Private _itemMetadataRules As Generic.List(Of MigrationRules)

#End Region
    End Class
End Namespace
