' Builds filter conditions for a SharePoint export, one row of WinForms controls per condition,
' and turns the rows into two outputs: export rule strings and a CAML Where query. The last row in
' the panel is the editing row, held in the form's control fields; clicking its button validates
' it, moves it into the committed row list and adds a fresh editing row below. Committed rows
' share the same event handlers, which tell rows apart by searching the committed list for the
' sender. On OK the editing row is committed too, then each row goes through CreateFilterBy and
' CreateCamlQuery. Existing rules passed to the constructor are parsed back into rows when the
' form loads.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text


Namespace Pelvera.SharePoint.Remoting.UI
''' <summary>
''' Every row adds exactly nine controls to ControlPanel, in the order set by AddRow, and several
''' methods reach a row's controls by index from that layout. Keep AddRow, the OK handler, the clear
''' handler and the remove code in OnButtonClick in step whenever a control is added or reordered.
''' </summary>
Public Class BuildFilterConditionDialog

#Region "Variable Declaration"

    ''' <summary>
    ''' Number of committed rows. It supplies the suffix for new control names and the Count stored
    ''' on each committed row, and it drops back to zero when the panel is cleared.
    ''' </summary>
    Private EachRowCount As Integer = 0

    ''' <summary>
    ''' The nine fields below always point at the controls of the current editing row. AddRow
    ''' replaces them each time, so committed rows are reached only through rowinf or by index in
    ''' ControlPanel.
    ''' </summary>
    Private PropertyValue As ComboBox
    Private OperatorValue As ComboBox
    Private ConstantValue As TextBox
    Private dtp As DateTimePicker
    Private btnUpdate As Button
    Private ConnectorValue As ComboBox
    Private cbxModifiedDate As ComboBox
    Private btnRemove As Button
    Private FieldType As ComboBox
    Private BooleanValue As ComboBox

    ''' <summary>
    ''' Full operator list given to each new row. The selection handlers later add or remove entries
    ''' per field type, and they add "Changed" only for the Created and Modified properties.
    ''' </summary>
    Private comboOperator() As String = {"<", "<=", "=", "<>", ">", ">=", "Contains", "Starts With", "Is Null", "Is Not Null"}
    Private arrConnector() As String = {"And", "Or"}
    ''' <summary>
    ''' Choices shown when the operator is "Changed". CreateFilterBy and GetFieldValue compare
    ''' against these exact texts, so renaming one here also means changing those comparisons.
    ''' </summary>
    Private ArrModifiedVlaue() As String = {"This Week", "This Month", "Last Week", "Last Month", "Last 7 days", "Last 14 days", _
                                            "Today", "Yesterday", "Since Last Export in SPListX"}
    ''' <summary>
    ''' Field types offered in each row's type combo. The handlers only compare the selected text
    ''' against Text, Boolean, Number, Currency and DateTime, so any other type is handled like
    ''' Text.
    ''' </summary>
    Private ArrFieldType() As String = {"Text", "BCS", "Boolean", "Choice", "Currency", "DateTime", "Lookup", "Number", "User", "Taxonomy"}
    ''' <summary>
    ''' Fields offered in the property combos. It is seeded by the constructor, extended in OnLoad
    ''' with the caller's field names, and grows when the user types a new property name. Each row
    ''' copies the list when it is created, so later additions show up only in rows built afterwards
    ''' or after an explicit refresh.
    ''' </summary>
    Private onlyFil As New List(Of FieldInfo)()

    ''' <summary>
    ''' Committed rows in screen order. The connector of each entry joins it to the entry after it,
    ''' which is why both output builders read the connector from index i - 1.
    ''' </summary>
    Private rowinf As New List(Of RuleInformation)()

    ''' <summary>
    ''' Set once by the constructor. It selects the folder-level or the item-level set of system
    ''' fields.
    ''' </summary>
    Private bQueryFolder As Boolean = False
    ''' <summary>
    ''' Indented CAML text built when OK succeeds and returned by Query. It stays empty if the
    ''' dialog is cancelled or closed with no condition.
    ''' </summary>
    Private m_sQuery As String = String.Empty

    ''' <summary>
    ''' Name most recently registered by OnPropertyChanged for a property typed by hand. While it is
    ''' set, further keystrokes rename that single entry instead of adding new ones. CheckError
    ''' clears it after a successful validation.
    ''' </summary>
    Private strExportRule As String = String.Empty

#End Region

#Region "constructor"
    ''' <summary>
    ''' The rule and field-name lists are reference types, so the dialog works on the caller's own
    ''' lists. Changes made through ExportRuleList and FieldNameCollection are seen by the caller
    ''' without any copying back.
    ''' </summary>
    Public Sub New(ByVal IsFolderQuey As Boolean, ByVal exportRule As List(Of ExportRules), ByVal fieldNames As List(Of FieldNameCollection))
        InitializeComponent()
        Me.bQueryFolder = IsFolderQuey
        Me.objExportRules = exportRule
        Me.objFieldNames = fieldNames

        ' Add any initialization after the InitializeComponent() call.
        onlyFil.Add(New FieldInfo("Created", "SharePoint", "Created", "DateTime", FieldComeFrom.SharePointSystemFields))
        onlyFil.Add(New FieldInfo("Modified", "SharePoint", "Modified", "DateTime", FieldComeFrom.SharePointSystemFields))
        onlyFil.Add(New FieldInfo("Modified By", "SharePoint", "Modified By", "User", FieldComeFrom.SharePointSystemFields))
        onlyFil.Add(New FieldInfo("Created By", "SharePoint", "Created By", "User", FieldComeFrom.SharePointSystemFields))
        onlyFil.Add(New FieldInfo("Content Type Name", "SharePoint", "Content Type Name", "Text", FieldComeFrom.SharePointSystemFields))
        onlyFil.Add(New FieldInfo("Approval Status", "SharePoint", "Approval Status", "Text", FieldComeFrom.SharePointSystemFields))

        ' Folder queries offer folder name and URL fields. Item queries offer item name, size,
        ' extension and base URL instead. "File Size (in KB)" is shown to the user, but the output
        ' builders write its values multiplied by 1024 under the name "File Size".
        If Me.bQueryFolder Then
            onlyFil.Add(New FieldInfo("Folder Name", "SharePoint", "Folder Name", "Text", FieldComeFrom.SharePointSystemFields))
            onlyFil.Add(New FieldInfo("Folder Relative URL", "SharePoint", "Folder Relative URL", "Text", FieldComeFrom.SharePointSystemFields))
        Else
            onlyFil.Add(New FieldInfo("Item Name", "SharePoint", "Item Name", "Text", FieldComeFrom.SharePointSystemFields))
            onlyFil.Add(New FieldInfo("File Size (in KB)", "SharePoint", "File Size", "Number", FieldComeFrom.SharePointSystemFields))
            onlyFil.Add(New FieldInfo("File Extension", "SharePoint", "File Extension", "Text", FieldComeFrom.SharePointSystemFields))
            onlyFil.Add(New FieldInfo("Item Relative Base URL", "SharePoint", "Item Relative Base URL", "Text", FieldComeFrom.UserDefinedFields))

        End If


        ' The window title and description follow the query level. The description panel and group
        ' box are resized for the description text of each level.
        If (IsFolderQuey) Then
            Me.Text = "Folder Level Filter"
            lbDescription.Text = "Specify condition to apply at the folder level. " & _
                                 "For example, you can export folders when [‘Created By' = 'John Doe']."
            descriptionPanel.Size = New System.Drawing.Point(608, 28)
            gbDescription.Location = New System.Drawing.Point(-8, 25)
        Else
            Me.Text = "File or Item Level Filter"
            lbDescription.Text = "Specify condition to apply at the file or item level, including custom metadata. " & _
                                 "For example, you can export files or items when [‘Company Name' = 'Contoso']."
            descriptionPanel.Size = New System.Drawing.Point(608, 37)
            gbDescription.Location = New System.Drawing.Point(-8, 32)
        End If
    End Sub
#End Region

#Region "Buttons"

    ''' <summary>
    ''' Commits the editing row if its property is filled in and then rebuilds everything the caller
    ''' reads. The export rule list is cleared and refilled from every row, and Query is set to the
    ''' new CAML text. If validation fails, returnOK stays False and the dialog stays open so the
    ''' user can correct the row. Exceptions are logged and also leave the dialog open.
    ''' </summary>
    Private Sub Ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim returnOK = True
            ' The outer Else covers a blank editing row with no committed rows. In that case the
            ' export rules are cleared and the dialog closes with OK, leaving Query as it was.
            If (Not String.IsNullOrEmpty(PropertyValue.Text)) Or (rowinf.Count > 0) Then
                Dim objRuleInformation As New RuleInformation()
                If (rowinf.Count > 0) Then
                    ' The editing row starts right after the committed rows' controls. For
                    ' example, with two committed rows it starts at control index 2 × 9 = 18, so
                    ' its property combo is item 18 and its button is item 26.
                    Dim lstControlCount = rowinf.Count * 9
                    ' An editing row with an empty property is left out without validation, so OK
                    ' still succeeds with only the committed rows.
                    If (Not String.IsNullOrEmpty(ControlPanel.Controls.Item(lstControlCount).Text)) Then
                        returnOK = CheckError()
                        If (returnOK) Then
                            objRuleInformation.PropertyValue = CType(ControlPanel.Controls.Item(lstControlCount), ComboBox)
                            objRuleInformation.FieldType = CType(ControlPanel.Controls.Item(lstControlCount + 1), ComboBox)
                            objRuleInformation.OperatorValue = CType(ControlPanel.Controls.Item(lstControlCount + 2), ComboBox)
                            objRuleInformation.ConstantValue = CType(ControlPanel.Controls.Item(lstControlCount + 3), TextBox)
                            ' Offsets 4 to 6 hold the Boolean combo, the date picker and the
                            ' date-range combo in some order. The type of the control at offset 4
                            ' and the control names decide which is which. With AddRow's order,
                            ' offset 4 is the combo named "BooleanValue…", so the branch at 114 is
                            ' used.
                            If (TypeOf ControlPanel.Controls.Item(lstControlCount + 4) Is DateTimePicker) Then
                                objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 4), DateTimePicker)
                                If (ControlPanel.Controls.Item(lstControlCount + 5).Name.Contains("ModifiedDate")) Then
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 5), ComboBox)
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)
                                Else
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 5), ComboBox)
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)
                                End If


                            ElseIf (TypeOf ControlPanel.Controls.Item(lstControlCount + 4) Is ComboBox) Then
                                If (ControlPanel.Controls.Item(lstControlCount + 4).Name.Contains("BooleanValue")) Then
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 4), ComboBox)
                                    objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 5), DateTimePicker)
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)
                                Else
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)
                                    objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 5), DateTimePicker)
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 4), ComboBox)
                                End If

                            End If

                            ' Offsets 7 and 8 are the same in every layout: the connector combo
                            ' and then the add/remove button.
                            objRuleInformation.ConnectorValue = CType(ControlPanel.Controls.Item(lstControlCount + 7), ComboBox)
                            objRuleInformation.UpdaterValue = CType(ControlPanel.Controls.Item(lstControlCount + 8), Button)
                            rowinf.Add(objRuleInformation)
                        End If
                    End If

                Else
                    ' With no committed rows, the editing row is the first row in the panel, so
                    ' its controls are items 0 to 8.
                    If (Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text)) Then
                        returnOK = CheckError()
                        If (returnOK) Then
                            objRuleInformation.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                            objRuleInformation.FieldType = CType(ControlPanel.Controls.Item(1), ComboBox)
                            objRuleInformation.OperatorValue = CType(ControlPanel.Controls.Item(2), ComboBox)
                            objRuleInformation.ConstantValue = CType(ControlPanel.Controls.Item(3), TextBox)
                            If (TypeOf ControlPanel.Controls.Item(4) Is DateTimePicker) Then
                                objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(4), DateTimePicker)
                                If (ControlPanel.Controls.Item(5).Name.Contains("ModifiedDate")) Then
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                Else
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                End If

                            ElseIf (TypeOf ControlPanel.Controls.Item(4) Is ComboBox) Then

                                If (ControlPanel.Controls.Item(4).Name.Contains("BooleanValue")) Then
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                                    objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                Else
                                    objRuleInformation.ModifiedDateValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                                    objRuleInformation.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                                    objRuleInformation.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                End If

                            End If
                            objRuleInformation.ConnectorValue = CType(ControlPanel.Controls.Item(7), ComboBox)
                            objRuleInformation.UpdaterValue = CType(ControlPanel.Controls.Item(8), Button)
                            rowinf.Add(objRuleInformation)
                        End If

                    End If

                End If

                ' Export rules are rebuilt from scratch so that they match the rows exactly. Each
                ' row's prefix is the connector chosen on the row before it. For three rows with
                ' connectors And and Or, the rules start with "", "And" and "Or".
                If (returnOK) Then
                    objExportRules.Clear()
                    Dim i As Integer = 0
                    For Each item As RuleInformation In rowinf
                        ' A single row gets no connector, and with several rows only the first
                        ' gets an empty one. The counter i advances only in the multi-row branch,
                        ' where it indexes the previous row.
                        If rowinf.Count = 1 Then
                            CreateFilterBy(String.Empty, item)
                        ElseIf rowinf.Count > 1 Then
                            Dim connectorValue As String = String.Empty
                            If (i > 0) Then connectorValue = rowinf.Item(i - 1).ConnectorValue.Text
                            i += 1
                            CreateFilterBy(connectorValue, item)
                        End If
                    Next

                    ' rowinf cannot be empty here when the condition at 91 passed through a
                    ' non-empty editing row. It can be empty when the only row had a blank
                    ' property, and then Query is reset to empty text.
                    If rowinf.Count > 0 Then
                        m_sQuery = CreateCamlQuery(rowinf)
                    Else
                        m_sQuery = String.Empty
                    End If

                    ' Clearing the field list after a successful build means later code on this
                    ' instance sees no system or user fields.
                    onlyFil.Clear()
                End If
            Else
                ' No rows and no property means no filter. The caller's rule list is emptied, but
                ' FieldNameCollection keeps any names added while typing.
                objExportRules.Clear()
            End If

            If (returnOK) Then

                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "Ok_Button_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the field list is cleared. The caller's export rules are untouched, while names
    ''' registered during typing stay in the shared field-name list.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        onlyFil.Clear()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' The caller's field names are appended before any row is built, because every row copies
    ''' onlyFil when it is created. Existing rules are parsed back into rows, otherwise one blank
    ''' editing row is shown. The base OnLoad runs last, so Load handlers see the rows already in
    ''' place.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try

            For Each fiel As FieldNameCollection In objFieldNames
                onlyFil.Add(New FieldInfo(fiel.DisplayName, "SharePoint", "", fiel.FieldType, FieldComeFrom.UserDefinedFields))
            Next

            If (objExportRules.Count > 0) Then
                AddHaderDesign(objExportRules)
            Else
                AddRow()
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "OnLoad", ex.Message)
        End Try
        MyBase.OnLoad(e)
    End Sub

#Region "Button click Event"
    ''' <summary>
    ''' Handles the button of every row. If the button belongs to a committed row, that row is
    ''' removed and the later rows are renumbered. If it is the editing row's button, the row is
    ''' validated, committed and followed by a new editing row. The query at 242 is deferred, so it
    ''' is evaluated again at each Count and First call.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim btnUpdater As Button = DirectCast(sender, Button)
            Dim lstColombo = From rowItem In rowinf
                                Where rowItem.UpdaterValue.Equals(btnUpdater)
                                 Select rowItem
            Dim count As Integer = 0
            Dim bRemoveRow As Boolean = True
            ' Validation with the connector check runs only while the button shows image index 0.
            ' The editing row's button is created that way, and its image is changed when the row
            ' is committed.
            If btnUpdater.ImageIndex = 0 Then
                bRemoveRow = CheckError(True)
            End If
            If bRemoveRow Then
                If lstColombo.Count > 0 Then

                    ' A row's nine controls end at its button, so removing from index num downward
                    ' takes out num - 8 through num without shifting any index still to be
                    ' removed. For example, a button at index 17 removes controls 17, 16 and so on
                    ' down to 9.
                    EachRowCount -= 1
                    ' Count is the 1-based position stored when the row was committed, so count -
                    ' 1 is the list index the later rows have moved down to.
                    count = lstColombo.First.Count
                    rowinf.Remove(lstColombo.First)
                    Dim num = ControlPanel.Controls.IndexOf(btnUpdater)
                    ControlPanel.Controls.RemoveAt(num)
                    ControlPanel.Controls.RemoveAt(num - 1)
                    ControlPanel.Controls.RemoveAt(num - 2)
                    ControlPanel.Controls.RemoveAt(num - 3)
                    ControlPanel.Controls.RemoveAt(num - 4)
                    ControlPanel.Controls.RemoveAt(num - 5)
                    ControlPanel.Controls.RemoveAt(num - 6)
                    ControlPanel.Controls.RemoveAt(num - 7)
                    ControlPanel.Controls.RemoveAt(num - 8)
                    ' Renumbers the rows that moved up. For example, with three rows, removing the
                    ' second leaves the old third row at index 1, which gets Count 2 and names
                    ' ending in 2. Names and Count are updated together so that the name tests in
                    ' the OK handler keep matching.
                    For i As Integer = count - 1 To rowinf.Count - 1
                        rowinf.Item(i).Count = i + 1
                        rowinf.Item(i).PropertyValue.Name = "Property" & i + 1
                        rowinf.Item(i).FieldType.Name = "FieldType" & i + 1
                        rowinf.Item(i).ConnectorValue.Name = "Connector" & i + 1
                        rowinf.Item(i).OperatorValue.Name = "Operator" & i + 1
                        rowinf.Item(i).ConstantValue.Name = "Value" & i + 1
                        rowinf.Item(i).UpdaterValue.Name = "Updater" & i + 1
                        rowinf.Item(i).ModifiedDateValue.Name = "ModifiedDate" & i + 1
                        rowinf.Item(i).DatePicker.Name = "DatePicker" & i + 1
                        rowinf.Item(i).BooleanValue.Name = "BooleanValue" & i + 1
                    Next
                Else

                    ' The committed row gets the next Count. Its controls stay where they are and
                    ' keep their handlers. Only their colours and the button image change to show
                    ' that the row is fixed.
                    EachRowCount += 1

                    btnUpdate.Image = ilButtonImages.Images(1)
                    PropertyValue.BackColor = SystemColors.Control : OperatorValue.BackColor = SystemColors.Control : ConnectorValue.BackColor = SystemColors.Control
                    ConstantValue.BackColor = SystemColors.Control : cbxModifiedDate.BackColor = SystemColors.Control : FieldType.BackColor = SystemColors.Control : BooleanValue.BackColor = SystemColors.Control
                    PropertyValue.ForeColor = Color.Navy : FieldType.ForeColor = Color.Navy : OperatorValue.ForeColor = Color.Navy : ConnectorValue.ForeColor = Color.Navy : ConstantValue.ForeColor = Color.Navy : cbxModifiedDate.ForeColor = Color.Navy : BooleanValue.ForeColor = Color.Navy : dtp.CalendarForeColor = Color.Navy
                    ' The record only holds references to the live controls. Later edits in a
                    ' committed row are read from these same controls when OK builds the output.
                    Dim objRuleInformation As New RuleInformation()
                    objRuleInformation.PropertyValue = PropertyValue
                    objRuleInformation.OperatorValue = OperatorValue
                    objRuleInformation.ConnectorValue = ConnectorValue
                    objRuleInformation.ConstantValue = ConstantValue
                    objRuleInformation.UpdaterValue = btnUpdate
                    objRuleInformation.DatePicker = dtp
                    objRuleInformation.ModifiedDateValue = cbxModifiedDate
                    objRuleInformation.BooleanValue = BooleanValue
                    objRuleInformation.Count = EachRowCount
                    objRuleInformation.FieldType = FieldType
                    rowinf.Add(objRuleInformation)
                    ' A fresh editing row replaces the control fields, so from here on the
                    ' committed row is reachable only through rowinf.
                    AddRow()

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "OnButtonClick", ex.Message)
        End Try
    End Sub

#End Region

#Region "Ocmbo Select event"


    ''' <summary>
    ''' Runs when any row's property selection changes. For a committed row it rebuilds that row's
    ''' input visibility and operator list from the property and field type. For the editing row it
    ''' hands over to LoadOperators. In both cases the typed value is cleared afterwards, because it
    ''' may not fit the new property.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim myPropertyValue As ComboBox = DirectCast(sender, ComboBox)
            Dim lstColombo = From rowItem In rowinf
                            Where rowItem.PropertyValue.Equals(myPropertyValue)
                            Select rowItem

            ' The new record only bundles references to the found row's controls, so every change
            ' below applies to that row's controls.
            If (lstColombo.Count > 0) Then
                Dim objRuleInformation As New RuleInformation()
                objRuleInformation.PropertyValue = lstColombo.First.PropertyValue
                objRuleInformation.FieldType = lstColombo.First.FieldType
                objRuleInformation.OperatorValue = lstColombo.First.OperatorValue
                objRuleInformation.ConstantValue = lstColombo.First.ConstantValue
                objRuleInformation.DatePicker = lstColombo.First.DatePicker
                objRuleInformation.ModifiedDateValue = lstColombo.First.ModifiedDateValue
                objRuleInformation.BooleanValue = lstColombo.First.BooleanValue
                objRuleInformation.ConnectorValue = lstColombo.First.ConnectorValue
                objRuleInformation.UpdaterValue = lstColombo.First.UpdaterValue

                ' Which input is visible is decided in this order: the "Changed" operator shows
                ' the date-range combo; the Created or Modified property, or the DateTime type,
                ' shows the date picker; the Boolean type shows the 1/0 combo; anything else shows
                ' the text box.
                If objRuleInformation.OperatorValue.Text.Equals("Changed") Then
                    objRuleInformation.ConstantValue.Visible = False
                    objRuleInformation.DatePicker.Visible = False
                    objRuleInformation.ModifiedDateValue.Visible = True
                    objRuleInformation.BooleanValue.Visible = False

                Else
                    If objRuleInformation.PropertyValue.Text.Equals("Modified") OrElse objRuleInformation.PropertyValue.Text.Equals("Created") OrElse objRuleInformation.FieldType.Text.Equals("DateTime") Then
                        objRuleInformation.ConstantValue.Visible = False
                        objRuleInformation.DatePicker.Visible = True
                        objRuleInformation.ModifiedDateValue.Visible = False
                        objRuleInformation.BooleanValue.Visible = False

                    Else
                        If objRuleInformation.FieldType.Text.Equals("Boolean") Then
                            objRuleInformation.ConstantValue.Visible = False
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = True
                        Else
                            objRuleInformation.ConstantValue.Visible = True
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = False
                        End If

                    End If

                End If
                ' "Changed" is offered only for the Created and Modified properties, and it is
                ' removed again when another property is chosen.
                If (objRuleInformation.PropertyValue.Text.Equals("Modified") Or objRuleInformation.PropertyValue.Text.Equals("Created")) Then
                    If Not objRuleInformation.OperatorValue.Items.Contains("Changed") Then
                        objRuleInformation.OperatorValue.Items.Add("Changed")
                    End If
                Else
                    objRuleInformation.OperatorValue.Items.Remove("Changed")
                End If
                ' Text matching is taken away for numeric, currency and date types and for the two
                ' system fields checked here. Any other type gets "Starts With" and "Contains"
                ' appended if they are missing.
                If objRuleInformation.FieldType.Text.Equals("Number") OrElse _
                objRuleInformation.FieldType.Text.Equals("DateTime") OrElse _
                objRuleInformation.FieldType.Text.Equals("Currency") OrElse _
                objRuleInformation.PropertyValue.Text.Equals("Content Type Name") OrElse _
                objRuleInformation.PropertyValue.Text.Equals("Approval Status") Then
                    objRuleInformation.OperatorValue.Items.Remove("Starts With")
                    objRuleInformation.OperatorValue.Items.Remove("Contains")
                Else
                    If Not objRuleInformation.OperatorValue.Items.Contains("Starts With") Then
                        objRuleInformation.OperatorValue.Items.Add("Starts With")
                    End If
                    If Not objRuleInformation.OperatorValue.Items.Contains("Contains") Then
                        objRuleInformation.OperatorValue.Items.Add("Contains")
                    End If
                End If

                ' Copies the selected field's type into the type combo. If no FieldInfo is
                ' selected, the cast throws, and the rest of this pass is skipped and logged.
                objRuleInformation.FieldType.SelectedItem = CType(objRuleInformation.PropertyValue.SelectedItem, FieldInfo).FieldType
                ' The four comparison operators are put at the top of the list, and only when ">"
                ' is missing, so repeated passes do not duplicate them. The Boolean type narrows
                ' the list to "=" and "<>". A later pass adds back only the entries its own branch
                ' adds.
                If objRuleInformation.FieldType.Text.Equals("Number") OrElse objRuleInformation.FieldType.Text.Equals("DateTime") OrElse objRuleInformation.FieldType.Text.Equals("Currency") Then

                    If Not objRuleInformation.OperatorValue.Items.Contains(">") Then
                        objRuleInformation.OperatorValue.Items.Insert(0, ">")
                        objRuleInformation.OperatorValue.Items.Insert(1, "<")
                        objRuleInformation.OperatorValue.Items.Insert(2, ">=")
                        objRuleInformation.OperatorValue.Items.Insert(3, "<=")

                    End If
                Else
                    If objRuleInformation.FieldType.Text.Equals("Boolean") Then
                        objRuleInformation.OperatorValue.Items.Clear()
                        objRuleInformation.OperatorValue.Items.Add("=")
                        objRuleInformation.OperatorValue.Items.Add("<>")
                    Else
                        objRuleInformation.OperatorValue.Items.Remove(">")
                        objRuleInformation.OperatorValue.Items.Remove("<")
                        objRuleInformation.OperatorValue.Items.Remove(">=")
                        objRuleInformation.OperatorValue.Items.Remove("<=")

                    End If
                End If

                ' Null checks need no value, so all three value inputs are disabled for "Is Null"
                ' and "Is Not Null" and enabled again for any other operator.
                If (objRuleInformation.OperatorValue.Text.Equals("Is Null") Or objRuleInformation.OperatorValue.Text.Equals("Is Not Null")) Then
                    objRuleInformation.ConstantValue.Enabled = False
                    objRuleInformation.DatePicker.Enabled = False
                    objRuleInformation.BooleanValue.Enabled = False
                Else
                    objRuleInformation.ConstantValue.Enabled = True
                    objRuleInformation.DatePicker.Enabled = True
                    objRuleInformation.BooleanValue.Enabled = True
                End If

            Else

                ' The sender is not in rowinf, so it is the editing row's property combo. The
                ' second argument keeps LoadOperators from resetting a committed row.
                LoadOperators(myPropertyValue, False)
            End If
            ' Clears the text value of the affected row, or of the editing row when the sender is
            ' not in rowinf.
            If lstColombo.Count > 0 Then lstColombo.First.ConstantValue.Text = String.Empty Else ConstantValue.Text = String.Empty
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "OnSelectionChanged", ex.Message)
        End Try
    End Sub

#End Region

#Region "OnChanged Event"
    ''' <summary>
    ''' Runs when any row's operator changes and only adjusts which value input is visible and
    ''' enabled. The operator list itself is left unchanged.
    ''' </summary>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim myOperatorValue As ComboBox = DirectCast(sender, ComboBox)
            Dim lstColombo = From rowItem In rowinf
                            Where rowItem.OperatorValue.Equals(myOperatorValue)
                            Select rowItem


            ' For a committed row, the date test comes before the Boolean test. For the editing
            ' row in the Else branch, the Boolean type is tested before the date rules.
            If (lstColombo.Count > 0) Then
                Dim objRuleInformation As New RuleInformation()
                objRuleInformation.PropertyValue = lstColombo.First.PropertyValue
                objRuleInformation.FieldType = lstColombo.First.FieldType
                objRuleInformation.OperatorValue = lstColombo.First.OperatorValue
                objRuleInformation.ConstantValue = lstColombo.First.ConstantValue
                objRuleInformation.DatePicker = lstColombo.First.DatePicker
                objRuleInformation.ModifiedDateValue = lstColombo.First.ModifiedDateValue
                objRuleInformation.BooleanValue = lstColombo.First.BooleanValue
                objRuleInformation.ConnectorValue = lstColombo.First.ConnectorValue
                objRuleInformation.UpdaterValue = lstColombo.First.UpdaterValue

                If objRuleInformation.OperatorValue.Text.Equals("Changed") Then
                    objRuleInformation.ConstantValue.Visible = False
                    objRuleInformation.DatePicker.Visible = False
                    objRuleInformation.ModifiedDateValue.Visible = True
                    objRuleInformation.BooleanValue.Visible = False

                Else
                    If objRuleInformation.PropertyValue.Text.Equals("Modified") OrElse objRuleInformation.PropertyValue.Text.Equals("Created") OrElse objRuleInformation.FieldType.Text.Equals("DateTime") Then
                        objRuleInformation.ConstantValue.Visible = False
                        objRuleInformation.DatePicker.Visible = True
                        objRuleInformation.ModifiedDateValue.Visible = False
                        objRuleInformation.BooleanValue.Visible = False
                    Else
                        If objRuleInformation.FieldType.Text.Equals("Boolean") Then
                            objRuleInformation.ConstantValue.Visible = False
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = True
                        Else
                            objRuleInformation.ConstantValue.Visible = True
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = False
                        End If


                    End If

                End If
                If (objRuleInformation.OperatorValue.Text.Equals("Is Null") Or objRuleInformation.OperatorValue.Text.Equals("Is Not Null")) Then
                    objRuleInformation.ConstantValue.Enabled = False
                    objRuleInformation.DatePicker.Enabled = False
                    objRuleInformation.BooleanValue.Enabled = False
                Else
                    objRuleInformation.ConstantValue.Enabled = True
                    objRuleInformation.DatePicker.Enabled = True
                    objRuleInformation.BooleanValue.Enabled = True
                End If
            Else

                ' Editing-row path: it works directly on the control fields, since that row has
                ' not been added to rowinf.
                If myOperatorValue.Text.Equals("Changed") Then
                    ConstantValue.Visible = False
                    dtp.Visible = False
                    cbxModifiedDate.Visible = True
                    BooleanValue.Visible = False
                ElseIf (FieldType.Text.Equals("Boolean")) Then
                    ConstantValue.Visible = False
                    dtp.Visible = False
                    cbxModifiedDate.Visible = False
                    BooleanValue.Visible = True
                Else
                    If PropertyValue.Text.Equals("Modified") OrElse PropertyValue.Text.Equals("Created") OrElse FieldType.Text.Equals("DateTime") Then
                        ConstantValue.Visible = False
                        dtp.Visible = True
                        cbxModifiedDate.Visible = False
                        BooleanValue.Visible = False
                    Else
                        ConstantValue.Visible = True
                        dtp.Visible = False
                        cbxModifiedDate.Visible = False
                        BooleanValue.Visible = False
                    End If
                End If

                If (myOperatorValue.Text.Equals("Is Null") Or myOperatorValue.Text.Equals("Is Not Null")) Then
                    ConstantValue.Enabled = False
                    dtp.Enabled = False
                    BooleanValue.Enabled = False
                Else
                    ConstantValue.Enabled = True
                    dtp.Enabled = True
                    BooleanValue.Enabled = True
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "OnChanged", ex.Message)
        End Try
    End Sub
#End Region

#Region "Property Text Changed"

    ''' <summary>
    ''' Runs on every keystroke in a row's property combo. When the typed text does not match a
    ''' known field, it is registered as a user field with the current type, so it can be used in
    ''' the output and in later sessions.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The sender's row is refreshed first. The lookup below reads the editing row's
            ' property text, so registering new names only applies to the editing row.
            LoadOperators(CType(sender, ComboBox), True)
            ' Name lookup ignores case, so typing "created" finds the system field "Created" and
            ' takes over its DateTime type.
            Dim fieldTypeinfo As FieldInfo = onlyFil.Find(Function(c) c.FieldName.Equals(PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
            If (fieldTypeinfo IsNot Nothing) Then
                FieldType.Text = fieldTypeinfo.FieldType

            Else
                ' The first unknown keystroke adds a field entry. Later ones rename that entry,
                ' because strExportRule then holds its name. For example, typing "Re" then "Reg"
                ' adds "Re", then renames it to "Reg".
                If (String.IsNullOrEmpty(strExportRule)) Then
                    onlyFil.Add(New FieldInfo(PropertyValue.Text, "SharePoint", "", FieldType.Text, FieldComeFrom.UserDefinedFields))
                    objFieldNames.Add(New FieldNameCollection(PropertyValue.Text, FieldType.Text))
                End If
                ' Both lists are searched for the previously registered name and renamed in step,
                ' so onlyFil and the caller's field names keep the same display name.
                Dim fieldinfo As FieldInfo = onlyFil.Find(Function(c) c.FieldName.Equals(strExportRule, StringComparison.InvariantCultureIgnoreCase))
                Dim fieldname As FieldNameCollection = objFieldNames.Find(Function(c) c.DisplayName.Equals(strExportRule, StringComparison.InvariantCultureIgnoreCase))
                If (fieldinfo IsNot Nothing) Then
                    fieldinfo.FieldName = PropertyValue.Text
                End If
                If (fieldname IsNot Nothing) Then

                    fieldname.DisplayName = PropertyValue.Text
                End If
                ' Remembers the current text so that the next keystroke renames this same entry.
                ' It keeps doing so until CheckError succeeds and resets it.
                strExportRule = PropertyValue.Text

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "OnPropertyChanged", ex.Message)
        End Try
    End Sub

#End Region

#Region "Viewfilter Button Click event"

    ''' <summary>
    ''' Removes every row and starts again with one empty editing row numbered 0. Export rules and
    ''' Query are not touched until OK is pressed. The editing row gathered first is added to rowinf
    ''' and then dropped by the Clear at 642 together with the committed rows.
    ''' </summary>
    Private Sub btClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClear.Click
        Try
            Dim objRuleInfo As New RuleInformation()
            If (rowinf.Count > 0) Then
                Dim lstControlCount = rowinf.Count * 9
                objRuleInfo.PropertyValue = CType(ControlPanel.Controls.Item(lstControlCount), ComboBox)
                objRuleInfo.FieldType = CType(ControlPanel.Controls.Item(lstControlCount + 1), ComboBox)
                objRuleInfo.OperatorValue = CType(ControlPanel.Controls.Item(lstControlCount + 2), ComboBox)
                objRuleInfo.ConstantValue = CType(ControlPanel.Controls.Item(lstControlCount + 3), TextBox)
                If (TypeOf ControlPanel.Controls.Item(lstControlCount + 4) Is DateTimePicker) Then
                    objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 4), DateTimePicker)
                    If (ControlPanel.Controls.Item(lstControlCount + 5).Name.Contains("ModifiedDate")) Then
                        objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 5), ComboBox)
                        objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)

                    Else
                        objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 5), ComboBox)
                        objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)

                    End If

                ElseIf (TypeOf ControlPanel.Controls.Item(lstControlCount + 4) Is ComboBox) Then
                    If (ControlPanel.Controls.Item(lstControlCount + 5).Name.Contains("BooleanValue")) Then
                        objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 4), ComboBox)
                        objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 5), DateTimePicker)
                        objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)

                    Else
                        objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(lstControlCount + 6), ComboBox)
                        objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(lstControlCount + 5), DateTimePicker)
                        objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(lstControlCount + 4), ComboBox)

                    End If

                End If
                objRuleInfo.ConnectorValue = CType(ControlPanel.Controls.Item(lstControlCount + 7), ComboBox)
                objRuleInfo.UpdaterValue = CType(ControlPanel.Controls.Item(lstControlCount + 8), Button)
                rowinf.Add(objRuleInfo)

            Else
                If Not String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) Then
                    objRuleInfo.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                    objRuleInfo.FieldType = CType(ControlPanel.Controls.Item(1), ComboBox)
                    objRuleInfo.OperatorValue = CType(ControlPanel.Controls.Item(2), ComboBox)
                    objRuleInfo.ConstantValue = CType(ControlPanel.Controls.Item(3), TextBox)
                    If (TypeOf ControlPanel.Controls.Item(4) Is DateTimePicker) Then
                        objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(4), DateTimePicker)
                        If (ControlPanel.Controls.Item(5).Name.Contains("ModifiedDate")) Then
                            objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                            objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)

                        Else
                            objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                            objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)

                        End If

                    ElseIf (TypeOf ControlPanel.Controls.Item(4) Is ComboBox) Then
                        If (ControlPanel.Controls.Item(5).Name.Contains("BooleanValue")) Then
                            objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                            objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                            objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        Else
                            objRuleInfo.ModifiedDateValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                            objRuleInfo.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                            objRuleInfo.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        End If

                    End If
                    objRuleInfo.ConnectorValue = CType(ControlPanel.Controls.Item(7), ComboBox)
                    objRuleInfo.UpdaterValue = CType(ControlPanel.Controls.Item(8), Button)
                    rowinf.Add(objRuleInfo)
                End If

            End If
            rowinf.Clear()
            ' The controls are copied into an array before the panel is cleared.
            ' ControlCollection.Clear only detaches the controls, and disposing each one releases
            ' its window handle and cuts it off from the shared handlers.
            Dim oldControls As Control() = Me.ControlPanel.Controls.Cast(Of Control)().ToArray()
            Me.ControlPanel.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            EachRowCount = 0
            AddRow()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "btClear_Click", ex.Message)
        End Try

    End Sub
#End Region

#Region "AddRow()"
    ''' <summary>
    ''' Creates the nine controls of a new editing row and points the control fields at them. Names
    ''' get the current EachRowCount as suffix; for example, the first row's controls are
    ''' "Property0", "Operator0" and so on. The add order at the end fixes each control's offset
    ''' within the row's nine-control block.
    ''' </summary>
    Private Sub AddRow()
        Try
            PropertyValue = New ComboBox()
            OperatorValue = New ComboBox()
            ConstantValue = New TextBox()
            dtp = New DateTimePicker()
            btnUpdate = New Button()
            ConnectorValue = New ComboBox()
            cbxModifiedDate = New ComboBox()
            FieldType = New ComboBox()
            BooleanValue = New ComboBox()
            PropertyValue.Name = "Property" & EachRowCount
            OperatorValue.Name = "Operator" & EachRowCount
            ConnectorValue.Name = "Connector" & EachRowCount
            ConstantValue.Name = "Value" & EachRowCount
            btnUpdate.Name = "Updater" & EachRowCount
            cbxModifiedDate.Name = "ModifiedDate" & EachRowCount
            dtp.Name = "DatePicker" & EachRowCount
            FieldType.Name = "FieldType" & EachRowCount
            BooleanValue.Name = "BooleanValue" & EachRowCount

            ' Every row is wired to the same handlers, which find the sender's row by comparing it
            ' with the controls stored in rowinf.
            AddHandler PropertyValue.SelectedIndexChanged, AddressOf OnSelectionChanged
            AddHandler PropertyValue.TextChanged, AddressOf OnPropertyChanged
            AddHandler FieldType.SelectedIndexChanged, AddressOf OnFieldTypeChanged
            AddHandler OperatorValue.SelectedIndexChanged, AddressOf OnChanged
            AddHandler btnUpdate.Click, AddressOf OnButtonClick

            PropertyValue.Width = 150
            OperatorValue.Width = 80
            ConnectorValue.Width = 75
            ConstantValue.Width = 180
            dtp.Width = 180
            btnUpdate.Width = 23
            cbxModifiedDate.Width = 180
            BooleanValue.Width = 180
            FieldType.Width = 75
            ' Only the text box starts visible. The date picker, the date-range combo and the
            ' Boolean combo are shown later by the selection handlers.
            dtp.Visible = False
            cbxModifiedDate.Visible = False
            BooleanValue.Visible = False
            ' The connector, operator, type, range and Boolean combos only take values from their
            ' lists. The property combo accepts free text, which is what allows new field names to
            ' be typed.
            ConnectorValue.DropDownStyle = ComboBoxStyle.DropDownList
            OperatorValue.DropDownStyle = ComboBoxStyle.DropDownList
            FieldType.DropDownStyle = ComboBoxStyle.DropDownList
            cbxModifiedDate.DropDownStyle = ComboBoxStyle.DropDownList
            BooleanValue.DropDownStyle = ComboBoxStyle.DropDownList
            PropertyValue.IntegralHeight = False
            PropertyValue.MaxDropDownItems = 8
            PropertyValue.FlatStyle = FlatStyle.Popup
            OperatorValue.FlatStyle = FlatStyle.Popup
            ConnectorValue.FlatStyle = FlatStyle.Popup
            ConstantValue.BorderStyle = BorderStyle.Fixed3D
            btnUpdate.FlatStyle = FlatStyle.Standard
            cbxModifiedDate.FlatStyle = FlatStyle.Popup
            BooleanValue.FlatStyle = FlatStyle.Popup
            FieldType.FlatStyle = FlatStyle.Popup
            ' The property combo holds the FieldInfo objects themselves. Later code casts
            ' SelectedItem back to FieldInfo to read its type and origin.
            PropertyValue.Items.AddRange(onlyFil.ToArray())
            OperatorValue.Items.AddRange(comboOperator)
            ConnectorValue.Items.AddRange(arrConnector)


            cbxModifiedDate.Items.AddRange(ArrModifiedVlaue)
            FieldType.Items.AddRange(ArrFieldType)
            ' Boolean values are written to the export rule and the CAML Value element exactly as
            ' "1" or "0".
            BooleanValue.Items.Add("1")
            BooleanValue.Items.Add("0")
            ' Image index 0 marks an uncommitted row. OnButtonClick checks this index before
            ' deciding to validate.
            btnUpdate.ImageList = ilButtonImages
            btnUpdate.ImageIndex = 0
            btnUpdate.UseVisualStyleBackColor = True

            ' The offsets are: property 0, type 1, operator 2, text 3, Boolean 4, date picker 5,
            ' date range 6, connector 7, button 8. Changing this order breaks the fixed offsets
            ' used by the OK, clear and remove code.
            ControlPanel.Controls.Add(PropertyValue)
            ControlPanel.Controls.Add(FieldType)
            ControlPanel.Controls.Add(OperatorValue)
            ControlPanel.Controls.Add(ConstantValue)

            ControlPanel.Controls.Add(BooleanValue)
            ControlPanel.Controls.Add(dtp)
            ControlPanel.Controls.Add(cbxModifiedDate)
            ControlPanel.Controls.Add(ConnectorValue)
            ControlPanel.Controls.Add(btnUpdate)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "AddRow", ex.Message)
        End Try
    End Sub
#End Region

#Region "Add control Header Design"
    ''' <summary>
    ''' Rebuilds rows from saved display rules of the form "&lt;connector&gt;[&lt;name&gt;]
    ''' &lt;operator&gt; &lt;value&gt;". Each rule is written into the editing row. When more rules
    ''' follow, that row is then committed by clicking its button, which also creates the row for
    ''' the next rule. The last rule stays in the editing row, where OK picks it up.
    ''' </summary>
    Private Sub AddHaderDesign(ByVal ruleList As List(Of ExportRules))
        Try
            Dim i As Integer = 1

            For Each item As ExportRules In ruleList
                ' Only the first rule needs a new row. Later rows are created by the PerformClick
                ' commit at 849.
                If i = 1 Then

                    AddRow()

                End If
                Dim strCheckValue As String = item.DisplayRule
                Dim strPropertyName As String = String.Empty
                Dim strDataType As String = String.Empty
                Dim strOprate As String = String.Empty
                Dim ConnectorRule As String = String.Empty
                ' Property names are taken from the first bracketed part of the display rule.
                Dim startingOfValue As Integer = strCheckValue.IndexOf("[")
                Dim endOfValue As Integer = strCheckValue.IndexOf("]")

                Dim trimdelimiters() As Char = {"#"c, " "c, "'"c, "("c, ")"c}
                ' A row's connector is stored as the prefix of the following rule. For example, if
                ' the second rule reads "And[Modified] ...", the first row gets "And". The last
                ' row has no following rule, so its connector stays empty.
                If Not i = ruleList.Count Then
                    Dim nextstartingOfValue As Integer = ruleList.Item(i).DisplayRule.IndexOf("[")
                    ConnectorRule = ruleList.Item(i).DisplayRule.Substring(0, nextstartingOfValue).Trim(trimdelimiters)
                Else
                    ConnectorRule = String.Empty
                End If

                ' The value comes back as the return value and the operator through the ByRef
                ' argument. The second argument is still empty at this point.
                strDataType = GetFieldValue(strCheckValue, strPropertyName, strOprate)
                strPropertyName = strCheckValue.Substring(startingOfValue + 1, endOfValue - (startingOfValue + 1)).Trim()
                ' Maps stored names back to the combo entries: "File Size" shows as "File Size (in
                ' KB)", and "Created Date" or "Modified Date" become "Created" or "Modified".
                ' Setting Text raises TextChanged, which runs OnPropertyChanged for the editing
                ' row.
                If (strPropertyName.Equals("File Size")) Then
                    PropertyValue.Text = "File Size (in KB)"
                ElseIf (strPropertyName.Equals("Created Date")) Then
                    PropertyValue.Text = "Created"
                    strPropertyName = "Created"
                ElseIf (strPropertyName.Equals("Modified Date")) Then
                    PropertyValue.Text = "Modified"
                    strPropertyName = "Modified"
                Else
                    PropertyValue.Text = strPropertyName
                End If

                ConnectorValue.Text = ConnectorRule

                ' The field type comes from the field list. It decides whether the value goes into
                ' the date controls, the Boolean combo or the text box.
                Dim propertyTypeinfo As IEnumerable(Of FieldInfo) = onlyFil.Where(Function(item1) item1.FieldName.Equals(strPropertyName, StringComparison.InvariantCultureIgnoreCase)).Select(Function(item1) item1)
                Dim strpropType As String = String.Empty
                If propertyTypeinfo.Count > 0 Then
                    strpropType = propertyTypeinfo.FirstOrDefault.FieldType

                End If
                If strpropType.Equals("DateTime") Then
                    ConstantValue.Visible = False


                    ' A "Changed" rule puts its range option into the date-range combo. Other date
                    ' rules go through the date picker.
                    If strOprate.Contains("Changed") Then


                        cbxModifiedDate.Text = strDataType
                        OperatorValue.Text = "Changed"
                        cbxModifiedDate.Visible = True
                        dtp.Visible = False
                        BooleanValue.Visible = False
                    Else
                        dtp.Visible = True
                        cbxModifiedDate.Visible = False
                        BooleanValue.Visible = False
                        ' Null-check rules carry no date, so the picker keeps its default.
                        If Not strOprate.Equals("Is Null") And Not strOprate.Equals("Is Not Null") Then
                            Dim datevalue As DateTime = DateTime.Now
                            Dim timeZoneLocalIdHour As Integer = -330
                            ' TryParse overwrites the starting value with the parsed time zone Id,
                            ' or with 0 when the Id is not an integer. That result sets the shift
                            ' applied to the parsed date below.
                            Integer.TryParse(TimeZoneInfo.Local.Id, timeZoneLocalIdHour)
                            If DateTime.TryParse(strDataType.Trim(trimdelimiters), datevalue) Then
                                Dim deminisIstHour As DateTime = datevalue.AddMinutes(0 - (timeZoneLocalIdHour))
                                Dim deminisIsDate As DateTime = deminisIstHour.Date
                                strDataType = deminisIsDate.ToString("s")
                            End If


                            ' The picker is given the parsed date. The shifted text computed just
                            ' above is kept only in strDataType.
                            dtp.Value = datevalue
                        End If
                        OperatorValue.Text = strOprate
                    End If

                ElseIf Not String.IsNullOrEmpty(strDataType) Then

                    ' Boolean rules select "1" or "0" in the Boolean combo. Other values are
                    ' stripped of #, space, quote and bracket characters and placed in the text
                    ' box.
                    If strpropType.Equals("Boolean") Then
                        ConstantValue.Visible = False
                        BooleanValue.Visible = True
                        cbxModifiedDate.Visible = False
                        dtp.Visible = False
                        BooleanValue.Text = strDataType
                        OperatorValue.Text = strOprate

                    Else
                        ConstantValue.Text = strDataType.Trim(trimdelimiters)
                        OperatorValue.Text = strOprate
                        cbxModifiedDate.Visible = False
                        dtp.Visible = False
                        BooleanValue.Visible = False

                    End If
                Else

                    ' An empty value is only expected for null checks, and only those operators
                    ' are restored. Any other rule with an empty value keeps the new row's default
                    ' operator.
                    If (strOprate.Equals("Is Null") Or strOprate.Equals("Is Not Null")) Then
                        OperatorValue.Text = strOprate
                    End If

                End If

                ' Clicking the button validates and commits the filled row through OnButtonClick,
                ' which adds the next editing row. If validation fails, a message is shown and no
                ' row is added, so the next rule is written over the same controls.
                If ruleList.Count > i Then
                    btnUpdate.PerformClick()
                End If
                i += 1

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "Load", ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Converts one row into an ExportRules entry holding a display rule and an internal rule, both
    ''' prefixed with connectorType. The display rule uses the field's display text; the internal
    ''' rule uses its internal name. If the row's property matches no known field, nothing is added.
    ''' </summary>
    Private Sub CreateFilterBy(ByVal connectorType As String, ByVal conditions As RuleInformation)

        Dim StrInternalExportRule As String = Nothing
        Dim StrDisplayExportRule As String = Nothing
        Dim fieldTypeinfo As FieldInfo = Nothing
        Dim strConstantVale As String = Nothing
        Dim newRule As RuleInfo = Nothing
        Dim subRule As SubRuleInfo = Nothing
        Try
            ' A typed property without a matching list item is looked up by exact, case-sensitive
            ' name, unlike the case-insensitive lookups elsewhere.
            If (conditions.PropertyValue.SelectedItem Is Nothing) Then
                fieldTypeinfo = onlyFil.Find(Function(c) c.FieldName.Equals(conditions.PropertyValue.Text))
            Else
                fieldTypeinfo = DirectCast(conditions.PropertyValue.SelectedItem, FieldInfo)
            End If

            ' The value is read from whichever input is visible, checked in the order text box,
            ' date picker, date-range combo, Boolean combo. It stays Nothing if none is visible.
            If (conditions.ConstantValue.Visible) Then
                strConstantVale = conditions.ConstantValue.Text
            ElseIf (conditions.DatePicker.Visible) Then
                strConstantVale = conditions.DatePicker.Text
            ElseIf (conditions.ModifiedDateValue.Visible) Then
                strConstantVale = conditions.ModifiedDateValue.Text
            ElseIf (conditions.BooleanValue.Visible) Then
                strConstantVale = conditions.BooleanValue.Text
            End If

            If ((fieldTypeinfo IsNot Nothing)) Then
                ' A user-defined field with no internal name also gets a sub-rule. In that case
                ' the internal rule stored at 958 is empty and the sub-rule carries the condition.
                If (fieldTypeinfo.FieldFrom = FieldComeFrom.UserDefinedFields) Then
                    subRule = Nothing
                    If (String.IsNullOrEmpty(fieldTypeinfo.FieldInternalName)) Then
                        subRule = New SubRuleInfo(fieldTypeinfo.FieldName, "", conditions.OperatorValue.Text, strConstantVale, fieldTypeinfo.FieldType, connectorType)
                    End If

                End If
                ' Null checks take no value. For example, with connector "Or", the display rule
                ' reads "Or[Created By] Is Null".
                If (conditions.OperatorValue.Text = "Is Null" OrElse conditions.OperatorValue.Text = "Is Not Null") Then
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text
                ElseIf conditions.OperatorValue.Text = "Starts With" Then
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] Like " & StringFormat.Quotes(strConstantVale & "*")
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                ElseIf conditions.OperatorValue.Text = "Ends With" Then
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] Like " & StringFormat.Quotes("*" & strConstantVale)
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                ElseIf conditions.OperatorValue.Text = "Like" Then
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] Like " & StringFormat.Quotes("*" & strConstantVale & "*")
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                ElseIf conditions.OperatorValue.Text = "Contains" Then
                    ' "Contains" becomes three Like/equality tests joined with "or" in the
                    ' internal rule. The ";#" pattern matches the value as one entry in a
                    ' ";#"-separated multi-value field, the equality test matches the whole value,
                    ' and the last test matches any substring.
                    StrInternalExportRule = connectorType & "([" & fieldTypeinfo.InternalName() & "] Like " & StringFormat.Quotes("*;#" & strConstantVale & ";#*") & _
                                          "or [" & fieldTypeinfo.InternalName() & "] =" & StringFormat.Quotes(strConstantVale) & " or [" & fieldTypeinfo.InternalName() & "] Like " & StringFormat.Quotes("*" & strConstantVale & "*") & ")"
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                ElseIf (conditions.OperatorValue.Text = "Changed") Then
                    ' Range options map to three internal forms: "Changed Within" for week, month
                    ' and day spans, "Changed On" for Today and Yesterday, and "Changed From The
                    ' Audit Information" for the last option. The display form puts the option in
                    ' brackets, except for the last option.
                    If (conditions.ModifiedDateValue.Text = "This Week" Or conditions.ModifiedDateValue.Text = "This Month" Or conditions.ModifiedDateValue.Text = "Last Week" Or conditions.ModifiedDateValue.Text = "Last Month" Or conditions.ModifiedDateValue.Text = "Last 7 days" Or conditions.ModifiedDateValue.Text = "Last 14 days") Then

                        StrInternalExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed Within " & conditions.ModifiedDateValue.Text
                        StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed [" & conditions.ModifiedDateValue.Text & "]"
                    ElseIf (conditions.ModifiedDateValue.Text = "Today" Or conditions.ModifiedDateValue.Text = "Yesterday") Then
                        StrInternalExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed On " & conditions.ModifiedDateValue.Text
                        StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed [" & conditions.ModifiedDateValue.Text & "]"
                    ElseIf conditions.ModifiedDateValue.Text = "Since Last Export in SPListX" Then
                        StrInternalExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed From The Audit Information"
                        StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] Changed " & conditions.ModifiedDateValue.Text

                    End If

                ElseIf (fieldTypeinfo.FieldType = "DateTime") Then
                    ' Dates are written between # marks. The internal rule uses the sortable "s"
                    ' pattern (year-month-dayThour:minute:second), and the display rule keeps the
                    ' picker's own text.
                    Dim val As New DateTime()
                    DateTime.TryParse(strConstantVale, val)
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text & " #" & val.ToString("s") & "#"
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " #" & strConstantVale & "#"

                ElseIf (fieldTypeinfo.FieldName = "File Size (in KB)" Or fieldTypeinfo.FieldType = "Number" Or fieldTypeinfo.FieldType = "Currency") Then
                    ' Sizes are entered in KB and stored in bytes in the internal rule, while the
                    ' display rule keeps the typed number. For example, 2 is stored as 2048. Text
                    ' that cannot be parsed becomes 0.
                    If (fieldTypeinfo.FieldName = "File Size (in KB)") Then
                        Dim num As Double = 0D
                        Double.TryParse(strConstantVale, num)
                        Dim result As Double = num * 1024
                        Dim strValue As String = result.ToString()

                        StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text & " " & strValue
                        StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & strConstantVale
                    Else
                        StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text & " " & strConstantVale
                        StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & strConstantVale

                    End If
                ElseIf (fieldTypeinfo.FieldName.ToLower() = "version" And fieldTypeinfo.FieldType = "Text") Then
                    ' A Text field named version always gets a minor part. "3" becomes "3.0" and
                    ' ".5" becomes ".5.0", while "3.1" is left unchanged.
                    Dim dotseparator As Integer = strConstantVale.LastIndexOf("."c)
                    If (dotseparator <= 0) Then
                        strConstantVale += ".0"
                    End If
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                Else
                    StrInternalExportRule = connectorType & "[" & fieldTypeinfo.InternalName() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                    StrDisplayExportRule = connectorType & "[" & fieldTypeinfo.ToString() & "] " & conditions.OperatorValue.Text & " " & StringFormat.Quotes(strConstantVale)
                End If

                If subRule IsNot Nothing Then
                    newRule = New RuleInfo(StrDisplayExportRule, String.Empty)
                Else
                    newRule = New RuleInfo(StrDisplayExportRule, StrInternalExportRule)
                End If

                newRule.SubRule = subRule

                ' The stored ExportRules entry copies the rule pair and, when present, the
                ' sub-rule fields into a MetadataSubRules instance.
                Dim exportRule As New ExportRules(newRule.DisplayRule, newRule.InternalRule)
                If newRule.SubRule IsNot Nothing Then
                    exportRule.SubRules = New MetadataSubRules(newRule.SubRule.DisplayName, newRule.SubRule.InternalName, newRule.SubRule.RuleOperator, newRule.SubRule.Value, newRule.SubRule.Type, newRule.SubRule.Relation)
                End If
                objExportRules.Add(exportRule)

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateConditionsDialog", "AddFilterwith", ex.Message)
        End Try

    End Sub

#Region "Create Camel Query"

    ''' <summary>
    ''' Builds a CAML Where element from the rows and returns it as indented text. One row produces
    ''' a single operator element. Several rows are nested to the left under connector elements
    ''' named by each previous row's connector. For example, three rows joined by And and then Or
    ''' become Or(And(r0, r1), r2). An empty list produces an empty Where element.
    ''' </summary>
    Public Function CreateCamlQuery(ByVal ruleList As List(Of RuleInformation)) As String
        Dim returnquery As String = Nothing
        Dim docCamlQuery As New XmlDocument()
        Try
            Dim weblem As XmlElement = docCamlQuery.CreateElement("Where")
            If (ruleList.Count = 1) Then

                Dim firstFieldRef As XmlElement = docCamlQuery.CreateElement("FieldRef")
                Dim firstValue As XmlElement = docCamlQuery.CreateElement("Value")
                ' The size field is written under the name "File Size", and every other row uses
                ' its property text as the FieldRef name. The Value Type attribute is the row's
                ' field type text.
                If (ruleList(0).PropertyValue.Text.Equals("File Size (in KB)")) Then
                    firstFieldRef.SetAttribute("Name", "File Size")
                Else
                    firstFieldRef.SetAttribute("Name", ruleList(0).PropertyValue.Text)
                End If

                firstValue.SetAttribute("Type", ruleList(0).FieldType.Text)

                If ruleList(0).ConstantValue.Visible Then
                    If (ruleList(0).PropertyValue.Text.Equals("File Size (in KB)")) Then
                        Dim fileSize As Double = 0
                        Double.TryParse(ruleList(0).ConstantValue.Text, fileSize)
                        firstValue.InnerText = fileSize * 1024
                    Else
                        firstValue.InnerText = ruleList(0).ConstantValue.Text
                    End If

                ElseIf ruleList(0).ModifiedDateValue.Visible Then
                    firstValue.InnerText = ruleList(0).ModifiedDateValue.Text
                ElseIf ruleList(0).DatePicker.Visible Then
                    Dim firstdatevalue As DateTime = DateTime.Now
                    DateTime.TryParse(ruleList(0).DatePicker.Text, firstdatevalue)
                    firstValue.InnerText = firstdatevalue.ToString("s")
                ElseIf (ruleList(0).BooleanValue.Visible) Then
                    firstValue.InnerText = ruleList(0).BooleanValue.Text
                End If

                ' The operator element name comes from GetOperator. "Changed" has no mapping, so
                ' it is used as an element name unchanged.
                Dim temp As XmlElement = docCamlQuery.CreateElement(GetOperator(ruleList(0).OperatorValue.Text))


                temp.AppendChild(firstFieldRef)
                ' Null checks leave out the Value element, because CAML IsNull and IsNotNull take
                ' only a FieldRef.
                If (Not ruleList(0).OperatorValue.Text.Equals("Is Null")) And (Not ruleList(0).OperatorValue.Text.Equals("Is Not Null")) Then
                    temp.AppendChild(firstValue)
                End If
                weblem.AppendChild(temp)
            ElseIf (ruleList.Count > 0) Then
                ' qry holds the tree built so far. Each later row wraps it together with the new
                ' condition in a connector element, so the first conditions end up the most deeply
                ' nested.
                Dim qry As XmlElement = Nothing
                For i As Integer = 0 To ruleList.Count - 1
                    Dim secondFieldRef As XmlElement = docCamlQuery.CreateElement("FieldRef")
                    Dim secondValue As XmlElement = docCamlQuery.CreateElement("Value")
                    If ruleList(i).PropertyValue.Text.Equals("File Size (in KB)") Then
                        secondFieldRef.SetAttribute("Name", "File Size")
                    Else
                        secondFieldRef.SetAttribute("Name", ruleList(i).PropertyValue.Text)
                    End If

                    secondValue.SetAttribute("Type", ruleList(i).FieldType.Text)

                    If ruleList(i).ConstantValue.Visible Then
                        If ruleList(i).PropertyValue.Text.Equals("File Size (in KB)") Then
                            Dim value1 As Double = 0
                            Double.TryParse(ruleList(i).ConstantValue.Text, value1)
                            Dim valuesize As Double = value1 * 1024
                            secondValue.InnerText = valuesize
                        Else
                            secondValue.InnerText = ruleList(i).ConstantValue.Text
                        End If

                    ElseIf ruleList(i).ModifiedDateValue.Visible Then
                        secondValue.InnerText = ruleList(i).ModifiedDateValue.Text
                    ElseIf ruleList(i).DatePicker.Visible Then
                        Dim datevalue As DateTime = DateTime.Now
                        DateTime.TryParse(ruleList(i).DatePicker.Text, datevalue)
                        secondValue.InnerText = datevalue.ToString("s")
                    ElseIf (ruleList(i).BooleanValue.Visible) Then
                        secondValue.InnerText = ruleList(i).BooleanValue.Text
                    End If

                    Dim temp2 As XmlElement = docCamlQuery.CreateElement(GetOperator(ruleList(i).OperatorValue.Text))

                    temp2.AppendChild(secondFieldRef)
                    If (Not ruleList(i).OperatorValue.Text.Equals("Is Null")) And (Not ruleList(i).OperatorValue.Text.Equals("Is Not Null")) Then
                        temp2.AppendChild(secondValue)
                    End If
                    If (i = 0) Then
                        qry = temp2
                    ElseIf (i = 1) Then

                        ' "And" and "Or" from the connector list are also the CAML element names
                        ' for logical joins, so the connector text is used as the element name as
                        ' it is.
                        Dim arr As XmlElement = docCamlQuery.CreateElement(ruleList(i - 1).ConnectorValue.Text)

                        arr.AppendChild(qry)
                        arr.AppendChild(temp2)
                        qry = arr
                    Else
                        Dim arrs As XmlElement = docCamlQuery.CreateElement(ruleList(i - 1).ConnectorValue.Text)
                        arrs.AppendChild(qry)
                        arrs.AppendChild(temp2)
                        qry = arrs

                    End If
                Next
                weblem.AppendChild(qry)
            End If
            docCamlQuery.AppendChild(weblem)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "CreateCamlQuery", ex.Message)
        End Try
        ' Returns the formatted text, even if an exception cut the build short. In that case the
        ' document holds whatever was appended before the failure.
        Return IndentCAML(docCamlQuery)
    End Function

    ''' <summary>
    ''' Maps operator labels to CAML element names, for example "&gt;=" to Geq and "Starts With" to
    ''' BeginsWith. Any unmapped label is returned unchanged.
    ''' </summary>
    Private Function GetOperator(ByVal strValue As String)
        Dim strret As String = String.Empty
        Try
            Select Case strValue
                Case "Starts With"
                    strret = "BeginsWith"
                Case "Contains"
                    strret = "Contains"
                Case "Ends With"
                    strret = "EndsWith"
                Case ">"
                    strret = "Gt"
                Case "<"
                    strret = "Lt"
                Case ">="
                    strret = "Geq"
                Case "<="
                    strret = "Leq"
                Case "="
                    strret = "Eq"
                Case "<>"
                    strret = "Neq"
                Case "Is Null"
                    strret = "IsNull"
                Case "Is Not Null"
                    strret = "IsNotNull"
                Case Else
                    strret = strValue
            End Select
        Catch ex As Exception

        End Try
        Return strret
    End Function

    ''' <summary>
    ''' Serialises the document into a memory stream as UTF-16 with three-space indentation and
    ''' single-quoted attributes. The stream is then rewound and read back into a string. For a
    ''' Nothing document it returns Nothing.
    ''' </summary>
    Private Function IndentCAML(ByVal xmlDoc As XmlDocument) As String
        Dim indentedCAMLQuery As String = Nothing
        If (Not xmlDoc Is Nothing) Then
            Dim ms As New MemoryStream()
            Dim wr As New XmlTextWriter(ms, Encoding.Unicode)
            Dim sreader As StreamReader = Nothing
            Try
                wr.Formatting = Formatting.Indented
                wr.QuoteChar = "'"c
                wr.Indentation = 3
                xmlDoc.WriteContentTo(wr)
                wr.Flush()
                ms.Flush()
                ' The writer leaves the stream position at the end, so it must be reset to 0, or
                ' ReadToEnd would return an empty string.
                ms.Position = 0
                sreader = New StreamReader(ms)
                indentedCAMLQuery = sreader.ReadToEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "IndentCAML", ex.Message)
            Finally
                wr.Close()
                ms.Close()
                sreader.Close()
            End Try
        End If
        Return indentedCAMLQuery
    End Function
#End Region

    ''' <summary>
    ''' CAML text from the last successful OK. It is empty when no condition was given.
    ''' </summary>
    Public ReadOnly Property Query() As String
        Get
            Return m_sQuery
        End Get
    End Property

#Region "Convert Size in KB"
    ''' <summary>
    ''' Converts bytes to whole KB. Zero or negative sizes give 0, sizes up to 1024 give 1, and
    ''' larger sizes are divided by 1024 and rounded. For example, 3000 gives 3. Math.Round rounds
    ''' halves to even, so 2560 (2.5) gives 2.
    ''' </summary>
    Private Function ConvertSize(ByVal size As Double) As Double
        Dim convertedValue As Double = 0.0

        ' Byte values :
        If (size <= 0) Then
            convertedValue = 0

        ElseIf (size > (1024)) Then

            ' if >1024 then kb :
            convertedValue = Math.Round(size / 1024)

        Else
            convertedValue = 1

        End If

        Return convertedValue

    End Function
#End Region

#Region "Get Field value"

    ''' <summary>
    ''' Splits the text after the first "]" of a display rule into operator and value. The operator
    ''' is returned through operatorType and the value as the result. If parsing throws, the error
    ''' is logged, the value comes back empty and the operator is left as the caller set it.
    ''' </summary>
    Private Function GetFieldValue(ByVal strValue As String, ByVal propertyName As String, ByRef operatorType As String)
        Dim dataType As String = String.Empty

        Try
            Dim firstIndex = strValue.IndexOf("]")
            Dim characters() As Char = {"#"c, " "c, "'"c, "("c, ")"c}
            ' The remainder is trimmed, so "[Title] = 'A'" becomes "= 'A'".
            strValue = strValue.Substring(firstIndex + 1).Trim()

            ' Null checks are matched against the whole remainder, ignoring case, before the space
            ' split below, which would otherwise return only "Is".
            If (String.Equals(strValue, "Is Null", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(strValue, "Is Not Null", StringComparison.InvariantCultureIgnoreCase)) Then
                operatorType = strValue
            ElseIf (strValue.Contains("Changed")) Then

                ' A "Changed" rule keeps its option between the last "[" and the final character,
                ' so "Changed [Last Week]" gives "Last Week". Without a bracket the whole text is
                ' taken, minus its last character.
                Dim temp = strValue.Substring(strValue.LastIndexOf("[") + 1, strValue.Length - 1 - (strValue.LastIndexOf("[") + 1))
                operatorType = "Changed"
                If (String.Equals(temp, "This Week", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "This Week"
                ElseIf (String.Equals(temp, "This Month", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "This Month"

                ElseIf (String.Equals(temp, "Last Week", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Last Week"
                ElseIf (String.Equals(temp, "Last Month", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Last Month"
                ElseIf (String.Equals(temp, "Today", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Today"
                ElseIf (String.Equals(temp, "Yesterday", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Yesterday"
                ElseIf (String.Equals(temp, "Last 7 days", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Last 7 days"
                ElseIf (String.Equals(temp, "Last 14 days", StringComparison.InvariantCultureIgnoreCase)) Then
                    dataType = "Last 14 days"
                Else
                    ' Any text that matches none of the options, including the unbracketed form
                    ' written for the last option, is read back as the last option.
                    dataType = "Since Last Export in SPListX"

                End If
            ElseIf (strValue.Contains("Starts With")) Then
                ' "Starts With" holds a space, so it is matched by name instead of by the
                ' first-space split, and the value is whatever follows it.
                operatorType = "Starts With"
                dataType = strValue.Substring(operatorType.Length).TrimStart(characters)
                dataType = dataType.TrimEnd(characters)
            Else
                ' For other operators the operator runs up to the first space, and the rest,
                ' stripped of # and quote characters, is the value. For example, "> #…#" gives ">"
                ' and the date text. If the text has no space, Substring throws and the error is
                ' logged.
                Dim indexopertype = strValue.IndexOf(" ")
                operatorType = strValue.Substring(0, indexopertype)
                Dim operaterLength = (strValue.Length - indexopertype)
                dataType = strValue.Substring(indexopertype, operaterLength).TrimStart(characters)
                dataType = dataType.TrimEnd(characters)

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "GetFieldValue", ex.Message)
        End Try

        Return dataType
    End Function
#End Region

#Region "Load Operotors"
    ''' <summary>
    ''' Updates the editing row's value inputs, type combo and operator list for the current
    ''' property and type. The rules are the same as those OnSelectionChanged applies to committed
    ''' rows. When isPropertyChange is set and the sender belongs to a committed row, that row's
    ''' type, value and operator are also reset.
    ''' </summary>
    Private Sub LoadOperators(ByVal _propertyType As ComboBox, Optional ByVal isPropertyChange As Boolean = False)
        Try
            If (_propertyType.Text.Equals("Changed")) Then
                ConstantValue.Visible = False
                BooleanValue.Visible = False
                dtp.Visible = False
                cbxModifiedDate.Visible = True
            Else
                ' For the editing row, the Boolean test comes before the date test.
                If (FieldType.Text.Equals("Boolean")) Then
                    ConstantValue.Visible = False
                    dtp.Visible = False
                    cbxModifiedDate.Visible = False
                    BooleanValue.Visible = True
                Else
                    If (PropertyValue.Text.Equals("Modified") Or PropertyValue.Text.Equals("Created") Or FieldType.Text.Equals("DateTime")) Then
                        ConstantValue.Visible = False
                        BooleanValue.Visible = False
                        dtp.Visible = True
                        cbxModifiedDate.Visible = False

                    Else
                        ConstantValue.Visible = True
                        dtp.Visible = False
                        cbxModifiedDate.Visible = False
                        BooleanValue.Visible = False

                    End If
                End If

            End If
            ' Field types are editable only for fields in the caller's field-name list, or for
            ' names typed by hand. System fields keep their fixed type.
            If (PropertyValue.SelectedItem IsNot Nothing) Then
                Dim objSelectedItem As FieldInfo = DirectCast(PropertyValue.SelectedItem, FieldInfo)
                FieldType.Text = objSelectedItem.FieldType
                Dim fieldname As FieldNameCollection = objFieldNames.Find(Function(lookup) lookup.DisplayName.Equals(objSelectedItem.FieldName, StringComparison.InvariantCultureIgnoreCase))
                If (fieldname IsNot Nothing) Then

                    FieldType.Enabled = True
                Else
                    FieldType.Enabled = False
                End If

            Else
                FieldType.Enabled = True
            End If
            If (OperatorValue.Text.Equals("Is Null") Or OperatorValue.Text.Equals("Is Not Null")) Then
                ConstantValue.Enabled = False
                dtp.Enabled = False
                BooleanValue.Enabled = False
            Else
                ConstantValue.Enabled = True
                dtp.Enabled = True
                BooleanValue.Enabled = True
            End If
            If (_propertyType.Text.Equals("Modified") Or _propertyType.Text.Equals("Created")) Then
                If Not OperatorValue.Items.Contains("Changed") Then
                    OperatorValue.Items.Add("Changed")

                End If
            Else
                OperatorValue.Items.Remove("Changed")
            End If
            ' Unlike the committed-row handlers, this list also removes "Starts With" and
            ' "Contains" for Boolean fields, although the Boolean branch below clears the list
            ' anyway.
            If FieldType.Text.Equals("Number") OrElse _
            FieldType.Text.Equals("DateTime") OrElse _
            FieldType.Text.Equals("Boolean") OrElse _
            FieldType.Text.Equals("Currency") OrElse _
            PropertyValue.Text.Equals("Content Type Name") OrElse _
            PropertyValue.Text.Equals("Approval Status") Then
                OperatorValue.Items.Remove("Starts With")
                OperatorValue.Items.Remove("Contains")
            Else
                If Not OperatorValue.Items.Contains("Starts With") Then
                    OperatorValue.Items.Add("Starts With")
                End If
                If Not OperatorValue.Items.Contains("Contains") Then
                    OperatorValue.Items.Add("Contains")
                End If
            End If

            If FieldType.Text.Equals("Number") OrElse FieldType.Text.Equals("DateTime") OrElse FieldType.Text.Equals("Currency") Then

                If Not OperatorValue.Items.Contains(">") Then
                    OperatorValue.Items.Insert(0, ">")
                    OperatorValue.Items.Insert(1, "<")
                    OperatorValue.Items.Insert(2, ">=")
                    OperatorValue.Items.Insert(3, "<=")

                End If
            Else
                If FieldType.Text.Equals("Boolean") Then
                    OperatorValue.Items.Clear()
                    OperatorValue.Items.Add("=")
                    OperatorValue.Items.Add("<>")

                Else
                    OperatorValue.Items.Remove(">")
                    OperatorValue.Items.Remove("<")
                    OperatorValue.Items.Remove(">=")
                    OperatorValue.Items.Remove("<=")

                End If
            End If
            ' Runs only from OnPropertyChanged. It takes the type of the newly selected item and
            ' clears the operator, so the user has to choose one that fits. SelectedItem is read
            ' late-bound, so a missing selection throws and is logged.
            If (isPropertyChange) Then
                Dim lstColombo = From rowItem In rowinf
                            Where rowItem.PropertyValue.Equals(_propertyType)
                            Select rowItem
                If (lstColombo.Count > 0) Then


                    lstColombo.FirstOrDefault.FieldType.SelectedItem = lstColombo.FirstOrDefault.PropertyValue.SelectedItem.FieldType
                    lstColombo.FirstOrDefault.ConstantValue.Text = String.Empty
                    lstColombo.FirstOrDefault.OperatorValue.SelectedItem = Nothing

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "LoadOperators", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a change in any row's type combo. For the editing row with a property set, the type
    ''' is stored against the property: unknown names are registered, and user fields have their
    ''' stored type updated. Other senders fall through to the committed-row refresh.
    ''' </summary>
    Private Sub OnFieldTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Object.Equals(sender, FieldType) AndAlso Not String.IsNullOrEmpty(PropertyValue.Text) Then
            Dim lstFieldInfo = From comoboItem In onlyFil
                               Where comoboItem.FieldName.Equals(PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase)
                               Select comoboItem
            ' An unknown typed name is added to the field list. The combo items are then reloaded
            ' so that the name can be selected, and it is also added to the caller's names unless
            ' it is already there.
            If lstFieldInfo.Count = 0 Then
                onlyFil.Add(New FieldInfo(PropertyValue.Text, "SharePoint", "", FieldType.Text, FieldComeFrom.UserDefinedFields))
                PropertyValue.Items.Clear()
                PropertyValue.Items.AddRange(onlyFil.ToArray())
                Dim lstFieldName = From nameItem In objFieldNames
                                   Where nameItem.DisplayName.Equals(PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase)
                                   Select nameItem
                If lstFieldName.Count = 0 Then
                    objFieldNames.Add(New FieldNameCollection(PropertyValue.Text, FieldType.Text))
                End If
            Else
                ' The stored type is changed only while the combo is enabled, which LoadOperators
                ' allows only for user-defined or typed fields. Both lists are updated so they
                ' keep the same type.
                If FieldType.Enabled Then
                    Dim fieldNameIndex As Integer = objFieldNames.FindIndex(Function(z) z.DisplayName.Equals(PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
                    Dim fieldInfoIndex As Integer = onlyFil.FindIndex(Function(z) z.FieldName.Equals(PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
                    If fieldNameIndex <> -1 Then
                        objFieldNames(fieldNameIndex).FieldType = FieldType.Text
                    End If
                    If fieldInfoIndex <> -1 Then
                        onlyFil(fieldInfoIndex).FieldType = FieldType.Text
                    End If
                End If
            End If
            ' Refreshes the editing row's inputs and operators for the type that was just set.
            LoadOperators(PropertyValue, False)
        Else
            ' When the sender is a committed row's field type combo, or the editing row's property
            ' combo is empty, the sender is looked up among the committed rows, and that row's
            ' controls are updated.
            Dim lstColombo = From row In rowinf
                             Where Object.Equals(sender, row.FieldType)
                             Select row
            If lstColombo.Count > 0 Then
                Dim objRuleInformation As New RuleInformation()
                objRuleInformation.PropertyValue = lstColombo.First.PropertyValue
                objRuleInformation.FieldType = lstColombo.First.FieldType
                objRuleInformation.OperatorValue = lstColombo.First.OperatorValue
                objRuleInformation.ConstantValue = lstColombo.First.ConstantValue
                objRuleInformation.DatePicker = lstColombo.First.DatePicker
                objRuleInformation.ModifiedDateValue = lstColombo.First.ModifiedDateValue
                objRuleInformation.BooleanValue = lstColombo.First.BooleanValue
                objRuleInformation.ConnectorValue = lstColombo.First.ConnectorValue
                objRuleInformation.UpdaterValue = lstColombo.First.UpdaterValue

                If objRuleInformation.OperatorValue.Text.Equals("Changed") Then
                    objRuleInformation.ConstantValue.Visible = False
                    objRuleInformation.DatePicker.Visible = False
                    objRuleInformation.ModifiedDateValue.Visible = True
                    objRuleInformation.BooleanValue.Visible = False
                Else
                    If objRuleInformation.PropertyValue.Text.Equals("Modified") OrElse objRuleInformation.PropertyValue.Text.Equals("Created") OrElse objRuleInformation.FieldType.Text.Equals("DateTime") Then
                        objRuleInformation.ConstantValue.Visible = False
                        objRuleInformation.DatePicker.Visible = True
                        objRuleInformation.ModifiedDateValue.Visible = False
                        objRuleInformation.BooleanValue.Visible = False
                    Else
                        If objRuleInformation.FieldType.Text.Equals("Boolean") Then
                            objRuleInformation.ConstantValue.Visible = False
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = True
                        Else
                            objRuleInformation.ConstantValue.Visible = True
                            objRuleInformation.DatePicker.Visible = False
                            objRuleInformation.ModifiedDateValue.Visible = False
                            objRuleInformation.BooleanValue.Visible = False
                        End If
                    End If
                End If
                If (objRuleInformation.PropertyValue.Text.Equals("Modified") Or objRuleInformation.PropertyValue.Text.Equals("Created")) Then
                    If Not objRuleInformation.OperatorValue.Items.Contains("Changed") Then
                        objRuleInformation.OperatorValue.Items.Add("Changed")
                    End If
                Else
                    objRuleInformation.OperatorValue.Items.Remove("Changed")
                End If
                If objRuleInformation.FieldType.Text.Equals("Number") OrElse _
                objRuleInformation.PropertyValue.Text.Equals("Content Type Name") OrElse _
                objRuleInformation.PropertyValue.Text.Equals("Approval Status") OrElse _
                objRuleInformation.FieldType.Text.Equals("DateTime") OrElse _
                objRuleInformation.FieldType.Text.Equals("Currency") Then
                    objRuleInformation.OperatorValue.Items.Remove("Starts With")
                    objRuleInformation.OperatorValue.Items.Remove("Contains")
                Else
                    If Not objRuleInformation.OperatorValue.Items.Contains("Starts With") Then
                        objRuleInformation.OperatorValue.Items.Add("Starts With")
                    End If
                    If Not objRuleInformation.OperatorValue.Items.Contains("Contains") Then
                        objRuleInformation.OperatorValue.Items.Add("Contains")
                    End If
                End If

                If objRuleInformation.FieldType.Text.Equals("Number") OrElse objRuleInformation.FieldType.Text.Equals("DateTime") OrElse objRuleInformation.FieldType.Text.Equals("Currency") Then
                    If Not objRuleInformation.OperatorValue.Items.Contains(">") Then
                        objRuleInformation.OperatorValue.Items.Insert(0, ">")
                        objRuleInformation.OperatorValue.Items.Insert(1, "<")
                        objRuleInformation.OperatorValue.Items.Insert(2, ">=")
                        objRuleInformation.OperatorValue.Items.Insert(3, "<=")
                    End If
                Else
                    If objRuleInformation.FieldType.Text.Equals("Boolean") Then
                        objRuleInformation.OperatorValue.Items.Clear()
                        objRuleInformation.OperatorValue.Items.Add("=")
                        objRuleInformation.OperatorValue.Items.Add("<>")
                    Else
                        objRuleInformation.OperatorValue.Items.Remove(">")
                        objRuleInformation.OperatorValue.Items.Remove("<")
                        objRuleInformation.OperatorValue.Items.Remove(">=")
                        objRuleInformation.OperatorValue.Items.Remove("<=")
                    End If
                End If

                If (objRuleInformation.OperatorValue.Text.Equals("Is Null") Or objRuleInformation.OperatorValue.Text.Equals("Is Not Null")) Then
                    objRuleInformation.ConstantValue.Enabled = False
                    objRuleInformation.DatePicker.Enabled = False
                    objRuleInformation.BooleanValue.Enabled = False
                Else
                    objRuleInformation.ConstantValue.Enabled = True
                    objRuleInformation.DatePicker.Enabled = True
                    objRuleInformation.BooleanValue.Enabled = True
                End If
            End If
        End If
    End Sub


#End Region

#Region "Validate Controls"
    ''' <summary>
    ''' Validates only the editing row, through the control fields. The checks run in order; the
    ''' first failure shows a message, and every later check is skipped because it also requires
    ''' returnOk. isbtnClick adds the connector check, which matters only when another row is about
    ''' to follow.
    ''' </summary>
    Private Function CheckError(Optional ByVal isbtnClick As Boolean = False) As Boolean
        Dim returnOk As Boolean = True
        Try
            ' A property counts as given when the combo has text or a selection, so a typed name
            ' that is not in the list is accepted.
            If (String.IsNullOrEmpty(PropertyValue.Text) And PropertyValue.SelectedItem Is Nothing) Then
                MessageBox.Show("Select a property to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                returnOk = False
            End If
            If (String.IsNullOrEmpty(FieldType.Text) And returnOk) Then
                MessageBox.Show("Specify field type to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                returnOk = False
            End If
            ' The operator must be chosen from the list. This also catches the cleared operator
            ' after LoadOperators resets a committed row.
            If (OperatorValue.SelectedItem Is Nothing And returnOk) Then
                MessageBox.Show("Specify an operator to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                returnOk = False
            End If
            ' The text box needs a value only while it is shown and enabled, so null checks and
            ' rows using the other inputs skip this test.
            If (ConstantValue.Visible And ConstantValue.Enabled And returnOk) Then
                If (String.IsNullOrEmpty(ConstantValue.Text) And (Not OperatorValue.Text.Equals("Is Null")) And (Not OperatorValue.Text.Equals("Is Not Null"))) Then
                    MessageBox.Show("Specify value to apply export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnOk = False
                End If
            End If

            If (cbxModifiedDate.Visible And returnOk) Then
                If (String.IsNullOrEmpty(cbxModifiedDate.Text)) Then
                    MessageBox.Show("Specify value to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnOk = False
                End If
            End If
            If (BooleanValue.Visible And returnOk) Then
                If (String.IsNullOrEmpty(BooleanValue.Text) And (Not OperatorValue.Text.Equals("Is Null")) And (Not OperatorValue.Text.Equals("Is Not Null"))) Then
                    MessageBox.Show("Specify value to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnOk = False
                End If
            End If


            ' Number and Currency values must parse as a number. For example, "12.5" passes and
            ' "abc" is rejected, while null checks are exempt.
            If (ConstantValue.Visible And (FieldType.Text.Equals("Number") Or FieldType.Text.Equals("Currency")) And returnOk And Not OperatorValue.Text.Equals("Is Null") And Not OperatorValue.Text.Equals("Is Not Null")) Then
                Dim NumericValue As Integer = 0
                If (Not Double.TryParse(ConstantValue.Text, NumericValue)) Then
                    MessageBox.Show("Specify a valid number to build the export condition.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnOk = False
                End If
            End If
            ' The connector is required only when a new row is being added. The last row's
            ' connector is never read by either output builder.
            If (ConnectorValue.SelectedItem Is Nothing And returnOk And isbtnClick) Then
                MessageBox.Show("Specify the logical operator to connect the filters.", "SPListX - Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                returnOk = False
            End If

            ' After a valid row, the next name typed by hand starts a new field entry instead of
            ' renaming the last one.
            If (returnOk) Then
                strExportRule = String.Empty
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuildFilterConditionDialog", "ValidateControls", ex.Message)
        End Try

        Return returnOk
    End Function
#End Region

#Region "Export Structural Rule"

    ''' <summary>
    ''' Rule list shared with the caller through the constructor. It is emptied and refilled by the
    ''' OK handler, and ExportRuleList returns this same instance.
    ''' </summary>
    Private objExportRules As New List(Of ExportRules)
    ''' <summary>
    ''' Field-name list shared with the caller. Names typed by hand are added here, and their types
    ''' are kept in step with onlyFil.
    ''' </summary>
    Private objFieldNames As New List(Of FieldNameCollection)

    ''' <summary>
    ''' Returns the live list, so the caller sees the rules built by the last OK without any copy.
    ''' </summary>
    Public ReadOnly Property ExportRuleList As List(Of ExportRules)
        Get
            Return objExportRules
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list, including any names and types the user added or changed in this
    ''' dialog.
    ''' </summary>
    Public ReadOnly Property FieldNameCollection As List(Of FieldNameCollection)
        Get
            Return objFieldNames
        End Get
    End Property

#End Region

End Class
End Namespace
