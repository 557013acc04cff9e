' Lets the user compose filter conditions, one row of six controls per condition, and turns them
' into saved migration rules and an XML query string. AddRow builds each row into ControlPanel in
' a fixed order. A row is recorded in controlList once its row button commits it, while the
' module-level control fields always point at the newest row, which is still being edited. On
' load, saved rules are parsed back from their display strings into rows, and the row button is
' clicked in code to commit each one. On OK the edit row is validated and appended, every row goes
' through AddFilterwith to rebuild the settings' rule list, and CreateCamlQuery produces the text
' exposed by Query. All the index arithmetic over ControlPanel.Controls assumes every row adds
' exactly six controls in AddRow's order.
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Text

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' The caller passes a RulePair to the constructor, shows the dialog and, after an OK result, reads
''' Query. By then the rule list inside that RulePair has been rebuilt from the rows on screen.
''' </summary>
Public Class ListFilterConditionDialog
    ''' <summary>
    ''' Number of rows committed through the row button. It rises on commit and falls on delete,
    ''' supplies the name suffix for the next row's controls and becomes the Count stored on a newly
    ''' committed row.
    ''' </summary>
    Dim counter As Integer = 0
    ''' <summary>
    ''' These six fields always refer to the controls of the most recently added row, the one still
    ''' being edited. AddRow replaces them, so earlier rows are reached only through controlList or
    ''' by their position in ControlPanel.
    ''' </summary>
    Dim cboProperty As ComboBox
    Dim cboOperator As ComboBox
    Dim txtValue As TextBox
    Dim btnUpdater As Button
    Dim cboConnector As ComboBox
    Dim cboListType As ComboBox
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '       The dropdown list values of property, operator and connector
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private operatorList() As String = {Constants.equalsString, Constants.doesnotequalsString, Constants.containsString, Constants.startswithString}
    ''' <summary>
    ''' Connector texts are later used directly as XML element names in CreateCamlQuery, so each
    ''' must be a valid element name.
    ''' </summary>
    Private connectorList() As String = {Constants.andString, Constants.orString}
    Private propertyList() As String = {Constants.listTypeLabel, Constants.contentTypeLabel}


    ''' <summary>
    ''' Committed rows in on-screen order. Each entry holds references to the live controls rather
    ''' than copies of their values, so reading a row later reads whatever its controls show at that
    ''' moment.
    ''' </summary>
    Private controlList As New List(Of ListFilterInfo)
    ''' <summary>
    ''' Settings object given to the constructor. An accepted OK clears and refills its
    ''' ListMetadataRules and sets both ListRuleSettings flags; Cancel leaves it untouched.
    ''' </summary>
    Private _taskSettings As RulePair
    ''' <summary>
    ''' Query text built on an accepted OK. It stays empty until then and is left as it was when OK
    ''' is pressed with no rows at all.
    ''' </summary>
    Private _camlQuery As String = String.Empty

    ''' <summary>
    ''' InitializeComponent must run first so that lbDescription exists before its text is set. No
    ''' condition rows are built here; OnLoad does that once the settings are known.
    ''' </summary>
    Public Sub New(ByVal settings As RulePair)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        '       Sets the instance of "RulePair" object
        _taskSettings = settings
        '       Set the dialog description
        lbDescription.Text = Constants.listFilterConditionDescription
    End Sub


#Region "Button Click"
    '       On OK button click
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Set to false by the first failed check. Later checks test it and skip themselves, so at
        ' most one message box appears and the dialog stays open for correction.
        Dim flgValidate = True
        Dim controlInfo As ListFilterInfo
        ' The full path runs when the edit row has a property chosen or earlier rows were
        ' committed. With neither, the Else branch only clears the stored rules and sets the
        ' flags.
        If Not String.IsNullOrEmpty(cboProperty.Text) Or controlList.Count > 0 Then
            ' Will hold the edit row's controls; they are appended to controlList only after
            ' validation passes.
            controlInfo = New ListFilterInfo()
            '   Check Null Validation
            If Not String.IsNullOrEmpty(cboProperty.Text) Then
                ' The edit row is validated only when its property has text, so an untouched
                ' trailing row after committed rows does not block OK.
                If cboOperator.SelectedItem Is Nothing And flgValidate Then
                    MessageBox.Show(Constants.enterListFilterOperator, Constants.listFilterCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    flgValidate = False
                End If

                ' Only the value control currently shown is checked: the text box for ordinary
                ' properties, or the list-type combo when the list-type property is chosen.
                If txtValue.Visible And txtValue.Enabled Then
                    If flgValidate Then
                        If String.IsNullOrEmpty(txtValue.Text) And Not cboProperty.Text.Equals(Constants.isnullstring) Then
                            MessageBox.Show(Constants.enterListFilterValue, Constants.listFilterCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            flgValidate = False
                        End If
                    End If
                End If

                ' Same rule for list-type rows: a list type must be picked from the combo.
                If cboListType.Visible Then
                    If flgValidate Then
                        If String.IsNullOrEmpty(cboListType.Text) Then
                            MessageBox.Show(Constants.enterListFilterValue, Constants.listFilterCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            flgValidate = False
                        End If
                    End If
                End If
            End If

            If flgValidate Then
                ' Rules are rebuilt from the rows on every accepted OK, so nothing from an earlier
                ' save is kept.
                _taskSettings.ListMetadataRules.Clear()
                ' Both flags are set on every accepted OK, however many rules end up stored.
                _taskSettings.ListRuleSettings.ApplyMigrationCondition = True
                _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied = True
                ' Locates the edit row in the panel. With n committed rows it starts at index n*6;
                ' for example, two committed rows place it at indices 12 to 17, offsets 0 to 5
                ' following AddRow's add order.
                If controlList.Count > 0 Then
                    Dim totalnumberofControls = (controlList.Count * 6)
                    ' Appended only when its property combo has text, so an empty trailing row
                    ' produces no rule.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(totalnumberofControls).Text) Then
                        controlInfo.PropertyValue = CType(ControlPanel.Controls.Item(totalnumberofControls), ComboBox)
                        controlInfo.OperatorValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 1), ComboBox)
                        controlInfo.ConstantValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 2), TextBox)
                        controlInfo.ListType = CType(ControlPanel.Controls.Item(totalnumberofControls + 3), ComboBox)
                        controlInfo.ConnectorValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 4), ComboBox)
                        controlInfo.UpdaterValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 5), Button)
                        controlList.Add(controlInfo)
                    End If
                Else
                    ' With no committed rows, the edit row is simply the first six controls.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) Then
                        controlInfo.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                        controlInfo.OperatorValue = CType(ControlPanel.Controls.Item(1), ComboBox)
                        controlInfo.ConstantValue = CType(ControlPanel.Controls.Item(2), TextBox)
                        controlInfo.ListType = CType(ControlPanel.Controls.Item(3), ComboBox)
                        controlInfo.ConnectorValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                        controlInfo.UpdaterValue = CType(ControlPanel.Controls.Item(5), Button)
                        controlList.Add(controlInfo)
                    End If
                End If

                ' Each rule is prefixed with the connector chosen on the row before it, since a
                ' row's connector joins it to the row that follows.
                Dim countNumber = 0
                For Each item As ListFilterInfo In controlList
                    ' A lone row gets no connector prefix.
                    If controlList.Count = 1 Then
                        AddFilterwith(String.Empty, item)
                    ElseIf controlList.Count > 1 Then
                        Dim connectorValue = String.Empty
                        ' For example, rows A (And), B (Or) and C give A an empty prefix, B the
                        ' prefix And and C the prefix Or. C's own connector is never read. Load
                        ' depends on this layout when it reads each row's connector from the start
                        ' of the next rule.
                        If countNumber > 0 Then
                            connectorValue = controlList.Item(countNumber - 1).ConnectorValue.Text
                        End If
                        countNumber = countNumber + 1
                        AddFilterwith(connectorValue, item)
                    End If
                Next

                ' The query text is rebuilt from the same rows that produced the rules, and is
                ' reset to empty when there are none.
                If controlList.Count > 0 Then
                    _camlQuery = CreateCamlQuery(controlList)
                Else
                    _camlQuery = String.Empty
                End If
            End If

        Else
            ' Nothing to save: stored rules are cleared and the flags set, while Query keeps
            ' whatever value it had.
            _taskSettings.ListMetadataRules.Clear()
            _taskSettings.ListRuleSettings.ApplyMigrationCondition = True
            _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied = True
        End If
        ' The dialog closes only when every check passed; otherwise it stays open with the warning
        ' already shown.
        If flgValidate Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub


    '       On cancel button click
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves the settings object and Query exactly as they were.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub
#End Region

    '       Load the dialog data
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Saved rules are rebuilt into rows only for a basic filter that has rules; otherwise the
        ' dialog opens with one empty row. A failure is logged, and the dialog still opens with
        ' whatever rows were built.
        Try
            If _taskSettings.ListMetadataRules.Count > 0 AndAlso _taskSettings.IsBasicFilter Then
                Load(_taskSettings.ListMetadataRules)
            Else
                AddRow()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.EntityName, Constants.onLoadFilterMethodName, ex.Message)
        End Try
        ' The base OnLoad runs after the rows exist, whether or not loading failed, so Load event
        ' subscribers see a populated panel.
        MyBase.OnLoad(e)
        Return
    End Sub

    '       Load the filter settings from the list depends on settings existing/any 
    '       new Migration
    Private Sub Load(ByVal exportRules As List(Of XPlica.Exporting.Model.MigrationRules))
        ' An exception from a malformed display string ends the loop. Rows built so far remain on
        ' screen and the error is logged.
        Try
            If _taskSettings.IsBasicFilter Then
                Dim i As Integer = 1
                For Each item As XPlica.Exporting.Model.MigrationRules In exportRules
                    ' Only the first rule creates a row directly. Every later row comes from the
                    ' row-button click at the end of the previous iteration.
                    If i = 1 Then
                        AddRow()
                    End If
                    Dim displayName As String = item.DisplayRule
                    Dim strproperty As String = String.Empty
                    Dim strproperty1 As String = String.Empty
                    Dim strproperty2 As String = String.Empty
                    Dim andor As String = String.Empty

                    ' The property name sits between the field-name opening marker and the
                    ' field-name closing marker of the display string.
                    Dim val As Integer = displayName.IndexOf(Constants.fieldnameClause)
                    Dim val1 As Integer = displayName.IndexOf(Constants.fieldNameClose)
                    ' Characters stripped from connector and value text: hash, space, apostrophe
                    ' and both parentheses.
                    Dim filterChar() As Char = {"#"c, " "c, "'"c, "("c, ")"c}

                    ' A row's connector is not stored in its own rule but at the start of the next
                    ' one, because AddFilterwith prefixes each rule with the previous row's
                    ' connector. So with three rules, row 1 takes its connector from rule 2, row 2
                    ' from rule 3, and row 3 gets none.
                    If i <> exportRules.Count Then
                        Dim nextDisplayName As String = exportRules.Item(i).DisplayRule

                        Dim nextVal As Integer = nextDisplayName.IndexOf(Constants.fieldnameClause)
                        ' Everything before the next rule's field-name marker is the connector,
                        ' trimmed of the filter characters.
                        andor = exportRules.Item(i).DisplayRule.Substring(0, nextVal).Trim(filterChar)

                    Else
                        andor = String.Empty
                    End If
                    ' Takes the text from just after the opening marker up to the closing marker.
                    ' For example, markers at positions 3 and 10 yield the six characters at
                    ' positions 4 to 9, then spaces are trimmed.
                    strproperty = displayName.Substring(val + 1, val1 - (val + 1)).Trim()
                    ' Returns the value and fills strproperty2 with the operator through its ByRef
                    ' parameter.
                    strproperty1 = GetFieldValue(displayName, strproperty, strproperty2)
                    ' These assignments go to the edit-row fields, which at this point belong to
                    ' the row just created.
                    cboProperty.Text = strproperty
                    cboConnector.Text = andor
                    cboOperator.Text = strproperty2
                    ' Visibility is set here directly, so the right value control shows even if
                    ' assigning the property text raised no selection event.
                    If strproperty.Equals(Constants.listTypeLabel) Then
                        txtValue.Visible = False
                        cboListType.Visible = True
                        cboListType.Text = strproperty1.Trim(filterChar)
                    Else
                        cboListType.Visible = False
                        txtValue.Visible = True
                        txtValue.Text = strproperty1.Trim(filterChar)
                    End If

                    ' Committing every row but the last runs OnButtonClick, which validates the
                    ' row, records it and calls AddRow; the next iteration then fills that new
                    ' row. The last rule stays in the edit row, and OK later picks it up as the
                    ' uncommitted row.
                    If i <> exportRules.Count Then
                        btnUpdater.PerformClick()

                    End If
                    i = i + 1
                Next
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.EntityName, Constants.loadListMethodName, ex.Message)
        End Try

    End Sub



#Region "Selection Changed"
    '       Add a new row of condition controls
    Private Sub AddRow()
        ' Fresh controls replace the edit-row fields. The previous row's controls stay in the
        ' panel and, if committed, in controlList.
        cboProperty = New ComboBox
        cboOperator = New ComboBox
        txtValue = New TextBox
        btnUpdater = New Button
        cboConnector = New ComboBox
        cboListType = New ComboBox
        ' Each name ends with counter, the number of committed rows when this row is created.
        cboProperty.Name = Constants.cboPropertyName + counter.ToString()
        cboOperator.Name = Constants.cboOperatorName + counter.ToString()
        cboConnector.Name = Constants.cboConnectorName + counter.ToString()
        txtValue.Name = Constants.valueNode + counter.ToString()
        btnUpdater.Name = Constants.btnUpdaterName + counter.ToString()
        cboListType.Name = Constants.cboListTypeName + counter.ToString()
        ' Property changes toggle the value control and the operator list, operator changes
        ' re-apply the same toggling, and the row button commits or deletes its row.
        AddHandler cboProperty.SelectedIndexChanged, AddressOf OnSelectionChanged
        AddHandler cboOperator.SelectedIndexChanged, AddressOf OnChanged
        AddHandler btnUpdater.Click, AddressOf OnButtonClick
        cboProperty.Width = 75
        cboOperator.Width = 75
        cboConnector.Width = 75
        txtValue.Width = 150
        btnUpdater.Width = 23
        cboListType.Width = 150
        ' The list-type combo starts hidden, leaving the text box as the value control until the
        ' list-type property is chosen.
        cboListType.Visible = False
        cboConnector.DropDownStyle = ComboBoxStyle.DropDownList
        cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
        cboListType.DropDownStyle = ComboBoxStyle.DropDownList
        cboProperty.DropDownStyle = ComboBoxStyle.DropDownList
        cboProperty.IntegralHeight = False
        cboProperty.MaxDropDownItems = 8
        '-----Set UI Style------
        cboProperty.FlatStyle = FlatStyle.Popup
        cboOperator.FlatStyle = FlatStyle.Popup
        cboConnector.FlatStyle = FlatStyle.Popup
        txtValue.BorderStyle = BorderStyle.Fixed3D
        btnUpdater.FlatStyle = FlatStyle.Standard
        cboListType.FlatStyle = FlatStyle.Popup
        ' Each property item is a FieldInfo, which AddFilterwith casts SelectedItem back to. Both
        ' items are marked as user-defined fields.
        cboProperty.Items.Add(New FieldInfo(Constants.listTypeLabel, Constants.systemType, Constants.listTypeLabel, Constants.doumentTypeListSingleLine, FieldComeFrom.UserDefinedFields))
        cboProperty.Items.Add(New FieldInfo(Constants.contentTypeLabel, Constants.systemType, Constants.contentTypeLabel, Constants.doumentTypeListSingleLine, FieldComeFrom.UserDefinedFields))
        cboOperator.Items.AddRange(operatorList)
        cboConnector.Items.AddRange(connectorList)
        ' Image index 0 marks the button as an add button; OnButtonClick validates only in that
        ' state.
        btnUpdater.ImageList = ilButtonImages
        btnUpdater.ImageIndex = 0
        btnUpdater.UseVisualStyleBackColor = True
        ' Add order is property, operator, text box, list type, connector, button. OK,
        ' OnButtonClick and btClear address controls by these offsets, so changing the order
        ' breaks all three.
        Me.ControlPanel.Controls.Add(cboProperty)
        Me.ControlPanel.Controls.Add(cboOperator)
        Me.ControlPanel.Controls.Add(txtValue)
        Me.ControlPanel.Controls.Add(cboListType)
        Me.ControlPanel.Controls.Add(cboConnector)
        Me.ControlPanel.Controls.Add(btnUpdater)
        ' Fills the new row's list-type combo, so it must come after cboListType is created.
        LoadListType()

    End Sub


    ''' <summary>
    ''' Commits the edit row when its button is still an add button. Once a row is committed,
    ''' clicking its button removes that row.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim thisbutton As Button = CType(sender, Button)

        ' Finds the committed row that owns this button; no match means the button belongs to the
        ' edit row. The query is deferred, so it is evaluated at the Count check before the list
        ' changes.
        Dim rowtodelete As IEnumerable(Of ListFilterInfo) = From rowItem As ListFilterInfo In controlList
                                               Where Object.Equals(rowItem.UpdaterValue, thisbutton)
                                               Select rowItem
        Dim flgValidate = True
        ' Validation runs only for an add button and reads the edit-row fields. In that state
        ' those fields belong to the clicked button, because only the newest row's button still
        ' has image index 0.
        If thisbutton.ImageIndex = 0 Then
            ' A property must be chosen before a row can be committed.
            If String.IsNullOrEmpty(cboProperty.Text) And cboProperty.SelectedItem Is Nothing Then
                MessageBox.Show(Constants.enterListFilterField, Constants.listFilterConditionCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                flgValidate = False
            End If
            If cboOperator.SelectedItem Is Nothing And flgValidate Then
                MessageBox.Show(Constants.enterListFilterOperator, Constants.listFilterConditionCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                flgValidate = False
            End If

            If txtValue.Visible And txtValue.Enabled Then
                If flgValidate Then
                    If String.IsNullOrEmpty(txtValue.Text) And Not cboProperty.Text.Equals(Constants.isnullstring) Then
                        MessageBox.Show(Constants.enterListFilterValue, Constants.listFilterConditionCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        flgValidate = False
                    End If
                End If
            End If

            If cboListType.Visible Then
                If flgValidate Then
                    If String.IsNullOrEmpty(cboListType.Text) Then
                        MessageBox.Show(Constants.enterListFilterValue, Constants.listFilterConditionCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        flgValidate = False
                    End If
                End If

            End If
            ' Unlike OK, committing requires a connector, because a committed row is always
            ' followed by another row.
            If cboConnector.SelectedItem Is Nothing And flgValidate Then
                MessageBox.Show(Constants.enterConnector, Constants.listFilterConditionCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                flgValidate = False
            End If

        End If
        If flgValidate Then
            ' Delete branch: the clicked button belongs to a committed row.
            If rowtodelete.Count > 0 Then
                Dim index As Integer
                counter = counter - 1
                ' The removed row's Count is 1-based and marks where renumbering starts.
                Dim tempNUmber As Integer = rowtodelete.First().Count
                controlList.Remove(rowtodelete.First())
                ' The button is the last of its row's six controls, so removing from its index
                ' down to index minus 5 takes out the whole row. Going from the highest index down
                ' keeps the lower indices valid between removals.
                index = ControlPanel.Controls.IndexOf(thisbutton)
                ControlPanel.Controls.RemoveAt(index)
                Me.ControlPanel.Controls.RemoveAt(index - 1)
                Me.ControlPanel.Controls.RemoveAt(index - 2)
                Me.ControlPanel.Controls.RemoveAt(index - 3)
                Me.ControlPanel.Controls.RemoveAt(index - 4)
                Me.ControlPanel.Controls.RemoveAt(index - 5)
                ' Rows after the removed one move up by one. For example, with rows numbered 1, 2
                ' and 3, deleting row 2 leaves list positions 0 and 1; the loop runs only for i =
                ' 1 and renames the former row 3 as row 2.
                For i As Integer = tempNUmber - 1 To controlList.Count - 1
                    controlList.Item(i).Count = i + 1
                    controlList.Item(i).PropertyValue.Name = Constants.cboPropertyName + (i + 1).ToString()
                    controlList.Item(i).ConnectorValue.Name = Constants.cboConnectorName + (i + 1).ToString()
                    controlList.Item(i).OperatorValue.Name = Constants.cboOperatorName + (i + 1).ToString()
                    controlList.Item(i).ConstantValue.Name = Constants.txtValueName + (i + 1).ToString()
                    controlList.Item(i).UpdaterValue.Name = Constants.btnUpdaterName + (i + 1).ToString()
                    controlList.Item(i).ListType.Name = Constants.cboListTypeName + (i + 1).ToString()
                Next
            Else
                ' The count rises before it is stored, so the first committed row gets Count 1.
                counter = counter + 1
                ' Assigning Image in place of the image-list index gives the button its delete
                ' look. Afterwards ImageIndex no longer reads 0, so a later click on this button
                ' goes straight to the delete branch without validation.
                btnUpdater.Image = ilButtonImages.Images(1)
                ' A grey background and navy text mark the row as committed. Its controls stay
                ' editable and still feed later rules and the query.
                cboProperty.BackColor = SystemColors.Control
                cboOperator.BackColor = SystemColors.Control
                cboConnector.BackColor = SystemColors.Control
                txtValue.BackColor = SystemColors.Control
                cboListType.BackColor = SystemColors.Control
                cboProperty.ForeColor = Color.Navy
                cboOperator.ForeColor = Color.Navy
                cboConnector.ForeColor = Color.Navy
                txtValue.ForeColor = Color.Navy
                cboListType.ForeColor = Color.Navy

                ' The record holds the live controls, so later edits to a committed row are picked
                ' up on OK.
                Dim Controlinfo As New ListFilterInfo
                Controlinfo.PropertyValue = cboProperty
                Controlinfo.OperatorValue = cboOperator
                Controlinfo.ConnectorValue = cboConnector
                Controlinfo.ConstantValue = txtValue
                Controlinfo.UpdaterValue = btnUpdater
                Controlinfo.ListType = cboListType
                Controlinfo.Count = counter
                controlList.Add(Controlinfo)

                ' Adds a new empty edit row, which replaces the control fields.
                ShowCondition()
            End If
        End If
    End Sub

    '     To enable/disable the operator and value based on property selection
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' The sender is the property combo of some row, either committed or the edit row.
        Dim thiscombobox = sender
        thiscombobox.GetType()
        Dim rowtofix As IEnumerable(Of ListFilterInfo) = From row As ListFilterInfo In controlList
                                              Where (Object.Equals(thiscombobox, row.OperatorValue) OrElse Object.Equals(thiscombobox, row.PropertyValue) OrElse Object.Equals(thiscombobox, row.ConnectorValue) OrElse Object.Equals(thiscombobox, row.ConstantValue))
                                              Select row
        If rowtofix.Count > 0 Then
            If Object.Equals(thiscombobox, rowtofix.First.OperatorValue) Then
                rowtofix.First.OperatorValue = thiscombobox
            ElseIf Object.Equals(thiscombobox, rowtofix.First.ConnectorValue) Then
                rowtofix.First.ConnectorValue = thiscombobox
            ElseIf Object.Equals(thiscombobox, rowtofix.First.PropertyValue) Then
                rowtofix.First.PropertyValue = thiscombobox
            ElseIf Object.Equals(thiscombobox, rowtofix.First.ConstantValue) Then
                rowtofix.First.ConstantValue = thiscombobox
            End If
        End If

        ' If the sender is a committed row's property combo, that row is toggled through its
        ' stored controls. Otherwise the event came from the edit row, and the control fields are
        ' used.
        Dim rowtodisplay As IEnumerable(Of ListFilterInfo) = From rowItem As ListFilterInfo In controlList
                               Where Object.Equals(rowItem.PropertyValue, thiscombobox)
                                   Select rowItem
        If rowtodisplay.Count > 0 Then
            Dim Controlinfo As New ListFilterInfo
            Controlinfo.PropertyValue = rowtodisplay.First.PropertyValue
            Controlinfo.OperatorValue = rowtodisplay.First.OperatorValue
            Controlinfo.ConstantValue = rowtodisplay.First.ConstantValue
            Controlinfo.ListType = rowtodisplay.First.ListType
            Controlinfo.ConnectorValue = rowtodisplay.First.ConnectorValue
            Controlinfo.UpdaterValue = rowtodisplay.First.UpdaterValue

            ' The list-type property takes its value from the list-type combo and drops the
            ' starts-with and contains operators. Remove does nothing when the item is already
            ' gone.
            If Controlinfo.PropertyValue.Text.Equals(Constants.listTypeLabel) Then
                Controlinfo.ConstantValue.Visible = False
                Controlinfo.ListType.Visible = True
                Controlinfo.OperatorValue.Items.Remove(Constants.startswithString)
                Controlinfo.OperatorValue.Items.Remove(Constants.containsString)
            Else
                Controlinfo.ConstantValue.Visible = True
                Controlinfo.ListType.Visible = False
                ' Restored operators are appended at the end, so after switching back their order
                ' differs from operatorList. The Contains checks prevent duplicates.
                If Not Controlinfo.OperatorValue.Items.Contains(Constants.startswithString) Then
                    Controlinfo.OperatorValue.Items.Add(Constants.startswithString)
                End If

                If Not Controlinfo.OperatorValue.Items.Contains(Constants.containsString) Then
                    Controlinfo.OperatorValue.Items.Add(Constants.containsString)
                End If
            End If
        Else

            ' Same toggling for the edit row, reached through the control fields.
            If cboProperty.Text.Equals(Constants.listTypeLabel) Then
                txtValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(Constants.startswithString)
                cboOperator.Items.Remove(Constants.containsString)
            Else
                txtValue.Visible = True
                cboListType.Visible = False

                If Not cboOperator.Items.Contains(Constants.startswithString) Then
                    cboOperator.Items.Add(Constants.startswithString)
                End If

                If Not cboOperator.Items.Contains(Constants.containsString) Then
                    cboOperator.Items.Add(Constants.containsString)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when an operator changes and re-applies the same property-based toggling as
    ''' OnSelectionChanged, but keyed on the operator combo.
    ''' </summary>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim thiscombobox = sender
        Dim rowtodisplay As IEnumerable(Of ListFilterInfo) = From rowItem As ListFilterInfo In controlList
                                       Where Object.Equals(rowItem.OperatorValue, thiscombobox)
                                           Select rowItem
        ' A committed row is found through its operator combo; otherwise the edit row is assumed.
        If rowtodisplay.Count > 0 Then
            Dim Controlinfo As New ListFilterInfo
            Controlinfo.PropertyValue = rowtodisplay.First.PropertyValue
            Controlinfo.OperatorValue = rowtodisplay.First.OperatorValue
            Controlinfo.ConstantValue = rowtodisplay.First.ConstantValue
            Controlinfo.ListType = rowtodisplay.First.ListType
            Controlinfo.ConnectorValue = rowtodisplay.First.ConnectorValue
            Controlinfo.UpdaterValue = rowtodisplay.First.UpdaterValue
            If Controlinfo.PropertyValue.Text.Equals(Constants.listTypeLabel) Then
                Controlinfo.ConstantValue.Visible = False
                Controlinfo.ListType.Visible = True
                Controlinfo.OperatorValue.Items.Remove(Constants.startswithString)
                Controlinfo.OperatorValue.Items.Remove(Constants.containsString)
            Else
                Controlinfo.ConstantValue.Visible = True
                Controlinfo.ListType.Visible = False
                If Not Controlinfo.OperatorValue.Items.Contains(Constants.startswithString) Then
                    Controlinfo.OperatorValue.Items.Add(Constants.startswithString)
                End If
                If Not Controlinfo.OperatorValue.Items.Contains(Constants.containsString) Then
                    Controlinfo.OperatorValue.Items.Add(Constants.containsString)
                End If
            End If
        Else
            If cboProperty.Text.Equals(Constants.listTypeLabel) Then
                txtValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(Constants.startswithString)
                cboOperator.Items.Remove(Constants.containsString)
            Else
                txtValue.Visible = True
                cboListType.Visible = False
                If Not cboOperator.Items.Contains(Constants.startswithString) Then
                    cboOperator.Items.Add(Constants.startswithString)
                End If
                If Not cboOperator.Items.Contains(Constants.containsString) Then
                    cboOperator.Items.Add(Constants.containsString)
                End If
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Called by the commit path to add the next edit row.
    ''' </summary>
    Private Sub ShowCondition()
        AddRow()
    End Sub

    '       Add item to "listType" dropdown
    Private Sub LoadListType()
        ' Clearing first keeps entries from duplicating. Sorted then orders them alphabetically
        ' regardless of add order. Each name listed here has a matching branch in AddFilterwith's
        ' list-type mapping.
        cboListType.Items.Clear()
        cboListType.Items.Add(Constants.adminTasksList)
        cboListType.Items.Add(Constants.agendaList)
        cboListType.Items.Add(Constants.announcementsList)
        cboListType.Items.Add(Constants.categoriesList)
        cboListType.Items.Add(Constants.commentsList)
        cboListType.Items.Add(Constants.contactsList)
        cboListType.Items.Add(Constants.customGridList)
        cboListType.Items.Add(Constants.dataConnectionLibrary)
        cboListType.Items.Add(Constants.dataSourcesList)
        cboListType.Items.Add(Constants.decisionList)
        cboListType.Items.Add(Constants.discussionBoardList)
        cboListType.Items.Add(Constants.documentLibrary)
        cboListType.Items.Add(Constants.eventsList)
        cboListType.Items.Add(Constants.ganttTasksList)
        cboListType.Items.Add(Constants.genericList)
        cboListType.Items.Add(Constants.homePageLibrary)
        cboListType.Items.Add(Constants.issueTrackingList)
        cboListType.Items.Add(Constants.linksList)
        cboListType.Items.Add(Constants.listTemplateCatalog)
        cboListType.Items.Add(Constants.masterPageCatalog)
        cboListType.Items.Add(Constants.meetingObjectiveList)
        cboListType.Items.Add(Constants.meetingsList)
        cboListType.Items.Add(Constants.meetingUserList)
        cboListType.Items.Add(Constants.pictureLibrary)
        cboListType.Items.Add(Constants.postsList)
        cboListType.Items.Add(Constants.surveyList)
        cboListType.Items.Add(Constants.tasksList)
        cboListType.Items.Add(Constants.textBoxList)
        cboListType.Items.Add(Constants.thingsToBringList)
        cboListType.Items.Add(Constants.webPageLibrary)
        cboListType.Items.Add(Constants.webPartCatalog)
        cboListType.Items.Add(Constants.webTemplateCatalog)
        cboListType.Items.Add(Constants.xmlFormLibrary)
        cboListType.Sorted = True
    End Sub

    '       Create camlquery depend on the row condition
    Public Function CreateCamlQuery(ByVal rules As List(Of ListFilterInfo)) As String
        ' Built as an XML document under a single root element. On any exception the error is
        ' logged and whatever was built is still serialized.
        Dim _queryDocument As New XmlDocument
        Dim _queryElement As XmlElement
        Dim _secondInnerElement As XmlElement = Nothing

        Try


            _queryElement = _queryDocument.CreateElement(Constants.whereNode)

            ' One rule: the root holds a single operator element wrapping a field reference and,
            ' where used, a value.
            If rules.Count = 1 Then
                Dim propNode As XmlElement = _queryDocument.CreateElement(Constants.fieldRefNode)
                Dim valueNode As XmlElement = _queryDocument.CreateElement(Constants.valueNode)

                ' The field reference is named by the property combo's displayed text.
                propNode.SetAttribute(Constants.fieldRefAttribNameString, rules(0).PropertyValue.Text)
                ' The value comes from whichever control is visible; with neither visible it stays
                ' empty.
                If rules(0).ConstantValue.Visible Then
                    valueNode.InnerText = rules(0).ConstantValue.Text
                ElseIf rules(0).ListType.Visible Then
                    valueNode.InnerText = rules(0).ListType.Text
                End If

                ' The operator element's name comes from GetOperator, which passes unknown text
                ' through unchanged, so the operator text must be a valid XML name or
                ' CreateElement throws.
                Dim optr As XmlElement = _queryDocument.CreateElement(GetOperator(rules(0).OperatorValue.Text))

                optr.AppendChild(propNode)
                If Not rules(0).OperatorValue.Text.Equals(Constants.isnullstring) Or Not rules(0).OperatorValue.Text.Equals(Constants.isnotnullstring) Then
                    optr.AppendChild(valueNode)
                End If
                _queryElement.AppendChild(optr)
            ElseIf rules.Count > 0 Then

                ' Rules are folded from the left: each new operator element is paired with
                ' everything built so far under the previous row's connector. For example, A And,
                ' B Or, C gives Or(And(A, B), C) inside the root.
                For i As Integer = 0 To rules.Count - 1

                    Dim propNode As XmlElement = _queryDocument.CreateElement(Constants.fieldRefNode)
                    Dim valueNode As XmlElement = _queryDocument.CreateElement(Constants.valueNode)

                    propNode.SetAttribute(Constants.fieldRefAttribNameString, rules(i).PropertyValue.Text)
                    If rules(i).ConstantValue.Visible Then
                        valueNode.InnerText = rules(i).ConstantValue.Text
                    ElseIf rules(i).ListType.Visible Then
                        valueNode.InnerText = rules(i).ListType.Text
                    End If

                    Dim optr As XmlElement = _queryDocument.CreateElement(GetOperator(rules(i).OperatorValue.Text))

                    optr.AppendChild(propNode)
                    ' IsNull and IsNotNull get no value element.
                    If Not (rules(i).OperatorValue.Text.Equals(Constants.isnullstring) Or rules(i).OperatorValue.Text.Equals(Constants.isnotnullstring)) Then
                        optr.AppendChild(valueNode)
                    End If

                    ' The first rule only seeds the accumulator.
                    If i = 0 Then
                        _secondInnerElement = optr
                    ElseIf i = 1 Then
                        ' Uses the previous row's connector, matching how AddFilterwith prefixes
                        ' the rules.
                        Dim conn As XmlElement = _queryDocument.CreateElement(rules(i - 1).ConnectorValue.Text)

                        conn.AppendChild(_secondInnerElement)
                        conn.AppendChild(optr)

                        _secondInnerElement = conn
                    Else
                        Dim conn As XmlElement = _queryDocument.CreateElement(rules(i - 1).ConnectorValue.Text)

                        conn.AppendChild(_secondInnerElement)
                        conn.AppendChild(optr)

                        _secondInnerElement = conn
                    End If
                Next
                ' The fully nested tree becomes the root's only child.
                _queryElement.AppendChild(_secondInnerElement)
            End If

            ' The root is appended last, so an exception before this point leaves the document
            ' with no elements.
            _queryDocument.AppendChild(_queryElement)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.listFilterEntityName, Constants.createQueryMEthodName, ex.Message)
        End Try
        ' Serialization happens outside the Try, so a logged failure still returns text.
        Return IndentCAML(_queryDocument)
    End Function
    '       Get the operator depends on the rule

    Private Function GetOperator(ByVal displayName As String) As Object
        ' Maps an operator's display text to the element name used in the query. Contains maps to
        ' its own display text, and any other unknown text is returned unchanged. Only the first
        ' four cases can come from operatorList; the rest match only if an operator text equals
        ' them.
        Dim CAMLRule As String = String.Empty
        Try
            Select Case displayName
                Case Constants.equalsString
                    CAMLRule = Constants.eqStringStaticName
                Case Constants.doesnotequalsString
                    CAMLRule = Constants.neqStringStaticName
                Case Constants.containsString
                    CAMLRule = Constants.containsString

                Case Constants.startswithString
                    CAMLRule = Constants.beginsWithStaticName

                Case Constants.endswithString
                    CAMLRule = Constants.endsWithStaticName
                Case Constants.greaterThanString
                    CAMLRule = Constants.gtStringStaticName
                Case Constants.lessThanString
                    CAMLRule = Constants.ltStringStaticName
                Case Constants.greaterThanOrEqualString
                    CAMLRule = Constants.geqStringStaticName
                Case Constants.lessThanOrEqualString
                    CAMLRule = Constants.leqStringStaticName
                Case Constants.isnullstring
                    CAMLRule = Constants.isNullStaticName

                Case Constants.isnotnullstring
                    CAMLRule = Constants.isNotNullStaticName
                Case Else
                    CAMLRule = displayName
            End Select
        Catch ex As Exception

        End Try
        Return CAMLRule
    End Function

    '       Indentation for the created query
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String
        ' Returns Nothing for a null document.
        Dim indentedCaml As String = Nothing
        If Not (queryDocument Is Nothing) Then
            Dim writer As MemoryStream = New MemoryStream
            Dim xtw As XmlTextWriter = New XmlTextWriter(writer, Encoding.Unicode)
            Dim reader As StreamReader = Nothing

            Try
                ' The output is indented by three spaces, with single-quoted attributes, written
                ' as UTF-16 into memory.
                xtw.Formatting = Formatting.Indented
                xtw.QuoteChar = "'"c
                xtw.Indentation = 3
                ' WriteContentTo writes only the document's child nodes, so no XML declaration is
                ' added, since none was created.
                queryDocument.WriteContentTo(xtw)
                ' Both the writer and the stream are flushed, and the stream is rewound before
                ' reading; otherwise the reader would start at the end and return nothing.
                xtw.Flush()
                writer.Flush()
                writer.Position = 0
                reader = New StreamReader(writer)
                indentedCaml = reader.ReadToEnd()

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.listFilterEntityName, Constants.parseXMLQueryMethodname, ex.Message)
            Finally
                xtw.Close()
                writer.Close()
                reader.Close()
            End Try
        End If
        Return indentedCaml
    End Function


    '       Splits the operator and the value out of a display rule
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String) As Object
        ' The value is empty for IsNull and IsNotNull and whenever parsing throws. The exception
        ' is swallowed, and operatorName then keeps whatever it had.
        Dim filterTerm As String = String.Empty

        Try

            Dim val As Integer = operatorRule.IndexOf(Constants.fieldNameClose)
            Dim filterChar() As Char = {"#"c, " "c, "'"c, "("c, ")"c}

            ' Only the text after the field-name closing marker is examined.
            operatorRule = operatorRule.Substring(val + 1).Trim()
            ' The null checks compare case-insensitively and carry no value.
            If String.Equals(operatorRule, Constants.isnullstring, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(operatorRule, Constants.isnotnullstring, StringComparison.InvariantCultureIgnoreCase) Then
                operatorName = operatorRule
            ElseIf operatorRule.Contains(Constants.startswithString) Then
                operatorName = Constants.startswithString
                filterTerm = operatorRule.Substring(operatorName.Length).Trim(filterChar)

            Else
                ' Any other operator is the text before the opening bracket, and the value runs
                ' from the bracket to the end with trailing filter characters removed. For
                ' example, a bracket at index 6 of a 10-character string gives a 6-character
                ' operator and a 4-character value. Load's trim then strips leading filter
                ' characters.
                Dim fieldValIndex As Integer = operatorRule.IndexOf(Constants.bracketOpen)
                operatorName = operatorRule.Substring(0, fieldValIndex)

                Dim filterTermLen As Integer = operatorRule.Length - fieldValIndex
                filterTerm = operatorRule.Substring(fieldValIndex, filterTermLen).TrimEnd(filterChar)

            End If
        Catch ex As Exception

        End Try
        Return filterTerm

    End Function

#Region "Add the filter data into tasksetting file"
    '       Add filter conditions with tasksetting 
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal control As ListFilterInfo)
        ' Builds the display and internal rule strings for one row and appends a MigrationRules to
        ' the settings. Any exception is logged, and that row adds no rule.
        Dim displayName As String = String.Empty
        Dim internalName As String = Nothing
        Dim value As String = Nothing
        Dim ruleItem As RuleInfo = Nothing
        Dim subRuleItem As SubRuleInfo = Nothing
        Dim selectedField As FieldInfo
        Try
            ' The property combo must hold a FieldInfo. With no selection, the member access below
            ' throws, and the catch skips the row.
            selectedField = CType(control.PropertyValue.SelectedItem, FieldInfo)

            ' The value comes from the visible control and stays Nothing if neither is visible.
            If control.ConstantValue.Visible Then
                value = control.ConstantValue.Text
            ElseIf control.ListType.Visible Then
                value = control.ListType.Text
            End If

            ' A sub-rule is built only for a user-defined field with an empty internal name. In
            ' that case it replaces the internal rule string, which is then stored empty.
            If selectedField.FieldFrom = FieldComeFrom.UserDefinedFields Then
                subRuleItem = Nothing
                If String.IsNullOrEmpty(selectedField.FieldInternalName) Then
                    subRuleItem = New SubRuleInfo(selectedField.FieldName, String.Empty, control.OperatorValue.Text, value, selectedField.FieldType, strAndOr)
                End If
            End If

            ' Every display string is the connector, field-name clause, field, operator marker and
            ' operator, followed by the bracket and quoted value for valued operators. Load and
            ' GetFieldValue parse this layout back, so it must stay in step with them.
            If control.OperatorValue.Text = Constants.isnullstring OrElse control.OperatorValue.Text = Constants.isnotnullstring Then

                ' Null checks carry no value in either string.
                internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text

            ElseIf control.OperatorValue.Text = Constants.startswithString Then


                ' Starts-with puts Constants.quotes after the value in a like pattern. Ends-with
                ' puts it before the value, and like puts it on both sides.
                internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.likeOperator + _
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(value + Constants.quotes)
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen + _
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(value)

            ElseIf control.OperatorValue.Text = Constants.endswithString Then

                internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.likeOperator +
                     Pelvera.Windows.Application.Text.StringFormat.Quotes(Constants.quotes + value)
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen + _
                Pelvera.Windows.Application.Text.StringFormat.Quotes(value)

            ElseIf control.OperatorValue.Text = Constants.likeString Then

                internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.likeOperator +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(Constants.quotes + value + Constants.quotes)
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen + _
                Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
            ElseIf control.OperatorValue.Text = Constants.containsString Then
                ' Contains tests three alternatives in one bracketed group: a word-pattern like,
                ' an equality, and a like with Constants.quotes on both sides of the value.
                internalName = strAndOr + Constants.containsOpenClause + selectedField.InternalName() + Constants.likeOperator +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(Constants.wordPatternStart + value + Constants.wordPatternEnd) +
                    Constants.containsOrClause + selectedField.InternalName() + Constants.containsEqualsOperator +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(value) +
                    Constants.containsOrLikeClause + selectedField.InternalName() + Constants.likeOperator +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(Constants.quotes + value + Constants.quotes) +
                    Constants.closebracket
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(value)

            ElseIf selectedField.FieldName = Constants.listTypeLabel Then
                ' Operator branches are tested first, so this applies to list-type rows with other
                ' operators. In the internal rule, each list-type name is replaced by a fixed
                ' number, and a name with no branch leaves internalName Nothing. The display
                ' string keeps the name so Load can restore the combo.
                If value = Constants.adminTasksList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(1200)
                ElseIf value = Constants.agendaList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(201)
                ElseIf value = Constants.announcementsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(104)
                ElseIf value = Constants.categoriesList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(303)
                ElseIf value = Constants.commentsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(302)
                ElseIf value = Constants.contactsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(105)
                ElseIf value = Constants.customGridList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(120)
                ElseIf value = Constants.dataConnectionLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(130)
                ElseIf value = Constants.dataSourcesList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(110)
                ElseIf value = Constants.decisionList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(204)
                ElseIf value = Constants.discussionBoardList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(108)
                ElseIf value = Constants.documentLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(101)
                ElseIf value = Constants.eventsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(106)
                ElseIf value = Constants.ganttTasksList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(150)
                ElseIf value = Constants.genericList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(100)
                ElseIf value = Constants.homePageLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(212)
                ElseIf value = Constants.invalidListType Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(-1)
                ElseIf value = Constants.issueTrackingList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(1100)
                ElseIf value = Constants.linksList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(103)
                ElseIf value = Constants.listTemplateCatalog Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(114)
                ElseIf value = Constants.masterPageCatalog Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(116)
                ElseIf value = Constants.meetingObjectiveList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(207)
                ElseIf value = Constants.meetingsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(200)
                ElseIf value = Constants.meetingUserList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(202)
                ElseIf value = Constants.noCodeWorkflowsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(117)
                ElseIf value = Constants.pictureLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(109)
                ElseIf value = Constants.postsList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(301)
                ElseIf value = Constants.surveyList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(102)
                ElseIf value = Constants.tasksList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(107)
                ElseIf value = Constants.textBoxList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(210)
                ElseIf value = Constants.thingsToBringList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(211)
                ElseIf value = Constants.userInformationList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(112)
                ElseIf value = Constants.webPageLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(119)
                ElseIf value = Constants.webPartCatalog Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(113)
                ElseIf value = Constants.webTemplateCatalog Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(111)
                ElseIf value = Constants.workflowHistoryList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(140)
                ElseIf value = Constants.workflowProcessList Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(118)
                ElseIf value = Constants.xmlFormLibrary Then
                    internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                        Pelvera.Windows.Application.Text.StringFormat.Quotes(115)
                End If

                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                     Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
            Else
                ' Ordinary fields store operator, bracket and quoted value identically in both
                ' strings, apart from the field's internal versus display name.
                internalName = strAndOr + Constants.fieldnameClause + selectedField.InternalName() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                   Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
                displayName = strAndOr + Constants.fieldnameClause + selectedField.ToString() + Constants.fieldnameoperator + control.OperatorValue.Text + Constants.bracketOpen +
                    Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
            End If

            If Not subRuleItem Is Nothing Then
                ruleItem = New RuleInfo(displayName, String.Empty)
            Else
                ruleItem = New RuleInfo(displayName, internalName)
            End If
            ruleItem.SubRule = subRuleItem

            ' Only the display and internal rules reach the exported rule, plus the sub-rule's
            ' fields when a sub-rule exists.
            Dim exportRule As New XPlica.Exporting.Model.MigrationRules(ruleItem.DisplayRule, ruleItem.InternalRule)

            If (ruleItem.SubRule IsNot Nothing) Then
                exportRule.SubRules = New XPlica.Exporting.Model.MetadataSubRules(ruleItem.SubRule.DisplayName, ruleItem.SubRule.InternalName, ruleItem.SubRule.RuleOperator, ruleItem.SubRule.Value, ruleItem.SubRule.Type, ruleItem.SubRule.Relation)
            End If
            ' Rules are appended in row order into a list that OK cleared just before.
            _taskSettings.ListMetadataRules.Add(exportRule)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.listFilterEntityName, Constants.addfilter, ex.Message)
        End Try
    End Sub
#End Region

    '       Getters
    Public ReadOnly Property Query() As String
        Get

            ' Empty until an accepted OK with rows, so read it only after the dialog returns OK.
            Return _camlQuery

        End Get
    End Property

    ''' <summary>
    ''' Discards every row, committed or not, and starts again with one empty row. The settings
    ''' object is untouched until OK.
    ''' </summary>
    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        Dim controlInfo As New ListFilterInfo
        If controlList.Count > 0 Then
            Dim totalnumberofControls = (controlList.Count * 6)
            controlInfo.PropertyValue = CType(ControlPanel.Controls.Item(totalnumberofControls), ComboBox)
            controlInfo.OperatorValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 1), ComboBox)
            controlInfo.ConstantValue = CType(ControlPanel.Controls.Item(totalnumberofControls + 2), TextBox)
            controlInfo.ListType = CType(ControlPanel.Controls.Item(totalnumberofControls + 3), ComboBox)
            controlList.Add(controlInfo)
        Else
            If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) Then
                controlInfo.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                controlInfo.OperatorValue = CType(ControlPanel.Controls.Item(1), ComboBox)
                controlInfo.ConstantValue = CType(ControlPanel.Controls.Item(2), TextBox)
                controlInfo.ListType = CType(ControlPanel.Controls.Item(3), ComboBox)
                controlInfo.ConnectorValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                controlInfo.UpdaterValue = CType(ControlPanel.Controls.Item(5), Button)
                controlList.Add(controlInfo)
            End If
        End If
        ' The list is emptied before the panel. AddRow must follow so the edit-row fields point at
        ' live controls again.
        controlList.Clear()
        ControlPanel.Controls.Clear()
        AddRow()
    End Sub

End Class
End Namespace
