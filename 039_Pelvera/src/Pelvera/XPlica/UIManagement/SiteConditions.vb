' Builds a dialog where the user edits a list of site conditions, shown as rows of six controls,
' and turns them into saved migration rules and a CAML Where query. AddRow appends a blank pending
' row to ControlPanel. Each row's button either commits the pending row into controlList and opens
' a new one, or deletes a row that is already committed. The row fields always point at the
' newest, uncommitted row, while controlList keeps committed rows in panel order, so a row's panel
' position is its list position times six. On load, Load and GetFieldValue parse saved rules back
' into rows; on OK, AddFilterwith rewrites the rules and CreateCamlQuery with IndentCAML produce
' the text read through Query.
Imports System.Xml
Imports System.Text
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Xplica.Core
Imports Pelvera.XPlica.UIManagement.Dialogs
Namespace Pelvera.XPlica.UIManagement
''' <summary>
''' A form whose ControlPanel holds the condition rows; it reads its starting rules from the
''' TaskSettings given to the constructor and writes the edited rules back there.
''' </summary>
Public Class SiteConditions
    ''' <summary>
    ''' Number of committed rows. AddRow adds it to control names, and OnButtonClick raises it on
    ''' commit and lowers it on delete, so a committed row's Count equals its 1-based position.
    ''' </summary>
    Private counter As Integer = 0
    ''' <summary>
    ''' The six row fields always refer to the pending row, the one not yet in controlList. AddRow
    ''' replaces them, so earlier rows are reached only through controlList or ControlPanel.
    ''' </summary>
    Private cboProperty As ComboBox
    Private cboOperator As ComboBox
    Private txtSiteValue As TextBox
    Private btnUpdater As Button
    Private cboConnector As ComboBox
    Private cboListType As ComboBox
    ''' <summary>
    ''' Operator choices that every new row starts with; OnChanged may later add lblContains and
    ''' lblDoesNotContain to a row's own item list.
    ''' </summary>
    Private operatorList() As String = {lblEquals, lblNotEquals}
    Private connectorList() As String = {lblAnd, lblOr}
    ''' <summary>
    ''' Display names for the two FieldInfo items that AddRow puts in each property combo.
    ''' </summary>
    Private propertyList() As String = {lblItemURL, lblURLFieldName}
    ''' <summary>
    ''' Committed rows in the same order as their control blocks in ControlPanel. Deletion and OK
    ''' read controls by position, so the two orders must stay in step.
    ''' </summary>
    Private controlList As New List(Of SiteFilterInfo)
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Set only by an OK press that passes validation with at least one row, and read through Query
    ''' after the dialog closes.
    ''' </summary>
    Private _camlQuery As String = String.Empty
    Public Sub New(ByVal settings As TaskSettings)
        InitializeComponent()
        ' Load reads the saved rules from these settings, and OK_Button_Click clears and rewrites
        ' them.
        Me._taskSettings = settings
        lbDescription.Text = msgCondtionDescription
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            ' With saved rules, Load rebuilds one row per rule; otherwise one blank row is shown.
            ' Either way the panel always holds a pending row, which OK and Clear read by
            ' position.
            If _taskSettings.WebMetadataRules.Count > 0 Then
                Load(_taskSettings.WebMetadataRules)
            Else
                AddRow()
            End If
        Catch ex As Exception
            ' Failures are only logged; the base OnLoad still runs and the dialog opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(msgErrorComponent, msgErrCmpLoad, ex.Message)
        End Try
        MyBase.OnLoad(e)
    End Sub
    ''' <summary>
    ''' Get the Caml Query
    ''' </summary>
    Public ReadOnly Property Query() As String
        Get
            ' Stays empty until a valid OK press with at least one row has built a query.
            Return Me._camlQuery
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds rows from the saved rules by parsing each DisplayRule in the form written by
    ''' AddFilterwith: connector, open brace, field, close brace, operator and value. Each rule
    ''' fills the pending row. For every rule but the last, a simulated button click commits the row
    ''' and opens the next one, so the last rule stays pending for OK to pick up.
    ''' </summary>
    Private Sub Load(ByVal exportRules As List(Of MigrationRules))
        Try
            Dim i As Integer = 1
            For Each exportRule As MigrationRules In exportRules
                ' Only the first pass adds a row; every later row comes from the commit triggered
                ' at the end of the previous pass.
                If i = 1 Then
                    AddRow()
                End If
                Dim operatorRule As String = exportRule.DisplayRule
                Dim operatorName As String = String.Empty
                Dim fieldValue As String = String.Empty
                Dim operType As String = String.Empty
                Dim connector As String = String.Empty
                Dim pos As Integer = operatorRule.IndexOf(lblOpenBrace)
                Dim indexEnd As Integer = operatorRule.IndexOf(")")
                Dim charSplit() As Char = {"#"c, Chr(32), "'"c, "("c, ")"c}
                ' A row's connector is stored as the prefix of the following rule, because
                ' AddFilterwith puts the previous row's connector in front of each rule. So this
                ' row's connector is read from exportRules(i), the next rule. For example, with
                ' two rules the first row takes the text of rule two before its open brace, and
                ' the second row gets no connector.
                If i <> exportRules.Count Then
                    Dim pos2 As Integer = exportRules(i).DisplayRule.IndexOf(lblOpenBrace)
                    connector = exportRules(i).DisplayRule.Substring(0, pos2).Trim(charSplit)
                Else
                    connector = String.Empty
                End If
                ' The field name is the text between the open brace and the first ")".
                operatorName = operatorRule.Substring(pos + 1, indexEnd - (pos + 1)).Trim

                ' GetFieldValue returns the value and fills operType through its ByRef argument.
                fieldValue = CStr(GetFieldValue(operatorRule, operatorName, operType))
                ' Setting Text on a DropDownList combo selects the item with matching text, which
                ' also raises the selection handlers wired in AddRow.
                cboProperty.Text = operatorName
                cboConnector.Text = connector
                cboOperator.Text = operType
                ' Rows whose field is lblListType show their value in the list-type combo instead
                ' of the text box.
                If operatorName.Equals(lblListType) Then
                    txtSiteValue.Visible = False
                    cboListType.Visible = True
                    ' charSplit strips the #, space, quote and parenthesis characters around the
                    ' value in the display text.
                    cboListType.Text = fieldValue.Trim(charSplit)
                Else
                    cboListType.Visible = False
                    txtSiteValue.Visible = True
                    txtSiteValue.Text = fieldValue.Trim(charSplit)
                End If
                ' Every rule except the last is committed here. The commit also adds the next
                ' blank row, which the following pass fills in.
                If i <> exportRules.Count Then
                    btnUpdater.PerformClick()
                End If
                i += 1
            Next
        Catch ex As Exception
            ' An error stops loading; the rows built so far stay on the panel.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(msgErrorComponent, msgErrComponentCLick, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the six controls of a new pending row and points the row fields at them.
    ''' </summary>
    Private Sub AddRow()
        cboProperty = New ComboBox
        cboOperator = New ComboBox
        txtSiteValue = New TextBox
        btnUpdater = New Button
        cboConnector = New ComboBox
        cboListType = New ComboBox

        ' Name suffixes come from counter, the number of committed rows, so the very first row
        ' ends in 0.
        cboProperty.Name = lblTitleFieldName & counter
        cboOperator.Name = lblTitleOperator & counter
        cboConnector.Name = lblTitleConnector & counter
        txtSiteValue.Name = lblTitleValue & counter
        btnUpdater.Name = lblTitleAddUpdate & counter
        cboListType.Name = lblTitleCboSiteType & counter
        AddHandler cboProperty.SelectedIndexChanged, AddressOf OnSelectionChanged
        AddHandler cboOperator.SelectedIndexChanged, AddressOf OnChanged
        AddHandler btnUpdater.Click, AddressOf OnButtonClick

        cboProperty.Width = 150
        cboOperator.Width = 75
        cboConnector.Width = 75
        txtSiteValue.Width = 150
        btnUpdater.Width = 23
        cboListType.Width = 150

        cboListType.Visible = False

        cboConnector.DropDownStyle = ComboBoxStyle.DropDownList
        cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
        cboListType.DropDownStyle = ComboBoxStyle.DropDown
        cboProperty.DropDownStyle = ComboBoxStyle.DropDownList

        cboProperty.IntegralHeight = False
        cboProperty.MaxDropDownItems = 8

        cboProperty.FlatStyle = FlatStyle.Popup
        cboOperator.FlatStyle = FlatStyle.Popup
        cboConnector.FlatStyle = FlatStyle.Popup
        txtSiteValue.BorderStyle = BorderStyle.Fixed3D
        btnUpdater.FlatStyle = FlatStyle.Standard
        cboListType.FlatStyle = FlatStyle.Popup
        ' Both property entries are FieldInfo objects marked as user-defined fields; AddFilterwith
        ' casts SelectedItem back to FieldInfo.
        cboProperty.Items.Add(New FieldInfo(propertyList(0), lblTitleUserDefined, lblItemURL, "", FieldComeFrom.UserDefinedFields))
        cboProperty.Items.Add(New FieldInfo(propertyList(1), lblTitleUserDefined, lblURLFieldName, "", FieldComeFrom.UserDefinedFields))
        cboOperator.Items.AddRange(operatorList)
        cboConnector.Items.AddRange(connectorList)
        ' Image index 0 marks a pending row; OnButtonClick runs its checks only when the clicked
        ' button is in this state.
        btnUpdater.ImageList = ilButtonImages
        btnUpdater.ImageIndex = 0
        btnUpdater.UseVisualStyleBackColor = True
        ' The add order (property, operator, text value, list type, connector, button) fixes each
        ' control at offset 0 to 5 within its block of six. OnButtonClick removes the button and
        ' the five controls before it, and OK_Button_Click reads offsets from the start of a
        ' block, so this order must not change.
        ControlPanel.Controls.Add(cboProperty)
        ControlPanel.Controls.Add(cboOperator)
        ControlPanel.Controls.Add(txtSiteValue)
        ControlPanel.Controls.Add(cboListType)
        ControlPanel.Controls.Add(cboConnector)
        ControlPanel.Controls.Add(btnUpdater)

    End Sub
    ''' <summary>
    ''' Shows either the text box or the list-type combo for the row whose property combo changed,
    ''' and drops the contains operators when the field is lblItemURL.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        sender.GetType()
        Dim selectedControlCollection = From row As SiteFilterInfo In controlList _
                                             Where Equals(sender, row.OperatorValue) OrElse Equals(sender, row.PropertyValue) OrElse Equals(sender, row.ConnectorValue) OrElse Equals(sender, row.ConstantValue) _
                                             Select row
        If selectedControlCollection.Count > 0 Then
            If Equals(sender, selectedControlCollection.First.OperatorValue) Then
                selectedControlCollection.First.OperatorValue = DirectCast(sender, ComboBox)
            ElseIf Equals(sender, selectedControlCollection.First.ConnectorValue) Then
                selectedControlCollection.First.ConnectorValue = DirectCast(sender, ComboBox)
            ElseIf Equals(sender, selectedControlCollection.First.PropertyValue) Then
                selectedControlCollection.First.PropertyValue = DirectCast(sender, ComboBox)
            ElseIf Equals(sender, selectedControlCollection.First.ConstantValue) Then
                selectedControlCollection.First.ConstantValue = DirectCast(sender, TextBox)
            End If
        End If
        ' A match means the sender is a committed row's property combo; otherwise the change is
        ' applied to the pending row through the row fields.
        Dim conditionCollection = From rowItem As SiteFilterInfo In controlList _
                                  Where Equals(rowItem.PropertyValue, sender) _
                                  Select rowItem

        If conditionCollection.Count > 0 Then
            ' The copy holds references to the same controls, so the changes below act on the row
            ' itself.
            Dim filterInfo As New SiteFilterInfo
            filterInfo.PropertyValue = conditionCollection.First.PropertyValue
            filterInfo.OperatorValue = conditionCollection.First.OperatorValue
            filterInfo.ConstantValue = conditionCollection.First.ConstantValue
            filterInfo.SiteType = conditionCollection.First.SiteType
            filterInfo.ConnectorValue = conditionCollection.First.ConnectorValue
            filterInfo.UpdaterValue = conditionCollection.First.UpdaterValue

            If filterInfo.PropertyValue.Text.Equals(lblItemURL) Then
                filterInfo.ConstantValue.Visible = False
                filterInfo.SiteType.Visible = True
                ' Removing an item that is not in the list has no effect, so these calls do
                ' nothing when the operators are already gone.
                filterInfo.OperatorValue.Items.Remove(lblContains)
                filterInfo.OperatorValue.Items.Remove(lblDoesNotContain)
            Else
                filterInfo.ConstantValue.Visible = True
                filterInfo.SiteType.Visible = False
            End If
        Else
            If cboProperty.Text.Equals(lblItemURL) Then
                txtSiteValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(lblContains)
                cboOperator.Items.Remove(lblDoesNotContain)
            Else
                txtSiteValue.Visible = True
                cboListType.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs when an operator is chosen. Like OnSelectionChanged, it acts on the committed row that
    ''' owns the combo, or else on the pending row. For a committed row whose field is not
    ''' lblItemURL, it also restores lblContains and lblDoesNotContain, adding each only if absent
    ''' so repeated changes create no duplicates.
    ''' </summary>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim conditionCollection = From rowItem As SiteFilterInfo In controlList _
                                  Where Equals(rowItem.OperatorValue, sender) _
                                  Select rowItem
        If conditionCollection.Count > 0 Then
            Dim filterInfo As New SiteFilterInfo
            filterInfo.PropertyValue = conditionCollection.First.PropertyValue
            filterInfo.OperatorValue = conditionCollection.First.OperatorValue
            filterInfo.ConstantValue = conditionCollection.First.ConstantValue
            filterInfo.SiteType = conditionCollection.First.SiteType
            filterInfo.ConnectorValue = conditionCollection.First.ConnectorValue
            filterInfo.UpdaterValue = conditionCollection.First.UpdaterValue

            If filterInfo.PropertyValue.Text.Equals(lblItemURL) Then
                filterInfo.ConstantValue.Visible = False
                filterInfo.SiteType.Visible = True
                filterInfo.OperatorValue.Items.Remove(lblContains)
                filterInfo.OperatorValue.Items.Remove(lblDoesNotContain)
            Else
                filterInfo.ConstantValue.Visible = True
                filterInfo.SiteType.Visible = False
                If Not filterInfo.OperatorValue.Items.Contains(lblContains) Then
                    filterInfo.OperatorValue.Items.Add(lblContains)
                End If
                If Not filterInfo.OperatorValue.Items.Contains(lblDoesNotContain) Then
                    filterInfo.OperatorValue.Items.Add(lblDoesNotContain)
                End If
            End If
        Else
            If cboProperty.Text.Equals(lblItemURL) Then
                txtSiteValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(lblContains)
                cboOperator.Items.Remove(lblDoesNotContain)
            Else
                txtSiteValue.Visible = True
                cboListType.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' One handler serves every row's button: on the pending row it validates and commits, and on a
    ''' committed row it deletes that row.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim updaterButton As Button = DirectCast(sender, Button)
        Dim conditionCollection = From rowItem As SiteFilterInfo In controlList _
                                  Where Equals(rowItem.UpdaterValue, updaterButton) _
                                  Select rowItem
        Dim blnValid As Boolean = True
        ' All checks read the pending row fields. Each later check is skipped once one fails, so
        ' the user sees at most one warning per click.
        If updaterButton.ImageIndex = 0 Then
            If String.IsNullOrEmpty(cboProperty.Text) And cboProperty.SelectedItem Is Nothing Then
                MessageBox.Show(msgSelectRowItem, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                blnValid = False
            End If
            If cboOperator.SelectedItem Is Nothing And blnValid Then
                MessageBox.Show(msgOperatorEmpty, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                blnValid = False
            End If
            If txtSiteValue.Visible And txtSiteValue.Enabled Then
                If blnValid Then
                    ' A text value may be empty only when the property text equals lblEmptyOrEnd.
                    If String.IsNullOrEmpty(txtSiteValue.Text) And Not cboProperty.Text.Equals(lblEmptyOrEnd) Then
                        MessageBox.Show(msgSiteValue, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        blnValid = False
                    End If
                End If
            End If
            If cboListType.Visible Then
                If blnValid Then
                    If String.IsNullOrEmpty(cboListType.Text) Then
                        MessageBox.Show(msgSiteValue, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        blnValid = False
                    End If
                End If
            End If

            ' A committed row needs a connector, because the next row is joined to it with that
            ' connector in AddFilterwith and CreateCamlQuery.
            If cboConnector.SelectedItem Is Nothing And blnValid Then
                MessageBox.Show(msgConditionEmpty, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                blnValid = False
            End If
        End If
        If blnValid Then
            ' The button belongs to a committed row, so that row is deleted.
            If conditionCollection.Count > 0 Then
                counter -= 1
                ' Count is the row's 1-based position, used below to renumber the rows after it.
                Dim index As Integer = conditionCollection.First.Count
                Dim removedRow As SiteFilterInfo = conditionCollection.First
                controlList.Remove(conditionCollection.First)

                ' The button is the last control of its block. Removing at its index and then at
                ' each of the five lower indexes deletes the whole row, and because removal goes
                ' downward, earlier removals never shift the positions still to be removed.
                Dim currentIndex = ControlPanel.Controls.IndexOf(updaterButton)
                ControlPanel.Controls.RemoveAt(currentIndex)
                ControlPanel.Controls.RemoveAt(currentIndex - 1)
                ControlPanel.Controls.RemoveAt(currentIndex - 2)
                ControlPanel.Controls.RemoveAt(currentIndex - 3)
                ControlPanel.Controls.RemoveAt(currentIndex - 4)
                ControlPanel.Controls.RemoveAt(currentIndex - 5)
                ' Controls taken off the panel are disposed so their window resources are
                ' released.
                removedRow.PropertyValue.Dispose()
                removedRow.OperatorValue.Dispose()
                removedRow.ConstantValue.Dispose()
                removedRow.SiteType.Dispose()
                removedRow.ConnectorValue.Dispose()
                removedRow.UpdaterValue.Dispose()

                'For next items ComboBox properties name need to renamed
                For j As Integer = index - 1 To controlList.Count - 1
                    ' Rows after the deleted one move up by one position. For example, deleting
                    ' row 2 of 3 gives index 2, so the old row 3, now at list index 1, gets Count
                    ' 2 and names ending in 2.
                    controlList(j).Count = j + 1
                    controlList(j).PropertyValue.Name = lblTitleFieldName & j + 1
                    controlList(j).ConnectorValue.Name = lblTitleConnector & j + 1
                    controlList(j).OperatorValue.Name = lblTitleOperator & j + 1
                    controlList(j).ConstantValue.Name = lblTitleConstant & j + 1
                    controlList(j).UpdaterValue.Name = lblTitleAddUpdate & j + 1
                    controlList(j).SiteType.Name = lblTitleCboSiteType & j + 1
                Next
            Else
                ' Commit: the pending row is recoloured grey and navy, joins controlList, and a
                ' new blank row follows.
                counter += 1
                ' The new image marks the button as belonging to a committed row, so later clicks
                ' on it delete the row.
                btnUpdater.Image = ilButtonImages.Images(1)

                cboProperty.BackColor = SystemColors.Control
                cboOperator.BackColor = SystemColors.Control
                cboConnector.BackColor = SystemColors.Control
                txtSiteValue.BackColor = SystemColors.Control
                cboListType.BackColor = SystemColors.Control

                cboProperty.ForeColor = System.Drawing.Color.Navy
                cboOperator.ForeColor = System.Drawing.Color.Navy
                cboConnector.ForeColor = System.Drawing.Color.Navy
                txtSiteValue.ForeColor = System.Drawing.Color.Navy
                cboListType.ForeColor = System.Drawing.Color.Navy

                Dim siteRuleInfo As New SiteFilterInfo
                siteRuleInfo.PropertyValue = cboProperty
                siteRuleInfo.OperatorValue = cboOperator
                siteRuleInfo.ConnectorValue = cboConnector
                siteRuleInfo.ConstantValue = txtSiteValue
                siteRuleInfo.UpdaterValue = btnUpdater
                siteRuleInfo.SiteType = cboListType
                ' After the increment, counter equals the new row's 1-based position.
                siteRuleInfo.Count = counter
                controlList.Add(siteRuleInfo)
                ShowCondition()
            End If
        End If

    End Sub
    Private Sub ShowCondition()
        AddRow()
    End Sub
    ''' <summary>
    ''' Rebuilds all rules from the dialog. Both flags are set on an OK press that passes the
    ''' checks.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Dim blnValid As Boolean = True
        ' Validation and rebuilding happen only if the pending row has a property or committed
        ' rows exist; otherwise the saved rules are simply cleared.
        If (Not String.IsNullOrEmpty(cboProperty.Text)) Or controlList.Count > 0 Then
            Dim tgtRuleInfo As New SiteFilterInfo
            ' Only the pending row is checked, and it needs no connector because it is the last
            ' row and no row follows it.
            If Not String.IsNullOrEmpty(cboProperty.Text) Then
                If cboOperator.SelectedItem Is Nothing And blnValid Then
                    MessageBox.Show(msgOperatorEmpty, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    blnValid = False
                End If
                If txtSiteValue.Visible And txtSiteValue.Enabled Then
                    If blnValid Then
                        If String.IsNullOrEmpty(txtSiteValue.Text) And Not cboProperty.Text.Equals(lblEmptyOrEnd) Then
                            MessageBox.Show(msgSiteValue, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            blnValid = False
                        End If
                    End If
                End If
                If cboListType.Visible Then
                    If blnValid Then
                        If String.IsNullOrEmpty(cboListType.Text) Then
                            MessageBox.Show(msgSiteValue, msgRuleLoadErr, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            blnValid = False
                        End If
                    End If
                End If
            End If
            If blnValid Then
                ' The saved rules are cleared only after validation, so a failed check leaves them
                ' as they were.
                _taskSettings.WebMetadataRules.Clear()
                _taskSettings.WebRuleSettings.ApplyMigrationCondition = True
                _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied = True
                If controlList.Count > 0 Then
                    ' Committed rows fill panel positions 0 to count*6-1, so the pending row
                    ' starts at count*6. For example, two committed rows put it at positions 12 to
                    ' 17.
                    Dim endIndex As Integer = controlList.Count * 6
                    ' The pending row joins controlList only if its property has text; the dialog
                    ' closes right after, so it is not seen again as pending.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(endIndex).Text) Then
                        tgtRuleInfo.PropertyValue = ControlPanel.Controls(endIndex)
                        tgtRuleInfo.OperatorValue = ControlPanel.Controls(endIndex + 1)
                        tgtRuleInfo.ConstantValue = ControlPanel.Controls(endIndex + 2)
                        tgtRuleInfo.SiteType = ControlPanel.Controls(endIndex + 3)
                        tgtRuleInfo.ConnectorValue = ControlPanel.Controls(endIndex + 4)
                        tgtRuleInfo.UpdaterValue = ControlPanel.Controls(endIndex + 5)
                        Me.controlList.Add(tgtRuleInfo)
                    End If
                Else
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                        tgtRuleInfo.PropertyValue = ControlPanel.Controls(0)
                        tgtRuleInfo.OperatorValue = ControlPanel.Controls(1)
                        tgtRuleInfo.ConstantValue = ControlPanel.Controls(2)
                        tgtRuleInfo.SiteType = ControlPanel.Controls(3)
                        tgtRuleInfo.ConnectorValue = ControlPanel.Controls(4)
                        tgtRuleInfo.UpdaterValue = ControlPanel.Controls(5)
                        Me.controlList.Add(tgtRuleInfo)
                    End If
                End If
                ' Num is the list position of the current row, used to fetch the connector of the
                ' row before it.
                Dim Num As Integer = 0
                ' Each row becomes a rule prefixed with the previous row's connector; the first
                ' row, or a lone row, gets an empty connector.
                For Each conditionItem As SiteFilterInfo In controlList
                    If controlList.Count = 1 Then
                        AddFilterwith(String.Empty, conditionItem)
                    ElseIf controlList.Count > 1 Then
                        Dim connector As String = String.Empty
                        If Num > 0 Then
                            connector = controlList.Item(Num - 1).ConnectorValue.Text
                        End If
                        Num += 1
                        AddFilterwith(connector, conditionItem)
                    End If
                Next
                If controlList.Count > 0 Then
                    ' The query is built from the same rows, now including the pending one.
                    _camlQuery = CreateCamlQuery(controlList)
                Else
                    _camlQuery = String.Empty
                End If
            End If
        Else
            ' With no property and no rows, the saved rules are cleared, so OK on an empty dialog
            ' removes every condition; _camlQuery keeps its earlier value.
            _taskSettings.WebMetadataRules.Clear()
            _taskSettings.WebRuleSettings.ApplyMigrationCondition = True
            _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied = True
        End If
        ' A failed check keeps the dialog open with its rows unchanged.
        If blnValid Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Resets the dialog to a single blank row. The saved settings stay as they are until OK is
    ''' pressed.
    ''' </summary>
    Private Sub btClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClear.Click
        Dim tgtRuleInfo As New SiteFilterInfo
        If controlList.Count > 0 Then
            Dim endIndex As Integer = controlList.Count * 6
            tgtRuleInfo.PropertyValue = ControlPanel.Controls(endIndex)
            tgtRuleInfo.OperatorValue = ControlPanel.Controls(endIndex + 1)
            tgtRuleInfo.ConstantValue = ControlPanel.Controls(endIndex + 2)
            tgtRuleInfo.SiteType = ControlPanel.Controls(endIndex + 3)

            Me.controlList.Add(tgtRuleInfo)
        Else
            If Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                tgtRuleInfo.PropertyValue = ControlPanel.Controls(0)
                tgtRuleInfo.OperatorValue = ControlPanel.Controls(1)
                tgtRuleInfo.ConstantValue = ControlPanel.Controls(2)
                tgtRuleInfo.SiteType = ControlPanel.Controls(3)
                tgtRuleInfo.ConnectorValue = ControlPanel.Controls(4)
                tgtRuleInfo.UpdaterValue = ControlPanel.Controls(5)
                Me.controlList.Add(tgtRuleInfo)
            End If
        End If
        controlList.Clear()
        ' Resetting counter makes the new row's names end in 0 again.
        counter = 0
        ' Controls are copied out before Clear and disposed afterwards, so disposing them never
        ' changes the collection while it is being walked.
        Dim oldControls(ControlPanel.Controls.Count - 1) As Control
        ControlPanel.Controls.CopyTo(oldControls, 0)
        ControlPanel.Controls.Clear()
        For Each oldControl As Control In oldControls
            oldControl.Dispose()
        Next
        AddRow()
    End Sub
    ''' <summary>
    ''' Turns one row into a MigrationRules entry in WebMetadataRules. displayRule uses the field's
    ''' ToString and is the text Load parses back. fullRule uses InternalName and writes the
    ''' operator in internal form. strAndOr goes in front of both.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal filterRow As SiteFilterInfo)
        Dim displayRule As String
        Dim fullRule As String
        Try
            Dim selectedField As FieldInfo = DirectCast(filterRow.PropertyValue.SelectedItem, FieldInfo)
            Dim strConstant As String = Nothing
            ' The value comes from whichever value control is visible; if neither is visible,
            ' strConstant stays Nothing.
            If filterRow.ConstantValue.Visible Then
                strConstant = filterRow.ConstantValue.Text
            ElseIf filterRow.SiteType.Visible Then
                strConstant = filterRow.SiteType.Text
            End If
            Dim subRule As SubRuleInfo = Nothing
            ' A sub-rule is built only for a user-defined field with no internal name. In that
            ' case the rule's internal text is left empty and the details go into SubRules
            ' instead.
            If selectedField.FieldFrom = FieldComeFrom.UserDefinedFields Then
                subRule = Nothing
                If String.IsNullOrEmpty(selectedField.FieldInternalName) Then
                    subRule = New SubRuleInfo(selectedField.FieldName, "", filterRow.OperatorValue.Text, strConstant, selectedField.FieldType, strAndOr)
                End If
            End If
            ' Empty and not-empty operators carry no value.
            If filterRow.OperatorValue.Text = lblEmptyOrEnd OrElse filterRow.OperatorValue.Text = lblNotEmptyOrEnd Then
                fullRule = strAndOr & lblOpenBrace & selectedField.InternalName() & lblCloseBrace & filterRow.OperatorValue.Text
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text
            ElseIf filterRow.OperatorValue.Text = lblContains Then
                ' Contains, begins-with and contains-text become an equality compare with
                ' lblWildcard. The wildcard is appended to the value for contains, put before it
                ' for begins-with, and placed on both sides for contains-text.
                fullRule = strAndOr & lblOpenBrace & selectedField.InternalName() & lblEqualsCompare & StringFormat.Quotes(strConstant & lblWildcard)
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
            ElseIf filterRow.OperatorValue.Text = lblBeginsWith Then
                fullRule = strAndOr & lblOpenBrace & selectedField.InternalName() & lblEqualsCompare & StringFormat.Quotes(lblWildcard & strConstant)
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
            ElseIf filterRow.OperatorValue.Text = lblContainsText Then
                fullRule = strAndOr & lblOpenBrace & selectedField.InternalName() & lblEqualsCompare & StringFormat.Quotes(lblWildcard & strConstant & lblWildcard)
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
            ElseIf filterRow.OperatorValue.Text = lblDoesNotContain Then
                ' Does-not-contain becomes a compound expression joining several compares of the
                ' same field with lblNot, lblRuleOr, lblRuleAnd and lblRuleEnd.
                fullRule = strAndOr & lblNot & selectedField.InternalName() & lblEqualsCompare & StringFormat.Quotes(lblStartString & strConstant & lblEndString) & lblRuleOr & selectedField.InternalName() & lblRuleEquals & StringFormat.Quotes(strConstant) & lblRuleAnd & selectedField.InternalName() & lblEqualsCompare & StringFormat.Quotes(lblWildcard & strConstant & lblWildcard) & lblRuleEnd
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
            Else
                ' Any other operator is written as its label followed by the quoted value.
                fullRule = strAndOr & lblOpenBrace & selectedField.InternalName() & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
                displayRule = strAndOr & lblOpenBrace & selectedField.ToString & lblCloseBrace & filterRow.OperatorValue.Text & lblSpace & StringFormat.Quotes(strConstant)
            End If
            Dim rule As RuleInfo
            If (subRule IsNot Nothing) Then
                rule = New RuleInfo(displayRule, "")
            Else
                rule = New RuleInfo(displayRule, fullRule)
            End If
            rule.SubRule = subRule
            Dim ruleCollection As New MigrationRules(rule.DisplayRule, rule.InternalRule)

            If Not rule.SubRule Is Nothing Then
                ruleCollection.SubRules = New MetadataSubRules(rule.SubRule.DisplayName, _
                                            rule.SubRule.InternalName, rule.SubRule.RuleOperator, _
                                            rule.SubRule.Value, rule.SubRule.Type, rule.SubRule.Relation)
            End If
            ' Rules are appended in row order, so the caller must clear WebMetadataRules first, as
            ' OK_Button_Click does.
            _taskSettings.WebMetadataRules.Add(ruleCollection)
        Catch ex As Exception
            ' A failure, such as a property combo with no selected FieldInfo, is logged and this
            ' row adds no rule.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(msgErrRuleTree, msgErrLoadRules, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a Where document. Each row becomes an element named by GetOperator, holding an Eq
    ''' element whose Name attribute is the property text and, except for empty or not-empty, a
    ''' Value element with the visible value. Several rows are folded from the left under elements
    ''' named by the preceding row's connector: rows A, B, C with connector c1 on A and c2 on B give
    ''' c2(c1(A, B), C).
    ''' </summary>
    Public Function CreateCamlQuery(ByVal rules As List(Of SiteFilterInfo)) As String

        Dim camlQuery As New XmlDocument
        Dim orGroup, root As XmlElement
        Dim conditionNode As XmlElement = Nothing
        Dim andGroup, andFilter As XmlElement

        Try

            root = camlQuery.CreateElement("Where")
            ' A single row goes directly under Where with no connector element.
            If rules.Count = 1 Then
                andGroup = camlQuery.CreateElement("Eq")
                andFilter = camlQuery.CreateElement("Value")
                andGroup.SetAttribute("Name", rules(0).PropertyValue.Text)
                If rules(0).ConstantValue.Visible Then
                    andFilter.InnerText = rules(0).ConstantValue.Text
                ElseIf rules(0).SiteType.Visible Then
                    andFilter.InnerText = rules(0).SiteType.Text
                End If
                orGroup = camlQuery.CreateElement(CStr(GetOperator(rules(0).OperatorValue.Text)))
                orGroup.AppendChild(andGroup)
                ' Empty and not-empty tests get no Value element.
                If Not (rules(0).OperatorValue.Text.Equals(lblEmptyOrEnd) Or rules(0).OperatorValue.Text.Equals(lblNotEmptyOrEnd)) Then
                    orGroup.AppendChild(andFilter)
                End If
                root.AppendChild(orGroup)
            ElseIf rules.Count > 0 Then
                For i As Integer = 0 To rules.Count - 1
                    andGroup = camlQuery.CreateElement("Eq")
                    andFilter = camlQuery.CreateElement("Value")
                    andGroup.SetAttribute("Name", rules(i).PropertyValue.Text)
                    If rules(i).ConstantValue.Visible Then
                        andFilter.InnerText = rules(i).ConstantValue.Text
                    ElseIf rules(i).SiteType.Visible Then
                        andFilter.InnerText = rules(i).SiteType.Text
                    End If
                    orGroup = camlQuery.CreateElement(CStr(GetOperator(rules(i).OperatorValue.Text)))
                    orGroup.AppendChild(andGroup)
                    If Not (rules(i).OperatorValue.Text.Equals(lblEmptyOrEnd) Or rules(i).OperatorValue.Text.Equals(lblNotEmptyOrEnd)) Then
                        orGroup.AppendChild(andFilter)
                    End If
                    ' The first condition starts the chain; each later one is wrapped together
                    ' with the chain built so far.
                    If i = 0 Then
                        conditionNode = orGroup
                    ElseIf i = 1 Then
                        ' The connector text becomes an element name, so it must be a valid XML
                        ' name or CreateElement throws and the catch below runs.
                        Dim firstXmlnode As XmlElement = camlQuery.CreateElement(rules.Item(i - 1).ConnectorValue.Text)
                        firstXmlnode.AppendChild(conditionNode)
                        firstXmlnode.AppendChild(orGroup)
                        conditionNode = firstXmlnode
                    Else
                        Dim secondXmlnode As XmlElement = camlQuery.CreateElement(rules.Item(i - 1).ConnectorValue.Text)
                        secondXmlnode.AppendChild(conditionNode)
                        secondXmlnode.AppendChild(orGroup)
                        conditionNode = secondXmlnode
                    End If
                Next
                root.AppendChild(conditionNode)
            End If
            camlQuery.AppendChild(root)
        Catch ex As Exception
            ' On error the document built so far is still formatted and returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(msgErrRuleTree, msgErrCamlQuery, ex.Message)
        End Try
        Return IndentCAML(camlQuery)

    End Function
    ''' <summary>
    ''' Maps an operator's display label to the element name used in the query. A label without a
    ''' case is returned unchanged, and lblDoesNotContain also maps to itself.
    ''' </summary>
    Private Function GetOperator(ByVal displayName As String) As Object
        Dim operatorName As String = String.Empty
        Try
            Select Case displayName
                Case lblEquals
                    operatorName = lblOprEquals
                Case lblNotEquals
                    operatorName = lblNotEqualTo
                Case lblGreaterThan
                    operatorName = lblOprGreaterThan
                Case lblGreaterThanOrEquals
                    operatorName = lblOprGreaterThanOrEquals
                Case lblLessThan
                    operatorName = lblOprLessThan
                Case lblLessThanOrEquals
                    operatorName = lblOprLessThanOrEquals
                Case lblBeginsWith
                    operatorName = lblOprBeginsWith
                Case lblContains
                    operatorName = lblConOr
                Case lblDoesNotContain
                    operatorName = lblDoesNotContain
                Case lblEmptyOrEnd
                    operatorName = lblIsNull
                Case lblNotEmptyOrEnd
                    operatorName = lblIsNotNull
                Case Else
                    operatorName = displayName
            End Select
        Catch ex As Exception

        End Try
        Return operatorName

    End Function

    ''' <summary>
    ''' Writes the document as indented XML, three spaces per level with single-quoted attributes,
    ''' into a memory stream using UTF-16, then reads it back as a string. A Nothing document gives
    ''' Nothing.
    ''' </summary>
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String
        Dim xmlText As String = Nothing
        If Not queryDocument Is Nothing Then
            Dim reader As StreamReader = Nothing
            Dim memStream As New MemoryStream()
            Dim textWriter As New XmlTextWriter(memStream, Encoding.Unicode)
            Try
                textWriter.Formatting = Formatting.Indented
                textWriter.QuoteChar = "'"c
                textWriter.Indentation = 3
                ' WriteContentTo writes the document's child nodes, here the Where element.
                queryDocument.WriteContentTo(textWriter)
                textWriter.Flush()
                memStream.Flush()
                ' Both the flush and the rewind are needed: without them the reader finds no bytes
                ' to read.
                memStream.Position = 0
                reader = New StreamReader(memStream)
                xmlText = reader.ReadToEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(msgErrRuleTree, msgErrIndentedQry, ex.Message)
            Finally
                textWriter.Close()
                memStream.Close()
                reader.Close()
            End Try
        End If
        Return xmlText
    End Function
    ''' <summary>
    ''' Splits the text after the first ")" of a display rule into operator and value. The operator
    ''' goes out through operatorName and the value is returned. On an exception the value is empty
    ''' and operatorName keeps whatever it held at that point.
    ''' </summary>
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String) As Object
        Dim fieldValue As String = String.Empty
        Try
            Dim pos As Integer = operatorRule.IndexOf(")")
            Dim charSplit() As Char = {"#"c, Chr(32), "'"c, "("c, ")"c}
            operatorRule = operatorRule.Substring(pos + 1).Trim

            ' Empty and not-empty are matched ignoring case and carry no value.
            If String.Equals(operatorRule, lblEmptyOrEnd, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(operatorRule, lblNotEmptyOrEnd, StringComparison.InvariantCultureIgnoreCase) Then
                operatorName = operatorRule
            ElseIf operatorRule.Contains(lblContains) Then
                operatorName = lblContains
                Dim startLength As Integer = operatorName.Length
                fieldValue = operatorRule.Substring(startLength).Trim(charSplit)
            Else
                ' Otherwise the operator runs up to the first space, and the rest from that space
                ' on is the value with trailing marks trimmed. For a remainder like op 'abc' this
                ' returns " 'abc", and Load's Trim then gives abc. A remainder with no space makes
                ' Substring throw, which the catch handles.
                Dim conditionString As Integer = operatorRule.IndexOf(lblSpace)
                operatorName = operatorRule.Substring(0, conditionString)
                Dim conditionValue As Integer = operatorRule.Length - conditionString
                fieldValue = operatorRule.Substring(conditionString, conditionValue).TrimEnd(charSplit)
            End If
        Catch ex As Exception

        End Try
        Return fieldValue
    End Function
End Class
End Namespace
