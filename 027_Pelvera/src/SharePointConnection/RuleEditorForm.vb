' Runs a modal dialog where the user builds an ordered list of filter rules over source metadata
' columns and fixed metadata fields, joined by AND/OR connectors and grouped with brackets, and
' hands the list back on OK. The constructor fills the field list, copies the caller's rules into
' RulesList and then drops its reference, so Rules is Nothing until OK succeeds. Each rule is a
' ServerUrlItem holding a display text and a filter expression. The field and operator combos
' decide which value control is shown, IsFilterDataValid gates each addition, and UpdateRulesList
' builds both strings. Bracket and delete actions edit the selected item's strings in place, and
' OK accepts the list only when RulesListItemValid finds the brackets balanced.
#Region "Imports..."
Imports Pelvera.SharePoint.Utility.UI.Controls
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT.Utility
Imports Pelvera.DocKIT.Importing
Imports Pelvera.Windows.Application.Text
Imports Microsoft.SharePoint.Client
#End Region

Namespace SharePointConnection
Public Class RuleEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A metadata-field choice in FieldCombo. ToString gives "FieldName (Category)", which is shown
    ''' in the combo and copied into every rule built from it. For example, "Author (Metadata
    ''' Filters)". Columns from the metadata table have an empty category, so they show as "Name
    ''' ()". The name checks read FieldName alone (SelectedFieldName).
    ''' </summary>
    Private Class FieldEntry
        Public FieldName As String
        Public Category As String
#Region " Property "
        ''' <summary>
        ''' When True, IsFilterDataValid requires ValueText to parse as an Integer before a rule on
        ''' this field can be added, unless the operator is IsNull or IsNotNull.
        ''' </summary>
        Public IsNumeric As Boolean = False
#End Region

        ''' <summary>
        ''' The first argument becomes FieldName and the second becomes Category, so an entry made
        ''' as ("Author", "Metadata Filters") displays as "Author (Metadata Filters)".
        ''' </summary>
        Public Sub New(ByVal text As String, ByVal value As String, Optional ByVal DoesExpectAnInteger As Boolean = False)
            Me.FieldName = text
            Me.Category = value

#Region " Property "
            Me.IsNumeric = DoesExpectAnInteger
#End Region
        End Sub

        Public Overrides Function ToString() As String
            Return FieldName & " (" & Category & ")"
        End Function

    End Class
    ''' <summary>
    ''' Set by the caller through the constructor. When True, Initialize offers only four fixed
    ''' fields instead of the full list, so it must be assigned before Initialize runs.
    ''' </summary>
    Private _needsFieldDisplayName As Boolean = False
    Private lastDate As Date
    Private _IsDate As Date
    ''' <summary>
    ''' Written only by TryParseDate, together with the next field: the flag tells whether the last
    ''' value parsed as a date, and the string holds its short-date text or, on failure, the raw
    ''' value.
    ''' </summary>
    Private _flagDate As Boolean
    Private _LibararyMetadataDate As String
    ''' <summary>
    ''' Backs ImportIfSatisfied. It is read into the radio buttons on Shown and written from
    ''' ImportRadioButton only when OK passes validation.
    ''' </summary>
    Private _isAppAdvancedFilterImportSatisfied As Boolean
    ''' <summary>
    ''' Holds the caller's rules only while the constructor runs and is Nothing afterwards. After a
    ''' valid OK it is the form's own RulesList.Items collection, which Rules returns.
    ''' </summary>
    Private _rules As System.Windows.Forms.ListBox.ObjectCollection

    ''' <summary>
    ''' listItemRule must not be Nothing, because ResetControlsToDefault reads its Count. Rules
    ''' built here have the form ServerUrlItem, and ResetControlsToDefault iterates them as that
    ''' type.
    ''' </summary>
    Public Sub New(ByVal migrator As ImportModel.ContentSource, ByVal listItemRule As System.Windows.Forms.ListBox.ObjectCollection, ByVal NeedToAskFieldDisplayName As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _needsFieldDisplayName = NeedToAskFieldDisplayName
        ' This must be set before ResetControlsToDefault, which copies these items into RulesList.
        _rules = listItemRule
        ' Initialize reads _needsFieldDisplayName, which is why that field is assigned first.
        Me.Initialize(migrator)
        ' No field is selected yet, so this first list never contains Between but does contain the
        ' text operators.
        Me.SetOperatorComboData(True)
        Me.ResetControlsToDefault()

        If NeedToAskFieldDisplayName = True Then
            BannerLabel.Text = "In order to configure the Global Filter, you need to assign condition(s) for the columns with their source field names. Please note that the advanced filters configured in the project will not be used."
        Else
            BannerLabel.Text = "The Global Filter is connected to project for which advanced filters have been configured. You have the option to override these conditions or follow the advanced filters while creating project from this scheduled configuration."
        End If

        ' Because the reference is dropped here, Rules returns Nothing if the dialog is cancelled.
        ' OKButton_Click assigns it again on a valid OK.
        _rules = Nothing
    End Sub

#Region "IsDate"
    ''' <summary>
    ''' Turns the bracket, delete and clear buttons on or off together. Callers pass False whenever
    ''' RulesList becomes empty.
    ''' </summary>
    Private Sub EnableControls(Optional ByVal flag As Boolean = True)
        OpenBracketButton.Enabled = flag
        CloseBracketButton.Enabled = flag
        DeleteOpenBracketButton.Enabled = flag
        DeleteCloseBracketButton.Enabled = flag
        DeleteRuleButton.Enabled = flag
        ClearAllButton.Enabled = flag
    End Sub

    Private Sub EnableRules(Optional ByVal flag As Boolean = True)
        RulesPanel.Enabled = flag
    End Sub

    ''' <summary>
    ''' Disables both value inputs for IsNull and IsNotNull, since those operators take no value.
    ''' The Integer 0 or 1 becomes False or True when it is assigned to Enabled.
    ''' </summary>
    Private Sub SetValueWrittableStyle()
        Dim style As Integer

        If OperatorCombo.Text = FilterConstants.IsNull OrElse OperatorCombo.Text = FilterConstants.IsNotNull Then
            style = 0
        Else
            style = 1
        End If
        ValueText.Enabled = style
        ValueDate.Enabled = style
    End Sub

    ''' <summary>
    ''' Rebuilds FieldCombo from scratch. Metadata table columns come first, in table order,
    ''' followed by the fixed fields chosen by mode and by _needsFieldDisplayName.
    ''' </summary>
    Private Sub Initialize(ByVal _migrator As ImportModel.ContentSource)

        Dim MappingSettingsStuff As MappingSettings = MappingSettings.Manage(_migrator.Configuration.SolutionPath)
        FieldCombo.Items.Clear()

        Dim column As DataColumn
        ' Columns are offered only when a metadata path is configured and the table is loaded.
        ' Their category is empty, so they display as "Name ()".
        If _migrator.Configuration.MetadataPath <> "" Then
            If _migrator.MetadataTable IsNot Nothing Then
                For Each column In _migrator.MetadataTable.Columns
                    FieldCombo.Items.Add(New FieldEntry(column.ColumnName, ""))
                Next
            End If
        End If


        ' The migrator is cast to AppEnvironmentHost.ConfigurationSource to read its mode. In
        ' MigrateUsers mode no fixed fields are added, so the combo holds only metadata columns
        ' and may be empty.
        If CType(_migrator, AppEnvironmentHost.ConfigurationSource).Type <> DocKITMode.MigrateUsers Then
            If _needsFieldDisplayName = True Then
                FieldCombo.Items.Add(New FieldEntry("Creator", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("CreatedOn", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Modifier", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("ModifiedOn", "Metadata Filters", False))
            Else
                ' Each entry built with True as the third argument has its value checked as an
                ' integer in IsFilterDataValid. In UpdateRulesList those same names, listed there
                ' explicitly, are written without quotes.
                FieldCombo.Items.Add(New FieldEntry("Author", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Date Created", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Editor", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Date Last Modified", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Category", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Comments", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Keywords", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Template", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Creator", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("CreatedOn", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Modifier", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("DocType", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Checked Out To", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Approval Status", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Expiration Date", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Effective Date", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Is Deleted Within Content Database", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Most Recent Major Version", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Is Archive Version", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Version", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Content Type", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Is Incoming Archive Version", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Source Version", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Count", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Is Current", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("List Item Attachments", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Has Incoming Links", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Has Outgoing Links", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Is Record Declared", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("File Size", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Document Size", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Has MetaData Changes", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Has Content Changes", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Is Linked", "Metadata Filters", True))
                FieldCombo.Items.Add(New FieldEntry("Permission Level Name", "Metadata Filters", False))
                FieldCombo.Items.Add(New FieldEntry("Permission Inheritance", "Metadata Filters", True))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The name of the field chosen in FieldCombo, without its category; empty when none is chosen.
    ''' </summary>
    Private Function SelectedFieldName() As String
        ' TryCast yields Nothing both when nothing is selected and when the selection is not a
        ' FieldEntry, and either case returns an empty string.
        Dim entry As FieldEntry = TryCast(FieldCombo.SelectedItem, FieldEntry)
        If entry Is Nothing Then Return String.Empty
        Return entry.FieldName
    End Function

    ''' <summary>
    ''' Clears and refills the operator list on every call. Passing False leaves out Contains,
    ''' BeginWith and EndsWith, and IsNull and IsNotNull are always the last two items.
    ''' </summary>
    Private Sub SetOperatorComboData(Optional ByVal import As Boolean = True)
        OperatorCombo.Items.Clear()
        OperatorCombo.Items.Add(FilterConstants.Greater)
        OperatorCombo.Items.Add(FilterConstants.GreaterOrEqual)
        OperatorCombo.Items.Add(FilterConstants.Lesser)
        OperatorCombo.Items.Add(FilterConstants.LesserOrEqual)
        OperatorCombo.Items.Add(FilterConstants.Equal)
        OperatorCombo.Items.Add(FilterConstants.NotEqual)

        ' Between is inserted before the text operators and only for these two fields. It depends
        ' on the field chosen in FieldCombo at the moment of the call, so the constructor's call
        ' runs before any field is selected.
        If SelectedFieldName() = FileSystemFields.ExpirationDate.ToString Or SelectedFieldName() = FileSystemFields.EffectiveDate.ToString Then
            OperatorCombo.Items.Add(FilterConstants.Between)
        End If

        If import = True Then
            OperatorCombo.Items.Add(FilterConstants.Contains)
            OperatorCombo.Items.Add(FilterConstants.BeginWith)
            OperatorCombo.Items.Add(FilterConstants.EndsWith)
        End If
        OperatorCombo.Items.Add(FilterConstants.IsNull)
        OperatorCombo.Items.Add(FilterConstants.IsNotNull)
    End Sub


    ''' <summary>
    ''' Copies the caller's rules into RulesList and sets the buttons to match. An empty input
    ''' disables OR and the bracket and delete buttons.
    ''' </summary>
    Private Sub ResetControlsToDefault()

        RulesList.Items.Clear()
        If _rules.Count = 0 Then
            OrToFilterButton.Enabled = False
            EnableControls(False)
        Else
            Dim i As Integer = 0
            For Each item As ServerUrlItem In _rules
                ' The variable i counts the items already copied, so items whose Address equals
                ' FilterConstants.Add (case-insensitive) are skipped only until the first other
                ' item is kept. For example, with [Add, X, Add], X and the last Add are kept.
                If i <> 0 OrElse i = 0 AndAlso Not String.Equals(item.Address, FilterConstants.Add, StringComparison.InvariantCultureIgnoreCase) Then
                    RulesList.Items.Add(item)
                    i = i + 1
                End If
            Next

            ' With existing rules, the AND button's text becomes the OR_ToFilter constant and the
            ' OR button is enabled, which is the same state UpdateRulesList leaves after adding a
            ' rule.
            AndToFilterButton.Text = FilterConstants.OR_ToFilter
            OrToFilterButton.Enabled = True
            EnableControls(True)
        End If
    End Sub
#End Region

#Region "Rules Groupbox"

    ''' <summary>
    ''' Both connector buttons share this handler. A rule is added only when the current field,
    ''' operator and value pass validation, and the connector text is passed on to be prefixed to
    ''' it.
    ''' </summary>
    Private Sub FilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
        If IsFilterDataValid() = True Then
            If sender Is AndToFilterButton Then
                UpdateRulesList(FilterConstants.AND_ToFilter)
            ElseIf sender Is OrToFilterButton Then
                UpdateRulesList(FilterConstants.OR_ToFilter)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches the bracket, delete and clear buttons by comparing the sender against each one.
    ''' </summary>
    Private Sub ButtonBarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteCloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
        If sender Is OpenBracketButton Then
            AddOrRemoveBracket(True)
        ElseIf sender Is CloseBracketButton Then
            AddOrRemoveBracket(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            RemoveBracket(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            RemoveBracket(False)
        ElseIf sender Is DeleteRuleButton Then
            DeleteRule()
        ElseIf sender Is ClearAllButton Then
            ' Clear All leaves the same state as deleting the last rule in DeleteRule: an empty
            ' list, a reset AND caption, OR disabled and the edit buttons off.
            RulesList.Items.Clear()
            AndToFilterButton.Text = "Add)AND("
            OrToFilterButton.Enabled = False
            EnableControls(False)
        End If
    End Sub

    ''' <summary>
    ''' Walks the rules in list order and keeps running totals of open and close brackets in each
    ''' Address. The list is valid only when the totals end up equal. An empty list is valid, and
    ''' any exception is logged and makes the list invalid.
    ''' </summary>
    Private Function RulesListItemValid() As Boolean
        Dim OpenBracketCount As Integer = 0
        Dim CloseBracketCount As Integer = 0
        Dim IsValid As Boolean = True

        Try
            If RulesList.Items IsNot Nothing Then
                If RulesList.Items.Count > 0 Then
                    For Each listItemRule As ServerUrlItem In RulesList.Items
                        OpenBracketCount = OpenBracketCount + AppEnvironmentHost.ParenthesisCounter.CountOf(listItemRule.Address, FilterConstants.OpenBracket)
                        CloseBracketCount = CloseBracketCount + AppEnvironmentHost.ParenthesisCounter.CountOf(listItemRule.Address, FilterConstants.CloseBracket)
                        ' A close bracket that comes before its matching open bracket makes the
                        ' close total run ahead, and stopping here keeps the totals unequal. For
                        ' example, with rules ")A" and "(B", the loop stops at 0 open and 1 close.
                        If CloseBracketCount > OpenBracketCount Then
                            Exit For
                        End If
                    Next
                    IsValid = OpenBracketCount = CloseBracketCount
                End If
            End If
        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Validating the rules while updating the custom filters", exception.Message)
            IsValid = False
        End Try
        Return IsValid
    End Function

    ''' <summary>
    ''' Shows a message and returns False for a missing field or operator, or for a non-integer
    ''' value on a numeric field. Exit Function returns the function's default value False, and the
    ''' Finally block still runs.
    ''' </summary>
    Private Function IsFilterDataValid() As Boolean
        Dim selectedLiatItem As FieldEntry = Nothing
        Dim isNumeric As Integer = 0
        Dim isValid As Boolean = False

        Try
            ' SelectedItem is Nothing when the text typed into the combo is not a list item. Such
            ' an entry counts as non-numeric here and passes, and UpdateRulesList then fails on it
            ' and shows its own message.
            selectedLiatItem = FieldCombo.SelectedItem

            If FieldCombo.Text.Trim = String.Empty Then
                MessageBox.Show("Please select the desired column from the list.", "Assign Condition", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If FieldCombo.CanFocus Then
                    FieldCombo.Focus()
                End If
                ErrorProvider1.Clear()
                isValid = False
                Exit Function
            ElseIf OperatorCombo.Text.Trim = String.Empty Then
                MessageBox.Show("Please select the desired condition from the list.", "Assign Condition", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorCombo.CanFocus Then
                    OperatorCombo.Focus()
                End If
                ErrorProvider1.Clear()
                isValid = False
                Exit Function
            End If
            If selectedLiatItem IsNot Nothing AndAlso selectedLiatItem.IsNumeric = True Then
                ' Null checks need no value, so numeric fields skip the integer test for them.
                If OperatorCombo.Text.Trim = FilterConstants.IsNull Or OperatorCombo.Text.Trim = FilterConstants.IsNotNull Then
                    isValid = True
                    Return isValid
                End If
                ' The test always reads ValueText, whichever value control is visible. For
                ' example, "12" passes while "1.5" and an empty box are rejected.
                If Integer.TryParse(ValueText.Text, isNumeric) Then
                    isValid = True
                Else
                    MessageBox.Show("Please enter an integer value in 'Value'.", "Assign Condition", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isValid = False
                    Exit Function
                End If
            Else
                isValid = True
            End If
        Catch exception As Exception
            isValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Validating condition on selected metadata", exception.Message)
        Finally
            selectedLiatItem = Nothing
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Builds two strings for the new rule: strFilterText, the text the user reads, and
    ''' strFilterValue, the filter expression. Both start with the connector (except on the first
    ''' rule), a space and the FieldEntry text, and the pair is added as one ServerUrlItem.
    ''' </summary>
    Private Sub UpdateRulesList(ByVal strAppendTo As String)
        Dim strText As String
        Try
            ' The first rule in the list gets no connector. DeleteRule relies on this when it
            ' strips the connector from a rule that becomes first.
            strText = IIf(RulesList.Items.Count > 0, strAppendTo, "")
            Dim selectedLiatItem As FieldEntry = FieldCombo.SelectedItem
            Dim textvalue As String
            ' The date picker supplies the value whenever ValueText is hidden. The Between branch
            ' reads ValueCombo instead.
            If ValueText.Visible = True Then
                textvalue = ValueText.Text
            Else
                textvalue = ValueDate.Text
            End If

            Dim strFilterText As String
            Dim strFilterValue As String

            ' Null checks carry no value, so the display text and the expression are the same
            ' string.
            If OperatorCombo.Text = FilterConstants.IsNull OrElse OperatorCombo.Text = FilterConstants.IsNotNull Then
                strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text)
                strFilterValue = strFilterText
            ElseIf OperatorCombo.Text = FilterConstants.BeginWith Then

                ' For the three text operators, the expression escapes wildcards in the typed
                ' value and then adds FilterConstants.Wildcard on the matching side (end for
                ' BeginWith, start for EndsWith, both for Contains). The display text shows the
                ' operator name and the raw value in quotes.
                strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.UnqoutedValue, StringFormat.Quotes(SqlText.EscapeWildcardUnquoted(textvalue) & FilterConstants.Wildcard))

                strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, StringFormat.Quotes(textvalue))

            ElseIf OperatorCombo.Text = FilterConstants.EndsWith Then
                strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.UnqoutedValue, StringFormat.Quotes(FilterConstants.Wildcard & SqlText.EscapeWildcardUnquoted(textvalue)))
                strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, StringFormat.Quotes(textvalue))

            ElseIf OperatorCombo.Text = FilterConstants.Contains Then
                strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.UnqoutedValue, StringFormat.Quotes(FilterConstants.Wildcard & SqlText.EscapeWildcardUnquoted(textvalue) & FilterConstants.Wildcard))
                strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, StringFormat.Quotes(textvalue))
            ElseIf OperatorCombo.Text = FilterConstants.Between Then

                ' Between turns the chosen ValueCombo period into an Equal rule or a range format.
                ' Day and week choices append UserInterfaceConstants.DateFormat only to the
                ' display text.
                If ValueCombo.Text = UserInterfaceConstants.Today.ToString Or ValueCombo.Text = UserInterfaceConstants.Tomorrow.ToString Or ValueCombo.Text = UserInterfaceConstants.LastWeek.ToString Or ValueCombo.Text = UserInterfaceConstants.NextWeek.ToString Or ValueCombo.Text = UserInterfaceConstants.Yesterday.ToString Or ValueCombo.Text = UserInterfaceConstants.ThisWeek.ToString Then

                    strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text)
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text, UserInterfaceConstants.DateFormat)

                ElseIf ValueCombo.Text = UserInterfaceConstants.ThisMonth.ToString Then
                    ' This month and next month are written as the field followed by a prebuilt
                    ' between-format constant, while the display text shows "= period".
                    strFilterValue = strText & FilterConstants.Space & selectedLiatItem.ToString & UserInterfaceConstants.DateFormat_IsBetween
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text)

                ElseIf ValueCombo.Text = UserInterfaceConstants.Range.ToString Or ValueCombo.Text = UserInterfaceConstants.CustomRange.ToString Then
                    strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text)
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text, UserInterfaceConstants.DateFormat)

                ElseIf ValueCombo.Text = UserInterfaceConstants.NextMonth.ToString Then
                    strFilterValue = strText & FilterConstants.Space & selectedLiatItem.ToString & UserInterfaceConstants.DateFormat_IsBetweenNexMonth
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space & FilterConstants.Equal & FilterConstants.Space, ValueCombo.Text)
                End If

            Else

                Dim dtval As Date = Nothing
                ' A value from the date picker (a date field) goes into the expression as
                ' MM/dd/yyyy. The display text keeps what the user typed.
                ' The "/" in this format is kept as a slash on every culture.
                If Not ValueText.Visible AndAlso Date.TryParse(textvalue, dtval) Then
                    strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, dtval.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), FilterConstants.SingleQoutes)
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, textvalue, FilterConstants.SingleQoutes)

                ElseIf selectedLiatItem.FieldName = "Expiration Date" Or _
                    selectedLiatItem.FieldName = "Is Deleted Within Content Database" Or _
                    selectedLiatItem.FieldName = "Most Recent Major Version" Or _
                    selectedLiatItem.FieldName = "Is Archive Version" Or _
                    selectedLiatItem.FieldName = "Source Version" Or _
                    selectedLiatItem.FieldName = "Is Current" Or _
                    selectedLiatItem.FieldName = "List Item Attachments" Or _
                    selectedLiatItem.FieldName = "Has Incoming Links" Or _
                    selectedLiatItem.FieldName = "Has Outgoing Links" Or _
                    selectedLiatItem.FieldName = "Is Record Declared" Or _
                    selectedLiatItem.FieldName = "Has Content Changes" Or _
                    selectedLiatItem.FieldName = "Is Linked" Or _
                    selectedLiatItem.FieldName = "Permission Inheritance" Then

                    ' These fields' values are inserted without quotes. For any other field the
                    ' value is passed through StringFormat.Quotes in both strings.
                    strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, textvalue)
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, textvalue)
                Else
                    strFilterValue = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, StringFormat.Quotes(textvalue))
                    strFilterText = String.Concat(strText, FilterConstants.Space, selectedLiatItem.ToString, FilterConstants.Space, OperatorCombo.Text, FilterConstants.Space, StringFormat.Quotes(textvalue))
                End If

            End If

            ' The new item is appended at the end of the list, so the rule order equals the order
            ' in which rules were added.
            Dim item As New ServerUrlItem(strFilterText, strFilterValue)

            RulesList.Items.Add(item)

            ' After any successful add, the AND button shows the OR_ToFilter text and OR is
            ' enabled, the same state ResetControlsToDefault sets for a non-empty list.
            AndToFilterButton.Text = FilterConstants.OR_ToFilter
            OrToFilterButton.Enabled = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Update custom filters", ex.Message)
            MessageBox.Show("The rule could not be added. Please check the selected column, condition and value.", "Assign Condition", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Runs even when building the rule fails. The bracket and delete buttons are
            ' enabled only while the list holds at least one rule.
            EnableControls(RulesList.Items.Count > 0)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one bracket to the selected rule's display text and expression. An open bracket goes at
    ''' the very start of the first rule and after the first four characters of any later rule. A
    ''' close bracket is always appended at the end. Clicks with no selection do nothing, and
    ''' exceptions are logged.
    ''' </summary>
    Private Sub AddOrRemoveBracket(ByVal blnOpen As Boolean)
        Try
            Dim strTextInner As String
            Dim strValueInner As String

            Dim index As Integer = RulesList.SelectedIndex

            ' "And" evaluates both sides, which is harmless here. SelectedIndex is -1 when nothing
            ' is selected, so the block is skipped.
            If RulesList.Items.Count > 0 And index >= 0 Then
                Dim myItem As ServerUrlItem = CType(RulesList.Items(index), ServerUrlItem)

                strTextInner = myItem.Name
                strValueInner = myItem.Address


                If blnOpen = True Then
                    If index = 0 Then
                        strTextInner = FilterConstants.OpenBracket & strTextInner
                        strValueInner = FilterConstants.OpenBracket & strValueInner
                    Else
                        ' Later rules begin with their connector prefix, so the bracket is
                        ' inserted at position 4, just after it. A string shorter than four
                        ' characters makes Substring throw, and the Catch below logs it.
                        strTextInner = strTextInner.Substring(0, 4) & FilterConstants.OpenBracket & strTextInner.Substring(4)
                        strValueInner = strValueInner.Substring(0, 4) & FilterConstants.OpenBracket & strValueInner.Substring(4)

                    End If
                Else
                    strTextInner = strTextInner & FilterConstants.CloseBracket
                    strValueInner = strValueInner & FilterConstants.CloseBracket
                End If

                myItem.Name = strTextInner
                myItem.Address = strValueInner

                ' The changed item is written back into its slot so the list shows the edited
                ' text.
                RulesList.Items(index) = myItem
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Adding open/close brackets to the rule", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors AddOrRemoveBracket and removes at most one bracket per click. It tests only the
    ''' expression but trims both strings by the same character positions.
    ''' </summary>
    Private Sub RemoveBracket(ByVal blnOpen As Boolean)

        Try
            Dim strTextOuter As String
            Dim strValueOuter As String
            Dim index As Integer = RulesList.SelectedIndex

            If RulesList.Items.Count > 0 And index >= 0 Then
                Dim myItem As ServerUrlItem = CType(RulesList.Items(index), ServerUrlItem)
                strTextOuter = myItem.Name
                strValueOuter = myItem.Address


                If blnOpen = True Then
                    If index = 0 Then
                        ' For the first rule, only a bracket at position 0 is removed.
                        If strValueOuter.StartsWith(FilterConstants.OpenBracket) Then
                            strTextOuter = strTextOuter.Substring(1)
                            strValueOuter = strValueOuter.Substring(1)
                        End If
                    Else
                        ' With a start of 4 and a count of 1, IndexOf examines only the character
                        ' at position 4, exactly where AddOrRemoveBracket inserts the bracket for
                        ' later rules.
                        If strValueOuter.IndexOf(FilterConstants.OpenBracket, 4, 1) <> -1 Then
                            strTextOuter = strTextOuter.Substring(0, 4) & strTextOuter.Substring(5)
                            strValueOuter = strValueOuter.Substring(0, 4) & strValueOuter.Substring(5)
                        End If
                    End If
                Else

                    ' Only a trailing close bracket is removed, so brackets elsewhere in the rule
                    ' stay.
                    If strValueOuter.EndsWith(FilterConstants.CloseBracket) Then
                        strTextOuter = strTextOuter.Substring(0, strTextOuter.Length - 1)
                        strValueOuter = strValueOuter.Substring(0, strValueOuter.Length - 1)
                    End If
                End If


                myItem.Name = strTextOuter
                myItem.Address = strValueOuter

                RulesList.Items(index) = myItem
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Removing open/close brackets from the rule", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Removes the selected rule and, if rules remain, strips the connector from the rule that is
    ''' now first so it matches the "first rule has no connector" form UpdateRulesList produces.
    ''' </summary>
    Private Sub DeleteRule()
        Try
            Dim index As Integer = RulesList.SelectedIndex
            If index <> -1 Then
                RulesList.Items.RemoveAt(index)
            End If

            ' For example, after deleting rule 0 of [A, OR-prefixed B], B becomes first and its
            ' leading four characters are cut from both strings. The check looks at Address only.
            If RulesList.Items.Count > 0 Then
                Dim firstItem As ServerUrlItem = CType(RulesList.Items(0), ServerUrlItem)
                If firstItem.Address.StartsWith(FilterConstants.AND_ToFilter) Then
                    firstItem.Address = firstItem.Address.Substring(4)
                    firstItem.Name = firstItem.Name.Substring(4)
                ElseIf firstItem.Address.StartsWith(FilterConstants.OR_ToFilter) Then
                    firstItem.Address = firstItem.Address.Substring(4)
                    firstItem.Name = firstItem.Name.Substring(4)
                End If
                RulesList.Items(0) = firstItem

                ' Reselects the first rule so the bracket and delete buttons act on a valid index.
                RulesList.SelectedIndex = 0
                EnableControls(True)
            Else
                ' An empty list returns the buttons to the same state as Clear All.
                AndToFilterButton.Text = "Add)AND("
                OrToFilterButton.Enabled = False
                EnableControls(False)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AssignConditionForm", "Deleting a rule from custom filters", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fires only on a user's choice, so setting the operator in code does not change whether the
    ''' value inputs are enabled.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        SetValueWrittableStyle()
    End Sub

    ''' <summary>
    ''' Picks the operator set and value control for the new field. Both sides are lowercased, so
    ''' the match against FileSystemFields names ignores case. SetOperatorComboData runs after the
    ''' selection has changed, so its Between check sees the new field.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectionChangeCommitted
        Select Case SelectedFieldName().ToLower
            ' Date fields get no text operators and use the date picker.
            Case FileSystemFields.LastModified.ToString.ToLower, FileSystemFields.DateCreated.ToString.ToLower, FileSystemFields.ExpirationDate.ToString.ToLower, FileSystemFields.EffectiveDate.ToString.ToLower
                SetOperatorComboData(False)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                Label3.Text = "Value"
            Case FileSystemFields.Author.ToString.ToLower
                SetOperatorComboData(False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = "Value"
                ValueText.Text = ""
            ' These fields get no text operators but keep a text value, which is cleared.
            Case FileSystemFields.DocType.ToString.ToLower, FileSystemFields.CheckoutToUsername.ToString.ToLower, FileSystemFields.ApprovalStatus.ToString.ToLower, FileSystemFields.Version.ToString.ToLower, FileSystemFields.ContentType.ToString.ToLower, FileSystemFields.Size.ToString.ToLower, FileSystemFields.DocumentSize.ToString.ToLower, FileSystemFields.ListItemAttachments.ToString.ToLower, FileSystemFields.Comments.ToString.ToLower, FileSystemFields.HasIncomingLinks.ToString.ToLower, FileSystemFields.HasOutgoingLinks.ToString.ToLower, FileSystemFields.IsArchiveVersion.ToString.ToLower
                SetOperatorComboData(False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = "Value"
                ValueText.Text = ""
            ' Any other field, including every metadata table column, gets the full operator list
            ' including the text operators, and a cleared text box.
            Case Else
                SetOperatorComboData()
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = "Value"
                ValueText.Text = ""

        End Select
    End Sub

    ''' <summary>
    ''' Between swaps the value input for a combo of preset periods. Any other operator restores the
    ''' picker or the text box according to the field and empties that combo.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        If OperatorCombo.Text = FilterConstants.Between Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False
            ValueCombo.Items.Add(UserInterfaceConstants.Today.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.Yesterday.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.Tomorrow.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.LastWeek.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.ThisWeek.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.NextWeek.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.Range.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.CustomRange.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.ThisMonth.ToString)
            ValueCombo.Items.Add(UserInterfaceConstants.NextMonth.ToString)
        Else
            ' The same date-field test as FieldCombo_SelectionChangeCommitted decides which
            ' control is visible.
            Select Case SelectedFieldName().ToLower
                Case FileSystemFields.LastModified.ToString.ToLower, FileSystemFields.DateCreated.ToString.ToLower, FileSystemFields.ExpirationDate.ToString.ToLower, FileSystemFields.EffectiveDate.ToString.ToLower
                    ValueText.Visible = False
                    ValueCombo.Visible = False
                    ValueDate.Visible = True
                Case Else
                    ValueDate.Visible = False
                    ValueCombo.Visible = False
                    ValueText.Visible = True
            End Select
            ValueCombo.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Parses with DateTime.Parse under the current culture. On success it stores the short-date
    ''' text, and on failure it keeps the raw value. The returned result is also kept in _flagDate.
    ''' </summary>
    Public Function TryParseDate(ByVal value As String) As Boolean
        Try
            _LibararyMetadataDate = DateTime.Parse(value).ToShortDateString
            _flagDate = True
        Catch ex As Exception
            _flagDate = False
            _LibararyMetadataDate = value
        End Try
        Return _flagDate
    End Function
#End Region

#Region "Action Buttons"

    ''' <summary>
    ''' Accepts the rules only when their brackets balance. Otherwise DialogResult is set to None so
    ''' the dialog stays open for correction.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If RulesListItemValid() = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            _isAppAdvancedFilterImportSatisfied = Me.ImportRadioButton.Checked
            ' This stores the list box's own item collection rather than a copy, and Rules returns
            ' that collection.
            _rules = RulesList.Items
        Else
            Me.DialogResult = Windows.Forms.DialogResult.None
            MessageBox.Show("Invalid rule(s) exist. First fix them and then save.", "Save rule", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' The caller must set ImportIfSatisfied before showing the form, because the radio buttons are
    ''' set from it only here, once. Otherwise the field's default False checks
    ''' DontImportRadioButton.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ImportRadioButton.Checked = Me.ImportIfSatisfied
        DontImportRadioButton.Checked = Not Me.ImportIfSatisfied
    End Sub

    ''' <summary>
    ''' _rules is still Nothing from the constructor, so after Cancel the Rules property returns
    ''' Nothing.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region " Property "

    ''' <summary>
    ''' Read by Form_Shown to preset the radio buttons, and updated from ImportRadioButton on a
    ''' valid OK.
    ''' </summary>
    Public Property ImportIfSatisfied() As Boolean
        Get
            Return _isAppAdvancedFilterImportSatisfied
        End Get
        Set(ByVal Value As Boolean)
            _isAppAdvancedFilterImportSatisfied = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until OK passes validation, then the rules in list order. Setting it after
    ''' construction does not refill RulesList, which is filled only by the constructor.
    ''' </summary>
    Public Property Rules() As System.Windows.Forms.ListBox.ObjectCollection
        Get
            Return _rules
        End Get
        Set(ByVal Value As System.Windows.Forms.ListBox.ObjectCollection)
            _rules = Value
        End Set
    End Property
#End Region

End Class
End Namespace
