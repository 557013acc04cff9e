' Runs a dialog where the user builds a chain of site filter conditions, one row of six controls
' per condition, and turns them into stored migration rules and an indented XML query. AddRow adds
' each row's controls to ControlPanel in a fixed order (property, operator, value text box,
' list-type combo, connector, button), so row k sits at panel indexes 6k to 6k+5, and several
' methods index into that layout. The row fields refer to the newest row, which is not yet
' committed. Its button validates it, commits it into controlList and adds a fresh row, while a
' committed row's button removes that row. OnLoad rebuilds rows from the settings'
' WebMetadataRules, and OK_Button_Click rewrites those rules through AddFilterwith and builds the
' query text for Query through CreateCamlQuery.
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Logging.ErrorLog
Imports System.Xml
Imports System.IO
Imports Pelvera.XPlica.Exporting.Model
Imports System.ComponentModel
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.XPlica.UIManagement
Public Class SiteFilterConditions
    ''' <summary>
    ''' Number of committed rows. AddRow appends it to new control names, and the commit path
    ''' increments it and stores it as the row's 1-based Count, so the first row's controls end in 0
    ''' and that row is committed with Count 1.
    ''' </summary>
    Private counter As Integer = 0
    ''' <summary>
    ''' These six fields are assigned only in AddRow, so they always point to the controls of the
    ''' newest, uncommitted row; validation and the OK path read them.
    ''' </summary>
    Private cboProperty As ComboBox
    Private cboOperator As ComboBox
    Private txtSiteValue As TextBox
    Private btnUpdater As Button
    Private cboConnector As ComboBox
    Private cboListType As ComboBox
    ''' <summary>
    ''' Each new operator combo starts with these entries; OnChanged can later add ba.kz and ba.le
    ''' to a committed row's combo.
    ''' </summary>
    Dim operatorList() As String = {ba.ng(), ba.nh()}
    Dim connectorList() As String = {ba.oo, ba.op}
    Dim propertyList() As String = {ba.cww, ba.cwv}
    ''' <summary>
    ''' Committed rows in screen order; a row's Count is its 1-based position and is reset when an
    ''' earlier row is removed.
    ''' </summary>
    Dim controlList As New List(Of SiteFilterInfo)()
    ''' <summary>
    ''' Settings whose WebMetadataRules are read in OnLoad and rebuilt in OK_Button_Click.
    ''' </summary>
    Dim _taskSettings As RulePair
    ''' <summary>
    ''' Stays empty until OK_Button_Click succeeds with at least one row.
    ''' </summary>
    Dim _camlQuery As String = String.Empty

    Public Sub New(ByVal settings As RulePair)
        InitializeComponent()
        _taskSettings = settings
        lbDescription.Text = ba.daf()
    End Sub


    ''' <summary>
    ''' Rows are built before MyBase.OnLoad raises the Load event, so that event's handlers already
    ''' see them. With no stored rules a single blank row is shown; any error is logged and the form
    ''' still opens.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        Try
            If _taskSettings.WebMetadataRules.Count > 0 Then
                Me.Load(_taskSettings.WebMetadataRules)
            Else
                Me.AddRow()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.ok, ba.ol, ex.Message)
        End Try
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Read by the caller after the dialog closes with OK.
    ''' </summary>
    Public ReadOnly Property Query() As String
        Get
            Return _camlQuery
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the rows by filling the current row's controls from each rule and pressing its
    ''' button, so OnButtonClick commits the row and adds the next one. The last rule stays in the
    ''' uncommitted row, which is where OK_Button_Click picks it up again. This local counter hides
    ''' the field and is the 1-based rule number.
    ''' </summary>
    Private Sub Load(ByVal exportRules As List(Of MigrationRules))
        Try
            Dim counter As Integer = 1
            For Each rule As MigrationRules In exportRules
                ' Only the first rule needs a new row here; every later row is created by the
                ' PerformClick at the end of the previous pass.
                If counter = 1 Then
                    AddRow()
                End If
                Dim filter As String = rule.DisplayRule
                Dim propertyName As String = String.Empty
                Dim propertyValue As String = String.Empty
                Dim operatorName As String = String.Empty
                Dim connectorName As String = String.Empty
                ' The property name is the text between the first ba.kx and the first ba.iz of the
                ' display rule.
                Dim operatorIndex As Integer = filter.IndexOf(ba.kx)
                Dim equalIndex As Integer = filter.IndexOf(ba.iz)

                Dim removechar() As Char = {"#"c, " "c, "'"c, "("c, ")"c}
                ' AddFilterwith puts each row's connector at the start of the next row's rule, so
                ' this row's connector is read from exportRules(counter), which with a 1-based
                ' counter is the following rule. Example: with three rules, rule 1 takes its
                ' connector from rule 2 and rule 3 gets none.
                If counter <> exportRules.Count Then
                    Dim connectorInd As Integer = exportRules(counter).DisplayRule.IndexOf(ba.kx)
                    connectorName = exportRules(counter).DisplayRule.Substring(0, connectorInd).Trim(removechar)
                Else
                    connectorName = String.Empty
                End If
                ' Example: ba.kx at index 3 and ba.iz at index 10 give Substring(4, 6), characters
                ' 4 to 9, then trimmed.
                propertyName = filter.Substring(operatorIndex + 1, (equalIndex - (operatorIndex + 1))).Trim
                ' operatorName is filled through the ByRef parameter.
                propertyValue = GetFieldValue(filter, propertyName, operatorName)
                cboProperty.Text = propertyName
                cboConnector.Text = connectorName
                cboOperator.Text = operatorName
                ' Property ba.dae uses the list-type combo for its value instead of the text box.
                If propertyName.Equals(ba.dae) Then
                    txtSiteValue.Visible = False
                    cboListType.Visible = True
                    cboListType.Text = propertyValue.Trim(removechar)
                Else
                    cboListType.Visible = False
                    txtSiteValue.Visible = True
                    txtSiteValue.Text = propertyValue.Trim(removechar)
                End If
                ' Every row but the last is committed, which adds it to controlList and calls
                ' AddRow, so the fields move to a fresh row. If validation fails, no new row is
                ' added and the next rule overwrites this same row.
                If counter <> exportRules.Count Then
                    btnUpdater.PerformClick()
                End If
                counter = counter + 1
            Next

        Catch ex As Exception
            ' An exception stops the remaining rules; rows already built stay on screen.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.ok, ba.Д, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the six controls of one row and makes them the current-row fields. The order of the
    ''' Controls.Add calls below fixes the 6k to 6k+5 layout that OnButtonClick, OK_Button_Click and
    ''' btClear_Click index into.
    ''' </summary>
    Private Sub AddRow()
        cboProperty = New ComboBox()
        cboOperator = New ComboBox()
        txtSiteValue = New TextBox()
        btnUpdater = New Button()
        cboConnector = New ComboBox
        cboListType = New ComboBox()

        ' Names end in the number of committed rows at creation time, one less than the Count the
        ' row gets on commit; removing a row resets later names to match Count.
        cboProperty.Name = ba.ob & counter
        cboOperator.Name = ba.od & counter
        cboConnector.Name = ba.oc & counter
        txtSiteValue.Name = ba.nt & counter
        btnUpdater.Name = ba.of & counter
        cboListType.Name = ba.dad & counter
        ' Property changes switch the value control, operator changes do the same for committed
        ' rows, and the button commits or removes the row.
        AddHandler cboProperty.SelectedIndexChanged, AddressOf OnSelectionChanged
        AddHandler cboOperator.SelectedIndexChanged, AddressOf OnChanged
        AddHandler btnUpdater.Click, AddressOf OnButtonClick

        cboProperty.Width = 150
        cboOperator.Width = 75
        cboConnector.Width = 75
        txtSiteValue.Width = 150
        btnUpdater.Width = 23
        cboListType.Width = 150

        ' New rows start with the text box shown and the list-type combo hidden.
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

        ' The items are FieldInfo objects, so AddFilterwith can cast SelectedItem back to
        ' FieldInfo, while Text shows each item's string form and is what other methods compare
        ' with ba.cww.
        cboProperty.Items.Add(New FieldInfo(ba.cww, ba.oh, ba.cww, ba.oi, FieldComeFrom.UserDefinedFields))
        cboProperty.Items.Add(New FieldInfo(ba.cwv, ba.oh, ba.cwv, ba.oi, FieldComeFrom.UserDefinedFields))
        cboOperator.Items.AddRange(operatorList)
        cboConnector.Items.AddRange(connectorList)
        btnUpdater.ImageList = ilButtonImages
        ' Image index 0 marks a row that is not yet committed; OnButtonClick validates only while
        ' the clicked button still has it.
        btnUpdater.ImageIndex = 0
        btnUpdater.UseVisualStyleBackColor = True

        ' Keep this order; the panel index arithmetic elsewhere depends on it.
        ControlPanel.Controls.Add(cboProperty)
        ControlPanel.Controls.Add(cboOperator)
        ControlPanel.Controls.Add(txtSiteValue)
        ControlPanel.Controls.Add(cboListType)
        ControlPanel.Controls.Add(cboConnector)
        ControlPanel.Controls.Add(btnUpdater)

    End Sub
    ''' <summary>
    ''' Handles property changes. For a committed row it updates that row's controls, otherwise the
    ''' current row's. Choosing ba.cww swaps the text box for the list-type combo and removes ba.kz
    ''' and ba.le from the operator list; any other property shows the text box again but does not
    ''' restore those operators here.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        sender.GetType()
        Dim _selectedRow = From row In controlList
                            Where Object.Equals(sender, row.OperatorValue) OrElse _
                                              Object.Equals(sender, row.PropertyValue) OrElse _
                                              Object.Equals(sender, row.ConnectorValue) OrElse _
                                              Object.Equals(sender, row.ConstantValue)
                            Select row

        If _selectedRow.Count > 0 Then
            If Object.Equals(sender, _selectedRow.First.OperatorValue) Then
                _selectedRow.First.OperatorValue = sender
            ElseIf Object.Equals(sender, _selectedRow.First.ConnectorValue) Then
                _selectedRow.First.ConnectorValue = sender
            ElseIf Object.Equals(sender, _selectedRow.First.PropertyValue) Then
                _selectedRow.First.PropertyValue = sender
            ElseIf Object.Equals(sender, _selectedRow.First.ConstantValue) Then
                _selectedRow.First.ConstantValue = sender
            End If
        End If

        ' Only property combos are wired to this handler, so a row is found by matching its
        ' property combo with the sender.
        Dim _siteRow = From rowItem In controlList
                        Where Object.Equals(rowItem.PropertyValue, sender)
                        Select rowItem
        If _siteRow.Count > 0 Then
            Dim newSiteRowselected As SiteFilterInfo = New SiteFilterInfo()
            newSiteRowselected.PropertyValue = _siteRow.First.PropertyValue
            newSiteRowselected.OperatorValue = _siteRow.First.OperatorValue
            newSiteRowselected.ConstantValue = _siteRow.First.ConstantValue
            newSiteRowselected.SiteType = _siteRow.First.SiteType
            newSiteRowselected.ConnectorValue = _siteRow.First.ConnectorValue
            newSiteRowselected.UpdaterValue = _siteRow.First.UpdaterValue

            If newSiteRowselected.PropertyValue.Text.Equals(ba.cww) Then
                newSiteRowselected.ConstantValue.Visible = False
                newSiteRowselected.SiteType.Visible = True
                newSiteRowselected.OperatorValue.Items.Remove(ba.kz)
                newSiteRowselected.OperatorValue.Items.Remove(ba.le)
            Else
                newSiteRowselected.ConstantValue.Visible = True
                newSiteRowselected.SiteType.Visible = False
            End If
        Else
            ' No committed row owns the sender, so it belongs to the uncommitted row, whose
            ' controls are the fields.
            If cboProperty.Text.Equals(ba.cww) Then
                txtSiteValue.Visible = False
                cboListType.Visible = True
                cboOperator.Items.Remove(ba.kz)
                cboOperator.Items.Remove(ba.le)
            Else
                txtSiteValue.Visible = True
                cboListType.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles operator changes. For a committed row with a property other than ba.cww it also puts
    ''' ba.kz and ba.le back, checking Contains first so they are not added twice; the uncommitted
    ''' row never gets them back here.
    ''' </summary>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim _selectedRow = From rowItem In controlList
                        Where Object.Equals(rowItem.OperatorValue, sender)
                        Select rowItem
        If _selectedRow.Count > 0 Then
            Dim newSiteRowselected As SiteFilterInfo = New SiteFilterInfo()
            newSiteRowselected.PropertyValue = _selectedRow.First.PropertyValue
            newSiteRowselected.OperatorValue = _selectedRow.First.OperatorValue
            newSiteRowselected.ConstantValue = _selectedRow.First.ConstantValue
            newSiteRowselected.SiteType = _selectedRow.First.SiteType
            newSiteRowselected.ConnectorValue = _selectedRow.First.ConnectorValue
            newSiteRowselected.UpdaterValue = _selectedRow.First.UpdaterValue

            If newSiteRowselected.PropertyValue.Text.Equals(ba.cww) Then
                newSiteRowselected.ConstantValue.Visible = False
                newSiteRowselected.SiteType.Visible = True
                newSiteRowselected.OperatorValue.Items.Remove(ba.kz)
                newSiteRowselected.OperatorValue.Items.Remove(ba.le)
            Else
                newSiteRowselected.ConstantValue.Visible = True
                newSiteRowselected.SiteType.Visible = False
                If Not newSiteRowselected.OperatorValue.Items.Contains(ba.kz) Then
                    newSiteRowselected.OperatorValue.Items.Add(ba.kz)
                End If
                If Not newSiteRowselected.OperatorValue.Items.Contains(ba.le) Then
                    newSiteRowselected.OperatorValue.Items.Add(ba.le)
                End If

            End If

        Else
            ' The sender belongs to the uncommitted row, so the same switch is applied to the
            ' field controls.
            If cboProperty.Text.Equals(ba.cww) Then
                txtSiteValue.Visible = False
                cboListType.Visible = True

                cboOperator.Items.Remove(ba.kz)
                cboOperator.Items.Remove(ba.le)
            Else
                txtSiteValue.Visible = True
                cboListType.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The uncommitted row's button commits it, and a committed row's button deletes that row.
    ''' Validation reads the current-row fields and runs only while the clicked button has
    ''' ImageIndex 0.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedButton As Button = sender
        Dim _selectedRow = From rowItem In controlList
                       Where Object.Equals(rowItem.UpdaterValue, selectedButton)
                       Select rowItem
        Dim isValid As Boolean = True
        ' Each later check also requires isValid, so checking stops at the first failure and only
        ' one warning is shown.
        If selectedButton.ImageIndex = 0 Then
            If ((String.IsNullOrEmpty(cboProperty.Text)) And (cboProperty.SelectedItem Is Nothing)) Then
                MessageBox.Show(ba.nw, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
            End If
            If (cboOperator.SelectedItem Is Nothing) And isValid Then
                MessageBox.Show(ba.ny, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
            End If
            If (txtSiteValue.Visible And txtSiteValue.Enabled) And isValid Then
                ' An empty text value is accepted when the property text equals ba.kv().
                If String.IsNullOrEmpty(txtSiteValue.Text) And Not cboProperty.Text.Equals(ba.kv()) Then
                    MessageBox.Show(ba.nz, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isValid = False
                End If
            End If
            If cboListType.Visible And isValid Then
                If String.IsNullOrEmpty(cboListType.Text) Then
                    MessageBox.Show(ba.nz, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isValid = False
                End If
            End If
            If cboConnector.SelectedItem Is Nothing And isValid Then
                MessageBox.Show(ba.oa, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
            End If

        End If
        If isValid Then
            ' A match means the clicked button belongs to a committed row, so that row is deleted.
            If _selectedRow.Count > 0 Then
                counter = counter - 1
                Dim filterIndex As Integer = _selectedRow.First.Count
                Dim removedRow As SiteFilterInfo = _selectedRow.First
                controlList.Remove(_selectedRow.First)
                ' The button is the last of its row's six controls, so removing at its index and
                ' then at the five indexes before it deletes the whole row without shifting any
                ' index still to be removed. Example: a button at 11 removes 11, 10, 9, 8, 7 and
                ' 6.
                Dim selectedCtrlInex As Object = ControlPanel.Controls.IndexOf(selectedButton)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex - 1)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex - 2)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex - 3)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex - 4)
                ControlPanel.Controls.RemoveAt(selectedCtrlInex - 5)
                ' The controls are disposed only after they have been taken off the panel.
                removedRow.PropertyValue.Dispose()
                removedRow.OperatorValue.Dispose()
                removedRow.ConstantValue.Dispose()
                removedRow.SiteType.Dispose()
                removedRow.ConnectorValue.Dispose()
                removedRow.UpdaterValue.Dispose()

                ' Rows after the removed one move up one place, so from its old 0-based index
                ' onward each row's Count and name suffix become index+1. Example: removing Count
                ' 2 of three rows gives startIndex 1, and the old third row becomes Count 2.
                Dim startIndex As Integer = filterIndex - 1
                For index = startIndex To controlList.Count - 1 Step 1
                    controlList(index).Count = (index + 1)
                    controlList(index).PropertyValue.Name = ba.ob & (index + 1)
                    controlList(index).ConnectorValue.Name = ba.oc & (index + 1)
                    controlList(index).OperatorValue.Name = ba.od & (index + 1)
                    controlList(index).ConstantValue.Name = ba.oe & (index + 1)
                    controlList(index).UpdaterValue.Name = ba.of & (index + 1)
                    controlList(index).SiteType.Name = ba.dad & (index + 1)
                Next
            Else
                ' Incremented first so the new row's Count equals the number of committed rows.
                counter = counter + 1
                ' The new image, grey background and navy text mark the row as committed.
                btnUpdater.Image = ilButtonImages.Images(1)
                cboProperty.BackColor = SystemColors.Control
                cboOperator.BackColor = SystemColors.Control
                cboConnector.BackColor = SystemColors.Control
                txtSiteValue.BackColor = SystemColors.Control
                cboListType.BackColor = SystemColors.Control
                cboProperty.ForeColor = Color.Navy
                cboOperator.ForeColor = Color.Navy
                cboConnector.ForeColor = Color.Navy
                txtSiteValue.ForeColor = Color.Navy
                cboListType.ForeColor = Color.Navy
                Dim currentRow As New SiteFilterInfo()
                currentRow.PropertyValue = cboProperty
                currentRow.OperatorValue = cboOperator
                currentRow.ConnectorValue = cboConnector
                currentRow.ConstantValue = txtSiteValue
                currentRow.UpdaterValue = btnUpdater
                currentRow.SiteType = cboListType
                currentRow.Count = counter
                controlList.Add(currentRow)

                ' A fresh blank row becomes the current row.
                ShowCondition()
            End If
        End If
    End Sub

    Private Sub ShowCondition()
        AddRow()
    End Sub

    ''' <summary>
    ''' Checks the uncommitted row only if it has a property, then rebuilds every stored rule from
    ''' the committed rows plus that row and builds the query. If nothing was entered anywhere, it
    ''' still clears the stored rules and closes with OK. A failed check leaves the dialog open and
    ''' the rules untouched.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim isValid As Boolean = True
        If (Not (String.IsNullOrEmpty(cboProperty.Text))) Or (controlList.Count > 0) Then
            Dim currentRow As New SiteFilterInfo()
            If Not String.IsNullOrEmpty(cboProperty.Text) Then
                If (cboOperator.SelectedItem Is Nothing) And isValid Then
                    MessageBox.Show(ba.ny, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    isValid = False
                End If
                If (txtSiteValue.Visible And txtSiteValue.Enabled) And isValid Then
                    If String.IsNullOrEmpty(txtSiteValue.Text) And Not cboProperty.Text.Equals(ba.kv()) Then
                        MessageBox.Show(ba.nz, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        isValid = False
                    End If
                End If
                If cboListType.Visible And isValid Then
                    If String.IsNullOrEmpty(cboListType.Text) Then
                        MessageBox.Show(ba.nz, ba.nx, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        isValid = False
                    End If
                End If
            End If
            If isValid Then
                ' The list is cleared only after validation, so it is rebuilt from scratch by the loop below.
                _taskSettings.WebMetadataRules.Clear()
                _taskSettings.WebRuleSettings.ApplyMigrationCondition = True
                _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied = True
                If controlList.Count > 0 Then
                    ' Committed rows fill panel indexes 0 to Count*6-1, so the uncommitted row
                    ' starts at Count*6. Example: two committed rows occupy 0 to 11 and the
                    ' current property combo is at 12; the +1 to +5 offsets follow AddRow's Add
                    ' order.
                    Dim lastrowItem = controlList.Count * 6
                    ' The uncommitted row is included only if its property combo has text.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(lastrowItem).Text) Then
                        currentRow.PropertyValue = ControlPanel.Controls(lastrowItem)
                        currentRow.OperatorValue = ControlPanel.Controls(lastrowItem + 1)
                        currentRow.ConstantValue = ControlPanel.Controls(lastrowItem + 2)
                        currentRow.SiteType = ControlPanel.Controls(lastrowItem + 3)
                        currentRow.ConnectorValue = ControlPanel.Controls(lastrowItem + 4)
                        currentRow.UpdaterValue = ControlPanel.Controls(lastrowItem + 5)
                        controlList.Add(currentRow)
                    End If
                Else
                    ' With no committed rows, the current row is the first six controls.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                        currentRow.PropertyValue = ControlPanel.Controls(0)
                        currentRow.OperatorValue = ControlPanel.Controls(1)
                        currentRow.ConstantValue = ControlPanel.Controls(2)
                        currentRow.SiteType = ControlPanel.Controls(3)
                        currentRow.ConnectorValue = ControlPanel.Controls(4)
                        currentRow.UpdaterValue = ControlPanel.Controls(5)
                        controlList.Add(currentRow)
                    End If
                End If
                ' Each rule is prefixed with the connector of the row before it. Example: rows A,
                ' B and C with connectors X and Y get the prefixes empty, X and Y, so the last
                ' row's connector is not used.
                Dim loopCounter As Integer = 0
                For Each controlItem In controlList
                    If controlList.Count = 1 Then
                        AddFilterwith(String.Empty, controlItem)
                    ElseIf controlList.Count > 1 Then
                        Dim operatorText As String = String.Empty
                        If loopCounter > 0 Then
                            operatorText = controlList(loopCounter - 1).ConnectorValue.Text
                        End If
                        loopCounter = loopCounter + 1
                        AddFilterwith(operatorText, controlItem)
                    End If

                Next
                If controlList.Count > 0 Then
                    _camlQuery = CreateCamlQuery(controlList)
                Else
                    _camlQuery = String.Empty
                End If
            End If
        Else
            ' Nothing was entered at all, so the stored rules are simply emptied.
            _taskSettings.WebMetadataRules.Clear()
            _taskSettings.WebRuleSettings.ApplyMigrationCondition = True
            _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied = True
        End If
        If isValid Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        Dim newRowselected As SiteFilterInfo = New SiteFilterInfo()
        If controlList.Count > 0 Then
            Dim lastItem As Integer = controlList.Count * 6
            newRowselected.PropertyValue = ControlPanel.Controls(lastItem)
            newRowselected.OperatorValue = ControlPanel.Controls(lastItem + 1)
            newRowselected.ConstantValue = ControlPanel.Controls(lastItem + 2)
            newRowselected.SiteType = ControlPanel.Controls(lastItem + 3)
            controlList.Add(newRowselected)
        Else
            If Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                newRowselected.PropertyValue = ControlPanel.Controls(0)
                newRowselected.OperatorValue = ControlPanel.Controls(1)
                newRowselected.ConstantValue = ControlPanel.Controls(2)
                newRowselected.SiteType = ControlPanel.Controls(3)
                newRowselected.ConnectorValue = ControlPanel.Controls(4)
                newRowselected.UpdaterValue = ControlPanel.Controls(5)
                controlList.Add(newRowselected)
            End If
        End If
        ' Resetting the list and counter makes the next AddRow name its controls with suffix 0
        ' again, like the first row.
        controlList.Clear()
        counter = 0
        ' The controls are copied out before Clear so they can still be disposed afterwards; the
        ' panel then gets one new blank row.
        Dim oldControls(ControlPanel.Controls.Count - 1) As Control
        ControlPanel.Controls.CopyTo(oldControls, 0)
        ControlPanel.Controls.Clear()
        For Each oldControl As Control In oldControls
            oldControl.Dispose()
        Next
        AddRow()
    End Sub

    ''' <summary>
    ''' Turns one row into a MigrationRules entry appended to WebMetadataRules, with a display
    ''' string and an internal string built from the same parts. strAndOr is the previous row's
    ''' connector, or empty for a first or lone row. The value comes from whichever of the text box
    ''' and list-type combo is visible. An exception is logged and that row is skipped.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal control As SiteFilterInfo)
        Dim propertyname As String
        Dim listNamerule As String
        Dim propertyValue As FieldInfo
        Dim siteVal As String

        Dim rule As RuleInfo = Nothing
        Dim subRule As SubRuleInfo = Nothing
        Try
            propertyValue = control.PropertyValue.SelectedItem
            If control.ConstantValue.Visible Then
                siteVal = control.ConstantValue.Text
            ElseIf control.SiteType.Visible Then
                siteVal = control.SiteType.Text
            End If

            ' A sub-rule is made only for a user-defined field with an empty FieldInternalName;
            ' the rule then gets an empty internal string and carries the sub-rule instead.
            If (propertyValue.FieldFrom = FieldComeFrom.UserDefinedFields) Then
                subRule = Nothing
                If (String.IsNullOrEmpty(propertyValue.FieldInternalName)) Then
                    subRule = New SubRuleInfo(propertyValue.FieldName, "", control.OperatorValue.Text, siteVal, propertyValue.FieldType, strAndOr)
                End If
            End If
            ' Operators ba.kv and ba.kw take no value, so neither string contains one.
            If control.OperatorValue.Text = ba.kv OrElse control.OperatorValue.Text = ba.kw Then
                listNamerule = strAndOr & ba.kx & propertyValue.InternalName & ba.ky & control.OperatorValue.Text
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text
            ElseIf control.OperatorValue.Text = ba.kz Then
                listNamerule = strAndOr & ba.kx & propertyValue.InternalName & ba.la & StringFormat.Quotes(siteVal & ba.lb)
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
            ElseIf control.OperatorValue.Text = ba.lc Then
                listNamerule = strAndOr & ba.kx & propertyValue.InternalName & ba.la & StringFormat.Quotes(ba.lb & siteVal)
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
            ElseIf control.OperatorValue.Text = ba.ld Then
                listNamerule = strAndOr & ba.kx & propertyValue.InternalName & ba.la & StringFormat.Quotes(ba.lb & siteVal & ba.lb)
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
            ElseIf control.OperatorValue.Text = ba.le Then
                ' The internal string joins three conditions on the same field inside ba.lf and
                ' ba.ll, while the display string keeps the single-condition form.
                listNamerule = strAndOr & ba.lf & propertyValue.InternalName & ba.la & StringFormat.Quotes(ba.lg & siteVal & ba.lh) & ba.li & propertyValue.InternalName & ba.lj & StringFormat.Quotes(siteVal) & ba.lk & propertyValue.InternalName & ba.la & StringFormat.Quotes(ba.lb & siteVal & ba.lb) & ba.ll
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
            Else
                listNamerule = strAndOr & ba.kx & propertyValue.InternalName & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
                propertyname = strAndOr & ba.kx & propertyValue.ToString() & ba.ky & control.OperatorValue.Text & ba.jd & StringFormat.Quotes(siteVal)
            End If
            If subRule IsNot Nothing Then
                rule = New RuleInfo(propertyname, "")
            Else
                rule = New RuleInfo(propertyname, listNamerule)
            End If

            rule.SubRule = subRule

            ' Load later parses this DisplayRule, so the display layout built above and Load's
            ' parsing must change together.
            Dim MigrationRuleInfo As New MigrationRules(rule.DisplayRule, rule.InternalRule)
            If Not rule.SubRule Is Nothing Then
                MigrationRuleInfo.SubRules = New MetadataSubRules(rule.SubRule.DisplayName, rule.SubRule.InternalName, rule.SubRule.RuleOperator, rule.SubRule.Value, rule.SubRule.Type, rule.SubRule.Relation)
            End If

            _taskSettings.WebMetadataRules.Add(MigrationRuleInfo)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.mz, ba.na, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds an XML query under a root element named ba.nr. Each row becomes an element named by
    ''' GetOperator, holding a field element whose ba.nu attribute is the property text and, except
    ''' for ba.kv and ba.kw, a value element. Several rows nest left-deep under elements named by
    ''' each previous row's connector: rows A, B and C with connectors X and Y give Y(X(A, B), C).
    ''' </summary>
    Public Function CreateCamlQuery(ByVal rules As List(Of SiteFilterInfo)) As String
        Dim camlDoc As New XmlDocument
        Try
            Dim Query As XmlElement = camlDoc.CreateElement(ba.nr)
            If rules.Count = 1 Then
                Dim field As XmlElement = camlDoc.CreateElement(ba.ns)
                Dim value As XmlElement = camlDoc.CreateElement(ba.nt)
                field.SetAttribute(ba.nu, rules(0).PropertyValue.Text)
                If rules(0).ConstantValue.Visible Then
                    value.InnerText = rules(0).ConstantValue.Text
                ElseIf rules(0).SiteType.Visible Then
                    value.InnerText = rules(0).SiteType.Text
                End If
                ' The operator text becomes an element name, so CreateElement throws if it is not
                ' a valid XML name.
                Dim operatorName As XmlElement = camlDoc.CreateElement(GetOperator(rules(0).OperatorValue.Text))
                operatorName.AppendChild(field)
                If Not (rules(0).OperatorValue.Text.Equals(ba.kv) Or _
                rules(0).OperatorValue.Text.Equals(ba.kw)) Then
                    operatorName.AppendChild(value)
                End If
                Query.AppendChild(operatorName)
            ElseIf rules.Count > 0 Then
                Dim rule As XmlElement
                For index = 0 To rules.Count - 1
                    Dim field As XmlElement = camlDoc.CreateElement(ba.ns)
                    Dim value As XmlElement = camlDoc.CreateElement(ba.nt)
                    field.SetAttribute(ba.nu, rules(index).PropertyValue.Text)
                    If rules(index).ConstantValue.Visible Then
                        value.InnerText = rules(index).ConstantValue.Text
                    ElseIf rules(index).SiteType.Visible Then
                        value.InnerText = rules(index).SiteType.Text
                    End If
                    Dim operatorName As XmlElement = camlDoc.CreateElement(GetOperator(rules(index).OperatorValue.Text))
                    operatorName.AppendChild(field)
                    If Not (rules(index).OperatorValue.Text.Equals(ba.kv) Or _
                    rules(index).OperatorValue.Text.Equals(ba.kw)) Then
                        operatorName.AppendChild(value)
                    End If

                    If index = 0 Then
                        rule = operatorName
                    ElseIf index = 1 Then
                        ' The connector text is used directly as the element name, with the tree
                        ' built so far as its first child.
                        Dim connector As XmlElement = camlDoc.CreateElement(rules(index - 1).ConnectorValue.Text)
                        connector.AppendChild(rule)
                        connector.AppendChild(operatorName)
                        rule = connector
                    Else
                        Dim connector As XmlElement = camlDoc.CreateElement(rules(index - 1).ConnectorValue.Text)
                        connector.AppendChild(rule)
                        connector.AppendChild(operatorName)
                        rule = connector
                    End If
                Next
                Query.AppendChild(rule)
            End If
            ' The root is appended only here, so an exception anywhere above leaves the document
            ' empty and no query text is returned.
            camlDoc.AppendChild(Query)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.mz, ba.nv, ex.Message)
        End Try
        Return IndentCAML(camlDoc)
    End Function

    ''' <summary>
    ''' Maps a display operator to the element name used in the query. ba.le maps to itself and any
    ''' unrecognised text passes through unchanged.
    ''' </summary>
    Private Function GetOperator(ByVal displayName As String) As Object
        Dim caml As String = String.Empty
        Try
            Select Case displayName
                Case ba.kz
                    caml = ba.ni
                Case ba.le
                    caml = ba.le
                Case ba.lc
                    caml = ba.nj
                Case ba.nc
                    caml = ba.nk
                Case ba.nd
                    caml = ba.nl
                Case ba.ne
                    caml = ba.nm
                Case ba.nf
                    caml = ba.nn
                Case ba.ng
                    caml = ba.no
                Case ba.nh
                    caml = ba.ebl
                Case ba.kv
                    caml = ba.np
                Case ba.kw
                    caml = ba.nq
                Case Else
                    caml = displayName
            End Select
        Catch ex As Exception

        End Try
        Return caml
    End Function

    ''' <summary>
    ''' Serialises the document's child nodes with 3-space indentation and single-quoted attributes
    ''' into a UTF-16 memory stream, then reads them back as text; a null document gives Nothing.
    ''' </summary>
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String
        Dim _queryText As String = Nothing
        If queryDocument IsNot Nothing Then
            Dim _resultStream As MemoryStream = New MemoryStream
            Dim _XmlWriter As XmlTextWriter = New XmlTextWriter(_resultStream, System.Text.Encoding.Unicode)
            Dim _StreamReader As StreamReader = Nothing

            Try
                _XmlWriter.Formatting = Formatting.Indented
                _XmlWriter.QuoteChar = "'"c
                _XmlWriter.Indentation = 3
                queryDocument.WriteContentTo(_XmlWriter)
                _XmlWriter.Flush()
                _resultStream.Flush()
                ' Without rewinding, ReadToEnd would start at the end of the stream and return
                ' nothing.
                _resultStream.Position = 0
                _StreamReader = New StreamReader(_resultStream)
                _queryText = _StreamReader.ReadToEnd

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.mz, ba.nb, ex.Message)
            Finally
                _XmlWriter.Close()
                _resultStream.Close()
                _StreamReader.Close()
            End Try
        End If
        Return _queryText
    End Function

    ''' <summary>
    ''' Reads the operator and value back from the text after the first ba.iz of a display rule.
    ''' ba.kv and ba.kw, compared ignoring case, have no value. Any text containing ba.kz is read as
    ''' that operator, with the value taken from the characters after its length. Otherwise the
    ''' operator ends at the first ba.jd. Errors are swallowed and return an empty value.
    ''' </summary>
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String) As Object
        Dim SiteValue As String = String.Empty
        Try
            Dim operatorInd As Integer = operatorRule.IndexOf(ba.iz)
            Dim removechar() As Char = {"#"c, " "c, "'"c, "("c, ")"c}
            operatorRule = operatorRule.Substring(operatorInd + 1).Trim

            If (String.Equals(operatorRule, ba.kv, StringComparison.InvariantCultureIgnoreCase) _
            OrElse String.Equals(operatorRule, ba.kw, StringComparison.InvariantCultureIgnoreCase)) Then
                operatorName = operatorRule
            ElseIf operatorRule.Contains(ba.kz) Then
                operatorName = ba.kz
                SiteValue = operatorRule.Substring(operatorName.Length).Trim(removechar)
            Else
                ' If ba.jd is missing, IndexOf returns -1, Substring throws and the value comes
                ' back empty.
                Dim operatorEndIndex = operatorRule.IndexOf(ba.jd)
                operatorName = operatorRule.Substring(0, operatorEndIndex)
                ' Example: text of length 12 with ba.jd at 4 gives Substring(4, 8), characters 4
                ' to 11 with ba.jd included; only trailing characters are trimmed here, and Load
                ' trims the start.
                Dim index As Integer = operatorRule.Length - operatorEndIndex
                SiteValue = operatorRule.Substring(operatorEndIndex, index).TrimEnd(removechar)
            End If

        Catch ex As Exception

        End Try
        Return SiteValue
    End Function
End Class
End Namespace
