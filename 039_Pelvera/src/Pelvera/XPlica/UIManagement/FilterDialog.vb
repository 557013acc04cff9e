' Edits a RulePair's migration filters for four levels (site, list, folder and item), in either a
' basic mode of one query text per level or an advanced mode of rule lists. The constructor takes
' the RulePair. Load reads its mode and rule lists into the text boxes or the four owner-drawn
' list boxes. The per-level buttons open sub-dialogs and refresh the display from the RulePair
' afterwards. Save writes the display back into the same RulePair, which callers read through the
' RulePair property. The RulePair is shared and mutated in place, and its IsBasicFilter flag is
' switched by both the buttons and Save.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing

Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.CriteriaEngine
Imports Pelvera.XPlica.Exporting.Metadata
Imports Pelvera.XPlica.Exporting.Metadata.SharePointOnline
Imports Pelvera.XPlica.Exporting.Sites
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.UserInterface
Imports Pelvera.Windows.UserInterface.GroupBox

Namespace Pelvera.XPlica.UIManagement
''' <summary>
''' Modal editor over one RulePair: each filter button and Save writes straight into that object, so
''' cancelling after a sub-dialog returned OK leaves those changes in place.
''' </summary>
Public Class FilterDialog

    ''' <summary>
    ''' Plain holder mirroring the six values of a MetadataSubRules, so list box rows can carry a
    ''' sub-rule without keeping the model object.
    ''' </summary>
    Private Class SubRuleInfo
        Public Sub New(displayText As String, internalText As String, ruleOperatorName As String, fieldValue As String, fieldType As String, relationalOperator As String)
            DisplayName = displayText
            InternalName = internalText
            RuleOperator = ruleOperatorName
            Value = fieldValue
            Type = fieldType
            Relation = relationalOperator
        End Sub

        Public DisplayName As String
        Public InternalName As String
        Public RuleOperator As String
        Public Value As String
        Public Type As String
        Public Relation As String
    End Class

    ''' <summary>
    ''' List box row for one migration rule; the list box shows ToString, so DisplayRule is the
    ''' visible text.
    ''' </summary>
    Private Class RuleInfo
        ''' <summary>
        ''' Used both for real rules and for the placeholder row built with two empty strings, which
        ''' Save skips and DrawItem paints as an icon.
        ''' </summary>
        Public Sub New(displayName As String, internalName As String)
            DisplayRule = displayName
            InternalRule = internalName
        End Sub

        ''' <summary>
        ''' Stores the six values both on the row and in a new SubRuleInfo, so the values live in
        ''' two places that are not kept in sync afterwards.
        ''' </summary>
        Public Sub New(displayName As String, internalName As String, ruleOperatorName As String, fieldValueText As String, fieldTypeName As String, relationalOperator As String)
            DisplayRule = displayName
            InternalRule = internalName
            RuleOperator = ruleOperatorName
            FieldValue = fieldValueText
            FieldType = fieldTypeName
            Relation = relationalOperator
            SubRule = New SubRuleInfo(displayName, internalName, ruleOperatorName, fieldValueText, fieldTypeName, relationalOperator)
        End Sub

        ''' <summary>
        ''' Drives the list box text, and DrawItem compares it with String.Empty to spot the
        ''' placeholder row at index 0.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function

        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String
        ''' <summary>
        ''' Stays Nothing unless the loader attaches one, and Save only builds MetadataSubRules when
        ''' it is set.
        ''' </summary>
        Public SubRule As SubRuleInfo = Nothing


    End Class

    Private _metadataRuleSettings As ListRuleSettings
    Private _webMetadataRuleSettings As WebRuleSettings
    Private _folderRuleSettings As FolderRuleSettings
    Private _itemRuleSettings As ItemRuleSettings
    ''' <summary>
    ''' Filled in Load from the RulePair's lists, and Save adds rebuilt rules through these fields
    ''' right after clearing the RulePair's lists, so Load must run before Save.
    ''' </summary>
    Private _metadataRules As List(Of Exporting.Model.MigrationRules)
    Private _webMetadataRules As List(Of Exporting.Model.MigrationRules)
    Private _folderMetadataRules As List(Of Exporting.Model.MigrationRules)
    Private _itemMetadataRules As List(Of Exporting.Model.MigrationRules)
    ''' <summary>
    ''' The caller's RulePair, returned unchanged as an object by the RulePair property and edited
    ''' in place by every save path.
    ''' </summary>
    Private _ruleSettings As RulePair
    ''' <summary>
    ''' Passed only to MigrationFiltersDialog in the advanced button handlers.
    ''' </summary>
    Private _settings As TaskSettings
    Private _applyAll As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first because the checkbox set below is created there; the rule
    ''' display itself waits for Load.
    ''' </summary>
    Public Sub New(taskSettings As TaskSettings, ruleSettings As RulePair, applyAll As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _settings = taskSettings
        _ruleSettings = ruleSettings
        ' The checkbox is the only store for this flag, and the ApplyAll property reads it back
        ' live.
        ApplyAllCheckBox.Checked = applyAll
    End Sub

    ''' <summary>
    ''' Runs once when the form loads; the rule display is filled only here and after sub-dialogs,
    ''' not when the mode is switched.
    ''' </summary>
    Private Sub FilterDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _webMetadataRules = _ruleSettings.WebMetadataRules
        _metadataRules = _ruleSettings.ListMetadataRules
        _folderMetadataRules = _ruleSettings.FolderMetadataRules
        _itemMetadataRules = _ruleSettings.ItemMetadataRules
        ' Owner draw hands all row painting to ConditionListBox_DrawItem, which is needed to show
        ' the placeholder row as an image instead of blank text.
        WebConditionListBox.DrawMode = DrawMode.OwnerDrawFixed
        ListConditionListBox.DrawMode = DrawMode.OwnerDrawFixed
        ItemConditionListBox.DrawMode = DrawMode.OwnerDrawFixed
        FolderConditionListBox.DrawMode = DrawMode.OwnerDrawFixed

        ' Setting both buttons raises btnBasic_CheckedChanged, which sets the text box and list
        ' box visibility before LoadRules fills them.
        btnBasic.Checked = _ruleSettings.IsBasicFilter
        btnAdvanced.Checked = Not _ruleSettings.IsBasicFilter

        ' Each loader checks btnAdvanced, so these buttons must be set before this call to pick
        ' the right display.
        LoadRules()
    End Sub

    ''' <summary>
    ''' Returns the object given to the constructor, so after Save it holds whatever the dialog
    ''' wrote.
    ''' </summary>
    Public ReadOnly Property RulePair() As RulePair
        Get
            Return _ruleSettings
        End Get
    End Property

    ''' <summary>
    ''' Read from the checkbox each time, so the value reflects the checkbox state at the moment of
    ''' reading.
    ''' </summary>
    Public ReadOnly Property ApplyAll() As Boolean
        Get
            Return ApplyAllCheckBox.Checked
        End Get
    End Property

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Save()
    End Sub

    ''' <summary>
    ''' Public so callers can save without the OK button; the mode buttons decide whether rule lists
    ''' or query texts are written.
    ''' </summary>
    Public Sub Save()
        Dim migrationRule As Exporting.Model.MigrationRules = Nothing
        Dim listmigrationRule As Exporting.Model.MigrationRules = Nothing
        Dim foldermigrationRule As Exporting.Model.MigrationRules = Nothing
        ' Advanced branch: each level's RulePair list is cleared and rebuilt from its list box
        ' rows, then the basic query texts are emptied.
        If btnAdvanced.Checked = True Then
            Try
                ' The clear and the rebuild for each level are separate steps, so an exception
                ' inside one level's loop leaves that level partly rebuilt and the later levels
                ' untouched; the catch only logs it.
                _ruleSettings.WebMetadataRules.Clear()
                If WebConditionListBox.Items.Count > 0 Then
                    For Each ruleInfo As RuleInfo In WebConditionListBox.Items
                        ' Skips the placeholder row, which has both names empty. Example: rows
                        ' [placeholder, A, B] rebuild a list of two rules, A then B.
                        If Not String.IsNullOrEmpty(ruleInfo.DisplayRule) OrElse Not String.IsNullOrEmpty(ruleInfo.InternalRule) Then
                            migrationRule = New Exporting.Model.MigrationRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                            If ruleInfo.SubRule IsNot Nothing Then
                                migrationRule.SubRules = New MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation)
                            End If
                            ' Adds through the field captured in Load, not through the RulePair
                            ' property cleared above.
                            _webMetadataRules.Add(migrationRule)
                        End If
                    Next
                End If

                _ruleSettings.ListMetadataRules.Clear()
                If ListConditionListBox.Items.Count > 0 Then
                    For Each ruleInfo As RuleInfo In ListConditionListBox.Items
                        If Not String.IsNullOrEmpty(ruleInfo.DisplayRule) OrElse Not String.IsNullOrEmpty(ruleInfo.InternalRule) Then
                            listmigrationRule = New Exporting.Model.MigrationRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                            If ruleInfo.SubRule IsNot Nothing Then
                                listmigrationRule.SubRules = New MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation)
                            End If
                            _metadataRules.Add(listmigrationRule)
                        End If
                    Next
                End If

                _ruleSettings.FolderMetadataRules.Clear()
                If FolderConditionListBox.Items.Count > 0 Then
                    For Each ruleInfo As RuleInfo In FolderConditionListBox.Items
                        If Not String.IsNullOrEmpty(ruleInfo.DisplayRule) OrElse Not String.IsNullOrEmpty(ruleInfo.InternalRule) Then
                            foldermigrationRule = New Exporting.Model.MigrationRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                            If ruleInfo.SubRule IsNot Nothing Then
                                foldermigrationRule.SubRules = New MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation)
                            End If
                            _folderMetadataRules.Add(foldermigrationRule)
                        End If
                    Next
                End If

                ' Same rebuild for item rules, with a new local per row instead of a shared
                ' variable.
                _ruleSettings.ItemMetadataRules.Clear()
                If ItemConditionListBox.Items.Count > 0 Then
                    For Each ruleInfo As RuleInfo In ItemConditionListBox.Items
                        If Not String.IsNullOrEmpty(ruleInfo.DisplayRule) OrElse Not String.IsNullOrEmpty(ruleInfo.InternalRule) Then
                            Dim itemrule As Exporting.Model.MigrationRules = New Exporting.Model.MigrationRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                            If ruleInfo.SubRule IsNot Nothing Then
                                itemrule.SubRules = New MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation)
                            End If
                            _itemMetadataRules.Add(itemrule)
                        End If
                    Next
                End If

                ' Marks the RulePair as advanced, and the query boxes are emptied so the basic
                ' display does not keep old text.
                _ruleSettings.IsBasicFilter = False
                tbItemQuery.Text = String.Empty
                tbFolderQuery.Text = String.Empty
                tbListQuery.Text = String.Empty
                tbSiteQuery.Text = String.Empty

            Catch ex As Exception
                ' The exception is logged by message only and not rethrown, so the caller gets no
                ' sign that the save stopped partway.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "ApplyButton", ex.Message)
            End Try
        Else
            ' Basic branch: a query is written only when its text box is visible, so a hidden box
            ' leaves that level's stored FilterQuery as it was.
            If tbItemQuery.Visible Then
                _ruleSettings.ItemRuleSettings.FilterQuery = tbItemQuery.Text
            End If

            If tbFolderQuery.Visible Then
                _ruleSettings.FolderRuleSettings.FilterQuery = tbFolderQuery.Text
            End If

            If tbListQuery.Visible Then
                _ruleSettings.ListRuleSettings.FilterQuery = tbListQuery.Text
            End If

            If tbSiteQuery.Visible Then
                _ruleSettings.WebRuleSettings.FilterQuery = tbSiteQuery.Text

            End If

            ' Marks the RulePair as basic and empties all four list boxes; the RulePair's rule
            ' lists are not cleared here.
            _ruleSettings.IsBasicFilter = True
            WebConditionListBox.Items.Clear()
            ListConditionListBox.Items.Clear()
            FolderConditionListBox.Items.Clear()
            ItemConditionListBox.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Fills all four levels in a fixed order; each loader catches and logs its own errors, so one
    ''' failing level does not stop the others.
    ''' </summary>
    Private Sub LoadRules()
        LoadWebMigrationRules()
        LoadListMigrationRules()
        LoadFolderMigrationRules()
        LoadListItemMigrationRules()
    End Sub


    ''' <summary>
    ''' Advanced mode rebuilds the site list box from the RulePair; basic mode copies the stored
    ''' site query into its text box.
    ''' </summary>
    Private Sub LoadWebMigrationRules()
        Try
            If btnAdvanced.Checked = True Then
                WebConditionListBox.Items.Clear()
                ' With no rules the box stays empty and no placeholder is added.
                If _ruleSettings.WebMetadataRules.Count > 0 Then
                    ' When rules exist and MigrateIfRuleSatisfied is False, a blank row is put at
                    ' index 0, which DrawItem paints as the not-equal image. Example: two rules
                    ' give three rows, placeholder first.
                    If Not _ruleSettings.WebRuleSettings.MigrateIfRuleSatisfied Then
                        WebConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                    End If
                    Dim count = 0
                    For Each rule As Pelvera.XPlica.Exporting.Model.MigrationRules In _ruleSettings.WebMetadataRules
                        Dim webRule As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            webRule.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        WebConditionListBox.Items.Add(webRule)
                        count = count + 1

                    Next
                End If
            Else
                ' An empty or Nothing stored query leaves the text box's current text unchanged
                ' rather than blanking it.
                If Not String.IsNullOrEmpty(_ruleSettings.WebRuleSettings.FilterQuery) Then
                    tbSiteQuery.Text = _ruleSettings.WebRuleSettings.FilterQuery
                End If

                If tbSiteQuery.Text = String.Empty Then
                End If
            End If

        Catch ex As Exception
            ' Only the message is logged, so the list box may hold some of the rules if the error
            ' came partway through.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "WebFiltersLoadButton", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same load as the site level, for list rules and the list query box.
    ''' </summary>
    Private Sub LoadListMigrationRules()
        Try
            If btnAdvanced.Checked = True Then
                ListConditionListBox.Items.Clear()
                If _ruleSettings.ListMetadataRules.Count > 0 Then
                    If Not _ruleSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                        ListConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                    End If
                    Dim count = 0
                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.ListMetadataRules
                        Dim listRule As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            listRule.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        ListConditionListBox.Items.Add(listRule)
                        count = count + 1
                    Next
                End If
            Else
                If Not String.IsNullOrEmpty(_ruleSettings.ListRuleSettings.FilterQuery) Then
                    tbListQuery.Text = _ruleSettings.ListRuleSettings.FilterQuery
                End If

                If tbListQuery.Text = String.Empty Then
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "ListFiltersLoadButton", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same load as the site level, for folder rules and the folder query box.
    ''' </summary>
    Private Sub LoadFolderMigrationRules()
        Try
            If btnAdvanced.Checked = True Then
                FolderConditionListBox.Items.Clear()
                If _ruleSettings.FolderMetadataRules.Count > 0 Then
                    If Not _ruleSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                        FolderConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                    End If
                    Dim count = 0
                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.FolderMetadataRules
                        Dim folderRule As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            folderRule.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        FolderConditionListBox.Items.Add(folderRule)
                        count = count + 1

                    Next
                End If
            Else
                If Not String.IsNullOrEmpty(_ruleSettings.FolderRuleSettings.FilterQuery) Then
                    tbFolderQuery.Text = _ruleSettings.FolderRuleSettings.FilterQuery
                End If

                If tbFolderQuery.Text = String.Empty Then
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "FolderFiltersLoadButton", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same load as the site level, for item rules and the item query box; the placeholder row goes
    ''' in before the loop, so it lands at index 0.
    ''' </summary>
    Private Sub LoadListItemMigrationRules()
        Try
            If btnAdvanced.Checked = True Then
                ItemConditionListBox.Items.Clear()
                If _ruleSettings.ItemMetadataRules.Count > 0 Then
                    Dim count = 0
                    If Not _ruleSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                        ItemConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                    End If
                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.ItemMetadataRules
                        Dim itemRuleInfo As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            itemRuleInfo.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        ItemConditionListBox.Items.Add(itemRuleInfo)
                        count = count + 1
                    Next
                End If
            Else
                If Not String.IsNullOrEmpty(_ruleSettings.ItemRuleSettings.FilterQuery) Then
                    tbItemQuery.Text = _ruleSettings.ItemRuleSettings.FilterQuery
                End If

                If tbItemQuery.Text = String.Empty Then
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "ItemFiltersLoadButton", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shared painter for all four list boxes; each row gets a white background and either the
    ''' not-equal image or the row's text in black.
    ''' </summary>
    Private Sub ConditionListBox_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ItemConditionListBox.DrawItem, FolderConditionListBox.DrawItem, WebConditionListBox.DrawItem, ListConditionListBox.DrawItem
        Dim drawConditonListBox As ListBox = DirectCast(sender, ListBox)
        ' Index -1 is passed when the box has nothing to draw, and using it would fail the Items
        ' lookup below.
        If e.Index = -1 Then Return
        ' Only row 0 with empty text counts as the placeholder, so a blank row anywhere else is
        ' drawn as empty text. Example: rows [placeholder, A] draw the image then "A".
        If e.Index = 0 AndAlso String.Equals(drawConditonListBox.Items(e.Index).ToString(), String.Empty, StringComparison.InvariantCultureIgnoreCase) Then
            e.DrawBackground()
            Dim g As Graphics = e.Graphics
            g.FillRectangle(Brushes.White, e.Bounds)
            ' The image is drawn at the row's top-left corner at its own size and is not scaled to
            ' the row height.
            Dim notIequalMark As Image = My.Resources.Not_Equal_To
            g.DrawImage(notIequalMark, New PointF(e.Bounds.X, e.Bounds.Y))
            e.DrawFocusRectangle()
        Else
            ' Normal rows draw the RuleInfo text from ToString using the list box font.
            e.DrawBackground()
            Dim g As Graphics = e.Graphics
            g.FillRectangle(Brushes.White, e.Bounds)
            g.DrawString(drawConditonListBox.Items(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
            e.DrawFocusRectangle()
        End If
    End Sub

    ''' <summary>
    ''' Opens the site filter editor for the current mode and, on OK, switches the display to that
    ''' mode and refreshes it.
    ''' </summary>
    Private Sub WebRuleButton_Click(sender As Object, e As System.EventArgs) Handles WebRuleButton.Click

        If btnAdvanced.Checked = True Then
            Try
                ' The four booleans pick the level the dialog edits; this call sets only the last
                ' one, for sites. Title, banner and footer are passed as fixed strings.
                Using form As New MigrationFiltersDialog(_settings, _ruleSettings, False, False, False, True) With {
                .Title = "AdvancedWebFiltersHeading",
                .BannerText = "AdvancedWebFiltersMessage",
                .FooterText = "AdvancedFooterDialogMessage"
            }

                ' On OK the site list box is rebuilt from the RulePair's web rules, which the
                ' dialog received. On Cancel nothing in this form changes.
                If form.ShowDialog(Me) = DialogResult.OK Then
                    tbSiteQuery.Visible = False
                    WebConditionListBox.Visible = True
                    WebConditionListBox.Items.Clear()
                    ' Same placeholder rule as the loaders: a blank first row only when
                    ' MigrateIfRuleSatisfied is False and at least one rule exists.
                    If Not _ruleSettings.WebRuleSettings.MigrateIfRuleSatisfied Then
                        If _ruleSettings.WebMetadataRules.Count > 0 Then
                            WebConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        End If
                    End If

                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.WebMetadataRules
                        Dim itemRuleInfo As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            itemRuleInfo.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        WebConditionListBox.Items.Add(itemRuleInfo)

                    Next
                    ' All four query boxes are emptied, not just the site one, so the basic
                    ' display holds no query after an advanced edit.
                    tbItemQuery.Text = String.Empty
                    tbFolderQuery.Text = String.Empty
                    tbListQuery.Text = String.Empty
                    tbSiteQuery.Text = String.Empty
                    ' Set here as well as in Save, so the RulePair's mode changes as soon as the
                    ' sub-dialog returns OK.
                    _ruleSettings.IsBasicFilter = False
                End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "AdvancedWebFilterButton", ex.Message)
            End Try
        Else
            ' Basic mode: the condition dialog builds a query string from the RulePair, and it is
            ' shown without an owner window.
            Using conditionDialog As New SiteFilterConditions(_ruleSettings)
            If conditionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tbSiteQuery.Visible = True
                WebConditionListBox.Visible = False
                ' Only the site query box gets the new text; the other query boxes keep their
                ' text.
                tbSiteQuery.Text = conditionDialog.Query
                ' All four list boxes are emptied, but the RulePair's rule lists stay until Save
                ' clears them in advanced mode.
                WebConditionListBox.Items.Clear()
                ListConditionListBox.Items.Clear()
                FolderConditionListBox.Items.Clear()
                ItemConditionListBox.Items.Clear()
                _ruleSettings.IsBasicFilter = True
            End If
            End Using
        End If

    End Sub


    ''' <summary>
    ''' Same flow as the site button, for list filters: MigrationFiltersDialog with the first flag
    ''' set, or ListFilterConditionDialog in basic mode.
    ''' </summary>
    Private Sub ListRuleButton_Click(sender As Object, e As System.EventArgs) Handles ListRuleButton.Click
        If btnAdvanced.Checked = True Then
            Try
                ' Only the first boolean is set, which selects the list level.
                Using form As New MigrationFiltersDialog(_settings, _ruleSettings, True, False, False, False) With {
                .Title = "AdvancedListFiltersHeading",
                .BannerText = "AdvancedListFiltersMessage",
                .FooterText = "AdvancedFooterDialogMessage"
            }

                If form.ShowDialog(Me) = DialogResult.OK Then
                    tbListQuery.Visible = False
                    ListConditionListBox.Visible = True
                    ListConditionListBox.Items.Clear()
                    If Not _ruleSettings.ListRuleSettings.MigrateIfRuleSatisfied Then
                        If _ruleSettings.ListMetadataRules.Count > 0 Then
                            ListConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        End If
                    End If

                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.ListMetadataRules
                        Dim itemRuleInfo As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            itemRuleInfo.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        ListConditionListBox.Items.Add(itemRuleInfo)
                    Next
                    tbItemQuery.Text = String.Empty
                    tbFolderQuery.Text = String.Empty
                    tbListQuery.Text = String.Empty
                    tbSiteQuery.Text = String.Empty
                    _ruleSettings.IsBasicFilter = False
                End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "AdvancedListFilterButton", ex.Message)
            End Try
        Else
            ' On OK only the list query box is filled, and all four list boxes are emptied.
            Using conditionDialog As New ListFilterConditionDialog(_ruleSettings)
            If conditionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tbListQuery.Visible = True
                ListConditionListBox.Visible = False
                tbListQuery.Text = conditionDialog.Query
                WebConditionListBox.Items.Clear()
                ListConditionListBox.Items.Clear()
                FolderConditionListBox.Items.Clear()
                ItemConditionListBox.Items.Clear()
                _ruleSettings.IsBasicFilter = True
            End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the site button, for folder filters.
    ''' </summary>
    Private Sub FolderRuleButton_Click(sender As Object, e As System.EventArgs) Handles FolderRuleButton.Click
        If btnAdvanced.Checked = True Then
            Try
                ' Only the second boolean is set, which selects the folder level.
                Using form As New MigrationFiltersDialog(_settings, _ruleSettings, False, True, False, False) With {
                .Title = "AdvancedFolderFiltersHeading",
                .BannerText = "AdvancedFolderFiltersMessage",
                .FooterText = "AdvancedFooterDialogMessage"
            }

                If form.ShowDialog(Me) = DialogResult.OK Then
                    tbFolderQuery.Visible = False
                    FolderConditionListBox.Visible = True
                    FolderConditionListBox.Items.Clear()
                    If Not _ruleSettings.FolderRuleSettings.MigrateIfRuleSatisfied Then
                        If _ruleSettings.FolderMetadataRules.Count > 0 Then
                            FolderConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        End If
                    End If

                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.FolderMetadataRules
                        Dim itemRuleInfo As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            itemRuleInfo.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        FolderConditionListBox.Items.Add(itemRuleInfo)

                    Next
                    tbItemQuery.Text = String.Empty
                    tbFolderQuery.Text = String.Empty
                    tbListQuery.Text = String.Empty
                    tbSiteQuery.Text = String.Empty
                    _ruleSettings.IsBasicFilter = False
                End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "AdvancedFolderFilterButton", ex.Message)
            End Try
        Else
            ' The same BuildFilterConditionDialog serves the folder and item levels: True is
            ' passed here and False in the item handler.
            Using conditionDialog As New BuildFilterConditionDialog(True, _ruleSettings)
            If conditionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tbFolderQuery.Visible = True
                FolderConditionListBox.Visible = False
                tbFolderQuery.Text = conditionDialog.Query
                WebConditionListBox.Items.Clear()
                ListConditionListBox.Items.Clear()
                FolderConditionListBox.Items.Clear()
                ItemConditionListBox.Items.Clear()
                _ruleSettings.IsBasicFilter = True
            End If
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the site button, for item filters.
    ''' </summary>
    Private Sub ItemRuleButton_Click(sender As Object, e As System.EventArgs) Handles ItemRuleButton.Click
        If btnAdvanced.Checked = True Then
            Try
                ' Only the third boolean is set, which selects the item level.
                Using form As New MigrationFiltersDialog(_settings, _ruleSettings, False, False, True, False) With {
                .Title = "AdvancedItemFiltersHeading",
                .BannerText = "AdvancedItemFiltersMessage",
                .FooterText = "AdvancedFooterDialogMessage"
            }

                If form.ShowDialog(Me) = DialogResult.OK Then
                    tbItemQuery.Visible = False
                    ItemConditionListBox.Visible = True

                    ItemConditionListBox.Items.Clear()
                    If Not _ruleSettings.ItemRuleSettings.MigrateIfRuleSatisfied Then
                        If _ruleSettings.ItemMetadataRules.Count > 0 Then
                            ItemConditionListBox.Items.Add(New RuleInfo(String.Empty, String.Empty))
                        End If
                    End If

                    For Each rule As Exporting.Model.MigrationRules In _ruleSettings.ItemMetadataRules
                        Dim itemRuleInfo As RuleInfo = New RuleInfo(rule.DisplayRule, rule.InternalRule)
                        If rule.SubRules IsNot Nothing Then
                            itemRuleInfo.SubRule = New SubRuleInfo(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.[Operator], rule.SubRules.Value, rule.SubRules.Type, rule.SubRules.Relation)
                        End If
                        ItemConditionListBox.Items.Add(itemRuleInfo)

                    Next
                    tbItemQuery.Text = String.Empty
                    tbFolderQuery.Text = String.Empty
                    tbListQuery.Text = String.Empty
                    tbSiteQuery.Text = String.Empty
                    _ruleSettings.IsBasicFilter = False
                End If
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("OverallFilters", "AdvancedItemFilterButton", ex.Message)
            End Try
        Else
            ' False here, against True in the folder handler, for the shared condition dialog.
            Using conditionDialog As New BuildFilterConditionDialog(False, _ruleSettings)
            If conditionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tbItemQuery.Visible = True
                ItemConditionListBox.Visible = False
                tbItemQuery.Text = conditionDialog.Query
                WebConditionListBox.Items.Clear()
                ListConditionListBox.Items.Clear()
                FolderConditionListBox.Items.Clear()
                ItemConditionListBox.Items.Clear()
                _ruleSettings.IsBasicFilter = True
            End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Handles both mode buttons, so one switch runs it twice (for the uncheck and the check), and
    ''' both runs give the same result.
    ''' </summary>
    Private Sub btnBasic_CheckedChanged(sender As Object, e As EventArgs) Handles btnAdvanced.CheckedChanged, btnBasic.CheckedChanged
        ' Only visibility changes here: nothing is reloaded, so each control keeps the content it
        ' last had. Basic Save then writes only the visible query boxes.
        tbFolderQuery.Visible = btnBasic.Checked
        tbItemQuery.Visible = btnBasic.Checked
        tbListQuery.Visible = btnBasic.Checked
        tbSiteQuery.Visible = btnBasic.Checked
        WebConditionListBox.Visible = btnAdvanced.Checked
        ListConditionListBox.Visible = btnAdvanced.Checked
        FolderConditionListBox.Visible = btnAdvanced.Checked
        ItemConditionListBox.Visible = btnAdvanced.Checked
    End Sub
End Class
End Namespace
