' Builds an advanced search for a wizard task from keyword boxes, a scope, a result type and a
' list of property rules joined by a logical word. Load fills the property and operator combo
' boxes, rebuilds the rule list from the stored search rules, and copies the stored keywords,
' result type and filter choice into the controls. Adding a rule runs IsValidUserInput and then
' AddCurrentRule, which builds an internal query string and a display string and appends them as a
' RuleItem. Save writes the rule list and trimmed text boxes back into the search rule settings,
' and Validate requires at least one rule or keyword. The first rule in the list never carries a
' leading logical word, and removing rules or switching AND/OR keeps it that way.
Imports Pelvera.SPListX.Exporting.Model
Imports SearchRuleSettings = Pelvera.SharePoint.Remoting.UI.SearchRules
Imports ExportRules = Pelvera.SharePoint.Remoting.UI.Rules
Imports MetadataSubRules = Pelvera.SharePoint.Remoting.UI.SubRules

Namespace AdvancedSearchRuleWizard
    Partial Friend Class AdvancedSearchRulePage

#Region "Variables"
        ''' <summary>
        ''' Taken from the task at construction. Save and LoadRules read and write rules through
        ''' this field, while Load reads keywords through currentTaskSettings.SearchRuleSettings.
        ''' </summary>
        Private private_searchRuleSettings As SearchRuleSettings
        Private currentTaskSettings As TaskSettings
#End Region

#Region "Constructor"

        ''' <summary>
        ''' InitializeComponent runs before the settings are stored, but nothing is copied into the
        ''' controls until Load is called by the wizard.
        ''' </summary>
        Friend Sub New(ByVal title As String, ByVal settings As TaskSettings)
            MyBase.New(title)
            InitializeComponent()
            Me.currentTaskSettings = settings
            Me.private_searchRuleSettings = settings.SearchRuleSettings
        End Sub

#End Region

#Region "Navigation"

        ''' <summary>
        ''' The navigator uses an empty view name to mean there is no page before this one, so Back
        ''' is offered only when a previous name exists.
        ''' </summary>
        Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Finish and Next test the same value in opposite ways, so exactly one of them is offered:
        ''' Finish appears only on the last page.
        ''' </summary>
        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Going back does not run Validate, so the user can leave backwards even with no rules or
        ''' keywords entered.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The order matters: properties and operators are loaded first, then the rule list, then
        ''' the keyword boxes. A text box is overwritten only when its stored value is non-empty, so
        ''' an empty stored value leaves the designer text in place.
        ''' </summary>
        Public Overrides Sub Load()
            MyBase.Load()
            Me.LoadProperties(Me.currentTaskSettings)
            Me.Manage_ComboItem()
            Me.LoadRules(Me.currentTaskSettings)
            ' Any exception while copying the stored values is logged, and the remaining steps in
            ' this block are skipped.
            Try
                If (Not String.IsNullOrEmpty(Me.currentTaskSettings.SearchRuleSettings.AllKeywords)) Then
                    Me.AllKeywordTextBox.Text = Me.currentTaskSettings.SearchRuleSettings.AllKeywords
                End If

                If (Not String.IsNullOrEmpty(Me.currentTaskSettings.SearchRuleSettings.AnyKeyword)) Then
                    Me.AnyKeyWordsTextBox.Text = Me.currentTaskSettings.SearchRuleSettings.AnyKeyword
                End If

                If (Not String.IsNullOrEmpty(Me.currentTaskSettings.SearchRuleSettings.ExactPhrase)) Then
                    Me.ExactPhraseTextBox.Text = Me.currentTaskSettings.SearchRuleSettings.ExactPhrase
                End If

                If (Not String.IsNullOrEmpty(Me.currentTaskSettings.SearchRuleSettings.NoneOfTheseWords)) Then
                    Me.NoneWordsTextBox.Text = Me.currentTaskSettings.SearchRuleSettings.NoneOfTheseWords
                End If

                If (Not String.IsNullOrEmpty(Me.currentTaskSettings.SearchRuleSettings.scope)) Then
                    Me.ScopeTextBox.Text = Me.currentTaskSettings.SearchRuleSettings.scope
                End If

                Me.Manage_ListResultType(Me.currentTaskSettings.SearchRuleSettings)

                ' Stays disabled until the user commits a property choice, which LoadOperatorCombo
                ' handles by enabling it.
                Me.AddPropertyButton.Enabled = False

                ' Both options come from one Boolean, so exactly one is checked. If the value
                ' changes, FilterOption_CheckedChanged fires and rewrites the leading words of the
                ' rules just loaded.
                Me.AndFilterOption.Checked = Me.currentTaskSettings.SearchRuleSettings.AndFilter
                Me.ORFilterOption.Checked = Not Me.currentTaskSettings.SearchRuleSettings.AndFilter
            Catch ex As Exception
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ewo(), StringResources.Ћ(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' There are two failure cases. In the first, the list has no rules and all four keyword
        ''' boxes are blank after trimming; the scope box is not considered. In the second, only the
        ''' none-of-these box is filled, and this fails even when rules exist. For example, two
        ''' rules plus "draft" in NoneWordsTextBox with the other three boxes blank fails, and the
        ''' message is anchored to NoneWordsTextBox.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            ' Added to validate the user input.
            If Me.RulesList.Items.Count = 0 And String.IsNullOrEmpty(Me.AllKeywordTextBox.Text.Trim()) And String.IsNullOrEmpty(Me.AnyKeyWordsTextBox.Text.Trim()) And String.IsNullOrEmpty(ExactPhraseTextBox.Text.Trim()) And String.IsNullOrEmpty(NoneWordsTextBox.Text.Trim()) Then
                ShowMessageBox(Me.RulesList, StringResources.ewq(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf String.IsNullOrEmpty(Me.AllKeywordTextBox.Text.Trim()) And String.IsNullOrEmpty(Me.AnyKeyWordsTextBox.Text.Trim()) And String.IsNullOrEmpty(ExactPhraseTextBox.Text.Trim()) And Not String.IsNullOrEmpty(Me.NoneWordsTextBox.Text.Trim()) Then
                ShowMessageBox(Me.NoneWordsTextBox, StringResources.ewr(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Rebuilds the stored rules in list order from the RuleItems, then stores the trimmed
        ''' texts, the result type and the AND choice. Only AndFilterOption is read, so OR is stored
        ''' as False.
        ''' </summary>
        Public Overrides Sub Save()
            'Stores keywords, scope and rule settings
            MyBase.Save()
            ' Clearing first makes the stored collection mirror the list exactly, so rules removed
            ' from the list disappear from the settings.
            Me.private_searchRuleSettings.SearchRules.Clear()
            For Each item As RuleItem In Me.RulesList.Items
                ' Both strings are copied unchanged, including any leading logical word that
                ' AddCurrentRule put on them.
                Dim exportRule As New ExportRules(item.DisplayRule, item.InternalRule)
                ' Only rules built for user-defined properties carry a SubRule; system-field rules
                ' are saved without SubRules.
                If item.SubRule IsNot Nothing Then
                    exportRule.SubRules = New MetadataSubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.OperatorText, item.SubRule.Value, item.SubRule.ValueType, item.SubRule.Relation)
                End If
                Me.private_searchRuleSettings.SearchRules.Add(exportRule)
            Next
            Me.private_searchRuleSettings.scope = Me.ScopeTextBox.Text.Trim()
            Me.private_searchRuleSettings.AllKeywords = Me.AllKeywordTextBox.Text.Trim()
            Me.private_searchRuleSettings.AnyKeyword = Me.AnyKeyWordsTextBox.Text.Trim()
            Me.private_searchRuleSettings.NoneOfTheseWords = Me.NoneWordsTextBox.Text.Trim()
            Me.private_searchRuleSettings.ExactPhrase = Me.ExactPhraseTextBox.Text.Trim()
            ' This writes through currentTaskSettings.SearchRuleSettings rather than the private
            ' field. The value is chosen by the combo's display text in GetDataResultType.
            Me.currentTaskSettings.SearchRuleSettings.SearchResultsType = Me.GetDataResultType()
            Me.private_searchRuleSettings.AndFilter = Me.AndFilterOption.Checked
        End Sub

        ''' <summary>
        ''' Maps the stored enum value to its display string in the result type combo, the inverse
        ''' of GetDataResultType. Both tables must stay in step when a value is added. An enum value
        ''' with no case here leaves the combo selection as it was.
        ''' </summary>
        Private Sub Manage_ListResultType(ByVal searchRuleSettings As SearchRuleSettings)
            Select Case searchRuleSettings.SearchResultsType
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentTypeSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªЭ()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.CustomCondition
                    Me.ResultTypeComboBox.SelectedItem = StringResources.cqt()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.TitleSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.eay()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.AddedSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebb()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ModifiedSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebd()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ModificationById
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebg()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.SharedWith
                    Me.ResultTypeComboBox.SelectedItem = StringResources.eau()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.CheckedOutTo
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªб()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Approval
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªЯ()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Createdby
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªг()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Modifiedby
                    Me.ResultTypeComboBox.SelectedItem = StringResources.eat()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.CheckedoutBy
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªв()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Audience
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªд()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.AddedById
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebl()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.AllVersionsSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªª()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ReadableString
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªа()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ReadableStringandType
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebi()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Path
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªе()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentClassSearch
                    Me.ResultTypeComboBox.SelectedItem = StringResources.eav()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.OnlyFileExtension
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebs()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WorkflowInstanceId
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ebv()
                Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Rank
                    Me.ResultTypeComboBox.SelectedItem = StringResources.ªЮ()
            End Select
        End Sub

        ''' <summary>
        ''' Rebuilds the property combo from scratch. It holds ten fixed system-field entries, each
        ''' with a display name, an internal name and a type string, followed by one entry for each
        ''' user-defined metadata property that has a display name. The type string decides the
        ''' value editor in LoadOperatorCombo and the query template in AddCurrentRule. An exception
        ''' is logged and leaves the combo partly filled.
        ''' </summary>
        Private Sub LoadProperties(ByVal settings As TaskSettings)
            Try
                Me.PropertiesComboBox.Items.Clear()

                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.djk(), StringResources.ªю(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                ' Entries typed with this resource take the date branch of AddCurrentRule, which
                ' converts the value to a date before building the rule.
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.dgl(), StringResources.ªё(), StringResources.dhx(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.dgn(), StringResources.ªђ(), StringResources.dhx(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.ªσ(), StringResources.ªѓ(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.ªς(), StringResources.ªє(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.cjl(), StringResources.ªѕ(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.ªі(), StringResources.ªї(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.cwu(), StringResources.ªј(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))
                ' The only fixed entry with this type string, which IsValidUserInput and
                ' AddCurrentRule treat as numeric. Its internal-name resource is the one
                ' LoadOperatorCombo compares lowered display names with.
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.ctd(), StringResources.ªэ(), StringResources.dhz(), PropertyComeFrom.SharePointSystemFields))
                Me.PropertiesComboBox.Items.Add(New PropertyItem(StringResources.ªљ(), StringResources.ªњ(), StringResources.ªя(), PropertyComeFrom.SharePointSystemFields))

                ' User-defined properties with an empty display name are skipped, because they
                ' would have nothing to show in the combo.
                For Each tempMetadataPropertyCollection As MetadataPropertyCollection In settings.MetadataPropertyCollection

                    If Not String.IsNullOrEmpty(tempMetadataPropertyCollection.DisplayName) Then
                        ' The display name is also used as the internal name. Because that name is
                        ' non-empty, AddCurrentRule always attaches a SubRuleItem for these
                        ' entries.
                        Me.PropertiesComboBox.Items.Add(New PropertyItem(tempMetadataPropertyCollection.DisplayName, tempMetadataPropertyCollection.DisplayName, tempMetadataPropertyCollection.FieldType, PropertyComeFrom.UserDefinedFields))
                    End If
                Next
            Catch ex As Exception
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ewo(), StringResources.ªћ(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Turns each stored export rule back into a RuleItem, including its sub rule when one
        ''' exists. The remove buttons start disabled and are enabled as soon as one item is added,
        ''' so they stay off when there are no stored rules.
        ''' </summary>
        Private Sub LoadRules(ByVal settings As TaskSettings)
            Dim index As Integer = 0
            Me.RulesList.Items.Clear()
            If Me.RulesList.Items.Count = 0 Then
                Me.EnableRuleButtons(False)
            End If
            For Each availableRule As ExportRules In Me.private_searchRuleSettings.SearchRules
                Dim myRuleListBoxItem As New RuleItem(availableRule.DisplayRule, availableRule.InternalRule)
                If availableRule.SubRules IsNot Nothing Then
                    ' The stored sub rule fields map back one for one onto SubRuleItem, mirroring
                    ' the copy in Save.
                    myRuleListBoxItem.SubRule = New SubRuleItem(availableRule.SubRules.DisplayName, availableRule.SubRules.InternalName, availableRule.SubRules.[Operator], availableRule.SubRules.Value, availableRule.SubRules.Type, availableRule.SubRules.Relation)
                End If

                RulesList.Items.Add(myRuleListBoxItem)
                index = index + 1
                Me.EnableRuleButtons(True)
            Next
        End Sub
#End Region

#Region "Functions"

        ''' <summary>
        ''' Builds the operator list in three groups: four comparison operators when
        ''' showComparisonOperators is set, two operators that are always present, and two pattern
        ''' operators when showPatternOperators is set. With the defaults there are eight entries,
        ''' Manage_ComboItem(False) gives six, and Manage_ComboItem(True, False) gives four.
        ''' </summary>
        Private Sub Manage_ComboItem(Optional ByVal showPatternOperators As Boolean = True, Optional ByVal showComparisonOperators As Boolean = True)
            Me.OperatorComboBox.Items.Clear()
            If showComparisonOperators Then
                Me.OperatorComboBox.Items.Add(StringResources.ckc())
                Me.OperatorComboBox.Items.Add(StringResources.cke())
                Me.OperatorComboBox.Items.Add(StringResources.ªμ())
                Me.OperatorComboBox.Items.Add(StringResources.ªν())
            End If

            Me.OperatorComboBox.Items.Add(StringResources.dja())
            Me.OperatorComboBox.Items.Add(StringResources.eyr())
            If showPatternOperators Then
                Me.OperatorComboBox.Items.Add(StringResources.crv())
                Me.OperatorComboBox.Items.Add(StringResources.ªк())
            End If
        End Sub

        ''' <summary>
        ''' Runs when the user commits a property choice. It picks the value editor and the operator
        ''' set. Date-like names or types get the date picker and no pattern operators. The name
        ''' matching the ªэ resource gets the text box and no pattern operators. Everything else
        ''' gets the text box with only the two common operators and the pattern operators.
        ''' </summary>
        Private Sub LoadOperatorCombo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesComboBox.SelectionChangeCommitted
            Me.RemoveAnyToolTip()
            Dim PropertyCombo As PropertyItem = DirectCast(PropertiesComboBox.SelectedItem, PropertyItem)
            If PropertyCombo IsNot Nothing Then
                'Enabled the add rule button.
                Me.AddPropertyButton.Enabled = True
                Dim propertyName As String = PropertyCombo.DisplayName.ToLower()
                ' The display name and type are lowered before comparing, so a match needs the
                ' resource text to be lowercase. Or evaluates all three tests.
                If propertyName = StringResources.eby() Or propertyName = StringResources.ebz() Or PropertyCombo.PropertyType.ToLower() = StringResources.ewp() Then
                    Me.ValueText.Visible = False
                    Me.ValueDate.Visible = True
                    ' The date picker keeps its previous value, while the two text-box branches
                    ' below clear ValueText.
                    Me.Manage_ComboItem(False)
                ElseIf propertyName = StringResources.ªэ() Then
                    Me.ValueDate.Visible = False
                    Me.ValueText.Visible = True
                    Me.Manage_ComboItem(False)
                    Me.ValueText.Text = ""
                Else
                    Me.ValueDate.Visible = False
                    Me.ValueText.Visible = True
                    Me.Manage_ComboItem(True, False)
                    Me.ValueText.Text = ""
                End If

            End If
        End Sub

        ''' <summary>
        ''' Returns a Boolean boxed as Object, which the caller unboxes with CBool. The property and
        ''' operator texts must be non-empty, and for numeric-typed properties the value must parse
        ''' as an Integer, except with the two operators tested below. Each failure shows a message
        ''' at the offending control, focuses it when possible, and clears tooltips. An exception is
        ''' logged and yields False.
        ''' </summary>
        Private Function IsValidUserInput() As Object
            Dim objMetadataProperty As PropertyItem = Nothing
            ' Serves only as the output of Integer.TryParse; Nothing for an Integer is 0.
            Dim isCorrectUserInput As Integer = Nothing
            Dim IsValid As Boolean = False

            Try
                objMetadataProperty = DirectCast(PropertiesComboBox.SelectedItem, PropertyItem)
                ' This checks the combo's text, not its selection. The numeric check further down
                ' runs only when SelectedItem is actually a PropertyItem.
                If (PropertiesComboBox.Text.Trim() = String.Empty) Then
                    ShowMessageBox(Me.PropertiesComboBox, StringResources.ªъ(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If PropertiesComboBox.CanFocus Then
                        PropertiesComboBox.Focus()
                    End If
                    Me.RemoveAnyToolTip()
                    IsValid = False
                    Return IsValid
                End If

                If OperatorComboBox.Text.Trim() = String.Empty Then
                    ShowMessageBox(Me.OperatorComboBox, StringResources.ªы(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If OperatorComboBox.CanFocus Then
                        OperatorComboBox.Focus()
                    End If
                    Me.RemoveAnyToolTip()
                    IsValid = False
                    Return IsValid
                End If

                If objMetadataProperty IsNot Nothing Then
                    If objMetadataProperty.PropertyType = StringResources.dhz() Then
                        ' These two operators take no integer check, so any value text passes for
                        ' them.
                        If (OperatorComboBox.Text.Trim() = StringResources.ªΒ() Or OperatorComboBox.Text.Trim() = StringResources.ªΓ()) Then

                        Else
                            ' Integer.TryParse here uses the current culture. For example, "12"
                            ' passes, while "12.5", "abc" or an empty box fail with the message
                            ' shown at ValueText.
                            If Not Integer.TryParse(ValueText.Text, isCorrectUserInput) Then
                                ShowMessageBox(Me.ValueText, StringResources.dgx(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                If ValueText.CanFocus Then
                                    ValueText.Focus()
                                End If
                                Me.RemoveAnyToolTip()
                                IsValid = False
                                Return IsValid
                            End If
                        End If

                    End If
                End If
                IsValid = True
            Catch ex As Exception
                IsValid = False
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ªΌ(), StringResources.ªθ(), ex.Message)
            End Try
            Return IsValid
        End Function

        ''' <summary>
        ''' Builds one rule from the current property, operator and value, then appends it. The
        ''' operator text picks the branch: the ªΘ operator, the two pattern operators, numeric
        ''' properties, date properties, and a generic template for everything else. Each branch
        ''' fills InternalRule for the query and DisplayRule for the list. Any exception, such as an
        ''' unparsable date, is logged and no rule is added.
        ''' </summary>
        Private Sub AddCurrentRule(ByVal LogicalRelation As String)
            Try
                Dim DisplayRule As String
                Dim InternalRule As String

                Dim item As RuleItem = Nothing
                Dim UserDefinedSubRuleSettings As SubRuleItem = Nothing

                ' Only rules after the first get the logical word. With an empty list the relation
                ' becomes "", so the first rule starts directly with its condition.
                LogicalRelation = CStr(IIf(RulesList.Items.Count > 0, LogicalRelation, ""))
                Dim metadataProperty As PropertyItem = DirectCast(PropertiesComboBox.SelectedItem, PropertyItem)

                Dim SelectedValue As String

                ' LoadOperatorCombo's visibility choice decides whether the value comes from the
                ' text box or the date picker's text.
                If ValueText.Visible Then
                    SelectedValue = ValueText.Text
                Else
                    SelectedValue = ValueDate.Text
                End If

                ' Only user-defined properties with an internal name get a SubRuleItem. It records
                ' the operator, the raw value, the type and the relation used at this moment.
                If metadataProperty.ComeFrom = PropertyComeFrom.UserDefinedFields Then
                    UserDefinedSubRuleSettings = Nothing
                    If Not String.IsNullOrEmpty(metadataProperty.InternalName) Then
                        UserDefinedSubRuleSettings = New SubRuleItem(metadataProperty.DisplayName, metadataProperty.InternalName, OperatorComboBox.Text, SelectedValue, metadataProperty.PropertyType, LogicalRelation)
                    End If
                End If
                ' This branch uses the display name instead of the internal name, and wraps the
                ' value in the cyl resource on both sides before encoding it.
                If OperatorComboBox.Text = StringResources.ªΘ() Then
                    InternalRule = LogicalRelation & StringResources.dib() & metadataProperty.DisplayName & StringResources.ªж() & StringHelpers.TextFormatter.EncodeValue(StringResources.cyl() & SelectedValue & StringResources.cyl())
                    DisplayRule = LogicalRelation & StringResources.ªз() & metadataProperty.ToString() & StringResources.ewm() & OperatorComboBox.Text & StringResources.dib() & StringHelpers.TextFormatter.EncodeValue(SelectedValue)
                Else
                    If OperatorComboBox.Text = StringResources.crv() Then
                        ' Both pattern operators append the cyl resource to the value before
                        ' wildcard encoding, while the display string shows the value encoded
                        ' without that suffix.
                        InternalRule = String.Format(StringResources.ªи(), LogicalRelation, metadataProperty.InternalName, StringHelpers.TextFormatter.EncodeWildcardValue(SelectedValue & StringResources.cyl()))
                        DisplayRule = String.Format(StringResources.ªй(), LogicalRelation, metadataProperty.ToString(), OperatorComboBox.Text, StringHelpers.TextFormatter.EncodeValue(SelectedValue))
                    ElseIf OperatorComboBox.Text = StringResources.ªк() Then
                        InternalRule = String.Format(StringResources.ªл(), LogicalRelation, metadataProperty.InternalName, StringHelpers.TextFormatter.EncodeWildcardValue(SelectedValue & StringResources.cyl()))
                        DisplayRule = String.Format(StringResources.ªй(), LogicalRelation, metadataProperty.ToString(), OperatorComboBox.Text, StringHelpers.TextFormatter.EncodeValue(SelectedValue))
                    ElseIf metadataProperty.PropertyType = StringResources.dhz() Then
                        If OperatorComboBox.Text = StringResources.ckc() Then
                            InternalRule = String.Format(StringResources.ªм(), LogicalRelation, metadataProperty.InternalName, SelectedValue)
                        ElseIf OperatorComboBox.Text = StringResources.ªμ() Then
                            InternalRule = String.Format(StringResources.ªн(), LogicalRelation, metadataProperty.InternalName, SelectedValue)
                        Else
                            InternalRule = String.Format(StringResources.ªо(), LogicalRelation, metadataProperty.InternalName, OperatorComboBox.Text, SelectedValue)
                        End If
                        DisplayRule = String.Format(StringResources.ªп(), LogicalRelation, metadataProperty.ToString(), OperatorComboBox.Text, StringHelpers.TextFormatter.EncodeValue(SelectedValue))
                    Else
                        ' Date branch. The value is parsed, reformatted with the ªс pattern,
                        ' placed in the template for the chosen operator, and then wrapped with
                        ' the logical relation by the ewn template.
                        If metadataProperty.PropertyType = StringResources.dhx() Then
                            DisplayRule = String.Format(StringResources.ªр(), LogicalRelation, metadataProperty.ToString(), OperatorComboBox.Text, SelectedValue)
                            Dim strValue As String = String.Empty
                            Dim dtValue As DateTime
                            Dim sharePointDateTimeFormat As Object

                            ' Convert.ToDateTime parses with the current culture and throws
                            ' FormatException for text it cannot read. The Catch below logs it,
                            ' and the list is left unchanged.
                            dtValue = Convert.ToDateTime(SelectedValue)
                            sharePointDateTimeFormat = String.Format(dtValue.ToString(StringResources.ªс()))
                            'convert to sharepoint format.

                            Select Case OperatorComboBox.Text
                                Case StringResources.dja()
                                    strValue = String.Format(StringResources.ªт(), metadataProperty.InternalName, sharePointDateTimeFormat)
                                Case StringResources.ªμ()
                                    strValue = String.Format(StringResources.ªу(), metadataProperty.InternalName, sharePointDateTimeFormat)
                                Case StringResources.ªν()
                                    strValue = String.Format(StringResources.ªф(), metadataProperty.InternalName, sharePointDateTimeFormat)
                                Case StringResources.cke()
                                    strValue = String.Format(StringResources.ªч(), metadataProperty.InternalName, sharePointDateTimeFormat)
                                Case StringResources.ckc()
                                    strValue = String.Format(StringResources.ªц(), metadataProperty.InternalName, sharePointDateTimeFormat)
                                Case StringResources.eyr()
                                    strValue = String.Format(StringResources.ªш(), metadataProperty.InternalName, sharePointDateTimeFormat)
                            End Select

                            If strValue <> String.Empty Then
                                InternalRule = String.Format(StringResources.ewn(), LogicalRelation, strValue)
                            End If

                        Else
                            ' Generic branch. The operator text goes into both strings as it
                            ' stands, and the value is encoded in both.
                            DisplayRule = String.Format(StringResources.ªп(), LogicalRelation, metadataProperty.ToString(), OperatorComboBox.Text, StringHelpers.TextFormatter.EncodeValue(SelectedValue))
                            InternalRule = String.Format(StringResources.ªо(), LogicalRelation, metadataProperty.InternalName, OperatorComboBox.Text, StringHelpers.TextFormatter.EncodeValue(SelectedValue))
                        End If
                    End If
                End If
                ' The new rule always goes at the end of the list, so the logical word set above
                ' belongs between it and the rule before it.
                item = New RuleItem(DisplayRule, InternalRule)
                item.SubRule = UserDefinedSubRuleSettings
                RulesList.Items.Add(item)
                Me.EnableRuleButtons(True)
            Catch ex As Exception
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ewo(), StringResources.ªε(), ex.Message)
            End Try
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Opens the column picker with the page's fixed column names as defaults. On OK,
        ''' LoadProperties rebuilds the property combo so newly chosen columns appear, which also
        ''' drops the current property selection.
        ''' </summary>
        Private Sub AddfieldsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
            Dim chooser As New ActivityReports.ColumnPickerDialog(Me.currentTaskSettings, True)
            Dim DefaultColumns As New List(Of String)
            DefaultColumns.Add(StringResources.һ())
            DefaultColumns.Add(StringResources.ªі())
            DefaultColumns.Add(StringResources.dgl())
            DefaultColumns.Add(StringResources.dgn())
            DefaultColumns.Add(StringResources.ªσ())
            DefaultColumns.Add(StringResources.ªς())
            DefaultColumns.Add(StringResources.cjl())
            DefaultColumns.Add(StringResources.ctd())
            DefaultColumns.Add(StringResources.ªљ())
            chooser.DefaultColumns = DefaultColumns
            ' The dialog is disposed after it closes whichever result it returns, since ShowDialog
            ' does not dispose the form.
            If chooser.ShowDialog() = DialogResult.OK Then
                Me.LoadProperties(Me.currentTaskSettings)
            End If
            chooser.Dispose()
        End Sub

        Private Sub RemoveRuleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRuleButton.Click
            Me.RemoveSelectedRuleObject()
        End Sub

        ''' <summary>
        ''' Affects only the list on the page; the stored rules change when Save next runs.
        ''' </summary>
        Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
            Me.RulesList.Items.Clear()
            Me.EnableRuleButtons(False)
        End Sub

        ''' <summary>
        ''' Save runs before Validate, so the task settings hold the page's current values whether
        ''' or not the trial search opens. The results form then reads them from
        ''' currentTaskSettings.
        ''' </summary>
        Private Sub TrialSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrialSearchButton.Click
            Me.Save()
            If Me.Validate() Then
                Dim searchDialog As New SearchResultsUI.SearchResultForm(Me.currentTaskSettings)
                searchDialog.ShowDialog()
                searchDialog.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' The leading word passed to AddCurrentRule comes from the filter option: cuy when AND is
        ''' checked, cuk otherwise. AddCurrentRule drops it for the first rule.
        ''' </summary>
        Private Sub AddAdvancedSearchProperty(ByVal sender As Object, ByVal e As EventArgs) Handles AddPropertyButton.Click
            Me.RemoveAnyToolTip()
            If CBool(Me.IsValidUserInput()) Then
                If Me.AndFilterOption.Checked Then
                    Me.AddCurrentRule(StringResources.cuy())
                Else
                    Me.AddCurrentRule(StringResources.cuk())
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps the result type combo's text back to the enum, the inverse of
        ''' Manage_ListResultType. Text that matches no case, such as an empty combo, yields
        ''' CustomCondition.
        ''' </summary>
        Private Function GetDataResultType() As Pelvera.SharePoint.Remoting.Search.SearchResultType
            Dim resultType As Pelvera.SharePoint.Remoting.Search.SearchResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.CustomCondition

            Select Case Me.ResultTypeComboBox.Text
                Case StringResources.cqt()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.CustomCondition
                Case StringResources.ªЭ()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentTypeSearch
                Case StringResources.ªЮ()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Rank
                Case StringResources.ªЯ()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Approval
                Case StringResources.ªа()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ReadableString
                Case StringResources.ebb()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.AddedSearch
                Case StringResources.ªб()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.CheckedOutTo
                Case StringResources.ªв()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.CheckedoutBy
                Case StringResources.ebl()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.AddedById
                Case StringResources.eay()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.TitleSearch
                Case StringResources.ebg()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ModificationById
                Case StringResources.eau()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.SharedWith
                Case StringResources.ªª()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.AllVersionsSearch
                Case StringResources.ªг()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Createdby
                Case StringResources.eat()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Modifiedby
                Case StringResources.ªд()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Audience
                Case StringResources.ebd()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ModifiedSearch
                Case StringResources.ªе()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Path
                Case StringResources.ebv()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.WorkflowInstanceId
                Case StringResources.ebs()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.OnlyFileExtension
                Case StringResources.ebi()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ReadableStringandType
                Case StringResources.eav()
                    resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentClassSearch
            End Select

            Return resultType
        End Function

        ''' <summary>
        ''' Typing in any keyword or scope box clears any validation tooltip still shown.
        ''' </summary>
        Private Sub KeywordTextPropertyChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneWordsTextBox.TextChanged, AnyKeyWordsTextBox.TextChanged, ExactPhraseTextBox.TextChanged, AllKeywordTextBox.TextChanged, ScopeTextBox.TextChanged
            Me.RemoveAnyToolTip()
        End Sub

        ''' <summary>
        ''' Removes the selected rule, or none when SelectedIndex is -1. It then makes sure the new
        ''' first rule has no leading logical word by dropping the first four characters of both its
        ''' internal and display strings when the internal string starts with cuy or ªЬ. The first
        ''' rule is checked after every removal, so a first rule that already lacks the prefix is
        ''' left as it is.
        ''' </summary>
        Private Sub RemoveSelectedRuleObject()
            Try

                Dim ruleIndex As Integer = Me.RulesList.SelectedIndex
                If ruleIndex <> -1 Then
                    Me.RulesList.Items.RemoveAt(ruleIndex)
                End If
                If (RulesList.Items.Count > 0) Then
                    Dim item As RuleItem = DirectCast(RulesList.Items(0), RuleItem)
                    If item.InternalRule.StartsWith(StringResources.cuy()) Then
                        item.InternalRule = item.InternalRule.Substring(4)
                        item.DisplayRule = item.DisplayRule.Substring(4)
                    ElseIf item.InternalRule.StartsWith(StringResources.ªЬ()) Then
                        item.InternalRule = item.InternalRule.Substring(4)
                        item.DisplayRule = item.DisplayRule.Substring(4)
                    End If
                    ' Assigning the item back to slot 0 makes the list redraw it with its changed
                    ' DisplayRule.
                    RulesList.Items(0) = item
                    Me.RulesList.SelectedIndex = 0
                    Me.EnableRuleButtons()
                Else
                    Me.EnableRuleButtons(False)
                End If


            Catch ex As Exception
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ªΌ(), StringResources.ªΎ(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Both remove buttons always share one state; with no argument they are enabled.
        ''' </summary>
        Private Sub EnableRuleButtons(Optional ByVal enabled As Boolean = True)
            RemoveRuleButton.Enabled = enabled
            Me.RemoveAllButton.Enabled = enabled
        End Sub

        ''' <summary>
        ''' The options form works on the task settings directly, and this page does not reload
        ''' anything after it closes.
        ''' </summary>
        Private Sub OptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsButton.Click
            Dim optionsForm As New ActivityExport.SearchOptionsForm(Me.currentTaskSettings)
            optionsForm.ShowDialog()
            optionsForm.Dispose()
        End Sub

        ''' <summary>
        ''' Both filter options share this handler, so it runs on each Checked change of either
        ''' control. Index 0 is skipped because the first rule has no logical word. Every later rule
        ''' whose internal text starts, after leading spaces and ignoring case, with either logical
        ''' word has that word replaced in both strings by the newly chosen one.
        ''' </summary>
        Private Sub FilterOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AndFilterOption.CheckedChanged, ORFilterOption.CheckedChanged
            Dim logicalOperator As String = StringResources.ªЪ()
            If Me.ORFilterOption.Checked Then
                logicalOperator = StringResources.ªЫ()
            End If

            For index As Integer = 1 To Me.RulesList.Items.Count - 1
                Dim ruleListItem As RuleItem = DirectCast(Me.RulesList.Items(index), RuleItem)
                Dim trimmedRule As String = ruleListItem.InternalRule.TrimStart()
                ' The prefix test ignores case and leading spaces, and only that leading prefix
                ' is replaced.
                If trimmedRule.StartsWith(StringResources.ªЪ(), StringComparison.InvariantCultureIgnoreCase) Then
                    ruleListItem.InternalRule = ReplaceLeadingWord(ruleListItem.InternalRule, StringResources.ªЪ(), logicalOperator)
                    ruleListItem.DisplayRule = ReplaceLeadingWord(ruleListItem.DisplayRule, StringResources.ªЪ(), logicalOperator)
                ElseIf trimmedRule.StartsWith(StringResources.ªЫ(), StringComparison.InvariantCultureIgnoreCase) Then
                    ruleListItem.InternalRule = ReplaceLeadingWord(ruleListItem.InternalRule, StringResources.ªЫ(), logicalOperator)
                    ruleListItem.DisplayRule = ReplaceLeadingWord(ruleListItem.DisplayRule, StringResources.ªЫ(), logicalOperator)
                End If
                ' Removing and reinserting the same item at the same index forces the list to
                ' redraw it with the new text and keeps the order.
                Me.RulesList.Items.RemoveAt(index)
                Me.RulesList.Items.Insert(index, ruleListItem)
            Next
        End Sub

        ''' <summary>
        ''' Replaces oldWord at the start of text, after any leading spaces, matching without regard
        ''' to case. For example, with text "  or Title", oldWord "OR" and newWord "AND", start is
        ''' 10 − 8 = 2, and the result is "  " &amp; "AND" &amp; " Title". Only a prefix match is
        ''' tested, so oldWord also matches the start of a longer word. Text without the prefix
        ''' comes back unchanged.
        ''' </summary>
        Private Shared Function ReplaceLeadingWord(ByVal text As String, ByVal oldWord As String, ByVal newWord As String) As String
            Dim start As Integer = text.Length - text.TrimStart().Length
            If text.Substring(start).StartsWith(oldWord, StringComparison.InvariantCultureIgnoreCase) Then
                Return text.Substring(0, start) & newWord & text.Substring(start + oldWord.Length)
            End If
            Return text
        End Function

#End Region

        ''' <summary>
        ''' One entry of the property combo. ToString returns DisplayName, which the combo shows and
        ''' AddCurrentRule puts into display rules.
        ''' </summary>
        Private Class PropertyItem

            Public Sub New(ByVal displayText As String, ByVal internalText As String, ByVal typeName As String, ByVal source As PropertyComeFrom)
                Me.DisplayName = displayText
                Me.InternalName = internalText
                Me.PropertyType = typeName
                Me.ComeFrom = source
            End Sub

            Friend DisplayName As String

            Friend InternalName As String

            ''' <summary>
            ''' Compared against type resources to choose the numeric or date handling in
            ''' IsValidUserInput, LoadOperatorCombo and AddCurrentRule.
            ''' </summary>
            Friend PropertyType As String

            ''' <summary>
            ''' The constructor always overwrites this default with the source it is given.
            ''' </summary>
            Public ComeFrom As PropertyComeFrom = PropertyComeFrom.SharePointSystemFields


            Public Overrides Function ToString() As String
                Return DisplayName
            End Function
        End Class

        ''' <summary>
        ''' One entry of the rule list. DisplayRule is what the list shows through ToString,
        ''' InternalRule is the query text saved with the rule, and SubRule holds the structured
        ''' parts for user-defined properties.
        ''' </summary>
        Private Class RuleItem

            Public DisplayRule As String
            Public InternalRule As String

            Public Sub New(ByVal displayText As String, ByVal internalText As String)
                Me.DisplayRule = displayText
                Me.InternalRule = internalText
            End Sub

            ''' <summary>
            ''' These five fields are set only by the seven-argument constructor.
            ''' </summary>
            Public OperatorData As String
            Public Value As String
            Public RuleType As String
            Public RuleRelation As String
            Public LogicalSubRuleOperator As String


            ''' <summary>
            ''' Besides storing all values, this constructor builds a SubRule from the same display
            ''' text, internal text, operator, value, type and relation.
            ''' </summary>
            Public Sub New(ByVal displayText As String, ByVal internalText As String, ByVal operatorText As String, ByVal valueData As String, ByVal subRuleOperator As String, ByVal typeName As String, ByVal relationText As String)
                Me.DisplayRule = displayText
                Me.InternalRule = internalText

                Me.OperatorData = operatorText
                Me.Value = valueData
                Me.RuleType = typeName
                Me.RuleRelation = relationText
                Me.LogicalSubRuleOperator = subRuleOperator


                Me.SubRule = New SubRuleItem(displayText, internalText, operatorText, valueData, typeName, Me.RuleRelation)

            End Sub


            Public Overrides Function ToString() As String
                Return Me.DisplayRule
            End Function

            Public SubRule As SubRuleItem = Nothing
        End Class

        ''' <summary>
        ''' Structured form of a rule on a user-defined property. Save copies its six fields into
        ''' MetadataSubRules, and LoadRules copies them back.
        ''' </summary>
        Private Class SubRuleItem

            Public Sub New(ByVal displayText As String, ByVal internalText As String, ByVal operatorData As String, ByVal valueData As String, ByVal typeName As String, ByVal relationText As String)
                Me.DisplayName = displayText
                Me.InternalName = internalText
                Me.OperatorText = operatorData
                Me.Value = valueData
                Me.ValueType = typeName
                Me.Relation = relationText
            End Sub

            Public DisplayName As String

            Public InternalName As String

            Public OperatorText As String

            Public Value As String

            Public ValueType As String

            ''' <summary>
            ''' Holds the logical word used when the rule was added, which is empty for a rule added
            ''' first. It is not updated when the filter option changes or when an earlier rule is
            ''' removed.
            ''' </summary>
            Public Relation As String

        End Class

    End Class
End Namespace
