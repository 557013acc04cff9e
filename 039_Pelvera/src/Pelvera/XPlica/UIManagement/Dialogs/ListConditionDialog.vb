' Lets the user build field conditions row by row. Each row is six controls created at run time
' and added to ControlPanel in a fixed order: property, operator, value text box, list-type combo,
' connector and add/remove button. Committed rows live in controlList, while the cboProperty-style
' fields point at the newest row, which can still be edited. On OK, the last row is validated and
' appended, AddFilterwith stores one rule per row in the task settings, and CreateCamlQuery builds
' the XML query read through Query. On load, stored rules are parsed back into rows by Load and
' GetFieldValue.
Imports Pelvera.XPlica.Exporting.Model
Imports System.Xml
Imports System.Text
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' Provide Selection of create or update Meta data criteria 
''' </summary>
''' <remarks></remarks>
Public Class ListConditionDialog

#Region "Declare Variable"

    ''' <summary>
    ''' To track the controls
    ''' </summary>
    ''' <remarks></remarks>
    Dim counter As Integer = 0

    ''' <summary>
    ''' These six fields are assigned only in AddRow, and each call replaces them. Code that reads
    ''' them therefore works on the newest, still-editable row, while earlier rows are reached
    ''' through the ListFilterInfo entries in controlList and through their slots in ControlPanel.
    ''' </summary>
    Dim cboProperty As ComboBox
    Dim cboOperator As ComboBox
    Dim txtValue As TextBox
    Dim btnUpdater As Button
    Dim cboConnector As ComboBox
    Dim cboListType As ComboBox

    ''' <summary>
    ''' These are the operators offered by a new row's operator combo. OnSelectionChanged and
    ''' OnChanged remove the Contains and Not Contains entries from a row whose property is the
    ''' display-name field and add them back for other fields, so a row's current items can differ
    ''' from this array.
    ''' </summary>
    Dim operatorList() As String = {ResourceConstants.ListConditionEqualsOperatorText,
                                    ResourceConstants.ListConditionNotEqualsOperatorText,
                                    ResourceConstants.ListConditionContainsOperatorText,
                                    ResourceConstants.ListConditionNotContainsOperatorText}

    ''' <summary>
    ''' These are the connector choices that join a row to the row after it. The selected text is
    ''' later used as the prefix of the next row's stored rule and as the name of the grouping
    ''' element that CreateCamlQuery wraps around the two conditions.
    ''' </summary>
    Private connectorList() As String = {ResourceConstants.MetadataConditionConnectorAnd,
                                         ResourceConstants.MetadataConditionConnectorOr}

    Private propertyList() As String = {Pelvera.XPlica.UIManagement.ResourceConstants.ListFieldDisplayName,
                                        Pelvera.XPlica.UIManagement.ResourceConstants.ListFieldNumberOfFailedItems}
    ''' <summary>
    ''' To carry all controls
    ''' </summary>
    ''' <remarks></remarks>
    Dim controlList As New List(Of ListFilterInfo)

    ''' <summary>
    ''' Holds the Task Settings to access the Task related Properties.
    ''' </summary>
    ''' <remarks></remarks>
    Private _taskSettings As TaskSettings

    ''' <summary>
    ''' Provide query object
    ''' </summary>
    ''' <remarks></remarks>
    Private _camlQuery As String = String.Empty

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initialization of the list condition dialog
    ''' </summary>
    ''' <param name="settings">Selected Task Settings</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        InitializeComponent()
        ' OnLoad reads this object's ListMetadataRules to rebuild the rows. OK_Button_Click clears
        ' and refills the same list and sets its ListRuleSettings flags, so the dialog's result
        ' reaches the caller through these settings as well as through Query.
        _taskSettings = settings
        lbDescription.Text = ResourceConstants.ListConditionDescriptionLabel
    End Sub

#End Region

#Region "Component Events"

    ''' <summary>
    ''' Validates the conditions, stores them as rules and builds the query.
    ''' </summary>
    ''' <param name="sender">The OK button</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ''To Track the entry condition with out values
        Dim IsUnAssigned As Boolean = True

        ' IsUnAssigned stays True only while every check passes, and each later check is gated on
        ' it, so at most one message box appears per click. Rules are rebuilt when the newest row
        ' has a property chosen or when earlier rows were already committed; with neither, the
        ' Else branch only resets the stored rules and flags.
        If Not String.IsNullOrEmpty(cboProperty.Text) Or controlList.Count > 0 Then
            Dim filterInfo As New ListFilterInfo

            ' Only the newest, uncommitted row is checked here; committed rows were checked by
            ' OnButtonClick when their add button was pressed. The checks run in this order:
            ' operator, then value text, then list-type choice.
            If Not String.IsNullOrEmpty(cboProperty.Text) Then

                ' An operator must be chosen whenever a property is. Because the operator combo
                ' uses DropDownList style, SelectedItem stays Nothing until the user picks an
                ' entry, so typed text cannot satisfy this check.
                If cboOperator.SelectedItem Is Nothing And IsUnAssigned Then
                    MessageBox.Show(ResourceConstants.ListConditionOperatorValueProperty, ResourceConstants.ListConditionOperatorValidationError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    IsUnAssigned = False
                End If

                ' A value is required only while the text box is the row's visible and enabled
                ' value control. The check is skipped when the property text equals the
                ' is-not-null operator text.
                If txtValue.Visible And txtValue.Enabled And IsUnAssigned Then

                    If String.IsNullOrEmpty(txtValue.Text) And Not cboProperty.Text.Equals(ResourceConstants.ListConditionIsNotNullOperatorText) Then
                        MessageBox.Show(ResourceConstants.ListConditionValueEmpty, ResourceConstants.ListConditionOperatorValidationError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        IsUnAssigned = False
                    End If
                End If

                ' Rows on the display-name property show the list-type combo instead of the text
                ' box, so the list-type choice must be non-empty before OK can continue.
                If cboListType.Visible And IsUnAssigned Then

                    If String.IsNullOrEmpty(cboListType.Text) Then
                        MessageBox.Show(ResourceConstants.ListConditionValueEmpty, ResourceConstants.ListConditionOperatorValidationError, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        IsUnAssigned = False
                    End If
                End If
            End If

            ' From here on the stored rules are rebuilt from scratch. The old list is cleared
            ' before AddFilterwith appends one entry per row, so the stored rules reflect only the
            ' rows present when OK is pressed.
            If IsUnAssigned Then
                ''Remove previous values from Classification Metadata Rules
                _taskSettings.ListMetadataRules.Clear()

                ' Both flags are set whenever OK passes the checks, even when no condition is entered.
                _taskSettings.ListRuleSettings.ApplyMigrationCondition = True
                _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied = True

                ''The existing control values will be empty 
                If controlList.Count > 0 Then
                    ' Each row occupies six consecutive slots in ControlPanel.Controls, added by
                    ' AddRow in the order property, operator, value, list type, connector, button.
                    ' With N committed rows, the uncommitted row starts at index N*6. For example,
                    ' two committed rows fill indexes 0 to 11, and the editable row's property
                    ' combo sits at index 12.
                    Dim existingCount As Integer = New Integer
                    existingCount = controlList.Count * 6

                    ' The editable row is appended to controlList only when its property combo
                    ' shows text, so a blank trailing row adds no condition to the rules or the
                    ' query.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(existingCount).Text) Then

                        ' Slots are read by position relative to the row start, following AddRow's
                        ' add order: +0 property, +1 operator, +2 text box, +3 list-type combo, +4
                        ' connector, +5 button.
                        filterInfo.PropertyValue = ControlPanel.Controls.Item(existingCount)
                        filterInfo.OperatorValue = ControlPanel.Controls.Item(existingCount + 1)
                        filterInfo.ConstantValue = ControlPanel.Controls.Item(existingCount + 2)
                        filterInfo.ListType = ControlPanel.Controls.Item(existingCount + 3)
                        filterInfo.ConnectorValue = ControlPanel.Controls.Item(existingCount + 4)
                        filterInfo.UpdaterValue = ControlPanel.Controls.Item(existingCount + 5)

                        controlList.Add(filterInfo)
                    End If
                Else
                    ' With no committed rows, the editable row is the first six controls in the
                    ' panel, indexes 0 to 5, in the same slot order as above.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) Then

                        filterInfo.PropertyValue = ControlPanel.Controls.Item(0)
                        filterInfo.OperatorValue = ControlPanel.Controls.Item(1)
                        filterInfo.ConstantValue = ControlPanel.Controls.Item(2)
                        filterInfo.ListType = ControlPanel.Controls.Item(3)
                        filterInfo.ConnectorValue = ControlPanel.Controls.Item(4)
                        filterInfo.UpdaterValue = ControlPanel.Controls.Item(5)

                        controlList.Add(filterInfo)
                    End If

                End If

                ' fieldCount is the zero-based position of the row being processed, so the
                ' connector of the row before it can be looked up in controlList.
                Dim fieldCount As Integer = 0

                ' A row's connector decides how the row after it joins, so row i receives the
                ' connector text of row i-1 as its prefix and the first row gets an empty prefix.
                ' For rows A (connector And), B (connector Or) and C, A gets an empty prefix, B
                ' gets And and C gets Or. A lone row takes the first branch with an empty prefix.
                For Each itemSet As ListFilterInfo In controlList 'For Each Row

                    If controlList.Count = 1 Then
                        AddFilterwith(String.Empty, itemSet)
                    ElseIf controlList.Count > 1 Then

                        Dim strAndOr As String = String.Empty
                        If fieldCount > 0 Then
                            ' fieldCount is read before it is incremented, so item fieldCount-1 is
                            ' the row directly above the one being stored.
                            strAndOr = controlList.Item(fieldCount - 1).ConnectorValue.Text
                        End If

                        fieldCount += 1
                        AddFilterwith(strAndOr, itemSet)
                    End If

                Next

                ' The query is built from the same row list as the stored rules, after the
                ' editable row has been appended. With no rows left, the stored query text is
                ' emptied.
                If controlList.Count > 0 Then
                    _camlQuery = CreateCamlQuery(controlList)
                Else
                    _camlQuery = String.Empty
                End If

            End If

        Else
            ' There is no property in the newest row and no committed row, so the rules are
            ' emptied and the flags set, while _camlQuery keeps whatever value it already held.
            _taskSettings.ListMetadataRules.Clear()
            _taskSettings.ListRuleSettings.ApplyMigrationCondition = True
            _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied = True
        End If


        ' The dialog closes with OK only when validation passed. Otherwise it stays open, with the
        ' rows as they were, so the user can correct the input the message asked for.
        If IsUnAssigned Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Closes the dialog without saving.
    ''' </summary>
    ''' <param name="sender">The Cancel button</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves the stored rules, the rule flags and _camlQuery untouched, because only
        ' OK_Button_Click writes them.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Provide initial values.
    ''' </summary>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            ' Stored rules are turned back into rows. With none, a single blank row is created, so
            ' the user starts with one editable row.
            If _taskSettings.ListMetadataRules.Count > 0 Then
                Load(_taskSettings.ListMetadataRules)
            Else
                ''To Load the first Row by Default
                AddRow()
            End If

        Catch ex As Exception
            ' Failures while rebuilding rows are logged, not rethrown, so the form still loads,
            ' possibly with fewer rows than were stored.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.ResourceConstants.ErrorLogAreaName, Common.ResourceConstants.ErrorLogCategoryInit, ex.Message)
        End Try

        ' The base OnLoad runs after the rows exist, so handlers of the Load event see the panel
        ' already filled.
        MyBase.OnLoad(e)
    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' To perform Load Meta data rules
    ''' </summary>
    ''' <param name="exportRules">List of condition to be applied</param>
    ''' <remarks></remarks>
    Private Sub Load(ByVal exportRules As List(Of MigrationRules))

        Try
            ' countDynamic is the 1-based position of the rule being restored. Only the first rule
            ' gets its row from AddRow directly; each later row is created by the add-button click
            ' at the end of the previous pass.
            Dim countDynamic As Integer = 1
            For Each subRule As MigrationRules In exportRules

                If countDynamic = 1 Then
                    AddRow()
                End If

                Dim displayName As String = subRule.DisplayRule
                Dim fieldName As String = String.Empty
                Dim fieldValue As String = String.Empty
                Dim operatorName As String = String.Empty
                Dim connectorType As String = String.Empty
                ' DisplayRule has the shape written by AddFilterwith: connector, FieldSeparator,
                ' field text, OperatorSeparator, operator, and then the value part. startIndex and
                ' endIndex are the first occurrences of the two separators, which bracket the
                ' field text.
                Dim startIndex As Integer = displayName.IndexOf(ResourceConstants.FieldSeparator)
                Dim endIndex As Integer = displayName.IndexOf(Common.ResourceConstants.OperatorSeparator)
                ' These characters are stripped from restored connectors and values: hash, space,
                ' single quote and both parentheses. They may surround the stored text.
                Dim unWantedChars() As Char = New Char() {"#"c, " "c, "'"c, "("c, ")"c}

                ' The connector chosen in a row is stored as the prefix of the next rule, because
                ' AddFilterwith prefixes each rule with its predecessor's connector. With 1-based
                ' countDynamic, exportRules(countDynamic) is the following rule, so the connector
                ' is read from there. The last rule has no follower and gets an empty connector.
                If countDynamic <> exportRules.Count Then
                    ' check connector 
                    Dim index As Integer = exportRules(countDynamic).DisplayRule.IndexOf(ResourceConstants.FieldSeparator)
                    ' The connector is the text before the next rule's FieldSeparator with the
                    ' stripped characters removed from both ends. For example, an And prefix
                    ' followed by a space comes back as And.
                    connectorType = exportRules(countDynamic).DisplayRule.Substring(0, index).Trim(unWantedChars)
                Else
                    connectorType = String.Empty
                End If

                ' The field text lies between the two separators. For example, with startIndex 3
                ' and endIndex 10, the substring starts at index 4 and is 6 characters long, and
                ' it is then trimmed of spaces.
                fieldName = displayName.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim
                ' GetFieldValue returns the value and fills operatorName through its ByRef
                ' parameter, so operatorName is only meaningful after this call.
                fieldValue = GetFieldValue(displayName, fieldName, operatorName)

                ' ''Assign values to control
                cboProperty.Text = fieldName
                ' The texts go to the newest row's controls, which AddRow created. Assigning Text
                ' to these DropDownList combos selects the item whose text matches.
                cboConnector.Text = connectorType
                cboOperator.Text = operatorName

                ' The display-name field takes its value from the list-type combo, and every other
                ' field from the text box. The visibility set here also decides which control
                ' AddFilterwith and CreateCamlQuery read later.
                If fieldName.Equals(ResourceConstants.ListFieldDisplayName) Then
                    txtValue.Visible = False
                    cboListType.Visible = True
                    cboListType.Text = fieldValue.Trim(unWantedChars)
                Else
                    cboListType.Visible = False
                    txtValue.Visible = True
                    txtValue.Text = fieldValue.Trim(unWantedChars)
                End If

                ' Clicking the add button commits the filled row through OnButtonClick, which
                ' validates it, adds it to controlList and creates the next blank row for the
                ' following pass. The last rule is left uncommitted as the editable row, which is
                ' where OK_Button_Click expects the final condition.
                If countDynamic <> exportRules.Count Then
                    btnUpdater.PerformClick()
                End If

                countDynamic += 1
            Next

        Catch ex As Exception
            ' A parse failure, such as a missing separator making IndexOf return -1 and Substring
            ' throw, stops the remaining rules from being restored. The error is logged and the
            ' rows built so far stay in place.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.ResourceConstants.ErrorLogAreaName, Common.ResourceConstants.ErrorLogCategoryDefault, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' To perform new row add
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddRow()

        ''To declare control
        cboProperty = New ComboBox
        ' Fresh controls are created on every call, replacing the fields, while earlier rows keep
        ' their own controls through controlList and ControlPanel.
        cboOperator = New ComboBox
        txtValue = New TextBox
        btnUpdater = New Button
        cboConnector = New ComboBox
        cboListType = New ComboBox

        ''To set control name
        cboProperty.Name = ResourceConstants.ListPropertyText & counter
        ' Names carry the current counter value as a suffix. OnButtonClick raises counter on each
        ' commit and lowers it on each removal, then renames the shifted rows.
        cboOperator.Name = ResourceConstants.ListOperatorText & counter
        cboConnector.Name = ResourceConstants.ListConnectorText & counter
        txtValue.Name = ResourceConstants.QueryCamlElementValue & counter
        btnUpdater.Name = ResourceConstants.ListUpdartorText & counter
        cboListType.Name = ResourceConstants.ListPropertyValueText & counter

        ''To Add Event to Combo Box
        AddHandler cboProperty.SelectedIndexChanged, AddressOf OnSelectionChanged
        ' Only the property combo, the operator combo and the button get handlers. Changes to the
        ' value, list-type and connector controls are read when a row is committed or OK is
        ' pressed.
        AddHandler cboOperator.SelectedIndexChanged, AddressOf OnChanged
        AddHandler btnUpdater.Click, AddressOf OnButtonClick

        cboProperty.Width = 75
        cboOperator.Width = 75
        cboConnector.Width = 75
        txtValue.Width = 150
        btnUpdater.Width = 23
        cboListType.Width = 150

        ' A new row starts with the text box as its value control; OnSelectionChanged switches to
        ' the list-type combo when the display-name property is chosen.
        cboListType.Visible = False

        ''To Add Combobox style
        cboConnector.DropDownStyle = ComboBoxStyle.DropDownList
        ' DropDownList style keeps these combos to their listed items. GetOperator's mapping, the
        ' connector element names in CreateCamlQuery and the display-name value mapping in
        ' AddFilterwith all compare against those item texts.
        cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
        cboListType.DropDownStyle = ComboBoxStyle.DropDownList
        cboProperty.DropDownStyle = ComboBoxStyle.DropDownList

        cboProperty.IntegralHeight = False
        cboProperty.MaxDropDownItems = 8

        cboProperty.FlatStyle = FlatStyle.Popup
        cboOperator.FlatStyle = FlatStyle.Popup
        cboConnector.FlatStyle = FlatStyle.Popup
        txtValue.BorderStyle = BorderStyle.Fixed3D
        btnUpdater.FlatStyle = FlatStyle.Standard
        cboListType.FlatStyle = FlatStyle.Popup

        ' Both property entries are FieldInfo objects marked as user-defined fields. AddFilterwith
        ' casts SelectedItem back to FieldInfo, and whether it builds a sub-rule depends on that
        ' origin and on the internal name.
        cboProperty.Items.Add(New FieldInfo(ResourceConstants.ListFieldDisplayName,
                                            ResourceConstants.ListFieldCreationValue,
                                            ResourceConstants.ListFieldDisplayName,
                                            ResourceConstants.ListFieldInternalName,
                                                                           FieldComeFrom.UserDefinedFields))

        cboProperty.Items.Add(New FieldInfo(ResourceConstants.ListFieldNumberOfFailedItems,
                                            ResourceConstants.ListFieldCreationValue,
                                                                       ResourceConstants.ListFieldNumberOfFailedItems,
                                                                       ResourceConstants.ListFieldInternalName,
                                                                                                  FieldComeFrom.UserDefinedFields))

        ' Items are added to each combo's own collection, so removing the Contains entries from
        ' one row's operator list leaves other rows unchanged.
        cboOperator.Items.AddRange(operatorList)
        cboConnector.Items.AddRange(connectorList)

        ' Image index 0 marks the add state; OnButtonClick validates the row only while the button
        ' still reports index 0.
        btnUpdater.ImageList = ilButtonImages
        btnUpdater.ImageIndex = 0
        btnUpdater.UseVisualStyleBackColor = True

        'Add controls to the table layout Panel.
        ControlPanel.Controls.Add(cboProperty)
        ControlPanel.Controls.Add(cboOperator)
        ControlPanel.Controls.Add(txtValue)
        ControlPanel.Controls.Add(cboListType)
        ControlPanel.Controls.Add(cboConnector)
        ControlPanel.Controls.Add(btnUpdater)

        ' LoadListType fills the combo held in the cboListType field, so it must run after that
        ' field has been replaced with this row's new combo.
        LoadListType()

    End Sub

    ''' <summary>
    ''' Perfom Add/Remove row
    ''' </summary>
    ''' <param name="sender">It Contains the '+' button or '-' button</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub OnButtonClick(sender As Object, e As EventArgs)

        ' Looks up the committed row that owns the clicked button. A match means this is a remove
        ' button; no match means it is the add button of the editable row.
        Dim senderButton As Button = DirectCast(sender, Button)
        Dim linqUpdate = From rowItem In controlList
                         Where Object.Equals(rowItem.UpdaterValue, senderButton)
                         Select rowItem

        Dim isUnAssigned As Boolean = True

        ' Validation applies only to a button still at image index 0. The checks read the newest
        ' row's fields, which belong to the editable row that owns the add-state button.
        If senderButton.ImageIndex = 0 Then
            ' The property counts as missing only when its text is empty and nothing is selected.
            If String.IsNullOrEmpty(cboProperty.Text) And cboProperty.SelectedItem Is Nothing Then
                MessageBox.Show(ResourceConstants.ListConditionPropertyEmpty, ResourceConstants.ListConditionPropertyValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isUnAssigned = False
            End If

            ' The operator must be an item picked from the list; without one, GetOperator and
            ' AddFilterwith would have no operator text to work with.
            If cboOperator.SelectedItem Is Nothing And isUnAssigned Then
                MessageBox.Show(ResourceConstants.ListConditionOperatorValueProperty, ResourceConstants.ListConditionPropertyValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isUnAssigned = False
            End If

            ' An empty value is rejected only when the text box is the shown value control and the
            ' property text is not the is-not-null operator text.
            If txtValue.Visible And txtValue.Enabled And isUnAssigned Then

                If String.IsNullOrEmpty(txtValue.Text) And Not cboProperty.Text.Equals(ResourceConstants.ListConditionIsNotNullOperatorText) Then
                    MessageBox.Show(ResourceConstants.ListConditionValueEmpty, ResourceConstants.ListConditionPropertyValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isUnAssigned = False
                End If
            End If

            ' Display-name rows need a list-type choice, because AddFilterwith maps that choice to
            ' its stored number.
            If cboListType.Visible And isUnAssigned Then
                If String.IsNullOrEmpty(cboListType.Text) Then
                    MessageBox.Show(ResourceConstants.ListConditionValueEmpty, ResourceConstants.ListConditionPropertyValidation, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isUnAssigned = False
                End If
            End If

            ' A connector is required before another row is added, because it tells AddFilterwith
            ' and CreateCamlQuery how this row joins the next one. The last, editable row's
            ' connector is not checked on OK.
            If cboConnector.SelectedItem Is Nothing And isUnAssigned Then
                MessageBox.Show(ResourceConstants.ListConditionConnectorIsValidation,
                                Pelvera.XPlica.UIManagement.ResourceConstants.ListConditionValidationHeader, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isUnAssigned = False
            End If
        End If

        If isUnAssigned Then
            If linqUpdate.Count > 0 Then
                ' A matching row means removal. counter drops, so the next new row's name suffix
                ' follows the reduced count.
                counter -= 1

                ''To get index value of '-' button
                Dim lastCount As Integer = linqUpdate.First.Count
                controlList.Remove(linqUpdate.First)

                ' The button is the last of its row's six controls, so the row occupies
                ' indexOfRow-5 to indexOfRow. Removing from the highest index down keeps the lower
                ' indexes valid; for example, a button at index 11 removes 11, 10, 9, 8, 7 and 6
                ' in that order.
                Dim indexOfRow As Object = ControlPanel.Controls.IndexOf(senderButton)

                ControlPanel.Controls.RemoveAt(indexOfRow)
                ControlPanel.Controls.RemoveAt(indexOfRow - 1)
                ControlPanel.Controls.RemoveAt(indexOfRow - 2)
                ControlPanel.Controls.RemoveAt(indexOfRow - 3)
                ControlPanel.Controls.RemoveAt(indexOfRow - 4)
                ControlPanel.Controls.RemoveAt(indexOfRow - 5)

                ''To reset the row
                For indexIter As Integer = (lastCount - 1) To (controlList.Count - 1)
                    controlList.Item(indexIter).Count = indexIter + 1
                    controlList.Item(indexIter).PropertyValue.Name = ResourceConstants.ListPropertyText & (indexIter + 1)
                    controlList.Item(indexIter).ConnectorValue.Name = ResourceConstants.ListConnectorText & (indexIter + 1)
                    controlList.Item(indexIter).OperatorValue.Name = ResourceConstants.ListOperatorText & (indexIter + 1)
                    controlList.Item(indexIter).ConstantValue.Name = ResourceConstants.ListValueText & (indexIter + 1)
                    controlList.Item(indexIter).UpdaterValue.Name = ResourceConstants.ListUpdartorText & (indexIter + 1)
                    controlList.Item(indexIter).ListType.Name = ResourceConstants.ListPropertyValueText & (indexIter + 1)
                Next

            Else
                ' Committing a row: counter rises first, and the new value becomes this row's
                ' Count and the name suffix of the blank row AddRow builds next.
                counter += 1

                ' The button now shows the remove image. Assigning Image replaces the image-list
                ' selection, so this button no longer reports ImageIndex 0, and later clicks skip
                ' validation and remove the row.
                btnUpdater.Image = ilButtonImages.Images(1)

                ' Grey backgrounds and navy text mark the row as committed; the controls stay
                ' editable.
                cboProperty.BackColor = SystemColors.Control
                cboOperator.BackColor = SystemColors.Control
                cboConnector.BackColor = SystemColors.Control
                txtValue.BackColor = SystemColors.Control
                cboListType.BackColor = SystemColors.Control

                cboProperty.ForeColor = System.Drawing.Color.Navy
                cboOperator.ForeColor = System.Drawing.Color.Navy
                cboConnector.ForeColor = System.Drawing.Color.Navy
                txtValue.ForeColor = System.Drawing.Color.Navy
                cboListType.ForeColor = System.Drawing.Color.Navy

                ' The row's controls are stored, not their values, so later edits in a committed
                ' row are still read by AddFilterwith and CreateCamlQuery when OK is pressed.
                Dim filterItem As New ListFilterInfo

                filterItem.PropertyValue = cboProperty
                filterItem.OperatorValue = cboOperator
                filterItem.ConnectorValue = cboConnector
                filterItem.ConstantValue = txtValue
                filterItem.UpdaterValue = btnUpdater
                filterItem.ListType = cboListType
                ' Count is the 1-based position that the removal branch uses to decide where
                ' renumbering starts.
                filterItem.Count = counter
                controlList.Add(filterItem)
                ' A new blank editable row follows, and the cboProperty-style fields now point at
                ' it.
                ShowCondition()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the value control that fits the selected property
    ''' </summary>
    ''' <param name="sender">One of controls present in the row</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub OnSelectionChanged(sender As Object, e As EventArgs)

        ' In AddRow only property combos are wired to this handler, so the sender is a row's
        ' property combo.
        Dim senderControl = sender
        Dim controlType = senderControl.GetType()

        Dim linqUpdate = From row In controlList
                         Where Object.Equals(senderControl, row.OperatorValue) OrElse Object.Equals(senderControl, row.PropertyValue) OrElse
                               Object.Equals(senderControl, row.ConnectorValue) OrElse Object.Equals(senderControl, row.ConstantValue)
                         Select row

        If linqUpdate.Count > 0 Then
            If Object.Equals(senderControl, linqUpdate.First.OperatorValue) Then
                linqUpdate.First.OperatorValue = CType(senderControl, ComboBox)
            ElseIf Object.Equals(senderControl, linqUpdate.First.ConnectorValue) Then
                linqUpdate.First.ConnectorValue = CType(senderControl, ComboBox)
            ElseIf Object.Equals(senderControl, linqUpdate.First.PropertyValue) Then
                linqUpdate.First.PropertyValue = CType(senderControl, ComboBox)
            ElseIf Object.Equals(senderControl, linqUpdate.First.ConstantValue) Then
                linqUpdate.First.ConstantValue = CType(senderControl, TextBox)
            End If
        End If

        ' A committed row whose property combo raised the event is updated through its stored
        ' controls. Otherwise the event came from the editable row, which is handled through the
        ' fields.
        Dim rowItem = From item In controlList
                      Where Object.Equals(item.PropertyValue, senderControl)
                      Select item

        If rowItem.Count > 0 Then
            Dim filterItem As New ListFilterInfo

            filterItem.PropertyValue = rowItem.First.PropertyValue
            filterItem.OperatorValue = rowItem.First.OperatorValue

            filterItem.ConstantValue = rowItem.First.ConstantValue
            filterItem.ListType = rowItem.First.ListType

            filterItem.ConnectorValue = rowItem.First.ConnectorValue
            filterItem.UpdaterValue = rowItem.First.UpdaterValue

            ' Display-name rows use the list-type combo and drop the Contains and Not Contains
            ' operators; other rows use the text box and get those operators back if missing.
            ' Re-added items go to the end, so Equals, Not Equals, Contains, Not Contains becomes
            ' Equals, Not Equals, Not Contains, Contains after one round trip.
            If filterItem.PropertyValue.Text.Equals(ResourceConstants.ListFieldDisplayName) Then
                filterItem.ConstantValue.Visible = False
                filterItem.ListType.Visible = True
                ' Remove ignores items that are already absent, so repeated runs for a
                ' display-name row change nothing further.
                filterItem.OperatorValue.Items.Remove(ResourceConstants.ListConditionNotContainsOperatorText)
                filterItem.OperatorValue.Items.Remove(ResourceConstants.ListConditionContainsOperatorText)
            Else
                filterItem.ConstantValue.Visible = True
                filterItem.ListType.Visible = False

                ' The Contains checks keep each operator to a single entry when the switch runs
                ' several times for the same row.
                If Not filterItem.OperatorValue.Items.Contains(ResourceConstants.ListConditionNotContainsOperatorText) Then
                    filterItem.OperatorValue.Items.Add(ResourceConstants.ListConditionNotContainsOperatorText)
                End If

                If Not filterItem.OperatorValue.Items.Contains(ResourceConstants.ListConditionContainsOperatorText) Then
                    filterItem.OperatorValue.Items.Add(ResourceConstants.ListConditionContainsOperatorText)
                End If
            End If

        Else
            ' This is the same switch, applied to the editable row through the fields.
            If cboProperty.Text.Equals(ResourceConstants.ListFieldDisplayName) Then
                txtValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(ResourceConstants.ListConditionNotContainsOperatorText)
                cboOperator.Items.Remove(ResourceConstants.ListConditionContainsOperatorText)
            Else
                txtValue.Visible = True
                cboListType.Visible = False

                If Not cboOperator.Items.Contains(ResourceConstants.ListConditionNotContainsOperatorText) Then
                    cboOperator.Items.Add(ResourceConstants.ListConditionNotContainsOperatorText)
                End If

                If Not cboOperator.Items.Contains(ResourceConstants.ListConditionContainsOperatorText) Then
                    cboOperator.Items.Add(ResourceConstants.ListConditionContainsOperatorText)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Perfom Daisable operators 
    ''' </summary>
    ''' <param name="sender">Operator combobox</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub OnChanged(sender As Object, e As EventArgs)

        ' Runs when a row's operator selection changes. It re-applies the same property-based
        ' switch as OnSelectionChanged, but finds the row by its operator combo instead of its
        ' property combo.
        Dim senderOperator = sender
        Dim linqUpdate = From rowItem In controlList
                         Where Object.Equals(rowItem.OperatorValue, senderOperator)
                         Select rowItem

        If linqUpdate.Count > 0 Then
            Dim filterItem As New ListFilterInfo
            filterItem.PropertyValue = linqUpdate.First.PropertyValue
            filterItem.OperatorValue = linqUpdate.First.OperatorValue

            filterItem.ConstantValue = linqUpdate.First.ConstantValue
            filterItem.ListType = linqUpdate.First.ListType


            filterItem.ConnectorValue = linqUpdate.First.ConnectorValue
            filterItem.UpdaterValue = linqUpdate.First.UpdaterValue

            ' The decision rests on the property text, not on the operator just chosen, so
            ' changing the operator never moves a row between the text box and the list-type
            ' combo.
            If filterItem.PropertyValue.Text.Equals(ResourceConstants.ListFieldDisplayName) Then
                filterItem.ConstantValue.Visible = False
                filterItem.ListType.Visible = True
                filterItem.OperatorValue.Items.Remove(ResourceConstants.ListConditionNotContainsOperatorText)
                filterItem.OperatorValue.Items.Remove(ResourceConstants.ListConditionContainsOperatorText)
            Else
                filterItem.ConstantValue.Visible = True
                filterItem.ListType.Visible = False

                If Not filterItem.OperatorValue.Items.Contains(ResourceConstants.ListConditionNotContainsOperatorText) Then
                    filterItem.OperatorValue.Items.Add(ResourceConstants.ListConditionNotContainsOperatorText)
                End If

                If Not filterItem.OperatorValue.Items.Contains(ResourceConstants.ListConditionContainsOperatorText) Then
                    filterItem.OperatorValue.Items.Add(ResourceConstants.ListConditionContainsOperatorText)
                End If

            End If
        Else
            ' The editable row's operator combo is not in controlList yet, so it is handled
            ' through the fields.
            If cboProperty.Text.Equals(ResourceConstants.ListFieldDisplayName) Then
                txtValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(ResourceConstants.ListConditionNotContainsOperatorText)
                cboOperator.Items.Remove(ResourceConstants.ListConditionContainsOperatorText)
            Else
                txtValue.Visible = True
                cboListType.Visible = False

                If Not cboOperator.Items.Contains(ResourceConstants.ListConditionNotContainsOperatorText) Then
                    cboOperator.Items.Add(ResourceConstants.ListConditionNotContainsOperatorText)
                End If

                If Not cboOperator.Items.Contains(ResourceConstants.ListConditionContainsOperatorText) Then
                    cboOperator.Items.Add(ResourceConstants.ListConditionContainsOperatorText)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' To add a new row
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowCondition()
        ' Adding a condition needs only another blank row; OnButtonClick records the row being
        ' committed before this call.
        AddRow()
    End Sub

    ''' <summary>
    ''' To fill the list types
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadListType()
        ' The combo is cleared first so it holds exactly this set. Sorted is switched on after the
        ' items are added, which reorders them alphabetically, so the add order does not decide
        ' the display order.
        cboListType.Items.Clear()
        cboListType.Items.Add(ResourceConstants.ListDisplayNameAttachmentString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameCounterString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameCreatedString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameCreatedByString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameEmailSubjectString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameEmailToString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameFolderChildCountString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameFolderItemCountString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameFolderSubFolderCountString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameFromString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameGuidString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameInternalVersionString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameIsCurrentVersionString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameLastItemDeletedDateString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameLastItemModifiedDateString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameLastItemUserModifiedString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameModerationStatusString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameNoWorkflowString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameOwsFirstNameString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameOwsLastNameString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameOwsLocationString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameParentGuidString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameParentUniqueString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameResourcesString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameScheduleStartDateString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameSegmentString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameServerUrlString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameThumbnailStyleString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameToString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameDownloadUrlString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameLastItemRemovedUserString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameLastItemDeletedUserString)
        cboListType.Items.Add(ResourceConstants.ListDisplayNameOwsContentTypeIDString)
        cboListType.Sorted = True
    End Sub

    ''' <summary>
    ''' Creates the CAML query.
    ''' </summary>
    ''' <param name="rules">It Contains the conditions</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateCamlQuery(ByVal rules As List(Of ListFilterInfo)) As String
        ' Builds a Where element whose child is either one comparison or a left-nested tree of
        ' connector elements, then returns the document as indented text through IndentCAML.
        Dim sqlQueryDoc As New XmlDocument()
        Dim smsXmlElement As XmlElement
        Dim conditionXmlElement As XmlElement = Nothing
        Try
            smsXmlElement = sqlQueryDoc.CreateElement(ResourceConstants.QueryElementWhere)
            Dim iterXmlElement As XmlElement
            Dim innerXmlElement As XmlElement
            Dim connectorXmlElement As XmlElement
            ''get all selected rules
            If (rules.Count = 1) Then

                ' Create CAML Query
                iterXmlElement = sqlQueryDoc.CreateElement(ResourceConstants.QueryCamlElementFieldRef)
                ' FieldRef names the field through the QueryCamlFieldType attribute, set from the
                ' property text. Value holds the text of whichever value control is visible and
                ' stays empty if neither is.
                innerXmlElement = sqlQueryDoc.CreateElement(ResourceConstants.QueryCamlElementValue)

                iterXmlElement.SetAttribute(ResourceConstants.QueryCamlFieldType, rules(0).PropertyValue.Text)

                If rules(0).ConstantValue.Visible Then
                    innerXmlElement.InnerText = rules(0).ConstantValue.Text

                ElseIf rules(0).ListType.Visible Then
                    innerXmlElement.InnerText = rules(0).ListType.Text
                End If

                'Set connector type
                connectorXmlElement = sqlQueryDoc.CreateElement(GetOperator(rules(0).OperatorValue.Text))
                'Attach Child Node with Parent Element
                connectorXmlElement.AppendChild(iterXmlElement)

                ' Is-null and is-not-null comparisons carry only the FieldRef, with no Value
                ' element.
                If (Not rules(0).OperatorValue.Text.Equals(ResourceConstants.ListConditionIsNotNullOperatorText)) And (Not rules(0).OperatorValue.Text.Equals(ResourceConstants.ListConditionIsNullOperatorText)) Then
                    'Attach Child Node with Parent Element
                    connectorXmlElement.AppendChild(innerXmlElement)
                End If

                'Attach Parent Node With Owner element
                smsXmlElement.AppendChild(connectorXmlElement)

            ElseIf rules.Count > 0 Then

                ' Conditions are folded from the left: each new comparison is paired with
                ' everything built so far, under an element named after the previous row's
                ' connector text. For A And B Or C the result is Or(And(A, B), C).
                For i = 0 To rules.Count - 1

                    ' Create CAML Query
                    iterXmlElement = sqlQueryDoc.CreateElement(ResourceConstants.QueryCamlElementFieldRef)
                    innerXmlElement = sqlQueryDoc.CreateElement(ResourceConstants.QueryCamlElementValue)

                    iterXmlElement.SetAttribute(ResourceConstants.QueryCamlFieldType, rules(i).PropertyValue.Text)

                    If rules(i).ConstantValue.Visible Then
                        innerXmlElement.InnerText = rules(i).ConstantValue.Text

                    ElseIf rules(i).ListType.Visible Then
                        innerXmlElement.InnerText = rules(i).ListType.Text
                    End If

                    'Set connector type
                    connectorXmlElement = sqlQueryDoc.CreateElement(GetOperator(rules(i).OperatorValue.Text))

                    'Attach Child Node with Parent Element
                    connectorXmlElement.AppendChild(iterXmlElement)

                    ' As in the single-row case, null checks get no Value child.
                    If Not (rules(i).OperatorValue.Text.Equals(ResourceConstants.ListConditionIsNotNullOperatorText) Or rules(i).OperatorValue.Text.Equals(ResourceConstants.ListConditionIsNullOperatorText)) Then
                        'Attach Child Node with Parent Element 
                        connectorXmlElement.AppendChild(innerXmlElement)
                    End If

                    ' The first comparison becomes the accumulator, and each later one wraps it
                    ' together with the new comparison.
                    If i = 0 Then
                        conditionXmlElement = connectorXmlElement

                    ElseIf i = 1 Then
                        ' The i = 1 branch and the later branch build the same wrapping; rules(i -
                        ' 1) supplies the connector chosen on the row above.
                        Dim firstGroupXmlElement As XmlElement = sqlQueryDoc.CreateElement(rules(i - 1).ConnectorValue.Text)
                        firstGroupXmlElement.AppendChild(conditionXmlElement)
                        firstGroupXmlElement.AppendChild(connectorXmlElement)
                        conditionXmlElement = firstGroupXmlElement

                    Else
                        Dim nextGroupXmlElement As XmlElement = sqlQueryDoc.CreateElement(rules(i - 1).ConnectorValue.Text)
                        nextGroupXmlElement.AppendChild(conditionXmlElement)
                        nextGroupXmlElement.AppendChild(connectorXmlElement)
                        conditionXmlElement = nextGroupXmlElement
                    End If

                Next

                ' Only the final accumulated element goes into Where, so the outermost element is
                ' the connector of the second-to-last row.
                smsXmlElement.AppendChild(conditionXmlElement)
            End If

            sqlQueryDoc.AppendChild(smsXmlElement)

        Catch ex As Exception
            ' Failures, such as a connector or operator text that is not a legal XML element name,
            ' are logged. Because the Where element is attached to the document last, a failure
            ' leaves the document without content.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.ErrorLogAreaName, ResourceConstants.ErrorLogCategoryGetSqlMethod, ex.Message)
        End Try
        ' IndentCAML also runs after a logged failure, so callers receive text in both cases.
        Return Me.IndentCAML(sqlQueryDoc)

    End Function

    ''' <summary>
    ''' To Get Operator Value.
    ''' </summary>
    ''' <param name="displayName">It contains the operator display name</param>
    ''' <returns>Return the query operator name</returns>
    ''' <remarks></remarks>
    Private Function GetOperator(ByVal displayName As String)
        Dim operatorName As String = String.Empty

        Try
            ' Maps an operator's display text to the query element name used by CreateCamlQuery.
            ' Contains keeps its display text, Not Contains maps to NotoperatorText, and any
            ' unknown text is returned unchanged.
            Select Case displayName

                Case ResourceConstants.ListConditionNotContainsOperatorText
                    operatorName = ResourceConstants.NotoperatorText
                Case ResourceConstants.ListConditionContainsOperatorText
                    operatorName = ResourceConstants.ListConditionContainsOperatorText
                Case ResourceConstants.ListConditionBeginsWithOperatorText
                    operatorName = QueryConstants.BeginsWithOperator
                Case ResourceConstants.ListConditionGreaterEqualOperatorText
                    operatorName = QueryConstants.GreaterEqualOperator
                Case ResourceConstants.ListConditionGreaterThanOperatorText
                    operatorName = QueryConstants.GreaterOperator
                Case ResourceConstants.ListConditionLessEqualOperatorText
                    operatorName = QueryConstants.LessEqualOperator
                Case ResourceConstants.ListConditionLessThanOperatorText
                    operatorName = QueryConstants.LessOperator
                Case ResourceConstants.ListConditionEqualsOperatorText
                    operatorName = QueryConstants.EqualOperator
                Case ResourceConstants.ListConditionNotEqualsOperatorText
                    operatorName = QueryConstants.NotEqualOperator
                Case ResourceConstants.ListConditionIsNotNullOperatorText
                    operatorName = QueryConstants.IsNotNull
                Case ResourceConstants.ListConditionIsNullOperatorText
                    operatorName = QueryConstants.IsNull
                Case Else
                    operatorName = displayName

            End Select

        Catch ex As Exception
        End Try

        ' Unknown operators fall through to the input text, so the result is never empty when a
        ' display text is given.
        Return operatorName
    End Function

    ''' <summary>
    ''' To indent the CAML query
    ''' </summary>
    ''' <param name="queryDocument">Newly created query</param>
    ''' <returns>Return query</returns>
    ''' <remarks></remarks>
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String

        Dim innerText As String = Nothing
        Dim memoryStream As MemoryStream
        Dim memoryWriter As XmlTextWriter
        Dim reader As StreamReader = Nothing

        ' A Nothing document yields Nothing.
        If Not queryDocument Is Nothing Then
            memoryStream = New MemoryStream
            ' The writer encodes UTF-16 into the in-memory stream.
            memoryWriter = New XmlTextWriter(memoryStream, Encoding.Unicode)
            Try

                '[1] - write indented CAML to MemoryStream
                memoryWriter.Formatting = Formatting.Indented
                ' Attribute values are quoted with single quotes and the output is indented by
                ' three spaces per level.
                memoryWriter.QuoteChar = Chr(39)
                memoryWriter.Indentation = 3
                ' WriteContentTo writes the document's children, here the Where element, and no
                ' XML declaration is added because none was created.
                queryDocument.WriteContentTo(memoryWriter)
                ' Both flushes push the buffered text into the stream before it is read back.
                memoryWriter.Flush()
                memoryStream.Flush()

                '[2] - read indented CAML from MemoryStream
                ' and load into string
                memoryStream.Position = 0
                ' The stream was rewound just above; reading from the end position would return an
                ' empty string.
                reader = New StreamReader(memoryStream)
                innerText = reader.ReadToEnd()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.ErrorLogAreaName, ResourceConstants.ErrorLogCategoryIndentCaml, ex.Message)
            Finally
                memoryWriter.Close()
                memoryStream.Close()
                reader.Close()
            End Try
        End If

        Return innerText
    End Function

    ''' <summary>
    ''' Return the field value
    ''' </summary>
    ''' <param name="operatorRule">It contains value</param>
    ''' <param name="fieldName">It holds name of fied</param>
    ''' <param name="operatorName">It holds operator name</param>
    ''' <returns>Return the field value</returns>
    ''' <remarks></remarks>
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String)
        'Get beginning index
        Dim ChrValue As String = String.Empty
        Try

            ' operatorRule is cut to the text after the first OperatorSeparator, leaving the
            ' operator followed by the value part.
            Dim iterIndex = operatorRule.IndexOf(Common.ResourceConstants.OperatorSeparator)
            Dim imageCharArray() As Char = New Char() {"#"c, " "c, "'"c, "("c, ")"c}
            operatorRule = operatorRule.Substring(iterIndex + 1).Trim()

            ''Operator not equals / Operator equals
            If String.Equals(operatorRule, ResourceConstants.ListConditionIsNotNullOperatorText, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(operatorRule, ResourceConstants.ListConditionIsNullOperatorText, StringComparison.InvariantCultureIgnoreCase) Then
                operatorName = operatorRule
            ElseIf (operatorRule.Contains(ResourceConstants.ListConditionNotContainsOperatorText)) Then
                operatorName = ResourceConstants.ListConditionNotContainsOperatorText
                ' The value is whatever follows the operator text, trimmed of the stripped
                ' characters at both ends.
                ChrValue = operatorRule.Substring(operatorName.Length).Trim(imageCharArray)
            Else
                'Determining out operator end location
                Dim operatorEndIndex As Integer = operatorRule.IndexOf(ResourceConstants.QuoteSeparator)

                'Get Operator name by using start and end index
                operatorName = operatorRule.Substring(0, operatorEndIndex)

                'Determining out value start location
                Dim valueStartIndex As Integer = operatorRule.Length - operatorEndIndex

                'Get value from operator rule by using operator end index and value start index
                ChrValue = operatorRule.Substring(operatorEndIndex, valueStartIndex).TrimEnd(imageCharArray)
            End If

        Catch ex As Exception
        End Try

        ' On a failure, such as a missing QuoteSeparator making Substring(0, -1) throw, the
        ' exception is swallowed. The value is then whatever was set before the failure, possibly
        ' empty, and operatorName may be left unchanged.
        Return ChrValue
    End Function

    ''' <summary>
    ''' Turns one row into a MigrationRules entry appended to _taskSettings.ListMetadataRules. The
    ''' display rule keeps the shape connector, FieldSeparator, FieldInfo text, OperatorSeparator,
    ''' operator, then QuoteSeparator and the quoted value, with the last two absent for null
    ''' checks; Load and GetFieldValue parse this shape back. The internal rule uses the field's
    ''' internal name and syntax specific to each operator.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal control As ListFilterInfo)
        Dim ChrRules, subruleRules As String
        'Create operator conditions 
        Dim ChrValue As String
        Dim filterRule As RuleInfo = Nothing
        Dim subRule As SubRuleInfo = Nothing

        Try

            ' The selected item is cast back to FieldInfo. With nothing selected the cast gives
            ' Nothing, the next member access throws, the Catch logs it, and no rule is added.
            Dim filterField As FieldInfo = CType(control.PropertyValue.SelectedItem, FieldInfo)

            ' The value comes from whichever value control the row shows.
            If control.ConstantValue.Visible Then
                ChrValue = control.ConstantValue.Text

            ElseIf control.ListType.Visible Then
                ChrValue = control.ListType.Text
            End If

            ' A sub-rule is built only for a user-defined field without an internal name; in that
            ' case the stored internal rule is left empty.
            If filterField.FieldFrom = FieldComeFrom.UserDefinedFields Then
                subRule = Nothing
                If String.IsNullOrEmpty(filterField.FieldInternalName) Then
                    subRule = New SubRuleInfo(filterField.FieldName, String.Empty, control.OperatorValue.Text, ChrValue, filterField.FieldType, strAndOr)
                End If
            End If

            ' Null checks have no value part in either rule.
            If control.OperatorValue.Text = ResourceConstants.ListConditionIsNotNullOperatorText OrElse control.OperatorValue.Text = ResourceConstants.ListConditionIsNullOperatorText Then
                ChrRules = strAndOr + ResourceConstants.FieldSeparator +
                                  filterField.InternalName + ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text
                subruleRules = strAndOr + ResourceConstants.FieldSeparator +
                               filterField.ToString + ResourceConstants.OperatorSeparator +
                               control.OperatorValue.Text

            ElseIf control.OperatorValue.Text = ResourceConstants.ListConditionNotContainsOperatorText Then
                ' For Not Contains, the internal rule uses the like separator with the value
                ' followed by the wildcard.
                ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName +
                                  ResourceConstants.LikeOperatorSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue + ResourceConstants.WildcardSeparator)
                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                                  ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue)

            ElseIf control.OperatorValue.Text = ResourceConstants.ListConditionBeginsWithOperatorText Then
                ' For Begins With, the internal rule places the wildcard before the value.
                ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName +
                                  ResourceConstants.LikeOperatorSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ResourceConstants.WildcardSeparator + ChrValue)
                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                                  ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue)

            ElseIf control.OperatorValue.Text = ResourceConstants.ListConditionLikeOperatorText Then

                ' For Like, the internal rule puts the wildcard on both sides of the value.
                ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName +
                                  ResourceConstants.LikeOperatorSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ResourceConstants.WildcardSeparator +
                                                                              ChrValue + ResourceConstants.WildcardSeparator)

                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                               ResourceConstants.OperatorSeparator +
                               control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                               Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue)
            ElseIf control.OperatorValue.Text = ResourceConstants.ListConditionContainsOperatorText Then
                ' For Contains, the internal rule is a compound opened with NotFieldSeparator and
                ' wrapped by the left and right parenthesis separators. It pairs an equality test
                ' on the quoted value with a like test that has wildcards on both sides, joined by
                ' OrSperator.
                ChrRules = strAndOr + ResourceConstants.NotFieldSeparator +
                                  filterField.InternalName +
                                  ResourceConstants.LikeOperatorSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ResourceConstants.LeftParSeparator +
                                  ChrValue + ResourceConstants.ClosingQuoteSeparator) +
                                  ResourceConstants.ContainsOperatorText +
                                  filterField.InternalName +
                                  ResourceConstants.EqualsOperator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue) +
                                  ResourceConstants.OrSperator +
                                  filterField.InternalName +
                                  ResourceConstants.LikeOperatorSeparator +
                                  Pelvera.Windows.Application.Text.StringFormat.Quotes(ResourceConstants.WildcardSeparator + ChrValue + ResourceConstants.WildcardSeparator) +
                                  ResourceConstants.RightParSeparator

                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                               ResourceConstants.OperatorSeparator +
                               control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                               Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue)

            ElseIf filterField.FieldName = ResourceConstants.ListFieldDisplayName Then

                ' The operator checks above come first, so display-name rows reach this branch
                ' only with an operator other than the six handled there. The chosen list-type
                ' text is replaced in the internal rule by a fixed number, one per list-type
                ' string, while the display rule keeps the text so Load can restore the combo
                ' selection.
                If ChrValue = ResourceConstants.ListDisplayNameAttachmentString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(1200)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameCounterString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(201)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameCreatedString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(104)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameCreatedByString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(303)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameEmailSubjectString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(302)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameEmailToString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(105)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameFolderChildCountString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(120)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameFolderItemCountString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(130)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameFolderSubFolderCountString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(110)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameFromString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(204)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameGuidString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(108)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameInternalVersionString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(101)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameIsCurrentVersionString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(106)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLastItemDeletedDateString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(150)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLastItemModifiedDateString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(100)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLastItemUserModifiedString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(212)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLocationString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(-1)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameModerationStatusString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(1100)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameNoWorkflowString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(103)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsFirstNameString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(114)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsLastNameString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(116)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsLocationString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(207)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameParentGuidString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(200)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameParentUniqueString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(202)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameRatingCountString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(117)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameResourcesString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(109)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameScheduleStartDateString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(301)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameSegmentString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(102)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameServerUrlString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(107)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameThumbnailStyleString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(210)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameToString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(211)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameDocumentTitleString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(112)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameDownloadUrlString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(119)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLastItemRemovedUserString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                       control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(113)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameLastItemDeletedUserString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(111)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsTaxCatchAllString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(140)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsTaxCatchAllLables Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                  control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(118)

                ElseIf ChrValue = ResourceConstants.ListDisplayNameOwsContentTypeIDString Then
                    ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName + ResourceConstants.OperatorSeparator +
                                 control.OperatorValue.Text + ResourceConstants.QuoteSeparator + Pelvera.Windows.Application.Text.StringFormat.Quotes(115)
                End If
                ' The display rule keeps the list-type text itself, in the same shape as every
                ' other branch.
                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                                   ResourceConstants.OperatorSeparator +
                                   control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                                   Pelvera.Windows.Application.Text.StringFormat.Quotes(ChrValue)
            Else
                ' Every other field uses the operator's display text and the quoted value in both
                ' rules. The two rules differ only in using the internal name versus the FieldInfo
                ' text.
                ChrRules = strAndOr + ResourceConstants.FieldSeparator + filterField.InternalName +
                                   ResourceConstants.OperatorSeparator +
                                   control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                                   Pelvera.Windows.Application.Text.StringFormat.Quotes(
                                       ChrValue)
                subruleRules = strAndOr + ResourceConstants.FieldSeparator + filterField.ToString +
                                   ResourceConstants.OperatorSeparator +
                                   control.OperatorValue.Text + ResourceConstants.QuoteSeparator +
                                   Pelvera.Windows.Application.Text.StringFormat.Quotes(
                                       ChrValue)
            End If

            ' With a sub-rule the internal rule is empty; otherwise it holds ChrRules.
            If subRule IsNot Nothing Then
                filterRule = New RuleInfo(subruleRules, String.Empty)
            Else
                filterRule = New RuleInfo(subruleRules, ChrRules)
            End If

            ' SubRule is assigned in both cases and is Nothing when no sub-rule was built.
            filterRule.SubRule = subRule

            ' The stored entry copies the display and internal rules, and when a sub-rule exists
            ' its six fields are copied into a MetadataSubRules.
            Dim listMigrationRule As New MigrationRules(filterRule.DisplayRule, filterRule.InternalRule)

            If filterRule.SubRule IsNot Nothing Then
                listMigrationRule.SubRules = New MetadataSubRules(filterRule.SubRule.DisplayName,
                                                               filterRule.SubRule.InternalName,
                                                               filterRule.SubRule.RuleOperator,
                                                               filterRule.SubRule.Value,
                                                               filterRule.SubRule.Type,
                                                               filterRule.SubRule.Relation)


            End If
            ' Rules are appended in row order, matching the connector prefixes that
            ' OK_Button_Click assigned.
            _taskSettings.ListMetadataRules.Add(listMigrationRule)

        Catch ex As Exception
            ' A failure for one row is logged and that row adds no rule; OK_Button_Click still
            ' continues with the remaining rows.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceConstants.ErrorLogAreaName, ResourceConstants.ErrorLogCategoryAddFilter, ex.Message)
        End Try
    End Sub

#End Region

#Region "Get Data"

    ''' <summary>
    ''' The query generated using the conditions
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Query() As String
        Get
            ' Set only by OK_Button_Click. It stays empty until OK passes with at least one row,
            ' and Cancel leaves it as it was.
            Return _camlQuery
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Resets the panel to one blank row: controlList is emptied and every control in ControlPanel
    ''' is disposed before AddRow builds a fresh row.
    ''' </summary>
    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        Dim filterItem As New ListFilterInfo
        If controlList.Count > 0 Then
            Dim existingCount As Integer = New Integer
            existingCount = controlList.Count * 6

            filterItem.PropertyValue = ControlPanel.Controls.Item(existingCount)
            filterItem.OperatorValue = ControlPanel.Controls.Item(existingCount + 1)
            filterItem.ConstantValue = ControlPanel.Controls.Item(existingCount + 2)
            filterItem.ListType = ControlPanel.Controls.Item(existingCount + 3)
            controlList.Add(filterItem)
        Else
            If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) Then
                filterItem.PropertyValue = ControlPanel.Controls.Item(0)
                filterItem.OperatorValue = ControlPanel.Controls.Item(1)
                filterItem.ConstantValue = ControlPanel.Controls.Item(2)
                filterItem.ListType = ControlPanel.Controls.Item(3)
                filterItem.ConnectorValue = ControlPanel.Controls.Item(4)
                filterItem.UpdaterValue = ControlPanel.Controls.Item(5)

                controlList.Add(filterItem)
            End If
        End If
        ' The committed rows are dropped here, and their controls are disposed next.
        controlList.Clear()
        ' Disposing a child control also removes it from its parent's collection, so the loop
        ' walks from the last index down to keep the remaining indexes valid.
        For controlIndex As Integer = ControlPanel.Controls.Count - 1 To 0 Step -1
            ControlPanel.Controls(controlIndex).Dispose()
        Next
        ControlPanel.Controls.Clear()
        ' A fresh editable row replaces the fields, which until now pointed at disposed controls.
        AddRow()
    End Sub
End Class
End Namespace
