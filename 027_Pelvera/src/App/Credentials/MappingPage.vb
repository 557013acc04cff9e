' A wizard page where the user builds an ordered list of filter conditions over the source fields
' and either applies them or shows all items. UpdateView fills the field and operator combo boxes
' from the wizard context and loads any saved conditions into the list box. The button handlers
' add, remove and bracket list entries, each holding a display text and a query text.
' DoesPageContainValidData checks the list before the page is left, and Update writes the list
' back into the shared filter object in list order. UpdateView must run before Update, because
' only LoadConditions sets m_filter.
Imports System.Collections.ObjectModel
Imports App.Wizard

Namespace App.Credentials

    ''' <summary>
    ''' Each non-first list entry starts with a join prefix, and the bracket and remove code treats
    ''' that prefix as the first four characters of both texts. The first entry never has one.
    ''' </summary>
    Friend Class MappingPage

        ''' <summary>
        ''' The filter object owned by the wizard context, cached by LoadConditions and written back
        ''' by Update; it is Nothing until UpdateView has run.
        ''' </summary>
        Private m_filter As SourceModels.ItemFilter
        ''' <summary>
        ''' Set by TryParseDateValue: True when the last value it was given parsed as a date.
        ''' </summary>
        Private m_isDate As Boolean
        ''' <summary>
        ''' Short date text from the last TryParseDateValue call, or the raw input when parsing
        ''' failed.
        ''' </summary>
        Private m_dateText As String

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Refreshes the page from the shared wizard context each time it is shown, so edits made
        ''' on other pages are picked up.
        ''' </summary>
        Public Overrides Sub UpdateView()
            MyBase.UpdateView()
            ' The context is cast to DocumentWithMacro below to read the source type, so the
            ' host's context is expected to be of that type.
            Dim context As SourceModels.WizardContext = CType(GetWizard(), SourceModels.WizardHost).GetContext()
            If CType(context, ApplicationHost.DocumentWithMacro).GetSourceType() = Strings2.cwm() Then
                ModeLabel.Text = Strings2.evq()
            End If
            ' The two radios are set as a pair, so exactly one mode is checked and
            ' OnListModeChanged enables or disables the settings panel to match.
            UseListRadio.Checked = context.GetFilter().IsEnabled()
            ShowAllRadio.Checked = Not context.GetFilter().IsEnabled()
            ' Fields are loaded before operators because LoadOperators reads FieldComboBox.Text to
            ' decide whether to offer the extra ess operator.
            LoadFields(context)
            LoadOperators(True)
            LoadConditions(context)
        End Sub

        ''' <summary>
        ''' Only list mode is checked; showing all items needs no conditions. A failure shows a
        ''' message, highlights the list and keeps the user on the page.
        ''' </summary>
        Public Overrides Function DoesPageContainValidData() As Boolean
            If Not MyBase.DoesPageContainValidData() Then
                Return False
            End If
            If UseListRadio.Checked Then
                If ItemsListBox.Items.Count = 0 Then
                    MessageBox.Show(Strings2.evo(), Strings2.ejo(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    HighlightControl(ItemsListBox)
                    Return False
                End If
                ' An empty list returns above before the bracket check, so AreParenthesesBalanced
                ' always sees at least one entry here.
                If AreParenthesesBalanced() Then
                    Return True
                End If
                MessageBox.Show(Strings2.evp(), Strings2.ejo(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                HighlightControl(ItemsListBox)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Conditions are cleared before refilling so the filter holds exactly the current list. In
        ''' show-all mode the filter ends up disabled with no conditions, even if the list box still
        ''' holds entries.
        ''' </summary>
        Public Overrides Sub Update()
            MyBase.Update()
            m_filter.SetEnabled(UseListRadio.Checked)
            m_filter.SetMatchAll(PrimaryOptionRadio.Checked)
            m_filter.GetConditions().Clear()
            Dim entry As FieldEntry
            If UseListRadio.Checked Then
                ' Items are added in list-box order, which keeps join prefixes and brackets in the
                ' sequence the user built. LoadConditions reads them back in the same order.
                For Each entry In ItemsListBox.Items
                    m_filter.GetConditions().Add(entry.DisplayText, entry.QueryText)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Toggles all six list-editing buttons together. Callers pass False whenever the list
        ''' becomes empty and True once it has at least one entry.
        ''' </summary>
        Private Sub EnableListButtons(Optional ByVal enabled As Boolean = True)
            PrefixButton.Enabled = enabled
            SuffixButton.Enabled = enabled
            RemovePrefixButton.Enabled = enabled
            RemoveSuffixButton.Enabled = enabled
            RemoveButton.Enabled = enabled
            ClearButton.Enabled = enabled
        End Sub

        Private Sub EnableSettings(Optional ByVal enabled As Boolean = True)
            SettingsPanel.Enabled = enabled
        End Sub

        ''' <summary>
        ''' The eue and euf operators build a condition with no value (see AddCondition), so the
        ''' value box is disabled while either is chosen.
        ''' </summary>
        Private Sub UpdateValueTextBox()
            Dim enabled As Boolean = Not (FormatComboBox.Text = Strings2.eue() OrElse FormatComboBox.Text = Strings2.euf())
            ValueTextBox.Enabled = enabled
        End Sub

        ''' <summary>
        ''' Rebuilds the field choices. Source table columns come first, tagged with the cot
        ''' category. The fixed list tagged evj is added only when the source type is not cwm.
        ''' </summary>
        Private Sub LoadFields(ByVal context As SourceModels.WizardContext)
            Dim settings As Pelvera.DocKIT.Controls.MappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(context.GetSettings().GetMappingFile())
            FieldComboBox.Items.Clear()
            Dim column As DataColumn
            ' Columns are listed only when a source file name is set and the table has been
            ' loaded; otherwise only the fixed fields (if any) appear.
            If context.GetSettings().GetSourceFile() <> "" AndAlso context.GetSourceTable() IsNot Nothing Then
                For Each column In context.GetSourceTable().Columns
                    FieldComboBox.Items.Add(New FieldOption(column.ColumnName, Strings2.cot(), False))
                Next
            End If
            If CType(context, ApplicationHost.DocumentWithMacro).GetSourceType() <> Strings2.cwm() Then
                FieldComboBox.Items.Add(New FieldOption(Strings2.die(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dif(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dig(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dih(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dii(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dij(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.div(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dio(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djt(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.daj(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.evk(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.evl(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.evm(), Strings2.evj(), False))
                ' The third argument marks a field as numeric. ValidateCondition then requires an
                ' integer value for it, and AddCondition leaves its value unquoted when that value
                ' is not a date.
                FieldComboBox.Items.Add(New FieldOption(Strings2.eut(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.evn(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dik(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dil(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwd(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.din(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dip(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dir(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.diq(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dis(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dit(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwe(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.diw(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwf(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwg(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwh(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwi(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djb(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djc(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dwk(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.dje(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djf(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djg(), Strings2.evj(), True))
                FieldComboBox.Items.Add(New FieldOption(Strings2.cxb(), Strings2.evj(), False))
                FieldComboBox.Items.Add(New FieldOption(Strings2.djh(), Strings2.evj(), True))
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the operator list. The six base operators are always present and eue/euf always
        ''' come last. ess is added only for the evh and evi fields, and the three text-matching
        ''' operators are added only when includeText is True.
        ''' </summary>
        Private Sub LoadOperators(Optional ByVal includeText As Boolean = True)
            FormatComboBox.Items.Clear()
            FormatComboBox.Items.Add(Strings2.evb())
            FormatComboBox.Items.Add(Strings2.evc())
            FormatComboBox.Items.Add(Strings2.evd())
            FormatComboBox.Items.Add(Strings2.eve())
            FormatComboBox.Items.Add(Strings2.evf())
            FormatComboBox.Items.Add(Strings2.evg())
            ' The field text is compared as shown in the combo box, which for a listed option is
            ' FieldOption.ToString, not the bare field name.
            If FieldComboBox.Text = Strings2.evh() Or FieldComboBox.Text = Strings2.evi() Then
                FormatComboBox.Items.Add(Strings2.ess())
            End If
            If includeText Then
                FormatComboBox.Items.Add(Strings2.euk())
                FormatComboBox.Items.Add(Strings2.dtg())
                FormatComboBox.Items.Add(Strings2.euj())
            End If
            FormatComboBox.Items.Add(Strings2.eue())
            FormatComboBox.Items.Add(Strings2.euf())
        End Sub

        ''' <summary>
        ''' Restores the saved conditions into the list box and caches the filter in m_filter for
        ''' Update.
        ''' </summary>
        Private Sub LoadConditions(ByVal context As SourceModels.WizardContext)
            m_filter = context.GetFilter()
            PrimaryOptionRadio.Checked = m_filter.IsMatchAll()
            SecondaryOptionRadio.Checked = Not m_filter.IsMatchAll()
            Dim displayTexts As ReadOnlyCollection(Of String)
            ' Queries and display texts are two parallel collections, paired by position in the
            ' loop below, so both are expected to have the same count.
            Dim queries As ReadOnlyCollection(Of String) = m_filter.GetConditions().GetQueries()
            displayTexts = m_filter.GetConditions().GetDisplayTexts()
            ItemsListBox.Items.Clear()
            Dim index As Integer
            Dim query As String
            ' With no saved conditions the Add button stays disabled, so the first entry can only
            ' come from SelectButton; AddCondition drops the join text for that first entry
            ' anyway.
            If queries.Count = 0 Then
                AddButton.Enabled = False
                EnableListButtons(False)
            Else
                index = 0
                For Each query In queries
                    ItemsListBox.Items.Add(New FieldEntry(displayTexts(index), query))
                    index += 1
                Next
                ' The same text change and enabling that AddCondition applies after adding, so a
                ' restored list behaves like one built by hand.
                SelectButton.Text = Strings2.euu()
                AddButton.Enabled = True
                EnableListButtons(True)
            End If
        End Sub

        ''' <summary>
        ''' SelectButton joins with etx and AddButton with ety. RemoveCondition strips either prefix
        ''' when an entry becomes first. Nothing changes and the page is not marked modified if
        ''' validation fails.
        ''' </summary>
        Private Sub OnAddConditionClick(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click, SelectButton.Click
            If ValidateCondition() Then
                If sender Is SelectButton Then
                    AddCondition(Strings2.etx())
                ElseIf sender Is AddButton Then
                    AddCondition(Strings2.ety())
                End If
                SetModified(True)
            End If
        End Sub

        ''' <summary>
        ''' One handler serves all list-editing buttons. The page is marked modified after any of
        ''' them, even if the action changed nothing.
        ''' </summary>
        Private Sub OnListButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click, RemoveButton.Click, RemoveSuffixButton.Click, RemovePrefixButton.Click, SuffixButton.Click, PrefixButton.Click
            If sender Is PrefixButton Then
                AddParenthesis(True)
            ElseIf sender Is SuffixButton Then
                AddParenthesis(False)
            ElseIf sender Is RemovePrefixButton Then
                RemoveParenthesis(True)
            ElseIf sender Is RemoveSuffixButton Then
                RemoveParenthesis(False)
            ElseIf sender Is RemoveButton Then
                RemoveCondition()
            ElseIf sender Is ClearButton Then
                ' Clearing returns the page to its empty state: SelectButton gets its etz text
                ' back and only it can add the next condition.
                ItemsListBox.Items.Clear()
                SelectButton.Text = Strings2.etz()
                AddButton.Enabled = False
                EnableListButtons(False)
            End If
            SetModified(True)
        End Sub

        Private Sub OnMatchOptionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrimaryOptionRadio.CheckedChanged, SecondaryOptionRadio.CheckedChanged
            SetModified(True)
        End Sub

        ''' <summary>
        ''' Fires for both radios of the pair, so one toggle raises it twice; both calls enable the
        ''' settings panel only in list mode.
        ''' </summary>
        Private Sub OnListModeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ShowAllRadio.CheckedChanged, UseListRadio.CheckedChanged
            SetModified(True)
            EnableSettings(UseListRadio.Checked)
        End Sub

        ''' <summary>
        ''' Keeps running totals of opening (euc) and closing (esr) markers across the query texts
        ''' in list order. It stops as soon as closes outrun opens, so a close before its open fails
        ''' even if the totals would later match. Example: queries "(a" then "b)" give 1 and 1, so
        ''' True. Queries ")a" then "(b" stop after the first entry at open 0, close 1, so False.
        ''' </summary>
        Private Function AreParenthesesBalanced() As Boolean
            Dim closeCount As Integer
            Dim openCount As Integer = 0
            closeCount = 0
            Dim balanced As Boolean = False
            Try
                For Each entry As FieldEntry In ItemsListBox.Items
                    openCount += ApplicationHost.TextUtility.CountOccurrences(entry.QueryText, Strings2.euc())
                    closeCount += ApplicationHost.TextUtility.CountOccurrences(entry.QueryText, Strings2.esr())
                    If closeCount > openCount Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.eva(), ex.Message)
            Finally
                ' Computed in Finally so a counting exception still yields a result from the
                ' partial counts; with no entries both counts are 0 and the result is True.
                balanced = (openCount = closeCount)
            End Try
            Return balanced
        End Function

        ''' <summary>
        ''' Checks the pending condition in order: a field must be given, then an operator. Then,
        ''' for a selected field marked numeric, an integer value is required unless the operator is
        ''' eue or euf, which take no value. Example: "12" passes; "1.5" and "" fail
        ''' Integer.TryParse. Each failure shows a message, focuses the control if it can take focus
        ''' and highlights it.
        ''' </summary>
        Private Function ValidateCondition() As Boolean
            Dim selected As FieldOption = Nothing
            Dim isValid As Boolean
            Dim number As Integer = 0
            isValid = False
            Try
                selected = CType(FieldComboBox.SelectedItem, FieldOption)
                If FieldComboBox.Text.Trim() = String.Empty Then
                    ShowValidationError(FieldComboBox, Strings2.euw())
                    If FieldComboBox.CanFocus Then
                        FieldComboBox.Focus()
                    End If
                    HighlightControl(FieldComboBox)
                    isValid = False
                ElseIf FormatComboBox.Text.Trim() = String.Empty Then
                    ShowValidationError(FormatComboBox, Strings2.eux())
                    If FormatComboBox.CanFocus Then
                        FormatComboBox.Focus()
                    End If
                    HighlightControl(FormatComboBox)
                    isValid = False
                ElseIf selected IsNot Nothing AndAlso selected.IsNumericField Then
                    If FormatComboBox.Text.Trim() = Strings2.eue() Or FormatComboBox.Text.Trim() = Strings2.euf() Then
                        isValid = True
                    ElseIf Not Integer.TryParse(ValueTextBox.Text, number) Then
                        ShowValidationError(ValueTextBox, Strings2.euy())
                        If ValueTextBox.CanFocus Then
                            ValueTextBox.Focus()
                        End If
                        HighlightControl(ValueTextBox)
                        isValid = False
                    Else
                        isValid = True
                    End If
                Else
                    isValid = True
                End If
            Catch ex As Exception
                isValid = False
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.euz(), ex.Message)
            Finally
                selected = Nothing
            End Try
            Return isValid
        End Function

        ''' <summary>
        ''' Builds one condition from the current field, operator and value into a query text and a
        ''' display text, then appends it to the list. The two texts differ mainly in quoting and
        ''' escaping: the query escapes wildcards and reformats dates, while the display keeps the
        ''' value as typed.
        ''' </summary>
        Private Sub AddCondition(ByVal joinText As String)
            Dim displayText As String = Nothing
            Dim selected As FieldOption
            Dim queryText As String = Nothing
            Try
                Dim value As String
                Dim entry As FieldEntry
                Dim parsedDate As DateTime
                Try
                    ' The join prefix is dropped for the first entry, which keeps the rule that
                    ' only non-first entries carry one.
                    joinText = CStr(IIf(ItemsListBox.Items.Count > 0, joinText, ""))
                    selected = CType(FieldComboBox.SelectedItem, FieldOption)
                    ' The date picker supplies the value whenever the text box is hidden,
                    ' including when the option combo box is shown; the ess branch uses
                    ' OptionComboBox.Text instead.
                    If ValueTextBox.Visible Then
                        value = ValueTextBox.Text
                    Else
                        value = DatePicker.Text
                    End If
                    ' Operators without a value: both texts end with the operator itself.
                    If FormatComboBox.Text = Strings2.eue() OrElse FormatComboBox.Text = Strings2.euf() Then
                        queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text
                        displayText = queryText
                    ElseIf FormatComboBox.Text = Strings2.dtg() Then
                        queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.euh() & FilterBuilding.FilterQuoter.Quote(FilterBuilding.FilterEscaper.EscapeWildcards(value) & Strings2.eui())
                        displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & FilterBuilding.FilterQuoter.Quote(value)
                    ElseIf FormatComboBox.Text = Strings2.euj() Then
                        queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.euh() & FilterBuilding.FilterQuoter.Quote(Strings2.eui() & FilterBuilding.FilterEscaper.EscapeWildcards(value))
                        displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & FilterBuilding.FilterQuoter.Quote(value)
                    ElseIf FormatComboBox.Text = Strings2.euk() Then
                        queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.euh() & FilterBuilding.FilterQuoter.Quote(Strings2.eui() & FilterBuilding.FilterEscaper.EscapeWildcards(value) & Strings2.eui())
                        displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & FilterBuilding.FilterQuoter.Quote(value)
                    ElseIf FormatComboBox.Text = Strings2.ess() Then
                        If OptionComboBox.Text = Strings2.est() Or OptionComboBox.Text = Strings2.esv() Or OptionComboBox.Text = Strings2.esw() Or OptionComboBox.Text = Strings2.esy() Or OptionComboBox.Text = Strings2.esu() Or OptionComboBox.Text = Strings2.esx() Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eul() & OptionComboBox.Text
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eum() & OptionComboBox.Text & Strings2.dhu()
                        ElseIf OptionComboBox.Text = Strings2.eta() Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eun()
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.euo() & OptionComboBox.Text
                        ElseIf OptionComboBox.Text = Strings2.hme() Or OptionComboBox.Text = Strings2.esz() Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eup() & OptionComboBox.Text
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eum() & OptionComboBox.Text & Strings2.dhu()
                        ElseIf OptionComboBox.Text = Strings2.etb() Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.euq()
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.euo() & OptionComboBox.Text
                        End If
                    Else
                        parsedDate = DateTime.MinValue
                        If DateTime.TryParse(value, parsedDate) Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.eur() & parsedDate.ToString(Strings2.eus()) & Strings2.dbb()
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.eur() & value & Strings2.dbb()
                        ElseIf selected.FieldName = Strings2.eut() Or selected.FieldName = Strings2.dil() Or selected.FieldName = Strings2.dwd() Or selected.FieldName = Strings2.din() Or selected.FieldName = Strings2.dis() Or selected.FieldName = Strings2.dwe() Or selected.FieldName = Strings2.diw() Or selected.FieldName = Strings2.dwf() Or selected.FieldName = Strings2.dwg() Or selected.FieldName = Strings2.dwh() Or selected.FieldName = Strings2.dwk() Or selected.FieldName = Strings2.djg() Or selected.FieldName = Strings2.djh() Then
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & value
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & value
                        Else
                            queryText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & FilterBuilding.FilterQuoter.Quote(value)
                            displayText = joinText & Strings2.dht() & selected.ToString() & Strings2.eug() & FormatComboBox.Text & Strings2.cqc() & FilterBuilding.FilterQuoter.Quote(value)
                        End If
                    End If
                    ' Only the ess branch can leave queryText unset.
                    If queryText Is Nothing Then
                        Return
                    End If
                    entry = New FieldEntry(displayText, queryText)
                    ItemsListBox.Items.Add(entry)
                    SelectButton.Text = Strings2.euu()
                    AddButton.Enabled = True
                    Return
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.euv(), ex.Message)
                    Return
                End Try
            Finally
                ' Runs on every exit, including the early returns and the logged failure, so the
                ' list buttons end up enabled after any add attempt.
                EnableListButtons(True)
            End Try
        End Sub

        ''' <summary>
        ''' Adds an opening marker (euc) or a closing marker (esr) to the selected entry, changing
        ''' display and query texts together. An opening marker goes at the very start of the first
        ''' entry and after the four-character join prefix of any later entry. A closing marker is
        ''' appended at the end.
        ''' </summary>
        Private Sub AddParenthesis(ByVal opening As Boolean)
            Try
                Dim displayText, queryText As String
                Dim index As Integer = ItemsListBox.SelectedIndex
                Dim entry As FieldEntry = CType(ItemsListBox.Items(index), FieldEntry)
                If ItemsListBox.Items.Count > 0 And index >= 0 Then
                    displayText = entry.DisplayText
                    queryText = entry.QueryText
                    If opening Then
                        If index = 0 Then
                            displayText = Strings2.euc() & displayText
                            queryText = Strings2.euc() & queryText
                        Else
                            ' Example: a later entry whose query is the four-character join text
                            ' followed by the condition becomes join text, marker, condition, so
                            ' the bracket opens after the join rather than before it.
                            displayText = displayText.Substring(0, 4) & Strings2.euc() & displayText.Substring(4)
                            queryText = queryText.Substring(0, 4) & Strings2.euc() & queryText.Substring(4)
                        End If
                    Else
                        displayText &= Strings2.esr()
                        queryText &= Strings2.esr()
                    End If
                    entry.DisplayText = displayText
                    entry.QueryText = queryText
                    ' The entry is changed in place and then stored back at the same index so the
                    ' list box redraws its text.
                    ItemsListBox.Items(index) = entry
                End If
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.hmf(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reverses AddParenthesis for the selected entry: it removes one character from both
        ''' texts, only when the query has the marker at the position AddParenthesis would have put
        ''' it. Otherwise the entry is left as it is.
        ''' </summary>
        Private Sub RemoveParenthesis(ByVal opening As Boolean)
            Try
                Dim displayText, queryText As String
                Dim index As Integer = ItemsListBox.SelectedIndex
                Dim entry As FieldEntry = CType(ItemsListBox.Items(index), FieldEntry)
                If ItemsListBox.Items.Count > 0 And index >= 0 Then
                    displayText = entry.DisplayText
                    queryText = entry.QueryText
                    If opening Then
                        If index = 0 Then
                            If queryText.StartsWith(Strings2.euc()) Then
                                displayText = displayText.Substring(1)
                                queryText = queryText.Substring(1)
                            End If
                        ElseIf queryText.IndexOf(Strings2.euc(), 4, 1) <> -1 Then
                            displayText = displayText.Substring(0, 4) & displayText.Substring(5)
                            queryText = queryText.Substring(0, 4) & queryText.Substring(5)
                        End If
                    ElseIf queryText.EndsWith(Strings2.esr()) Then
                        ' Display and query are trimmed by the same single character on the
                        ' assumption that both end with the marker whenever the query does.
                        displayText = displayText.Substring(0, displayText.Length - 1)
                        queryText = queryText.Substring(0, queryText.Length - 1)
                    End If
                    entry.DisplayText = displayText
                    entry.QueryText = queryText
                    ItemsListBox.Items(index) = entry
                End If
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.eud(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the selected entry, if any, then makes sure the new first entry carries no join
        ''' prefix by stripping four characters when its query starts with etx or ety. This keeps
        ''' the rule AddCondition and AddParenthesis depend on.
        ''' </summary>
        Private Sub RemoveCondition()
            Try
                Dim index As Integer = ItemsListBox.SelectedIndex
                If index <> -1 Then
                    ItemsListBox.Items.RemoveAt(index)
                End If
                ' An empty list after removal falls through to the reset below: SelectButton text
                ' etz, Add disabled, list buttons disabled.
                If ItemsListBox.Items.Count > 0 Then
                    Dim entry As FieldEntry = CType(ItemsListBox.Items(0), FieldEntry)
                    If entry.QueryText.StartsWith(Strings2.etx()) Then
                        entry.QueryText = entry.QueryText.Substring(4)
                        entry.DisplayText = entry.DisplayText.Substring(4)
                    ElseIf entry.QueryText.StartsWith(Strings2.ety()) Then
                        entry.QueryText = entry.QueryText.Substring(4)
                        entry.DisplayText = entry.DisplayText.Substring(4)
                    End If
                    ItemsListBox.Items(0) = entry
                    ' Selecting the first entry leaves a selection in place for the next bracket
                    ' or remove click.
                    ItemsListBox.SelectedIndex = 0
                    EnableListButtons(True)
                    Return
                End If
                SelectButton.Text = Strings2.etz()
                AddButton.Enabled = False
                EnableListButtons(False)
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.eua(), Strings2.eub(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' SelectionChangeCommitted fires only on user choices, so operator lists filled in code do
        ''' not reach this handler.
        ''' </summary>
        Private Sub OnFormatCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles FormatComboBox.SelectionChangeCommitted
            UpdateValueTextBox()
        End Sub

        ''' <summary>
        ''' Adjusts the value input to the chosen field, comparing its lower-cased text against
        ''' fixed groups. The first group gets the date picker; the other two named groups get the
        ''' text box, with etj also getting the etk label. All three call LoadOperators(False),
        ''' which drops the text-matching operators. Any other field gets the full operator list and
        ''' a cleared text box.
        ''' </summary>
        Private Sub OnFieldChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FieldComboBox.SelectionChangeCommitted
            Dim fieldName As String = FieldComboBox.Text.ToLower()
            Select Case fieldName
                Case Strings2.etc(), Strings2.etd(), Strings2.ete(), Strings2.etf(), Strings2.etg(), Strings2.eth()
                    LoadOperators(False)
                    ValueTextBox.Visible = False
                    OptionComboBox.Visible = False
                    DatePicker.Visible = True
                    ValueLabel.Text = Strings2.eti()
                Case Strings2.etj()
                    LoadOperators(False)
                    DatePicker.Visible = False
                    OptionComboBox.Visible = False
                    ValueTextBox.Visible = True
                    ValueLabel.Text = Strings2.etk()
                    ValueTextBox.Text = ""
                Case Strings2.etl(), Strings2.etm(), Strings2.etn(), Strings2.eto(), Strings2.etp(), Strings2.etq(), Strings2.etr(), Strings2.ets(), Strings2.ett(), Strings2.etu(), Strings2.etv(), Strings2.etw()
                    LoadOperators(False)
                    DatePicker.Visible = False
                    OptionComboBox.Visible = False
                    ValueTextBox.Visible = True
                    ValueLabel.Text = Strings2.eti()
                    ValueTextBox.Text = ""
                Case Else
                    LoadOperators(True)
                    DatePicker.Visible = False
                    OptionComboBox.Visible = False
                    ValueTextBox.Visible = True
                    ValueLabel.Text = Strings2.eti()
                    ValueTextBox.Text = ""
            End Select
        End Sub

        ''' <summary>
        ''' The ess operator swaps the value input for an option combo box refilled with the ten
        ''' choices AddCondition understands. Any other operator hides and empties that box and
        ''' shows the date picker or text box, using the same date-field group as OnFieldChanged.
        ''' </summary>
        Private Sub OnFormatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FormatComboBox.SelectedIndexChanged
            If FormatComboBox.Text = Strings2.ess() Then
                OptionComboBox.Items.Clear()
                OptionComboBox.Visible = True
                ValueTextBox.Visible = False
                DatePicker.Visible = False
                OptionComboBox.Items.Add(Strings2.est())
                OptionComboBox.Items.Add(Strings2.esu())
                OptionComboBox.Items.Add(Strings2.esv())
                OptionComboBox.Items.Add(Strings2.esw())
                OptionComboBox.Items.Add(Strings2.esx())
                OptionComboBox.Items.Add(Strings2.esy())
                OptionComboBox.Items.Add(Strings2.hme())
                OptionComboBox.Items.Add(Strings2.esz())
                OptionComboBox.Items.Add(Strings2.eta())
                OptionComboBox.Items.Add(Strings2.etb())
            Else
                Dim fieldName As String = FieldComboBox.Text.ToLower()
                Select Case fieldName
                    Case Strings2.etc(), Strings2.etd(), Strings2.ete(), Strings2.etf(), Strings2.etg(), Strings2.eth()
                        ValueTextBox.Visible = False
                        OptionComboBox.Visible = False
                        DatePicker.Visible = True
                    Case Else
                        DatePicker.Visible = False
                        OptionComboBox.Visible = False
                        ValueTextBox.Visible = True
                End Select
                OptionComboBox.Items.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Parses with DateTime.Parse under the current culture and keeps the short date form; on
        ''' failure it keeps the raw input and returns False. Both outcomes are stored in the page
        ''' fields.
        ''' </summary>
        Public Function TryParseDateValue(ByVal value As String) As Boolean
            Try
                m_dateText = DateTime.Parse(value).ToShortDateString()
                m_isDate = True
            Catch ex As Exception
                m_isDate = False
                m_dateText = value
            End Try
            Return m_isDate
        End Function

        ''' <summary>
        ''' One list-box row: the text shown to the user and the query text saved to the filter.
        ''' ToString returns the display text, which is what the list box shows.
        ''' </summary>
        Private Class FieldEntry
            Public DisplayText As String
            Public QueryText As String

            Public Sub New(ByVal display As String, ByVal query As String)
                DisplayText = display
                QueryText = query
            End Sub

            Public Overrides Function ToString() As String
                Return DisplayText
            End Function
        End Class

        ''' <summary>
        ''' One field choice: its name, a category tag (cot for source columns, evj for the fixed
        ''' list) and whether values for it must be integers.
        ''' </summary>
        Private Class FieldOption
            Public FieldName As String
            Public Category As String
            Public IsNumericField As Boolean = False

            Public Sub New(ByVal field As String, ByVal kind As String, Optional ByVal numeric As Boolean = False)
                FieldName = field
                Category = kind
                IsNumericField = numeric
            End Sub

            ''' <summary>
            ''' This string is what the combo box displays and what AddCondition puts into both
            ''' condition texts, so the category is part of every condition.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return FieldName & Strings2.esq() & Category & Strings2.esr()
            End Function
        End Class

    End Class

End Namespace
