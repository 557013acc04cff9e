' Lets a user build a list of metadata filter conditions for either folders or items of a task,
' and turns them into stored migration rules and an XML Where query. Each condition is one row of
' nine input controls in ControlPanel. AddRow creates the rows. A row's button commits it into
' controlList, and the last row on the panel is always the uncommitted edit row that the control
' fields point to. On OK, each committed row, plus a filled edit row, goes in order through
' AddFilterwith, which rewrites the task's rule list, and through CreateCamlQuery, whose result is
' read back through Query. OnLoad does the reverse: Load parses the stored display rules back into
' rows, and the task's FieldNameCollection is snapshotted so that Cancel can restore it.
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports Pelvera.Windows.Application
Imports System.ServiceModel
Imports System.Windows.Forms.ComboBox
Imports Pelvera.XPlica.Remote
Imports System.IO
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.Core

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' Dialog form whose condition rows are created at run time inside ControlPanel. Committed rows are
''' reached through controlList entries, and the newest row is reached through the control fields
''' below.
''' </summary>
Public Class BuildFilterConditionDialog

#Region "Variables"
    ''' <summary>
    ''' Number of committed rows. It is raised when a row is committed, lowered when one is removed
    ''' and reset to 0 by Clear. AddRow appends it to every control name, and a newly committed row
    ''' stores it as its Count.
    ''' </summary>
    Dim counter As Integer = 0
    ''' <summary>
    ''' These control fields are reassigned by every AddRow call, so they always refer to the edit
    ''' row at the end of ControlPanel and never to an earlier row. Validation, LoadOperators and
    ''' the edit-row branches of the change handlers read only these fields.
    ''' </summary>
    Private cboProperty As ComboBox
    Private cboOperator As ComboBox
    Private tbValue As System.Windows.Forms.TextBox
    Private datePicker As DateTimePicker
    Private btnUpdater As Button
    Private cboConnector As ComboBox
    Private cboModifiedDateValue As ComboBox
    Private btnEdit As Button
    ''' <summary>
    ''' Committed rows in panel order. Every row adds exactly nine controls to ControlPanel, so
    ''' Count times 9 is the panel index of the edit row's first control. OK and Clear rely on that
    ''' arithmetic.
    ''' </summary>
    Dim controlList As New List(Of RuleInformation)
    Private cbFieldType As ComboBox
    Private cbBooleanValue As ComboBox
    ''' <summary>
    ''' Starting set of items for every new operator box. LoadOperators and the selection handlers
    ''' then remove or re-insert entries to suit the field type, so a live box can hold a different
    ''' set or order.
    ''' </summary>
    Dim operatorList() As String = {XPString.GreaterThan, XPString.LessThan, XPString.Equals, XPString.NotEqual, XPString.GreaterThanOrEqual, XPString.LessThanOrEqual, XPString.Contains, XPString.BeginsWith, XPString.BetweenDate}
    Dim connectorList() As String = {XPString.And, XPString.Or}
    ''' <summary>
    ''' Choices offered in each row's field type box. The same texts are compared against
    ''' cbFieldType.Text to decide which value input and operators a row shows.
    ''' </summary>
    Dim fieldTypeList() As String = {XPString.Text, XPString.Choice, XPString.Boolean, XPString.Note, XPString.Currency, XPString.Person, XPString.DateTime, XPString.Lookup, XPString.Number, XPString.YesNo, XPString.MultipleLookup}
    ''' <summary>
    ''' Fields offered in every new property box. It holds the system fields added by the
    ''' constructor, the user-defined fields added in OnLoad, and names typed by the user. OK and
    ''' Cancel empty it.
    ''' </summary>
    Dim _fieldInfoList As New List(Of FieldInfo)
    Dim _taskSettings As RulePair
    ''' <summary>
    ''' Selects which side of the RulePair every read and write goes to: FolderRuleSettings and
    ''' FolderMetadataRules, or ItemRuleSettings and ItemMetadataRules.
    ''' </summary>
    Dim _IsFolderQuery As Boolean = False
    ''' <summary>
    ''' Query text built by OK and returned by Query. It keeps its previous value when OK runs with
    ''' no rows and nothing typed.
    ''' </summary>
    Dim _camlQuery As String = String.Empty
    ''' <summary>
    ''' Name typed into the edit row's property box that has already been added to the field lists.
    ''' OnPropertyChanged uses it to rename that one entry on each keystroke instead of adding a new
    ''' one. It is emptied once the row validates.
    ''' </summary>
    Dim _lastProperty As String = String.Empty
    ''' <summary>
    ''' Copy of the task's field name entries taken in OnLoad. Cancel puts it back so that names
    ''' typed during the session are dropped.
    ''' </summary>
    Dim _savedFieldNames As List(Of FieldNameCollection)
#End Region
    ''' <summary>
    ''' Only sets up the designer controls. Every rule path reads _taskSettings, which this
    ''' constructor leaves unset.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Seeds the field list with system fields, then adds the folder-only or item-only fields for
    ''' the chosen mode. The order of additions is the order the property drop-down shows, because
    ''' AddRow copies _fieldInfoList as it stands, and OnLoad later appends the user-defined fields
    ''' after these.
    ''' </summary>
    Public Sub New(ByVal IsFolderQuey As Boolean, ByVal setting As RulePair)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        _IsFolderQuery = IsFolderQuey
        _taskSettings = setting
        Me._fieldInfoList.Add(New FieldInfo(XPString.Modified, XPString.Metadata, XPString.Modified, XPString.DateTime, FieldComeFrom.SharePointSystemFields))
        Me._fieldInfoList.Add(New FieldInfo(XPString.Created, XPString.Metadata, XPString.Created, XPString.DateTime, FieldComeFrom.SharePointSystemFields))
        Me._fieldInfoList.Add(New FieldInfo(XPString.IsLockedDesc, XPString.Metadata, XPString.IsLockedDesc, XPString.YesNo, FieldComeFrom.SharePointSystemFields))
        Me._fieldInfoList.Add(New FieldInfo(XPString.IsCheckedOutDesc, XPString.Metadata, XPString.IsCheckedOutDesc, XPString.YesNo, FieldComeFrom.SharePointSystemFields))
        Me._fieldInfoList.Add(New FieldInfo(XPString.HasVersion, XPString.Metadata, XPString.HasVersion, XPString.Text, FieldComeFrom.SharePointSystemFields))
        Me._fieldInfoList.Add(New FieldInfo(XPString.HasAttachment, XPString.Metadata, XPString.HasAttachment, XPString.Text, FieldComeFrom.SharePointSystemFields))

        If _IsFolderQuery Then
            Me._fieldInfoList.Add(New FieldInfo(XPString.FolderCreated, XPString.Metadata, XPString.FolderCreated, XPString.Text, FieldComeFrom.SharePointSystemFields))
            Me._fieldInfoList.Add(New FieldInfo(XPString.FolderModified, XPString.Metadata, XPString.FolderModified, XPString.Text, FieldComeFrom.SharePointSystemFields))
        Else
            Me._fieldInfoList.Add(New FieldInfo(XPString.NumberOfAttachments, XPString.Metadata, XPString.NumberOfAttachments, XPString.Text, FieldComeFrom.SharePointSystemFields))
            ' Size is listed under a display name that differs from its internal name.
            ' AddFilterwith, CreateCamlQuery and Load translate between SizeDisplayName and Size.
            Me._fieldInfoList.Add(New FieldInfo(XPString.SizeDisplayName, XPString.Metadata, XPString.Size, XPString.Number, FieldComeFrom.SharePointSystemFields))

            Me._fieldInfoList.Add(New FieldInfo(XPString.ModerationStatus, XPString.Metadata, XPString.ModerationStatus, XPString.Text, FieldComeFrom.SharePointSystemFields))
            ' Unlike its neighbours, this entry is marked UserDefinedFields, which is the origin
            ' AddFilterwith checks when deciding whether to attach a sub rule.
            Me._fieldInfoList.Add(New FieldInfo(XPString.ApprovalStatus, XPString.Metadata, XPString.ApprovalStatus, XPString.Text, FieldComeFrom.UserDefinedFields))
        End If
        ' The folder and item descriptions get different layouts: panel heights of 28 and 37, with
        ' the group box moved to y 25 and y 32 to match.
        If IsFolderQuey Then
            Me.Text = XPString.FolderTitle
            Me.lbDescription.Text = XPString.FolderDescription
            Me.descriptionPanel.Size = New Point(608, 28)
            Me.gbDescription.Location = New Point(-8, 25)
        Else
            Me.Text = XPString.ItemTitle
            Me.lbDescription.Text = XPString.ItemDescription
            Me.descriptionPanel.Size = New Point(608, 37)
            Me.gbDescription.Location = New Point(-8, 32)
        End If
    End Sub
    ''' <summary>
    ''' Commits a filled edit row, rebuilds the task's stored rules for the current mode from every
    ''' committed row, builds the query text and closes with OK. When validation fails, the dialog
    ''' stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim valid As Boolean = True
            ' The migration-condition flags are set before any validation, so they stay set even
            ' when the dialog remains open after a rejected row.
            If _IsFolderQuery Then
                _taskSettings.FolderRuleSettings.ApplyMigrationCondition = True
                _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = True
            Else
                _taskSettings.ItemRuleSettings.ApplyMigrationCondition = True
                _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = True
            End If
            ' Rule work starts when the edit row has a property typed or chosen, or when rows are
            ' already committed. Or evaluates both sides.
            If Not String.IsNullOrEmpty(Me.cboProperty.Text) Or Me.controlList.Count > 0 Then

                Dim newRule As New RuleInformation

                ' With committed rows, the edit row starts at Count times 9. For example, two
                ' committed rows put its property box at 18 and its button at 26.
                If Me.controlList.Count > 0 Then
                    Dim index As Integer = (Me.controlList.Count * 9)
                    If Not String.IsNullOrEmpty(Me.ControlPanel.Controls(index).Text) Then

                        ' The connector is not required here, because the edit row becomes the
                        ' last condition and nothing follows it.
                        valid = Me.ValidateControls(False)
                        If valid Then
                            newRule.PropertyValue = Me.ControlPanel.Controls(index)
                            newRule.FieldType = Me.ControlPanel.Controls(index + 1)
                            newRule.OperatorValue = Me.ControlPanel.Controls(index + 2)
                            newRule.ConstantValue = Me.ControlPanel.Controls(index + 3)
                            ' Slots 4 to 6 are matched by control type and name rather than by
                            ' fixed position. AddRow places the boolean box, the date picker and
                            ' the relative-date box there, in that order.
                            If TypeOf (Me.ControlPanel.Controls(index + 4)) Is DateTimePicker Then
                                newRule.DatePicker = Me.ControlPanel.Controls(index + 4)
                                If Me.ControlPanel.Controls(index + 5).Name.Contains(XPString.ModifiedDateValue) Then
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 5)
                                    newRule.BooleanValue = Me.ControlPanel.Controls(index + 6)
                                Else
                                    newRule.BooleanValue = Me.ControlPanel.Controls(index + 5)
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 6)
                                End If
                            ElseIf TypeOf (Me.ControlPanel.Controls(index + 4)) Is ComboBox Then
                                If Me.ControlPanel.Controls(index + 4).Name.Contains(XPString.BooleanValue) Then
                                    newRule.BooleanValue = Me.ControlPanel.Controls(index + 4)
                                    newRule.DatePicker = Me.ControlPanel.Controls(index + 5)
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 6)
                                Else
                                    newRule.BooleanValue = Me.ControlPanel.Controls(index + 6)
                                    newRule.DatePicker = Me.ControlPanel.Controls(index + 5)
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 4)
                                End If
                            End If
                            ' The connector and the button always occupy the last two of a row's
                            ' nine slots.
                            newRule.ConnectorValue = Me.ControlPanel.Controls(index + 7)
                            newRule.UpdaterValue = Me.ControlPanel.Controls(index + 8)
                            Me.controlList.Add(newRule)
                        End If
                    End If

                Else
                    ' Without committed rows, the edit row is the first on the panel, so the same
                    ' mapping starts at index 0. An edit row with no property text is ignored.
                    If Not String.IsNullOrEmpty(Me.ControlPanel.Controls(0).Text) Then

                        valid = Me.ValidateControls(False)
                        If valid Then
                            newRule.PropertyValue = Me.ControlPanel.Controls(0)
                            newRule.FieldType = Me.ControlPanel.Controls(1)
                            newRule.OperatorValue = Me.ControlPanel.Controls(2)
                            newRule.ConstantValue = Me.ControlPanel.Controls(3)
                            If TypeOf (Me.ControlPanel.Controls(4)) Is DateTimePicker Then
                                newRule.DatePicker = Me.ControlPanel.Controls(4)
                                If Me.ControlPanel.Controls(5).Name.Contains(XPString.ModifiedDateValue) Then
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(5)
                                    newRule.BooleanValue = Me.ControlPanel.Controls(6)
                                Else
                                    newRule.BooleanValue = Me.ControlPanel.Controls(5)
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(6)
                                End If
                            ElseIf TypeOf (Me.ControlPanel.Controls(4)) Is ComboBox Then
                                If Me.ControlPanel.Controls(4).Name.Contains(XPString.BooleanValue) Then
                                    newRule.BooleanValue = Me.ControlPanel.Controls(4)
                                    newRule.DatePicker = Me.ControlPanel.Controls(5)
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(6)
                                Else
                                    newRule.ModifiedDateValue = Me.ControlPanel.Controls(4)
                                    newRule.DatePicker = Me.ControlPanel.Controls(5)
                                    newRule.BooleanValue = Me.ControlPanel.Controls(6)
                                End If

                            End If

                            newRule.ConnectorValue = Me.ControlPanel.Controls(7)
                            newRule.UpdaterValue = Me.ControlPanel.Controls(8)
                            Me.controlList.Add(newRule)

                        End If
                    End If
                End If
                ' Stored rules are cleared and rewritten only when the edit row passed validation
                ' or was left empty. A rejected row keeps the old rules intact.
                If valid Then
                    ' The task's stored rules are replaced only once the edit row is valid.
                    Me.ClearStoredRules()
                    Dim rowIndex As Integer = 0
                    ' Each row is written with the connector of the row before it, because a row's
                    ' connector joins it to the next one. For rows A (And), B (Or) and C, A gets
                    ' an empty prefix, B gets And and C gets Or. The first row gets an empty
                    ' prefix in both branches.
                    For Each item In Me.controlList

                        If Me.controlList.Count = 1 Then
                            Me.AddFilterwith(String.Empty, item)
                        ElseIf Me.controlList.Count > 1 Then
                            Dim str As String = String.Empty
                            If rowIndex > 0 Then
                                str = Me.controlList(rowIndex - 1).ConnectorValue.Text
                            End If
                            rowIndex += 1
                            Me.AddFilterwith(str, item)
                        End If

                    Next
                    ' The query is built from the same ordered rows, so its nesting matches the
                    ' stored rules.
                    If Me.controlList.Count > 0 Then
                        _camlQuery = CreateCamlQuery(Me.controlList)
                    Else
                        _camlQuery = String.Empty
                    End If
                    ' Once the rules are written, the field list is emptied, as Cancel also does.
                    Me._fieldInfoList.Clear()
                End If
            Else
                ' Nothing typed and no committed rows: the mode's stored rules are cleared. An OK
                ' on an empty dialog therefore removes every condition.
                Me.ClearStoredRules()
            End If
            ' The dialog closes only when validation succeeded. Otherwise ValidateControls has
            ' already shown its message and the user can correct the row.
            If valid Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.OKButtonClick, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Discards the session: it empties the field list and restores the task's field names from the
    ''' OnLoad snapshot. Rules already stored are untouched, because they change only on OK.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me._fieldInfoList.Clear()
        ' Field names added while the dialog was open are dropped again.
        If Me._savedFieldNames IsNot Nothing Then
            Me._taskSettings.FieldNameCollection.Clear()
            Me._taskSettings.FieldNameCollection.AddRange(Me._savedFieldNames)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Empties the task's stored rule list for the current mode.
    ''' </summary>
    Private Sub ClearStoredRules()
        ' Called before AddFilterwith appends the rebuilt rules, so each OK replaces the mode's
        ' list instead of adding to it. The other mode's list is not touched.
        If _IsFolderQuery Then
            _taskSettings.FolderMetadataRules.Clear()
        Else
            _taskSettings.ItemMetadataRules.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Snapshots the field names, offers the user-defined fields, then either rebuilds rows from
    ''' the stored rules of the current mode or shows one blank row.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            ' A separate list of the current entries, so later Add and RemoveAll calls on the
            ' task's collection do not change the snapshot Cancel restores.
            Me._savedFieldNames = New List(Of FieldNameCollection)(Me._taskSettings.FieldNameCollection)
            For Each item As FieldNameCollection In Me._taskSettings.FieldNameCollection
                ' User-defined fields come after the system fields, each with an empty third
                ' argument, which is the form OnPropertyChanged and OnTextChanged also use for
                ' typed names.
                Me._fieldInfoList.Add(New FieldInfo(item.DisplayName, XPString.Metadata, "", item.FieldType, FieldComeFrom.UserDefinedFields))

            Next
            ' Load creates the first row itself and commits each following one. With no stored
            ' rules, a single blank edit row is added instead.
            If Not _IsFolderQuery And Me._taskSettings.ItemMetadataRules.Count > 0 Then
                Me.Load(Me._taskSettings.ItemMetadataRules)
            ElseIf _IsFolderQuery And Me._taskSettings.FolderMetadataRules.Count > 0 Then
                Me.Load(Me._taskSettings.FolderMetadataRules)
            Else
                Me.AddRow()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.FormLoad, ex.Message)
        End Try
        ' The base call comes after the rows are built, and it also runs when an exception was
        ' logged above.
        MyBase.OnLoad(e)
    End Sub
    ''' <summary>
    ''' Handler for every row button. A committed row's button removes that row and renumbers the
    ''' rows after it. The edit row's button validates and commits the edit row, then appends a
    ''' fresh edit row.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim cmd As Button = sender
            ' Only committed rows are in controlList, so a match means removal. The edit row's
            ' button finds nothing and takes the commit branch.
            Dim queryControls = From rowItem In controlList Where Object.Equals(rowItem.UpdaterValue, cmd) Select rowItem
            Dim valid As Boolean = True

            ' A button still showing image 0 belongs to an uncommitted row. The connector is
            ' required, because another row will follow the committed one.
            If cmd.ImageIndex = 0 Then
                valid = Me.ValidateControls(True)
            End If

            If valid Then
                If queryControls.Count > 0 Then
                    counter -= 1
                    ' Count holds the removed row's one-based position, which is where renumbering
                    ' starts.
                    Dim selectedRowIndex = queryControls.First.Count
                    controlList.Remove(queryControls.First)

                    ' Remove Actual
                    Dim index As Object = Me.ControlPanel.Controls.IndexOf(cmd)
                    Dim removedControls As New List(Of Control)
                    ' Controls are collected before removal so they can be disposed once they are
                    ' off the panel.
                    For offset As Integer = 0 To 8
                        removedControls.Add(Me.ControlPanel.Controls(index - offset))
                    Next
                    ' Removal runs from the highest index down, so each lower index still points
                    ' at the same control. Removing upward would shift the remaining row controls
                    ' under the indices.
                    Me.ControlPanel.Controls.RemoveAt(index)
                    Me.ControlPanel.Controls.RemoveAt(index - 1)
                    Me.ControlPanel.Controls.RemoveAt(index - 2)
                    Me.ControlPanel.Controls.RemoveAt(index - 3)
                    Me.ControlPanel.Controls.RemoveAt(index - 4)
                    Me.ControlPanel.Controls.RemoveAt(index - 5)
                    Me.ControlPanel.Controls.RemoveAt(index - 6)
                    Me.ControlPanel.Controls.RemoveAt(index - 7)
                    Me.ControlPanel.Controls.RemoveAt(index - 8)
                    For Each removedControl In removedControls
                        removedControl.Dispose()
                    Next
                    ' Rows after the removed one move up by one position. For example, with rows
                    ' of Count 1, 2 and 3, removing Count 2 gives selectedRowIndex 2, so the loop
                    ' visits list index 1 and the former third row becomes Count 2, with names
                    ' ending in 2.
                    For rowIndex = selectedRowIndex - 1 To controlList.Count - 1

                        Me.controlList(rowIndex).Count = rowIndex + 1
                        Me.controlList(rowIndex).PropertyValue.Name = XPString.PropertyValue & (rowIndex + 1)
                        Me.controlList(rowIndex).FieldType.Name = XPString.FieldTypeValue & (rowIndex + 1)
                        Me.controlList(rowIndex).ConnectorValue.Name = XPString.ConnectorValue & (rowIndex + 1)
                        Me.controlList(rowIndex).OperatorValue.Name = XPString.OperatorValue & (rowIndex + 1)
                        Me.controlList(rowIndex).ConstantValue.Name = XPString.ValueElement & (rowIndex + 1)
                        Me.controlList(rowIndex).UpdaterValue.Name = XPString.UpdaterValue & (rowIndex + 1)
                        Me.controlList(rowIndex).ModifiedDateValue.Name = XPString.ModifiedDateValue & (rowIndex + 1)
                        Me.controlList(rowIndex).DatePicker.Name = XPString.DatePicker & (rowIndex + 1)
                        Me.controlList(rowIndex).BooleanValue.Name = XPString.BooleanValue & (rowIndex + 1)
                    Next
                Else
                    ' Commit: the counter rises, and the row's look switches to the second button
                    ' image with grey backgrounds and navy text, which marks it as committed.
                    counter += 1
                    Me.btnUpdater.Image = Me.ilButtonImages.Images(1)
                    Me.cboProperty.BackColor = SystemColors.Control
                    Me.cboOperator.BackColor = SystemColors.Control
                    Me.cboConnector.BackColor = SystemColors.Control
                    Me.tbValue.BackColor = SystemColors.Control
                    Me.cboModifiedDateValue.BackColor = SystemColors.Control
                    Me.cbFieldType.BackColor = SystemColors.Control
                    Me.cbBooleanValue.BackColor = SystemColors.Control


                    Me.cboProperty.ForeColor = System.Drawing.Color.Navy
                    Me.cbFieldType.ForeColor = System.Drawing.Color.Navy
                    Me.cboOperator.ForeColor = System.Drawing.Color.Navy
                    Me.cboConnector.ForeColor = System.Drawing.Color.Navy
                    Me.tbValue.ForeColor = System.Drawing.Color.Navy
                    Me.cboModifiedDateValue.ForeColor = System.Drawing.Color.Navy
                    Me.cbBooleanValue.ForeColor = System.Drawing.Color.Navy

                    Me.datePicker.CalendarForeColor = System.Drawing.Color.Navy
                    ' The record must wrap the current control fields before AddRow reassigns them
                    ' to the new row. Otherwise it would capture the new, empty row.
                    Dim newRule As New RuleInformation
                    newRule.PropertyValue = Me.cboProperty
                    newRule.OperatorValue = Me.cboOperator
                    newRule.ConnectorValue = Me.cboConnector
                    newRule.ConstantValue = Me.tbValue
                    newRule.UpdaterValue = Me.btnUpdater
                    newRule.DatePicker = Me.datePicker
                    newRule.ModifiedDateValue = Me.cboModifiedDateValue
                    newRule.BooleanValue = Me.cbBooleanValue
                    newRule.Count = counter
                    newRule.FieldType = Me.cbFieldType
                    controlList.Add(newRule)
                    Me.AddRow()

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.OnButtonClick, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Property selection handler. For a committed row, it re-derives visible inputs and allowed
    ''' operators from that row's own controls. For the edit row, it delegates to LoadOperators.
    ''' Either way, it empties the edit row's text box.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cmd As Object = sender
        Try
            Dim queryControls = From rowItem In controlList Where Object.Equals(rowItem.PropertyValue, cmd) Select rowItem
            If queryControls.Count > 0 Then
                Dim tempRuleInfo As New RuleInformation
                tempRuleInfo.PropertyValue = queryControls.First.PropertyValue
                tempRuleInfo.FieldType = queryControls.First.FieldType
                tempRuleInfo.OperatorValue = queryControls.First.OperatorValue
                tempRuleInfo.ConstantValue = queryControls.First.ConstantValue
                tempRuleInfo.DatePicker = queryControls.First.DatePicker
                tempRuleInfo.ModifiedDateValue = queryControls.First.ModifiedDateValue
                tempRuleInfo.BooleanValue = queryControls.First.BooleanValue
                tempRuleInfo.ConnectorValue = queryControls.First.ConnectorValue
                tempRuleInfo.UpdaterValue = queryControls.First.UpdaterValue
                ' One value input is shown per row. A relative period shows the relative-date
                ' list, a date field shows the picker, a Boolean field shows the yes or no box,
                ' and anything else shows the text box.
                If tempRuleInfo.OperatorValue.Text.Equals(XPString.BetweenDate) Then
                    tempRuleInfo.ConstantValue.Visible = False
                    tempRuleInfo.DatePicker.Visible = False
                    tempRuleInfo.ModifiedDateValue.Visible = True
                    tempRuleInfo.BooleanValue.Visible = False

                    ' AddRow gives the relative-date list eight entries. ThisYear is added as a
                    ' ninth entry for any field except Modified, and removed at index 8 for
                    ' Modified. The count checks keep it from being added twice.
                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) Then
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 9 Then
                            tempRuleInfo.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 8 Then
                            tempRuleInfo.ModifiedDateValue.Items.Add(XPString.ThisYear)
                        End If
                    End If
                Else
                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Created) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = True
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    ElseIf tempRuleInfo.FieldType.Text.Equals(XPString.Boolean) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = True
                    Else
                        tempRuleInfo.ConstantValue.Visible = True
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    End If

                End If
                ' The relative-period operator is removed for every property except Created and
                ' Modified.
                If Not (tempRuleInfo.PropertyValue.Text.Equals(XPString.Created) Or tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified)) Then
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.BetweenDate)
                End If

                If tempRuleInfo.OperatorValue.Items.Contains(XPString.BetweenDate) AndAlso tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) Then
                    Me.cboModifiedDateValue.Items.Remove(XPString.ThisYear)
                End If

                ' The text-matching operators BeginsWith and Contains are removed for numeric,
                ' date and currency types and for the two version and attachment fields, and are
                ' re-added otherwise.
                If tempRuleInfo.FieldType.Text.Equals(XPString.Number) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.Currency) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.HasVersion) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.HasAttachment) Then
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.BeginsWith)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.Contains)
                Else
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.BeginsWith) Then tempRuleInfo.OperatorValue.Items.Add(XPString.BeginsWith)
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.Contains) Then tempRuleInfo.OperatorValue.Items.Add(XPString.Contains)
                End If

                ' The field type box follows the selected FieldInfo. The comparison operators are
                ' then rebuilt: the four ordered ones go to the top for number, date and currency,
                ' Boolean is cut to equal and not equal, and other types lose the ordered ones.
                tempRuleInfo.FieldType.SelectedItem = CType(tempRuleInfo.PropertyValue.SelectedItem, FieldInfo).FieldType
                If tempRuleInfo.FieldType.Text.Equals(XPString.Number) Or tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.Currency) Then
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.GreaterThanOrEqual) Then

                        tempRuleInfo.OperatorValue.Items.Insert(0, XPString.GreaterThanOrEqual)
                        tempRuleInfo.OperatorValue.Items.Insert(1, XPString.GreaterThan)
                        tempRuleInfo.OperatorValue.Items.Insert(2, XPString.LessThanOrEqual)
                        tempRuleInfo.OperatorValue.Items.Insert(3, XPString.LessThan)
                    End If
                ElseIf tempRuleInfo.FieldType.Text.Equals(XPString.Boolean) Then
                    tempRuleInfo.OperatorValue.Items.Clear()
                    tempRuleInfo.OperatorValue.Items.Add(XPString.Equals)
                    tempRuleInfo.OperatorValue.Items.Add(XPString.NotEqual)
                Else
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.GreaterThanOrEqual)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.GreaterThan)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.LessThanOrEqual)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.LessThan)

                End If

            Else
                ' No committed row owns the box, so it is the edit row, which LoadOperators
                ' handles through the control fields.
                Me.LoadOperators(cmd)

            End If
            Me.tbValue.Text = String.Empty
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.OnSelectionChanged, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Operator selection handler. It picks which value input a row shows and disables the value
    ''' inputs for the null checks. It works on the committed row owning the box, or else on the
    ''' edit row's fields.
    ''' </summary>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim cmd As Object = sender
            Dim queryControls = From rowItem In controlList Where Object.Equals(rowItem.OperatorValue, cmd) Select rowItem
            If queryControls.Count > 0 Then
                Dim tempRuleInfo As New RuleInformation

                tempRuleInfo.PropertyValue = queryControls.First.PropertyValue
                tempRuleInfo.FieldType = queryControls.First.FieldType
                tempRuleInfo.OperatorValue = queryControls.First.OperatorValue
                tempRuleInfo.ConstantValue = queryControls.First.ConstantValue
                tempRuleInfo.DatePicker = queryControls.First.DatePicker
                tempRuleInfo.ModifiedDateValue = queryControls.First.ModifiedDateValue
                tempRuleInfo.BooleanValue = queryControls.First.BooleanValue
                tempRuleInfo.ConnectorValue = queryControls.First.ConnectorValue
                tempRuleInfo.UpdaterValue = queryControls.First.UpdaterValue

                If tempRuleInfo.OperatorValue.Text.Equals(XPString.BetweenDate) Then
                    tempRuleInfo.ConstantValue.Visible = False
                    tempRuleInfo.DatePicker.Visible = False
                    tempRuleInfo.ModifiedDateValue.Visible = True
                    tempRuleInfo.BooleanValue.Visible = False
                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) Then
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 9 Then
                            tempRuleInfo.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 8 Then
                            tempRuleInfo.ModifiedDateValue.Items.Add(XPString.ThisYear)
                        End If
                    End If
                Else
                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Created) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = True
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    ElseIf tempRuleInfo.FieldType.Text.Equals(XPString.Boolean) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = True
                    Else
                        tempRuleInfo.ConstantValue.Visible = True
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    End If

                End If
                ' The null and not-null checks take no value, so every value input of the row is
                ' disabled. Any other operator enables them again.
                If tempRuleInfo.OperatorValue.Text.Equals(XPString.IsNull) Or tempRuleInfo.OperatorValue.Text.Equals(XPString.IsNotNull) Then
                    tempRuleInfo.ConstantValue.Enabled = False
                    tempRuleInfo.DatePicker.Enabled = False
                    tempRuleInfo.BooleanValue.Enabled = False
                Else
                    tempRuleInfo.ConstantValue.Enabled = True
                    tempRuleInfo.DatePicker.Enabled = True
                    tempRuleInfo.BooleanValue.Enabled = True
                End If
            Else
                ' Edit row path. Here the Boolean type is checked before the date rule, so a
                ' Boolean-typed field shows the yes or no box even when its property is Created or
                ' Modified.
                If cmd.Text.Equals(XPString.BetweenDate) Then
                    tbValue.Visible = False
                    datePicker.Visible = False
                    cboModifiedDateValue.Visible = True
                    cbBooleanValue.Visible = False
                    If cboProperty.Text.Equals(XPString.Modified) Then
                        If cboModifiedDateValue.Items.Count = 9 Then
                            cboModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If cboModifiedDateValue.Items.Count = 8 Then
                            cboModifiedDateValue.Items.Add(XPString.ThisYear)
                        End If
                    End If
                Else
                    If Me.cbFieldType.Text.Equals(XPString.Boolean) Then
                        tbValue.Visible = False
                        datePicker.Visible = False
                        cboModifiedDateValue.Visible = False
                        cbBooleanValue.Visible = True
                    ElseIf cboProperty.Text.Equals(XPString.Created) OrElse cboProperty.Text.Equals(XPString.Modified) OrElse cbFieldType.Text.Equals(XPString.DateTime) Then
                        tbValue.Visible = False
                        datePicker.Visible = True
                        cboModifiedDateValue.Visible = False
                        cbBooleanValue.Visible = False

                    Else
                        tbValue.Visible = True
                        datePicker.Visible = False
                        cboModifiedDateValue.Visible = False
                        cbBooleanValue.Visible = False

                    End If
                End If
                If cmd.Text.Equals(XPString.IsNull) Or cmd.Text.Equals(XPString.IsNotNull) Then
                    tbValue.Enabled = False
                    datePicker.Enabled = False
                    cbBooleanValue.Enabled = False
                Else
                    tbValue.Enabled = True
                    datePicker.Enabled = True
                    cbBooleanValue.Enabled = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.OnChanged, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Field type selection handler. When the edit row has a property name, it registers that name
    ''' with the chosen type or updates the type of a known editable field. Without a name, it
    ''' re-derives a committed row's inputs and operators.
    ''' </summary>
    Private Sub OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cmd As Object = sender
        ' The branch is chosen by the edit row's property text, whichever row's field type box
        ' raised the event.
        If Not String.IsNullOrEmpty(Me.cboProperty.Text) Then
            Dim filterFields = From fieldItem In Me._fieldInfoList
                               Where fieldItem.FieldName.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase)
                               Select fieldItem

            ' An unknown name is added to the field list with the chosen type. The edit row's
            ' property items are rebuilt from the list so the name can be picked, and the name is
            ' also added to the task's field names unless it is already there, ignoring case.
            If filterFields.Count = 0 Then
                Me._fieldInfoList.Add(New FieldInfo(Me.cboProperty.Text, XPString.Metadata, "", Me.cbFieldType.Text, FieldComeFrom.UserDefinedFields))
                Me.cboProperty.Items.Clear()
                Me.cboProperty.Items.AddRange(Me._fieldInfoList.ToArray)
                Dim filterFields1 = From _item In Me._taskSettings.FieldNameCollection
                               Where _item.DisplayName.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase)
                                Select _item
                If filterFields1.Count = 0 Then
                    Me._taskSettings.FieldNameCollection.Add(New FieldNameCollection(Me.cboProperty.Text, Me.cbFieldType.Text))
                End If

            ElseIf Me.cbFieldType.Enabled Then
                Dim FieldNameCollectionIndex As Integer = Me._taskSettings.FieldNameCollection.FindIndex(Function(z) z.DisplayName.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))
                Dim fileFieldIndex As Integer = Me._fieldInfoList.FindIndex(Function(z) z.FieldName.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))

                If FieldNameCollectionIndex <> -1 Then Me._taskSettings.FieldNameCollection(FieldNameCollectionIndex).FieldType = Me.cbFieldType.Text

                If fileFieldIndex <> -1 Then Me._fieldInfoList(fileFieldIndex).FieldType = Me.cbFieldType.Text


            End If
            ' The edit row's inputs and operators are refreshed for the possibly new type.
            Me.LoadOperators(Me.cboProperty)
        Else
            ' No edit row name: the sender is matched against the committed rows' field type
            ' boxes.
            Dim queryControls = From row In Me.controlList Where Object.Equals(cmd, row.FieldType) Select row
            If queryControls.Count > 0 Then
                Dim tempRuleInfo As New RuleInformation

                tempRuleInfo.PropertyValue = queryControls.First.PropertyValue
                tempRuleInfo.FieldType = queryControls.First.FieldType
                tempRuleInfo.OperatorValue = queryControls.First.OperatorValue
                tempRuleInfo.ConstantValue = queryControls.First.ConstantValue
                tempRuleInfo.DatePicker = queryControls.First.DatePicker
                tempRuleInfo.ModifiedDateValue = queryControls.First.ModifiedDateValue
                tempRuleInfo.BooleanValue = queryControls.First.BooleanValue
                tempRuleInfo.ConnectorValue = queryControls.First.ConnectorValue
                tempRuleInfo.UpdaterValue = queryControls.First.UpdaterValue


                If tempRuleInfo.OperatorValue.Text.Equals(XPString.BetweenDate) Then
                    tempRuleInfo.ConstantValue.Visible = False
                    tempRuleInfo.DatePicker.Visible = False
                    tempRuleInfo.ModifiedDateValue.Visible = True
                    tempRuleInfo.BooleanValue.Visible = False

                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) Then
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 9 Then
                            tempRuleInfo.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If tempRuleInfo.ModifiedDateValue.Items.Count = 8 Then
                            tempRuleInfo.ModifiedDateValue.Items.Add(XPString.ThisYear)
                        End If
                    End If
                Else
                    If tempRuleInfo.PropertyValue.Text.Equals(XPString.Created) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = True
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    ElseIf tempRuleInfo.FieldType.Text.Equals(XPString.Boolean) Then
                        tempRuleInfo.ConstantValue.Visible = False
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = True
                    Else
                        tempRuleInfo.ConstantValue.Visible = True
                        tempRuleInfo.DatePicker.Visible = False
                        tempRuleInfo.ModifiedDateValue.Visible = False
                        tempRuleInfo.BooleanValue.Visible = False
                    End If

                End If

                If Not (tempRuleInfo.PropertyValue.Text.Equals(XPString.Created) Or tempRuleInfo.PropertyValue.Text.Equals(XPString.Modified)) Then
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.BetweenDate)
                End If

                If tempRuleInfo.FieldType.Text.Equals(XPString.Number) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.HasVersion) OrElse tempRuleInfo.PropertyValue.Text.Equals(XPString.HasAttachment) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.Currency) Then
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.BeginsWith)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.Contains)
                Else
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.BeginsWith) Then tempRuleInfo.OperatorValue.Items.Add(XPString.BeginsWith)
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.Contains) Then tempRuleInfo.OperatorValue.Items.Add(XPString.Contains)
                End If

                If tempRuleInfo.FieldType.Text.Equals(XPString.Number) Or tempRuleInfo.FieldType.Text.Equals(XPString.DateTime) OrElse tempRuleInfo.FieldType.Text.Equals(XPString.Currency) Then
                    If Not tempRuleInfo.OperatorValue.Items.Contains(XPString.GreaterThanOrEqual) Then

                        tempRuleInfo.OperatorValue.Items.Insert(0, XPString.GreaterThanOrEqual)
                        tempRuleInfo.OperatorValue.Items.Insert(1, XPString.GreaterThan)
                        tempRuleInfo.OperatorValue.Items.Insert(2, XPString.LessThanOrEqual)
                        tempRuleInfo.OperatorValue.Items.Insert(3, XPString.LessThan)
                    End If
                ElseIf tempRuleInfo.FieldType.Text.Equals(XPString.Boolean) Then
                    tempRuleInfo.OperatorValue.Items.Clear()
                    tempRuleInfo.OperatorValue.Items.Add(XPString.Equals)
                    tempRuleInfo.OperatorValue.Items.Add(XPString.NotEqual)
                Else
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.GreaterThanOrEqual)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.GreaterThan)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.LessThanOrEqual)
                    tempRuleInfo.OperatorValue.Items.Remove(XPString.LessThan)

                End If
                If tempRuleInfo.OperatorValue.Text.Equals(XPString.IsNull) Or tempRuleInfo.OperatorValue.Text.Equals(XPString.IsNotNull) Then
                    tempRuleInfo.ConstantValue.Enabled = False
                    tempRuleInfo.DatePicker.Enabled = False
                    tempRuleInfo.BooleanValue.Enabled = False
                Else
                    tempRuleInfo.ConstantValue.Enabled = True
                    tempRuleInfo.DatePicker.Enabled = True
                    tempRuleInfo.BooleanValue.Enabled = True
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Tracks names typed into the property box. A known name takes its field's type. An unknown
    ''' name is kept as one provisional entry, renamed on every keystroke. For example, typing A
    ''' then Ab adds A to both lists and sets _lastProperty to A, then renames that entry to Ab.
    ''' Reaching a known name removes the provisional entry.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' With reset, LoadOperators also clears the value and operator of a committed row that
            ' owns the sender.
            Me.LoadOperators(sender, True)
            Dim fileFieldIndex As FieldInfo = Me._fieldInfoList.Find(Function(c) c.FieldName.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))

            If fileFieldIndex IsNot Nothing Then

                Me.cbFieldType.Text = fileFieldIndex.FieldType
                ' A name typed on the way to a known field is not kept as a field of its own.
                If Not String.IsNullOrEmpty(Me._lastProperty) AndAlso Not Me._lastProperty.Equals(Me.cboProperty.Text, StringComparison.InvariantCultureIgnoreCase) Then
                    Me._fieldInfoList.RemoveAll(Function(c) c.FieldName.Equals(Me._lastProperty, StringComparison.InvariantCultureIgnoreCase))
                    Me._taskSettings.FieldNameCollection.RemoveAll(Function(z) z.DisplayName.Equals(Me._lastProperty, StringComparison.InvariantCultureIgnoreCase))
                    Me._lastProperty = String.Empty
                End If

            Else
                ' Only the first keystroke of a new name adds entries. Later keystrokes find the
                ' entry by _lastProperty and rename it in both lists.
                If String.IsNullOrEmpty(Me._lastProperty) Then
                    Me._fieldInfoList.Add(New FieldInfo(Me.cboProperty.Text, XPString.Metadata, "", Me.cbFieldType.Text, FieldComeFrom.UserDefinedFields))
                    Me._taskSettings.FieldNameCollection.Add(New FieldNameCollection(Me.cboProperty.Text, Me.cbFieldType.Text))
                End If
                Dim fileFieldIndex1 As FieldInfo = Me._fieldInfoList.Find(Function(c) c.FieldName.Equals(Me._lastProperty, StringComparison.InvariantCultureIgnoreCase))
                Dim FieldNameCollectionIndex As FieldNameCollection = Me._taskSettings.FieldNameCollection.Find(Function(z) z.DisplayName.Equals(Me._lastProperty, StringComparison.InvariantCultureIgnoreCase))
                If fileFieldIndex1 IsNot Nothing Then fileFieldIndex1.FieldName = Me.cboProperty.Text
                If FieldNameCollectionIndex IsNot Nothing Then FieldNameCollectionIndex.DisplayName = Me.cboProperty.Text
                Me._lastProperty = Me.cboProperty.Text

            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.OnPropertyChanged, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the nine controls of a new edit row, names them with the counter, wires the
    ''' handlers, fills their lists and appends them to ControlPanel. The control fields then point
    ''' to this row.
    ''' </summary>
    Private Sub AddRow()
        Try
            Me.cboProperty = New ComboBox
            Me.cboOperator = New ComboBox
            Me.tbValue = New TextBox
            Me.datePicker = New DateTimePicker
            Me.btnUpdater = New Button
            Me.cboConnector = New ComboBox
            Me.cboModifiedDateValue = New ComboBox
            Me.cbFieldType = New ComboBox
            Me.cbBooleanValue = New ComboBox
            ' Name prefixes tell the relative-date box and the boolean box apart where OK and
            ' Clear match panel slots by name.
            Me.cboProperty.Name = XPString.PropertyValue & counter
            Me.cboOperator.Name = XPString.OperatorValue & counter
            Me.cboConnector.Name = XPString.ConnectorValue & counter
            Me.tbValue.Name = XPString.ValueElement & counter
            Me.btnUpdater.Name = XPString.UpdaterValue & counter
            Me.cboModifiedDateValue.Name = XPString.ModifiedDateValue & counter
            Me.datePicker.Name = XPString.DatePicker & counter
            Me.cbFieldType.Name = XPString.FieldTypeValue & counter
            Me.cbBooleanValue.Name = XPString.BooleanValue & counter
            ' Every row shares these handlers. The handlers find the owning row by comparing the
            ' sender with the controls stored in controlList.
            AddHandler Me.cboProperty.SelectedIndexChanged, AddressOf Me.OnSelectionChanged
            AddHandler Me.cboProperty.TextChanged, AddressOf Me.OnPropertyChanged
            AddHandler Me.cbFieldType.SelectedIndexChanged, AddressOf Me.OnTextChanged
            AddHandler Me.cboOperator.SelectedIndexChanged, AddressOf Me.OnChanged
            AddHandler Me.btnUpdater.Click, AddressOf Me.OnButtonClick
            Me.cboProperty.Width = 150
            Me.cboOperator.Width = 80
            Me.cboConnector.Width = 75
            Me.tbValue.Width = 180
            Me.datePicker.Width = 180
            Me.btnUpdater.Width = 23
            Me.cboModifiedDateValue.Width = 180
            Me.cbBooleanValue.Width = 180
            Me.cbFieldType.Width = 75
            ' A new row shows only the text box. The handlers switch inputs once a property or
            ' operator is chosen.
            Me.datePicker.Visible = False
            Me.cboModifiedDateValue.Visible = False
            Me.cbBooleanValue.Visible = False
            ' Every drop-down except the property box is list-only. The property box stays
            ' editable so new field names can be typed.
            Me.cboConnector.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cbFieldType.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboModifiedDateValue.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cbBooleanValue.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboProperty.IntegralHeight = False
            Me.cboProperty.MaxDropDownItems = 8
            Me.cboProperty.FlatStyle = FlatStyle.Popup
            Me.cboOperator.FlatStyle = FlatStyle.Popup
            Me.cboConnector.FlatStyle = FlatStyle.Popup
            Me.tbValue.BorderStyle = BorderStyle.Fixed3D
            Me.btnUpdater.FlatStyle = FlatStyle.Standard
            Me.cboModifiedDateValue.FlatStyle = FlatStyle.Popup
            Me.cbBooleanValue.FlatStyle = FlatStyle.Popup
            Me.cbFieldType.FlatStyle = FlatStyle.Popup
            ' The property items are FieldInfo objects, which the handlers cast back from
            ' SelectedItem to read the field type.
            Me.cboProperty.Items.AddRange(Me._fieldInfoList.ToArray)
            Me.cboOperator.Items.AddRange(Me.operatorList)
            Me.cboConnector.Items.AddRange(Me.connectorList)
            Me.cbFieldType.Items.AddRange(Me.fieldTypeList)
            Me.cbBooleanValue.Items.Add(XPString.Yes)
            Me.cbBooleanValue.Items.Add(XPString.No)
            ' Eight relative periods. ThisYear is added as a ninth item only for fields other than
            ' Modified.
            Me.cboModifiedDateValue.Items.AddRange(New String() {XPString.Today, XPString.Yesterday, XPString.Tomorrow, XPString.ThisWeek, XPString.LastWeek, XPString.NextWeek, XPString.ThisMonth, XPString.LastMonth})
            ' Image index 0 marks an uncommitted row, which OnButtonClick validates before
            ' committing.
            Me.btnUpdater.ImageList = Me.ilButtonImages
            Me.btnUpdater.ImageIndex = 0
            Me.btnUpdater.UseVisualStyleBackColor = True
            ' The add order fixes each row's slot layout: property, type, operator, text, boolean,
            ' date, relative date, connector, button. The index arithmetic in OK, Clear and
            ' removal depends on exactly nine controls per row.
            Me.ControlPanel.Controls.Add(cboProperty)
            Me.ControlPanel.Controls.Add(cbFieldType)
            Me.ControlPanel.Controls.Add(cboOperator)
            Me.ControlPanel.Controls.Add(tbValue)
            Me.ControlPanel.Controls.Add(Me.cbBooleanValue)
            Me.ControlPanel.Controls.Add(Me.datePicker)
            Me.ControlPanel.Controls.Add(Me.cboModifiedDateValue)
            Me.ControlPanel.Controls.Add(Me.cboConnector)
            Me.ControlPanel.Controls.Add(Me.btnUpdater)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.AddRow, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds rows from stored rules by parsing each DisplayRule back into property, operator,
    ''' value and connector. Each row is filled through the control fields and then committed by
    ''' clicking its button.
    ''' </summary>
    Private Sub Load(ByVal exportRules As List(Of MigrationRules))
        Try
            Dim index As Integer = 1
            Dim fieldPrefix As String = String.Empty

            For Each item In exportRules
                ' Only the first row is created here. Each later row comes from the PerformClick
                ' at the end of the previous iteration.
                If index = 1 Then
                    Me.AddRow()
                End If
                Dim metadatarule As String = item.DisplayRule
                Dim fieldValue, connectorValue, operatorNameInDisplay As String
                fieldPrefix = String.Empty
                fieldValue = String.Empty : connectorValue = String.Empty : operatorNameInDisplay = String.Empty
                ' The field name sits between the first LeftParanthesis marker and the first
                ' RightParanthesis marker of the display rule.
                Dim operatorNameFirstBraceIndex As Integer = metadatarule.IndexOf(XPString.LeftParanthesis)
                Dim operatorSymbolNameLastBraceIndex As Integer = metadatarule.IndexOf(XPString.RightParanthesis)
                Dim connectorLastBraceIndex As Integer
                ' AddFilterwith prefixes each rule after the first with the previous row's
                ' connector. The text before the next rule's LeftParanthesis, trimmed of #, space,
                ' quote and bracket characters, is therefore this row's connector. The last row
                ' has none.
                If index <> exportRules.Count Then
                    connectorLastBraceIndex = exportRules(index).DisplayRule.IndexOf(XPString.LeftParanthesis)
                    connectorValue = exportRules(index).DisplayRule.Substring(0, connectorLastBraceIndex).Trim("#"c, " "c, "'"c, "("c, ")"c)
                Else
                    connectorValue = String.Empty
                End If

                ' GetFieldValue returns the value and writes the operator text into
                ' operatorNameInDisplay through its ByRef parameter.
                fieldValue = GetFieldValue(metadatarule, fieldPrefix, operatorNameInDisplay)

                ' Stored names are mapped back to what the property box offers: Size becomes its
                ' display name, and the ModifiedDate and CreatedDate forms become Modified and
                ' Created.
                fieldPrefix = metadatarule.Substring(operatorNameFirstBraceIndex + 1, ((operatorSymbolNameLastBraceIndex) - (operatorNameFirstBraceIndex + 1))).Trim
                If fieldPrefix.Equals(XPString.Size) Then
                    Me.cboProperty.Text = XPString.SizeDisplayName
                ElseIf fieldPrefix.Equals(XPString.ModifiedDate) Then
                    Me.cboProperty.Text = XPString.Modified
                    fieldPrefix = XPString.Modified
                ElseIf fieldPrefix.Equals(XPString.CreatedDate) Then
                    Me.cboProperty.Text = XPString.Created
                    fieldPrefix = XPString.Created
                Else
                    Me.cboProperty.Text = fieldPrefix
                End If
                Me.cboConnector.Text = connectorValue
                ' The field's type, looked up by name and ignoring case, decides which value input
                ' the row shows. An unknown name leaves the type empty.
                Dim fieldObject = From item1 In Me._fieldInfoList Where item1.FieldName.Equals(fieldPrefix, StringComparison.InvariantCultureIgnoreCase) Select item1
                Dim fieldType As String = String.Empty
                If fieldObject.Count > 0 Then fieldType = fieldObject.FirstOrDefault.FieldType
                ' Date fields show either the relative-date list for the relative-period operator
                ' or the picker for any other operator.
                If fieldType.Equals(XPString.DateTime) Then
                    Me.tbValue.Visible = False
                    If operatorNameInDisplay.Contains(XPString.BetweenDate) Then
                        Me.cboModifiedDateValue.Text = fieldValue
                        Me.cboOperator.Text = XPString.BetweenDate
                        Me.cboModifiedDateValue.Visible = True
                        ' A ThisYear value is written in the list's own spelling, whatever case
                        ' the stored rule used.
                        If String.Equals(fieldValue, XPString.ThisYear, StringComparison.InvariantCultureIgnoreCase) Then
                            Me.cboModifiedDateValue.Text = XPString.ThisYear
                        End If
                        Me.datePicker.Visible = False
                        Me.cbBooleanValue.Visible = False
                    Else
                        Me.datePicker.Visible = True
                        Me.cboModifiedDateValue.Visible = False
                        Me.cbBooleanValue.Visible = False
                        If Not operatorNameInDisplay.Equals(XPString.IsNull) And Not operatorNameInDisplay.Equals(XPString.IsNotNull) Then
                            Dim filedDateTime As DateTime = System.DateTime.Now
                            Dim tempTimeZoneOffset As Integer = -330
                            Integer.TryParse(TimeZoneInfo.Local.Id, tempTimeZoneOffset)
                            If DateTime.TryParse(fieldValue.Trim("#"c, " "c, "'"c, "("c, ")"c), filedDateTime) Then
                                Dim tempDate = filedDateTime.AddMinutes(-(tempTimeZoneOffset))
                                tempDate = tempDate.Date
                                fieldValue = tempDate.ToString(XPString.DateTimeFormat)
                            End If
                            ' The picker gets the parsed date, or the current time when the stored
                            ' text does not parse as a date.
                            Me.datePicker.Value = filedDateTime
                        End If

                        Me.cboOperator.Text = operatorNameInDisplay
                    End If
                ElseIf Not String.IsNullOrEmpty(fieldValue) Then

                    If fieldType.Equals(XPString.Boolean) Then
                        Me.tbValue.Visible = False
                        Me.cbBooleanValue.Visible = True
                        Me.cboModifiedDateValue.Visible = False
                        Me.datePicker.Visible = False
                        Me.cbBooleanValue.Text = fieldValue
                        Me.cboOperator.Text = operatorNameInDisplay
                    Else
                        Me.tbValue.Text = fieldValue.Trim("#"c, " "c, "'"c, "("c, ")"c)
                        Me.cboOperator.Text = operatorNameInDisplay
                        Me.cboModifiedDateValue.Visible = False
                        Me.datePicker.Visible = False
                        Me.cbBooleanValue.Visible = False
                    End If

                Else
                    ' An empty value with a null check is shown as equal or not equal with a blank
                    ' value, which GetOperator turns back into the null checks.
                    If operatorNameInDisplay.Equals(XPString.IsNull) Then
                        Me.cboOperator.Text = XPString.Equals
                    ElseIf operatorNameInDisplay.Equals(XPString.IsNotNull) Then
                        Me.cboOperator.Text = XPString.NotEqual
                    Else
                        Me.tbValue.Text = fieldValue.Trim("#"c, " "c, "'"c, "("c, ")"c)
                        Me.cboOperator.Text = operatorNameInDisplay
                        Me.cboModifiedDateValue.Visible = False
                        Me.datePicker.Visible = False
                        Me.cbBooleanValue.Visible = False
                    End If
                End If
                ' Clicking the row button validates, commits and adds the next row. It is skipped
                ' for the last rule, so that rule stays as the edit row, which OK commits later.
                If index <> exportRules.Count Then
                    Me.btnUpdater.PerformClick()
                End If
                index += 1
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.LoadCriteriaFromRule, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds one stored rule from a row: a display text and an internal text prefixed with the
    ''' connector, plus a sub rule for user-defined fields. The rule is appended to the current
    ''' mode's list. Nothing is stored when the field cannot be found.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal rowRule As RuleInformation)
        Try
            Dim displayRule, internalruleName As String
            Dim field As FieldInfo
            ' A typed name has no selected item and is matched ignoring case, like the lookups
            ' elsewhere.
            If rowRule.PropertyValue.SelectedItem Is Nothing Then
                field = Me._fieldInfoList.Find(Function(c) c.FieldName.Equals(rowRule.PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
            Else
                field = CType(rowRule.PropertyValue.SelectedItem, FieldInfo)
            End If
            Dim metadata As String
            ' The value is taken from whichever input is visible, checked in the order text, date,
            ' relative date, boolean.
            If rowRule.ConstantValue.Visible Then
                metadata = rowRule.ConstantValue.Text
            ElseIf rowRule.DatePicker.Visible Then
                metadata = rowRule.DatePicker.Text
            ElseIf rowRule.ModifiedDateValue.Visible Then
                metadata = rowRule.ModifiedDateValue.Text
            ElseIf rowRule.BooleanValue.Visible Then
                metadata = rowRule.BooleanValue.Text
            End If
            Dim ri As RuleInfo = Nothing
            Dim subRule As SubRuleInfo = Nothing

            If field IsNot Nothing Then
                ' A user-defined field without an internal name gets a sub rule carrying its name,
                ' operator, value, type and connector. Such rules are later stored with an empty
                ' internal text.
                If field.FieldFrom = FieldComeFrom.UserDefinedFields Then
                    subRule = Nothing
                    If String.IsNullOrEmpty(field.FieldInternalName) Then
                        subRule = New SubRuleInfo(field.FieldName, String.Empty, rowRule.OperatorValue.Text, metadata, field.FieldType, strAndOr)
                    End If
                End If
                ' The null checks carry no value. BeginsWith, EndsWith and Like place the Wildcard
                ' marker after, before or on both sides of the quoted value.
                If rowRule.OperatorValue.Text = XPString.IsNull OrElse rowRule.OperatorValue.Text = XPString.IsNotNull Then
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text

                ElseIf rowRule.OperatorValue.Text = XPString.BeginsWith Then
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.LikeOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata & XPString.Wildcard)
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)

                ElseIf rowRule.OperatorValue.Text = XPString.EndsWith Then
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.LikeOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(XPString.Wildcard & metadata)
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                ElseIf rowRule.OperatorValue.Text = XPString.Like Then
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.LikeOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(XPString.Wildcard & metadata & XPString.Wildcard)
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                ElseIf rowRule.OperatorValue.Text = XPString.Contains Then
                    ' Contains stores three alternatives in braces: a pattern match, an exact
                    ' match and a Wildcard-wrapped match, joined by OrOperator and OrSeparator.
                    internalruleName = strAndOr & XPString.Openbrace & field.InternalName & XPString.LikeOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(XPString.PatternStart & metadata & XPString.PatternEnd) & XPString.OrOperator & field.InternalName & XPString.EqualsOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata) & XPString.OrSeparator & field.InternalName & XPString.LikeOperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(XPString.Wildcard & metadata & XPString.Wildcard) & XPString.Closebrace
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                ElseIf rowRule.OperatorValue.Text = XPString.BetweenDate Then
                    ' Relative periods fall into three groups: day and week values, month values,
                    ' and ThisYear, which has its own forms and carries no value in the internal
                    ' text.
                    If rowRule.ModifiedDateValue.Text = XPString.Today Or rowRule.ModifiedDateValue.Text = XPString.Yesterday Or rowRule.ModifiedDateValue.Text = XPString.Tomorrow Or rowRule.ModifiedDateValue.Text = XPString.ThisWeek Or rowRule.ModifiedDateValue.Text = XPString.LastWeek Or rowRule.ModifiedDateValue.Text = XPString.NextWeek Then
                        internalruleName = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.EqualsTo & rowRule.ModifiedDateValue.Text
                        displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.BeteenDate & rowRule.ModifiedDateValue.Text & XPString.RightParanthesis
                    ElseIf rowRule.ModifiedDateValue.Text = XPString.ThisMonth Or rowRule.ModifiedDateValue.Text = XPString.LastMonth Then
                        internalruleName = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.EqualsToMonth & rowRule.ModifiedDateValue.Text
                        displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.BeteenDate & rowRule.ModifiedDateValue.Text & XPString.RightParanthesis
                    ElseIf rowRule.ModifiedDateValue.Text = XPString.ThisYear Then
                        internalruleName = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.EqualsToYear
                        displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.ThisYearBetween & rowRule.ModifiedDateValue.Text
                    End If
                ElseIf field.FieldType = XPString.DateTime Then
                    ' Dates are normalized to DateTimeFormat in the internal text, while the
                    ' display text keeps the picker's text. An unparsable date becomes
                    ' DateTime.MinValue.
                    Dim dateValue As DateTime = DateTime.MinValue
                    DateTime.TryParse(metadata, dateValue)
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.DateStart & dateValue.ToString(XPString.DateTimeFormat) & XPString.DateEnd
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.DateStart & metadata & XPString.DateEnd
                ElseIf field.FieldName = XPString.SizeDisplayName Or field.FieldType = XPString.Number Or field.FieldType = XPString.Currency Then
                    ' Size is entered in one unit and stored multiplied by 1024. For example, an
                    ' entry of 2 is stored internally as 2048, while the display keeps 2.
                    ' Unparsable text becomes 0.
                    If field.FieldName = XPString.SizeDisplayName Then
                        Dim sizeValue As Double = 0.0
                        Double.TryParse(metadata, sizeValue)
                        Dim strSize As String = (sizeValue * 1024).ToString
                        internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & strSize
                        displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & metadata
                    Else
                        internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & metadata
                        displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & metadata
                    End If
                ElseIf field.FieldName.ToLower = XPString.Filename And field.FieldType = XPString.Text Then
                    If metadata.LastIndexOf("."c) <= 0 Then
                        metadata = metadata + "*"
                    End If
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                Else
                    internalruleName = strAndOr & XPString.LeftParanthesis & field.InternalName & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                    displayRule = strAndOr & XPString.LeftParanthesis & field.ToString & XPString.FieldEnd & rowRule.OperatorValue.Text & XPString.ConstantSeperator & Pelvera.Windows.Application.Text.StringFormat.Quotes(metadata)
                End If
                ' Rules with a sub rule are stored with an empty internal text.
                If subRule IsNot Nothing Then
                    ri = New RuleInfo(displayRule, String.Empty)
                Else
                    ri = New RuleInfo(displayRule, internalruleName)
                End If
                ri.SubRule = subRule

                Dim mRules As New MigrationRules(ri.DisplayRule, ri.InternalRule)
                If ri.SubRule IsNot Nothing Then
                    mRules.SubRules = New MetadataSubRules(ri.SubRule.DisplayName, ri.SubRule.InternalName, ri.SubRule.RuleOperator, ri.SubRule.Value, ri.SubRule.Type, ri.SubRule.Relation)
                End If
                If Me._IsFolderQuery Then
                    Me._taskSettings.FolderMetadataRules.Add(mRules)
                Else
                    Me._taskSettings.ItemMetadataRules.Add(mRules)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.XPlica, XPString.RuleInfo, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Turns the rows into a Where document. One row gives a single comparison element. Several
    ''' rows are nested left to right under their connectors, and each comparison holds a FieldRef
    ''' and, except for null checks, a Value typed by the row's field type.
    ''' </summary>
    Public Function CreateCamlQuery(ByVal ruleList As List(Of RuleInformation)) As String
        Dim queryDocument As New XmlDocument
        Try
            Dim rootWhereElement As Xml.XmlElement = queryDocument.CreateElement(XPString.Where)
            If ruleList.Count = 1 Then
                Dim rootWhereFieldRefElement As Xml.XmlElement = queryDocument.CreateElement(XPString.FieldRefElement)
                Dim rootWhereValueElement As Xml.XmlElement = queryDocument.CreateElement(XPString.ValueElement)
                ' Size is queried by its internal name, and its value is multiplied by 1024, so 5
                ' becomes 5120.
                If ruleList(0).PropertyValue.Text.Equals(XPString.SizeDisplayName) Then
                    rootWhereFieldRefElement.SetAttribute(XPString.NameAttribute, XPString.Size)
                Else
                    rootWhereFieldRefElement.SetAttribute(XPString.NameAttribute, ruleList(0).PropertyValue.Text)
                End If
                rootWhereValueElement.SetAttribute(XPString.TypeAttribute, ruleList(0).FieldType.Text)
                If ruleList(0).ConstantValue.Visible Then
                    If ruleList(0).PropertyValue.Text.Equals(XPString.SizeDisplayName) Then
                        Dim sizeValue As Double
                        Double.TryParse(ruleList(0).ConstantValue.Text, sizeValue)
                        rootWhereValueElement.InnerText = CStr(sizeValue * 1024)
                    Else
                        rootWhereValueElement.InnerText = ruleList(0).ConstantValue.Text
                    End If
                ElseIf ruleList(0).ModifiedDateValue.Visible Then
                    rootWhereValueElement.InnerText = ruleList(0).ModifiedDateValue.Text
                ElseIf ruleList(0).DatePicker.Visible Then
                    Dim dateValue As DateTime = DateTime.Now
                    DateTime.TryParse(ruleList(0).DatePicker.Text, dateValue)
                    rootWhereValueElement.InnerText = dateValue.ToString(XPString.DateTimeFormat)
                ElseIf ruleList(0).BooleanValue.Visible Then
                    rootWhereValueElement.InnerText = ruleList(0).BooleanValue.Text
                End If
                ' The operator element is chosen from the row's operator and value. An empty value
                ' turns equal or not equal into a null check, and null checks get no Value
                ' element.
                Dim viewRootElementName As String = GetOperator(ruleList(0).OperatorValue.Text, If(ruleList(0).ConstantValue.Visible, ruleList(0).ConstantValue.Text, rootWhereValueElement.InnerText))

                Dim viewRootElement As Xml.XmlElement = queryDocument.CreateElement(viewRootElementName)
                viewRootElement.AppendChild(rootWhereFieldRefElement)
                If Not viewRootElementName.Equals(XPString.CamlIsNull) And Not viewRootElementName.Equals(XPString.CamlIsNotNull) Then
                    viewRootElement.AppendChild(rootWhereValueElement)
                End If

                rootWhereElement.AppendChild(viewRootElement)
            ElseIf ruleList.Count > 0 Then
                Dim conditionElement As Xml.XmlElement = Nothing
                Dim viewRootElement As Xml.XmlElement
                For index = 0 To ruleList.Count - 1
                    Dim rootWhereFieldRefElement As Xml.XmlElement = queryDocument.CreateElement(XPString.FieldRefElement)
                    Dim rootWhereValueElement As Xml.XmlElement = queryDocument.CreateElement(XPString.ValueElement)
                    If ruleList(index).PropertyValue.Text.Equals(XPString.SizeDisplayName) Then
                        rootWhereFieldRefElement.SetAttribute(XPString.NameAttribute, XPString.Size)
                    Else
                        rootWhereFieldRefElement.SetAttribute(XPString.NameAttribute, ruleList(index).PropertyValue.Text)
                    End If
                    rootWhereValueElement.SetAttribute(XPString.TypeAttribute, ruleList(index).FieldType.Text)
                    If ruleList(index).ConstantValue.Visible Then
                        If ruleList(index).PropertyValue.Text.Equals(XPString.SizeDisplayName) Then
                            Dim sizeValue As Double
                            Double.TryParse(ruleList(index).ConstantValue.Text, sizeValue)
                            rootWhereValueElement.InnerText = CStr(sizeValue * 1024)
                        Else
                            rootWhereValueElement.InnerText = ruleList(index).ConstantValue.Text
                        End If
                    ElseIf ruleList(index).ModifiedDateValue.Visible Then
                        rootWhereValueElement.InnerText = ruleList(index).ModifiedDateValue.Text
                    ElseIf ruleList(index).DatePicker.Visible Then
                        Dim dateValue As DateTime = DateTime.Now
                        DateTime.TryParse(ruleList(index).DatePicker.Text, dateValue)
                        rootWhereValueElement.InnerText = dateValue.ToString(XPString.DateTimeFormat)
                    ElseIf ruleList(index).BooleanValue.Visible Then
                        rootWhereValueElement.InnerText = ruleList(index).BooleanValue.Text
                    End If
                    Dim viewRootElementName As String = GetOperator(ruleList(index).OperatorValue.Text, If(ruleList(index).ConstantValue.Visible, ruleList(index).ConstantValue.Text, rootWhereValueElement.InnerText))
                    viewRootElement = queryDocument.CreateElement(viewRootElementName)
                    viewRootElement.AppendChild(rootWhereFieldRefElement)
                    If Not (viewRootElementName.Equals(XPString.CamlIsNull) Or viewRootElementName.Equals(XPString.CamlIsNotNull)) Then
                        viewRootElement.AppendChild(rootWhereValueElement)
                    End If

                    If index = 0 Then
                        conditionElement = viewRootElement
                    ElseIf index = 1 Then
                        ' The element name is the connector text of the row before, matching how
                        ' AddFilterwith prefixes rules.
                        Dim viewRootElement1 As Xml.XmlElement = queryDocument.CreateElement(ruleList(index - 1).ConnectorValue.Text)
                        viewRootElement1.AppendChild(conditionElement)
                        viewRootElement1.AppendChild(viewRootElement)
                        conditionElement = viewRootElement1
                    Else
                        Dim viewRootElement1 As Xml.XmlElement = queryDocument.CreateElement(ruleList(index - 1).ConnectorValue.Text)
                        viewRootElement1.AppendChild(conditionElement)
                        viewRootElement1.AppendChild(viewRootElement)
                        conditionElement = viewRootElement1
                    End If
                Next
                rootWhereElement.AppendChild(conditionElement)
            End If
            queryDocument.AppendChild(rootWhereElement)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.CreateCamlQuery, ex.Message)
        End Try
        ' The formatted document is returned even after a logged failure, so the result then holds
        ' whatever was built before the error.
        Return IndentCAML(queryDocument)
    End Function
    ''' <summary>
    ''' Maps a displayed operator to the query element name. Equal and not equal become null checks
    ''' when the value is empty, and any unlisted text is used unchanged as the element name.
    ''' </summary>
    Private Function GetOperator(ByVal displayName As String, ByVal metadata As String) As Object
        Dim operatorName As String = String.Empty
        Try
            Select Case displayName
                Case XPString.BeginsWith
                    operatorName = XPString.CamlBeginsWith
                Case XPString.Contains
                    operatorName = XPString.Contains
                Case XPString.EndsWith
                    operatorName = XPString.CamlEndsWith
                Case XPString.GreaterThanOrEqual
                    operatorName = XPString.Geq
                Case XPString.GreaterThan
                    operatorName = XPString.Gt
                Case XPString.LessThanOrEqual
                    operatorName = XPString.Leq
                Case XPString.LessThan
                    operatorName = XPString.Lt
                Case XPString.Equals
                    ' An Equals or NotEqual with an empty value becomes a null check. The value
                    ' comes from the input the row shows.
                    If String.IsNullOrEmpty(metadata) Then
                        operatorName = XPString.CamlIsNull
                    Else
                        operatorName = XPString.Eq
                    End If
                Case XPString.NotEqual
                    If String.IsNullOrEmpty(metadata) Then
                        operatorName = XPString.CamlIsNotNull
                    Else
                        operatorName = XPString.Neq
                    End If
                Case XPString.IsNull
                    operatorName = XPString.CamlIsNull
                Case XPString.IsNotNull
                    operatorName = XPString.CamlIsNotNull
                Case Else
                    operatorName = displayName
            End Select
        Catch ex As Exception
        End Try
        Return operatorName
    End Function
    ''' <summary>
    ''' Serializes the document as indented text with single-quoted attributes and three-space
    ''' indentation. It returns Nothing when no document is given.
    ''' </summary>
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String
        Dim xmlString As String = Nothing
        If Not queryDocument Is Nothing Then
            Dim stream As New MemoryStream
            Dim xmlWriter As New XmlTextWriter(stream, System.Text.Encoding.Unicode)
            Dim sReader As StreamReader = Nothing
            Try
                xmlWriter.Formatting = Formatting.Indented
                xmlWriter.QuoteChar = "'"c
                xmlWriter.Indentation = 3
                queryDocument.WriteContentTo(xmlWriter)
                xmlWriter.Flush()
                stream.Flush()
                ' The stream is rewound after flushing so the reader starts at the first written
                ' byte.
                stream.Position = 0
                sReader = New StreamReader(stream)
                xmlString = sReader.ReadToEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.IndentCAML, ex.Message)
            Finally
                xmlWriter.Close()
                stream.Close()
                sReader.Close()
            End Try
        End If
        Return xmlString
    End Function
    ''' <summary>
    ''' The query built by the last successful OK. Until then it is empty.
    ''' </summary>
    Public ReadOnly Property Query() As String
        Get
            Return Me._camlQuery
        End Get
    End Property
    ''' <summary>
    ''' Converts bytes to a rounded count of 1024-byte units. Zero or less gives 0, and 1 to 1024
    ''' give 1. Math.Round rounds halves to even, so 1536 gives 2 and 2560 gives 2.
    ''' </summary>
    Private Function GetSizeFromBytesToKB(ByVal sizeInBytes As Double) As Double
        Dim sizeInKB As Double = 0
        If sizeInBytes > 0 Then
            If sizeInBytes <= 1024 Then
                sizeInKB = 1
            Else
                sizeInKB = Math.Round(sizeInBytes / 1024)
            End If
        End If
        Return sizeInKB
    End Function
    ''' <summary>
    ''' Parses the part of a display rule after its first RightParanthesis. It returns the value and
    ''' writes the operator into operatorName. The null checks give an empty value, relative periods
    ''' give a named period, and BeginsWith and other operators split off the value.
    ''' </summary>
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String)
        Dim operatorValue As String = String.Empty
        Try
            Dim NameFirstBraceIndex As Integer = operatorRule.IndexOf(XPString.RightParanthesis)

            operatorRule = operatorRule.Substring(NameFirstBraceIndex + 1).Trim
            If String.Equals(operatorRule, XPString.IsNull, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(operatorRule, XPString.IsNotNull, StringComparison.InvariantCultureIgnoreCase) Then
                operatorName = operatorRule
            ElseIf operatorRule.Contains(XPString.BetweenDate) Then
                ' The period name lies between the last LeftParanthesis and the final character.
                ' Any name that is not recognized becomes ThisYear.
                Dim symbolstring As String = operatorRule.Substring(operatorRule.LastIndexOf(XPString.LeftParanthesis) + 1, (operatorRule.Length - 1) - (operatorRule.LastIndexOf(XPString.LeftParanthesis) + 1))
                operatorName = XPString.BetweenDate
                If String.Equals(symbolstring, XPString.Today, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.Today
                ElseIf String.Equals(symbolstring, XPString.Yesterday, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.Yesterday
                ElseIf String.Equals(symbolstring, XPString.Tomorrow, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.Tomorrow
                ElseIf String.Equals(symbolstring, XPString.ThisWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.ThisWeek
                ElseIf String.Equals(symbolstring, XPString.ThisMonth, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.ThisMonth
                ElseIf String.Equals(symbolstring, XPString.LastMonth, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.LastMonth
                ElseIf String.Equals(symbolstring, XPString.LastWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.LastWeek
                ElseIf String.Equals(symbolstring, XPString.NextWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    operatorValue = XPString.NextWeek
                Else
                    operatorValue = XPString.ThisYear
                End If
            ElseIf operatorRule.Contains(XPString.BeginsWith) Then
                operatorName = XPString.BeginsWith
                ' For BeginsWith, the value follows the operator text, with #, space, quote and
                ' bracket characters trimmed from both ends.
                operatorValue = operatorRule.Substring((operatorName.Length)).TrimStart("#"c, " "c, "'"c, "("c, ")"c)
                operatorValue = operatorValue.TrimEnd("#"c, " "c, "'"c, "("c, ")"c)
            Else
                ' For any other operator, the text before the first ConstantSeperator is the
                ' operator and the rest is the value.
                Dim operatorNameIndex As Integer = operatorRule.IndexOf(XPString.ConstantSeperator)
                operatorName = operatorRule.Substring(0, operatorNameIndex)
                Dim operatorValueLength As Integer = (operatorRule.Length - operatorNameIndex)
                operatorValue = operatorRule.Substring(operatorNameIndex, operatorValueLength).TrimStart("#"c, " "c, "'"c, "("c, ")"c)
                operatorValue = operatorValue.TrimEnd("#"c, " "c, "'"c, "("c, ")"c)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.LoadFieldValue, ex.Message)
        End Try
        Return operatorValue
    End Function

    ''' <summary>
    ''' Updates the edit row for its current property, type and operator: which value input shows,
    ''' whether the type box is editable, whether the values are enabled, and which operators are
    ''' offered. The sender decides only the relative-period check and the reset lookup.
    ''' </summary>
    Private Sub LoadOperators(ByVal sender As ComboBox, Optional ByVal reset As Boolean = False)
        Try
            Dim combo = sender
            If combo.Text.Equals(XPString.BetweenDate) Then
                tbValue.Visible = False
                cbBooleanValue.Visible = False
                datePicker.Visible = False
                If cboProperty.Text.Equals(XPString.Modified) Then
                    If cboModifiedDateValue.Items.Count = 9 Then
                        cboModifiedDateValue.Items.RemoveAt(8)
                    End If
                Else
                    If cboModifiedDateValue.Items.Count = 8 Then
                        cboModifiedDateValue.Items.Add(XPString.ThisYear)
                    End If
                End If
                cboModifiedDateValue.Visible = True
            ElseIf cbFieldType.Text.Equals(XPString.Boolean) Then
                tbValue.Visible = False
                datePicker.Visible = False
                cboModifiedDateValue.Visible = False
                cbBooleanValue.Visible = True
            ElseIf cboProperty.Text.Equals(XPString.Created) Or cboProperty.Text.Equals(XPString.Modified) Or cbFieldType.Text.Equals(XPString.DateTime) Then
                tbValue.Visible = False
                cbBooleanValue.Visible = False
                datePicker.Visible = True
                cboModifiedDateValue.Visible = False

            Else
                tbValue.Visible = True
                datePicker.Visible = False
                cboModifiedDateValue.Visible = False
                cbBooleanValue.Visible = False

            End If
            ' A picked field shows its own type. The type box stays editable only for fields in
            ' the task's field names or for typed names, so system fields keep their type.
            If Me.cboProperty.SelectedItem IsNot Nothing Then
                Dim selectedField As FieldInfo = Me.cboProperty.SelectedItem
                Me.cbFieldType.Text = selectedField.FieldType

                Dim FieldNameCollectionIndex As FieldNameCollection = Me._taskSettings.FieldNameCollection.Find(Function(item) item.DisplayName.Equals(selectedField.FieldName, StringComparison.InvariantCultureIgnoreCase))

                If FieldNameCollectionIndex IsNot Nothing Then
                    Me.cbFieldType.Enabled = True
                Else
                    Me.cbFieldType.Enabled = False
                End If
            Else
                Me.cbFieldType.Enabled = True
            End If
            If cboOperator.Text.Equals(XPString.IsNull) Or cboOperator.Text.Equals(XPString.IsNotNull) Then
                tbValue.Enabled = False
                datePicker.Enabled = False
                cbBooleanValue.Enabled = False
            Else
                tbValue.Enabled = True
                datePicker.Enabled = True
                cbBooleanValue.Enabled = True
            End If
            ' The relative-period operator is kept only when the sender's text is Created or
            ' Modified.
            If Not (combo.Text.Equals(XPString.Created) Or combo.Text.Equals(XPString.Modified)) Then
                cboOperator.Items.Remove(XPString.BetweenDate)
            End If

            If cbFieldType.Text.Equals(XPString.DateTime) OrElse cbFieldType.Text.Equals(XPString.Number) OrElse cbFieldType.Text.Equals(XPString.Boolean) OrElse cbFieldType.Text.Equals(XPString.Currency) OrElse Me.cboProperty.Text.Equals(XPString.HasVersion) OrElse Me.cboProperty.Text.Equals(XPString.HasAttachment) Then
                cboOperator.Items.Remove(XPString.BeginsWith)
                cboOperator.Items.Remove(XPString.Contains)
            Else
                If Not cboOperator.Items.Contains(XPString.BeginsWith) Then cboOperator.Items.Add(XPString.BeginsWith)
                If Not cboOperator.Items.Contains(XPString.Contains) Then cboOperator.Items.Add(XPString.Contains)
            End If

            If cbFieldType.Text.Equals(XPString.Number) OrElse cbFieldType.Text.Equals(XPString.DateTime) OrElse cbFieldType.Text.Equals(XPString.Currency) Then
                If Not cboOperator.Items.Contains(XPString.GreaterThanOrEqual) Then
                    cboOperator.Items.Insert(0, XPString.GreaterThanOrEqual)
                    cboOperator.Items.Insert(1, XPString.GreaterThan)
                    cboOperator.Items.Insert(2, XPString.LessThanOrEqual)
                    cboOperator.Items.Insert(3, XPString.LessThan)

                End If
            ElseIf cbFieldType.Text.Equals(XPString.Boolean) OrElse cbFieldType.Text.Equals(XPString.Person) Then
                cboOperator.Items.Clear()
                cboOperator.Items.Add(XPString.Equals)
                cboOperator.Items.Add(XPString.NotEqual)
            Else
                cboOperator.Items.Remove(XPString.GreaterThanOrEqual)
                cboOperator.Items.Remove(XPString.GreaterThan)
                cboOperator.Items.Remove(XPString.LessThanOrEqual)
                cboOperator.Items.Remove(XPString.LessThan)

            End If
            ' With reset, a committed row owning the sender gets its field's type and an empty
            ' value, and its operator is deselected.
            If reset Then
                Dim queryControls = From rowItem In controlList Where Object.Equals(rowItem.PropertyValue, combo) Select rowItem
                If queryControls.Count > 0 Then
                    Dim item = queryControls.FirstOrDefault
                    item.FieldType.SelectedItem = item.PropertyValue.SelectedItem.FieldType
                    item.ConstantValue.Text = String.Empty
                    item.OperatorValue.SelectedItem = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.LoadOperators, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the edit row in order: property, type, operator, relative period, boolean value, then
    ''' the connector when required. It stops at the first failure after showing its message.
    ''' Success forgets the provisional typed name.
    ''' </summary>
    Private Function ValidateControls(ByVal CheckConnector As Boolean) As Boolean
        Dim valid As Boolean = True
        Try
            If String.IsNullOrEmpty(Me.cboProperty.Text) And Me.cboProperty.SelectedItem Is Nothing Then
                MessageBox.Show(XPString.EmptyPrivilege, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
            End If
            If String.IsNullOrEmpty(Me.cbFieldType.Text) And valid Then
                MessageBox.Show(XPString.FieldTypeEmpty, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
            End If
            If Me.cboOperator.SelectedItem Is Nothing And valid Then
                MessageBox.Show(XPString.EmptyOperator, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                valid = False
            End If

            If Me.cboModifiedDateValue.Visible And valid Then

                If String.IsNullOrEmpty(Me.cboModifiedDateValue.Text) Then

                    MessageBox.Show(XPString.EmptyFiltervalue, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    valid = False

                End If
            End If
            ' The boolean value is required only when the operator is not one of the null checks.
            If Me.cbBooleanValue.Visible And valid And Not Me.cboOperator.Text.Equals(XPString.IsNull) And Not Me.cboOperator.Text.Equals(XPString.IsNotNull) Then

                If String.IsNullOrEmpty(Me.cbBooleanValue.Text) Then
                    MessageBox.Show(XPString.EmptyFiltervalue, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    valid = False
                End If

            End If
            If Me.cboConnector.SelectedItem Is Nothing Then
                If valid Then
                    If CheckConnector = True Then
                        MessageBox.Show(XPString.EmptyConnector, XPString.Information, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        valid = False
                    End If

                End If
            End If
            ' Clearing _lastProperty stops OnPropertyChanged from renaming or removing the
            ' committed row's typed name later.
            If valid Then Me._lastProperty = String.Empty
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.ValidateControls, ex.Message)
        End Try
        Return valid
    End Function
    ''' <summary>
    ''' Removes every row and starts again with one blank edit row at counter 0. Stored rules change
    ''' only when OK follows.
    ''' </summary>
    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        Try
            Dim newRule As New RuleInformation
            If Me.controlList.Count > 0 Then

                Dim index As Integer = (Me.controlList.Count * 9)
                newRule.PropertyValue = Me.ControlPanel.Controls(index)
                newRule.FieldType = Me.ControlPanel.Controls(index + 1)
                newRule.OperatorValue = Me.ControlPanel.Controls(index + 2)
                newRule.ConstantValue = Me.ControlPanel.Controls(index + 3)
                If TypeOf (Me.ControlPanel.Controls(index + 4)) Is DateTimePicker Then
                    newRule.DatePicker = Me.ControlPanel.Controls(index + 4)
                    If Me.ControlPanel.Controls(index + 5).Name.Contains(XPString.ModifiedDateValue) Then
                        newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 5)
                        newRule.BooleanValue = Me.ControlPanel.Controls(index + 6)
                    Else
                        newRule.BooleanValue = Me.ControlPanel.Controls(index + 5)
                        newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 6)
                    End If
                ElseIf TypeOf (Me.ControlPanel.Controls(index + 4)) Is ComboBox Then
                    If Me.ControlPanel.Controls(index + 5).Name.Contains(XPString.BooleanValue) Then
                        newRule.BooleanValue = Me.ControlPanel.Controls(index + 4)
                        newRule.DatePicker = Me.ControlPanel.Controls(index + 5)
                        newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 6)
                    Else
                        newRule.BooleanValue = Me.ControlPanel.Controls(index + 6)
                        newRule.DatePicker = Me.ControlPanel.Controls(index + 5)
                        newRule.ModifiedDateValue = Me.ControlPanel.Controls(index + 4)
                    End If
                End If

                newRule.ConnectorValue = Me.ControlPanel.Controls(index + 7)
                newRule.UpdaterValue = Me.ControlPanel.Controls(index + 8)
                Me.controlList.Add(newRule)
            Else
                If Not String.IsNullOrEmpty(Me.ControlPanel.Controls(0).Text) Then
                    newRule.PropertyValue = Me.ControlPanel.Controls(0)
                    newRule.FieldType = Me.ControlPanel.Controls(1)
                    newRule.OperatorValue = Me.ControlPanel.Controls(2)
                    newRule.ConstantValue = Me.ControlPanel.Controls(3)
                    If TypeOf (Me.ControlPanel.Controls(4)) Is DateTimePicker Then
                        newRule.DatePicker = Me.ControlPanel.Controls(4)
                        If Me.ControlPanel.Controls(5).Name.Contains(XPString.ModifiedDateValue) Then
                            newRule.ModifiedDateValue = Me.ControlPanel.Controls(5)
                            newRule.BooleanValue = Me.ControlPanel.Controls(6)
                        Else
                            newRule.BooleanValue = Me.ControlPanel.Controls(5)
                            newRule.ModifiedDateValue = Me.ControlPanel.Controls(6)
                        End If
                    ElseIf TypeOf (Me.ControlPanel.Controls(4)) Is ComboBox Then
                        If Me.ControlPanel.Controls(5).Name.Contains(XPString.BooleanValue) Then
                            newRule.BooleanValue = Me.ControlPanel.Controls(4)
                            newRule.DatePicker = Me.ControlPanel.Controls(5)
                            newRule.ModifiedDateValue = Me.ControlPanel.Controls(6)
                        Else
                            newRule.ModifiedDateValue = Me.ControlPanel.Controls(4)
                            newRule.DatePicker = Me.ControlPanel.Controls(5)
                            newRule.BooleanValue = Me.ControlPanel.Controls(6)
                        End If
                    End If

                    newRule.ConnectorValue = Me.ControlPanel.Controls(7)
                    newRule.UpdaterValue = Me.ControlPanel.Controls(8)
                    Me.controlList.Add(newRule)
                End If
            End If
            Me.controlList.Clear()
            ' The controls are copied out before the panel is cleared so each one can be disposed
            ' after removal.
            Dim removedControls As New List(Of Control)(Me.ControlPanel.Controls.Cast(Of Control)())
            Me.ControlPanel.Controls.Clear()
            For Each removedControl In removedControls
                removedControl.Dispose()
            Next
            counter = 0
            Me.AddRow()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPString.BuildCriteriaForm, XPString.BtnClearClick, ex.Message)
        End Try
    End Sub

End Class
End Namespace
