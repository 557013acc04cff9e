' Edits the metadata part of a list-updating task. The user picks a field of the connected list,
' sets a value with a control or picker dialog suited to its type, and adds it as a row to the
' item (file) grid or the folder grid; OK then copies both grids back into the task settings. Both
' grids share one column layout: 0 display name, 1 shown value, 2 internal name, 3 value to store,
' and RowExists, SetRowValue, AddMetadataRow, PopulateCurrentMetadataValues and
' ApplyMetadataOptions all depend on it. Loading waits until the form is shown: the status
' updater's ProcessStart handler runs RefreshView, which fills the field list and grids from
' settings, and Refresh reconnects to the site and replaces the Shared web and the list. System
' fields such as created, modified, author, editor, content type and approval are also turned into
' option values on settings.Metadata by the *_Score methods, after SetMetadataValuesFalse has
' reset them.
Imports System.Globalization
Imports AllListUpdatingWizard
Imports Pelvera.Windows.Application.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace BdcRecordLookup
''' <summary>
''' Defines the controls and action performed on the metadata update dialog.
''' </summary>
Public Class MetadataUpdateForm

    Private srcSiteUrl As String = String.Empty
    ''' <summary>
    ''' Holds the field currently chosen for a value.
    ''' </summary>
    Private selectedField As FieldMapping = Nothing
    ''' <summary>
    ''' Stores the instance of the errorlogwriter.
    ''' </summary>
    Private logwrite As Pelvera.Windows.Application.Logging.IErrorLogWriter
    ''' <summary>
    ''' Holds an instance of TaskSettings.
    ''' </summary>
    Private settings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    ''' <summary>
    ''' Holds a collection of file metadatas.
    ''' </summary>
    Private fileColumns As List(Of Pelvera.DocKIT.AllList.Updating.Model.FileMetadata)
    ''' <summary>
    ''' Holds a collection of folder metadatas.
    ''' </summary>
    Private folderColumns As List(Of Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata)
    Private relatedColumns As List(Of String) = Nothing
    ''' <summary>
    ''' Navigator passed in by the caller. GetGroupsFromWebService reads its services flag and the
    ''' refresh step writes it, both through a DirectCast to ITaskWizardNavigator. An object that
    ''' does not implement that interface makes those steps throw, and the exception is caught and
    ''' logged.
    ''' </summary>
    Private _caller As INavigator = Nothing
    ''' <summary>
    ''' Defines the progress updater.
    ''' </summary>
    Private WithEvents statusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Credential handed in by the caller. It is kept only so the refresh step can build a new
    ''' SiteConnector with it.
    ''' </summary>
    Private credential As System.Net.ICredentials = Nothing
    ''' <summary>
    ''' Web URL of the connected list. The refresh step captures it just before the list is disposed
    ''' and then uses it to reopen the web. If no list was set at that point, it keeps its previous
    ''' value.
    ''' </summary>
    Private siteUrl As String = Nothing
    ''' <summary>
    ''' Connector used for remote requests. It starts as the RequestManager of the web given to the
    ''' constructor and is replaced by a new connector on refresh. It is passed to the record search
    ''' and term search dialogs.
    ''' </summary>
    Private requestManagerObject As Connections.SiteConnector = Nothing

    ''' <summary>
    ''' Passed to GetObjectFromUrl on refresh together with objectUrl. The resolved object becomes
    ''' the new targetList only when this equals RemoteObjectType.List; otherwise targetList stays
    ''' Nothing.
    ''' </summary>
    Private objectType As RemoteObjectType = Nothing
    Private objectUrl As Object = Nothing

    ''' <summary>
    ''' Result of the services probe on refresh. It is copied onto the navigator so
    ''' GetGroupsFromWebService can decide which system fields to offer.
    ''' </summary>
    Private useDockitServices As Boolean = False

    ''' <summary>
    ''' Connected list whose field mappings feed the field combo box and the value controls. It is
    ''' disposed and replaced on refresh.
    ''' </summary>
    Private targetList As ConnectedList
    ''' <summary>
    ''' Shared, so one web is held for every instance of this form. Each constructor call overwrites
    ''' it, and the refresh step disposes and reopens it. The person pickers and the record and term
    ''' search dialogs take their web or URL from here.
    ''' </summary>
    Private Shared documentCenterService As RemoteWeb = Nothing

    ''' <summary>
    ''' Fixed label texts for date, user and content type choices. The option lists built in
    ''' FieldNameComboBox_SelectedIndexChanged take their texts from ResourceStrings.
    ''' </summary>
    Private Const NEW_SPECIFY_CURRENT_DATE_LABEL As String = "Set this date"
    Private Const NEW_CURRENT_DATE_LABEL As String = "Set to current date at the time of update"
    Private Const NEW_MODIFIED_DATE_LABEL As String = "Use date in last available version"
    Private Const NEW_SPECIFY_CURRENT_USER_LABEL As String = "Set this user name"
    Private Const NEW_CURRENT_USER_LABEL As String = "Set to current user performing the update"
    Private Const NEW_MODIFIED_USER_LABEL As String = "Use user name in last available version"

    Private Const NEW_DEFAULT_CONTENT_TYPE As String = "Use default"
    Private Const NEW_SPECIFIED_CONTENT_TYPE As String = "Use specified"

    ''' <summary>
    ''' Represents the initial configuration of the MetadataUpdateForm class.
    ''' </summary>
    Public Sub New(ByVal target As RemoteWeb, ByVal targetList As ConnectedList, ByVal settings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings, ByVal asCaller As INavigator, ByVal previousCredential As System.Net.ICredentials)
        ' InitializeComponent must run before any control is touched. The grids and the field list
        ' are not filled here but after the form is shown. target must not be Nothing, because its
        ' RequestManager is read without a check and this constructor has no error handling.
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()
        documentCenterService = target
        Me.targetList = targetList
        Me.settings = settings
        Me._caller = asCaller
        Me.credential = previousCredential
        Me.requestManagerObject = target.RequestManager
    End Sub

    ''' <summary>
    ''' Copies the grids into the settings. ApplyMetadataOptions logs its own exceptions, so this
    ''' handler does not learn whether the copy completed.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ApplyMetadataOptions()
    End Sub

    ''' <summary>
    ''' used to check currently selected metadata status 
    ''' </summary>
    Public Function RowExists(ByVal newColumn As String, ByVal metadataView As DataGridView) As Boolean
        ' Looks in column 2, the internal name, of each row. Example: with rows whose internal
        ' names are Title and Modified, newColumn Modified returns True at row 1. If a row's cell
        ' 2 value is Nothing, Equals throws; the exception is logged and False is returned. The
        ' caller then treats the field as not yet present and adds a row.
        Try
            For curRow As Integer = 0 To metadataView.Rows.Count - 1
                If metadataView(2, curRow).Value.Equals(newColumn) = True Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MetadataGridModule(), ResourceStrings.RowLookupFailed(), ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' used to update the value of an existing metadata row
    ''' </summary>
    Public Function UpdateRowValue(ByVal metadataView As DataGridView, ByVal assignedValue As String, ByVal metadataOption As String) As Object
        ' Finds the row to change by column 0, the display name, which is why callers pass
        ' FieldChoice.DisplayName, while RowExists matches on the internal name. The value is read
        ' from whichever control the field selection made visible and handed to SetRowValue, which
        ' validates it and writes cells 1 and 3. The function has no Return statement, so it
        ' yields Nothing, and callers ignore the result.
        Try
            For selectedResults As Integer = 0 To metadataView.Rows.Count - 1
                If metadataView.Rows(selectedResults).Cells(0).Value.Equals(assignedValue) = True Then
                    ' The options combo is visible only for the system fields set up in
                    ' FieldNameComboBox_SelectedIndexChanged. If a specify option enabled
                    ' SpecifyPanel, the value comes from the specify date picker or the specify
                    ' text box. Otherwise the chosen option label itself becomes the value, which
                    ' the *_Score methods later map to a setting.
                    If MetadataOptionsComboBox.Visible = True Then
                        'updating the date field choices based on the user selected options.
                        If SpecifyPanel.Enabled = True Then
                            If SpecifyDateTimePicker.Visible = True Then
                                SetRowValue(metadataView, selectedResults, SpecifyDateTimePicker.Text, metadataOption)
                            Else
                                SetRowValue(metadataView, selectedResults, SpecifyValueTextBox.Text, metadataOption)
                            End If
                        Else
                            SetRowValue(metadataView, selectedResults, MetadataOptionsComboBox.Text, metadataOption)
                        End If
                    Else
                        ' Without the options combo, the base type decides which control
                        ' InitializeSelectedFieldValues showed: the date picker for dates, the
                        ' Yes/No combo for booleans, and the value text box for the rest.
                        Select Case metadataOption
                            Case ResourceStrings.DateTimeType()
                                SetRowValue(metadataView, selectedResults, FieldValueDateTimePicker.Text, metadataOption)
                            Case ResourceStrings.UserType(), ResourceStrings.LookupType()
                                SetRowValue(metadataView, selectedResults, ValueTextBox.Text, metadataOption)
                            Case ResourceStrings.UserMultiType(), ResourceStrings.LookupMultiType()
                                SetRowValue(metadataView, selectedResults, ValueTextBox.Text, metadataOption)
                            Case ResourceStrings.BusinessDataType()
                                SetRowValue(metadataView, selectedResults, ValueTextBox.Text, metadataOption)
                            Case ResourceStrings.BooleanType()
                                SetRowValue(metadataView, selectedResults, FieldValueComboBox.Text, metadataOption)
                            Case ResourceStrings.NumberType(), ResourceStrings.CurrencyType()
                                ' Number and currency values are checked here and again in
                                ' SetRowValue. A non-numeric entry shows a message and leaves the
                                ' row as it was.
                                If IsNumeric(ValueTextBox.Text) = True Then
                                    SetRowValue(metadataView, selectedResults, ValueTextBox.Text, metadataOption)
                                Else
                                    MessageBox.Show(ResourceStrings.NumericValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Case Else
                                SetRowValue(metadataView, selectedResults, ValueTextBox.Text, metadataOption)
                        End Select
                        ' Stops after the first row with a matching display name, so only that row
                        ' is changed.
                        Exit For
                    End If

                End If
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.UpdateRowValueFailed(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' used to validate the value and set it into the given metadata row
    ''' </summary>
    Private Function SetRowValue(ByVal metadataView As DataGridView, ByVal selectedIndex As Integer, ByVal selectedvalue As String, ByVal metadataOption As String) As Object
        ' Writes the shown value into cell 1 and the value to store into cell 3 of the row at
        ' selectedIndex. Text and note values are written as given, even when empty. Other types
        ' need a non-empty value, and numbers and currency must also pass IsNumeric. For example,
        ' "12.5" is written to both cells, while "12a" shows a message and changes nothing. There
        ' is no Return statement, so the function yields Nothing.
        Try
            If metadataOption = ResourceStrings.TextType() Or metadataOption = ResourceStrings.NoteType() Then
                metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                metadataView.Rows(selectedIndex).Cells(3).Value = selectedvalue
            ElseIf metadataOption = ResourceStrings.BusinessDataType() Then
                ' For business data, the Tag set by the record search dialog carries the encoded
                ' key that goes into cell 3. Without a Tag, the value is accepted only when the
                ' text contains the macro prefix. Typed text alone is rejected, because typing
                ' clears the Tag.
                If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                    If ValueTextBox.Text.IndexOf(ResourceStrings.MacroPrefix()) >= 0 Then
                        metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                        metadataView.Rows(selectedIndex).Cells(3).Value = selectedvalue
                    Else
                        MessageBox.Show(ResourceStrings.BusinessDataValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                    metadataView.Rows(selectedIndex).Cells(3).Value = ValueTextBox.Tag
                End If
            ElseIf String.IsNullOrEmpty(selectedvalue) = False Then
                If metadataOption = ResourceStrings.NumberType() Or metadataOption = ResourceStrings.CurrencyType() Then
                    If IsNumeric(selectedvalue) = True Then
                        metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                        metadataView.Rows(selectedIndex).Cells(3).Value = selectedvalue
                    Else
                        MessageBox.Show(ResourceStrings.NumericValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf metadataOption = ResourceStrings.DateTimeType() Then
                    metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                    metadataView.Rows(selectedIndex).Cells(3).Value = selectedvalue
                Else
                    ' For the remaining types, a Tag, when present, holds what a picker returned
                    ' for the shown text, such as user values. It is stored in cell 3 instead of
                    ' the text.
                    metadataView.Rows(selectedIndex).Cells(1).Value = selectedvalue
                    If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                        metadataView.Rows(selectedIndex).Cells(3).Value = selectedvalue
                    Else
                        metadataView.Rows(selectedIndex).Cells(3).Value = ValueTextBox.Tag
                    End If
                End If
            Else
                MessageBox.Show(ResourceStrings.ValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.SetRowValueFailed(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the selectable fields of the connected list.
    ''' </summary>
    Private Function GetGroupsFromWebService() As Boolean
        ' Rebuilds the field combo box from the connected list's field mappings and shows the
        ' services status icon. Hidden fields are skipped. Ordinary list fields and related fields
        ' are offered unless they are the content type or computed field. The listed system fields
        ' are offered when the navigator reports services or the field's owner supports managed
        ' metadata; without either, only content type and name are offered. Returns True even when
        ' targetList is Nothing, leaving the combo empty, and callers ignore the result.
        Me.FieldNameComboBox.Items.Clear()
        ' The select button stays disabled until a field selection enables it.
        Me.SelectMetadataValuesButton.Enabled = False
        Try
            ' Throws when the navigator does not implement ITaskWizardNavigator. The outer handler
            ' then logs the exception and returns False, leaving the combo empty.
            Dim dksRef As ITaskWizardNavigator = DirectCast(Me._caller, ITaskWizardNavigator)
            If dksRef.HasDocKITServices Then
                Me.WebServiceStatusBox.Image = My.Resources.Resources.WS_Green
                Me.WebServiceStatusBaloonTip.SetToolTip(Me.WebServiceStatusBox, ResourceStrings.ServicesConnected())
            Else
                Me.WebServiceStatusBox.Image = My.Resources.Resources.WS_Grey
                Me.WebServiceStatusBaloonTip.SetToolTip(Me.WebServiceStatusBox, ResourceStrings.ServicesDisconnected())
            End If

            Dim metaDataName As String = String.Empty

            If (Not Me.targetList Is Nothing) Then
                For Each metaDataOption As FieldMapping In Me.targetList.GetFieldMappings()
                    ' Cleared for each field so the inner handler's log entry names the field that
                    ' failed, or no name if reading the name itself threw.
                    metaDataName = String.Empty
                    ' Each mapping has its own handler, so a mapping that throws is logged and
                    ' skipped while the rest are still listed.
                    Try
                        metaDataName = metaDataOption.GetDisplayName()
                        If metaDataOption.IsHidden() Then
                            Continue For
                        End If
                        ' Content type is excluded here so it goes through the system field rule
                        ' below, where it is offered whether or not services are present. The
                        ' computed field is not in that list either, so it is never offered.
                        If (metaDataOption.IsSharePointField() Or metaDataOption.IsRelatedField()) _
                        And Not (metaDataOption.GetInternalName() = ResourceStrings.ContentTypeField()) _
                        AndAlso metaDataOption.GetInternalName() <> ResourceStrings.ComputedField() Then
                            Me.FieldNameComboBox.Items.Add(New FieldChoice(metaDataOption.GetDisplayName(), metaDataOption.GetInternalName(), metaDataOption.GetBaseType(), metaDataOption.IsRequired()))
                            Continue For
                        End If
                        If (metaDataOption.GetInternalName() = ResourceStrings.CreatedField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.ModifiedField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.AuthorField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.EditorField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.ContentTypeField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.ApprovalStatusField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.ApproverCommentField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.CheckInCommentField()) _
                        Or (metaDataOption.GetInternalName() = ResourceStrings.NameField()) Then
                            If dksRef.HasDocKITServices Or metaDataOption.GetOwner().IsManagedMetadataSupported() Then
                                Me.FieldNameComboBox.Items.Add(New FieldChoice(metaDataOption.GetDisplayName(), metaDataOption.GetInternalName(), metaDataOption.GetBaseType(), metaDataOption.IsRequired()))
                            ElseIf metaDataOption.GetInternalName() = ResourceStrings.ContentTypeField() Or metaDataOption.GetInternalName() = ResourceStrings.NameField() Then
                                Me.FieldNameComboBox.Items.Add(New FieldChoice(metaDataOption.GetDisplayName(), metaDataOption.GetInternalName(), metaDataOption.GetBaseType(), metaDataOption.IsRequired()))
                            End If
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.FieldValidationError(), metaDataName, ex.Message)
                    End Try

                Next
            End If
            Return True
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.FieldValidationError(), ex.Message)
            Return False
        End Try
    End Function


    Private Sub PopulateCurrentMetadataValues()
        'creating the file metadata value grid values.
        Me.FileMetadataView.Rows.Clear()
        For Each metaDataOption As Pelvera.DocKIT.AllList.Updating.Model.FileMetadata In settings.FileMetadataColumns
            If String.IsNullOrEmpty(metaDataOption.DisplayValue) Then
                Me.FileMetadataView.Rows.Add(metaDataOption.ColumnName, metaDataOption.Value, metaDataOption.InternalName, metaDataOption.Value)
            Else
                Me.FileMetadataView.Rows.Add(metaDataOption.ColumnName, metaDataOption.DisplayValue, metaDataOption.InternalName, metaDataOption.Value)
            End If
        Next

        'build folder metatag values.

        Me.FolderMetadataView.Rows.Clear()
        For Each metadataOption As Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata In settings.FolderMetadataColumns
            If String.IsNullOrEmpty(metadataOption.DisplayValue) Then
                Me.FolderMetadataView.Rows.Add(metadataOption.ColumnName, metadataOption.Value, metadataOption.InternalName, metadataOption.Value)
            Else
                Me.FolderMetadataView.Rows.Add(metadataOption.ColumnName, metadataOption.DisplayValue, metadataOption.InternalName, metadataOption.Value)
            End If
        Next

        'file versioning options
        If settings.FileOptions.VersionSuppressRequired Then
            ' A true VersionSuppressRequired maps to optNo. ApplyMetadataOptions reads the setting
            ' back from optYes the opposite way, so loading and saving leave it unchanged.
            optNo.Checked = True
        Else
            optYes.Checked = True
        End If

        Me.FileMetadataView.Refresh()
    End Sub

    ''' <summary>
    ''' Points selectedField at the mapping with the given internal name without changing any value
    ''' control. It is used for the author and editor fields, whose controls are set up by the
    ''' caller, so that the select button has a field to open a dialog for. If no mapping matches,
    ''' selectedField keeps its previous field.
    ''' </summary>
    Private Sub GetSelectedFieldValues(ByVal selectedFieldName As String)
        Try
            For Each listFieldValue As FieldMapping In Me.targetList.GetFieldMappings()
                If selectedFieldName = listFieldValue.GetInternalName() Then
                    Me.selectedField = listFieldValue
                    Exit For
                End If
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.SelectFieldFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the value controls for the selected field.
    ''' </summary>
    Private Sub InitializeSelectedFieldValues(ByVal selectedFieldName As String)
        ' Sets selectedField to the mapping with the given internal name and shows the one value
        ' control its base type needs, seeded from the field's default value. The select button is
        ' enabled for user, lookup, person, multi-line, business data and taxonomy fields, whose
        ' values come from a picker dialog, and disabled for dates, booleans and other types. Each
        ' case ends with Exit For, so only the first matching mapping is used; if none matches,
        ' the controls stay as they were.
        Dim dataTypeSource As New System.Collections.Specialized.StringCollection
        Dim fieldValues As String = String.Empty
        Dim managedPath As String = String.Empty
        Try
            For Each listFieldValue As FieldMapping In Me.targetList.GetFieldMappings()
                If selectedFieldName = listFieldValue.GetInternalName() Then
                    Me.selectedField = listFieldValue
                    Select Case listFieldValue.GetBaseType()
                        Case ResourceStrings.DateTimeType() 'date time field
                            Me.FieldValueDateTimePicker.Visible = True
                            ' The picker shows date and time in the current culture. With en-US
                            ' patterns the format is M/d/yyyy, then the separator resource, then
                            ' h:mm tt. The specify picker and the created-date picker use the same
                            ' format.
                            Me.FieldValueDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & ResourceStrings.DateTimeSeparator() & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                            Me.ValueTextBox.Visible = False
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.SelectMetadataValuesButton.Enabled = False
                            If Not String.IsNullOrEmpty(listFieldValue.GetDefaultValue()) Then
                                ' A default equal to the today token, or no default at all, starts
                                ' the picker at today's date. Any other default text is assigned
                                ' as is.
                                If (listFieldValue.GetDefaultValue() = ResourceStrings.TodayToken()) Then
                                    Me.FieldValueDateTimePicker.Text = CStr(DateTime.Today)
                                Else
                                    Me.FieldValueDateTimePicker.Text = listFieldValue.GetDefaultValue()
                                End If
                            Else
                                Me.FieldValueDateTimePicker.Text = CStr(DateTime.Today)
                            End If
                            Exit For
                        Case ResourceStrings.UserType(), ResourceStrings.UserMultiType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            ' Assigning Text raises ValueTextBox_TextChanged, which clears the
                            ' Tag, so a key picked for the previously selected field cannot carry
                            ' over.
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            dataTypeSource = listFieldValue.GetChoices()
                            Exit For
                        Case ResourceStrings.LookupType(), ResourceStrings.LookupMultiType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            fieldValues = listFieldValue.GetLookupValues()
                            Exit For
                        Case ResourceStrings.PersonType(), ResourceStrings.PersonMultiType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            managedPath = listFieldValue.GetDefaultValue()
                            Exit For
                        Case ResourceStrings.MultiLineType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            Exit For
                        Case ResourceStrings.BooleanType()
                            Me.FieldValueComboBox.Visible = True
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.ValueTextBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.SelectMetadataValuesButton.Enabled = False
                            ' Items are cleared first so repeated selections do not stack extra
                            ' Yes/No entries. The field's default value becomes the combo text.
                            Me.FieldValueComboBox.Items.Clear()
                            Me.FieldValueComboBox.Items.Add("Yes")
                            Me.FieldValueComboBox.Items.Add("No")
                            Me.FieldValueComboBox.Text = listFieldValue.GetDefaultValue()
                            Exit For
                        Case ResourceStrings.BusinessDataType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            managedPath = listFieldValue.GetDefaultValue()
                            Exit For
                        Case ResourceStrings.TaxonomyType(), ResourceStrings.TaxonomyMultiType()
                            Me.ValueTextBox.Visible = True
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Me.SelectMetadataValuesButton.Enabled = True
                            managedPath = listFieldValue.GetDefaultValue()
                            Exit For
                        Case Else
                            'create textbox
                            Me.ValueTextBox.Visible = True
                            Me.ValueTextBox.Text = ""
                            Me.FieldValueComboBox.Visible = False
                            Me.MetadataOptionsComboBox.Visible = False
                            Me.FieldValueDateTimePicker.Visible = False
                            Me.SelectMetadataValuesButton.Enabled = False
                            Me.ValueTextBox.Text = listFieldValue.GetDefaultValue()
                            Exit For
                    End Select

                End If
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.InitializeFieldFailed(), ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Removes the current row of the given grid and selects the new last row.
    ''' </summary>
    Private Sub RemoveSelectedOptions(ByVal metadataView As DataGridView)
        ' Removes the grid's current row and then, if the removed row was the last one, selects
        ' the row that is now last. GetLastRow with None returns the index of the last row, or -1
        ' when the grid is empty. Example: with three rows, removing index 2 gives lastRow 1, and
        ' 2 > 1 selects row 1; removing index 0 gives lastRow 1 and selects nothing. With no
        ' current row, nothing happens.
        Try
            Dim currentRow As DataGridViewRow = metadataView.CurrentRow
            If currentRow IsNot Nothing Then
                Dim rowIndex As Integer = currentRow.Index
                metadataView.Rows.RemoveAt(rowIndex)
                Dim lastRow As Integer = metadataView.Rows.GetLastRow(DataGridViewElementStates.None)
                If (lastRow <> -1 AndAlso rowIndex > lastRow) And lastRow < metadataView.Rows.Count Then
                    metadataView.Rows(lastRow).Selected = True
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.RemoveRowFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the picker that suits selectedField and writes the result into the value text box, or
    ''' into the specify text box when that is enabled. The generic field values dialog is created
    ''' for every field. The type switch then either configures it (IsViewCheckedList for
    ''' multi-value types, IsChoiceField for user types) or creates a specialised dialog for
    ''' multi-line, person, business data and taxonomy fields. The check-in comment field goes to
    ''' the macro builder instead. Each dialog created here is disposed in Finally.
    ''' </summary>
    Private Sub SelectMetadataValuesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectMetadataValuesButton.Click
        Dim selectedValueTags As String = Nothing
        Dim businessDataDialog As RecordSearchForm = Nothing
        Dim metadataFieldSelectorDialog1 As FieldValuesDialog = Nothing
        Dim metaDataProperty As FieldMapping = Nothing
        Dim selectedColumns As New List(Of String)
        Dim choiceBox As Boolean = False
        Dim multiLineDialog As MultiLineInputForm = Nothing
        Dim userPicker As UserPickerDialog = Nothing
        Dim selectedValueList As String = Nothing
        Dim selectionList As List(Of SelectedValueItem) = Nothing
        Dim termSelectorDialog As TermSearchForm = Nothing

        Try
            metaDataProperty = Me.selectedField
            metadataFieldSelectorDialog1 = New FieldValuesDialog(metaDataProperty, ValueTextBox.Text)
            ' A failure while creating a specialised dialog is logged and shown, and the method
            ' carries on with that dialog left as Nothing. Only the term dialog is tested for
            ' Nothing before it is shown; the other dialogs throw into the outer handler, which
            ' logs the exception.
            Try
                'handling multiple values choice fields and choices/lookup/text/hyperlink/link fields flow
                Select Case metaDataProperty.GetBaseType()
                    Case ResourceStrings.MultiLineType()
                        multiLineDialog = New MultiLineInputForm(metaDataProperty, ValueTextBox.Text)
                    Case ResourceStrings.LookupType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = False
                        metadataFieldSelectorDialog1.IsChoiceField = False
                    Case ResourceStrings.LookupMultiType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = True
                        metadataFieldSelectorDialog1.IsChoiceField = False
                    Case ResourceStrings.UserType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = False
                        metadataFieldSelectorDialog1.IsChoiceField = True
                    Case ResourceStrings.UserMultiType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = True
                        metadataFieldSelectorDialog1.IsChoiceField = True
                    Case ResourceStrings.PersonType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = False
                        userPicker = New UserPickerDialog(documentCenterService, True)
                        choiceBox = False
                    Case ResourceStrings.PersonMultiType()
                        metadataFieldSelectorDialog1.IsViewCheckedList = True
                        userPicker = New UserPickerDialog(documentCenterService, False)
                        choiceBox = True
                    Case ResourceStrings.BusinessDataType()
                        businessDataDialog = New RecordSearchForm(documentCenterService.GetUrl(), requestManagerObject, metaDataProperty)
                    Case ResourceStrings.TaxonomyType(), ResourceStrings.TaxonomyMultiType()
                        termSelectorDialog = New TermSearchForm(documentCenterService.GetUrl(), requestManagerObject, metaDataProperty)
                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.FieldDialogFailed(), ex.Message)
                MessageBox.Show(String.Concat(ResourceStrings.FieldDialogErrorPrefix(), ex.Message), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            If metaDataProperty.GetInternalName() <> ResourceStrings.CheckInCommentField() Then

                ' Every type except person, business data, taxonomy and multi-line uses the
                ' generic dialog, whose SelectedValues replaces the text. Taxonomy is tested with
                ' StartsWith, so any base type that begins with the taxonomy type name takes the
                ' term path.
                If Not (metaDataProperty.GetBaseType() = ResourceStrings.PersonType()) And Not (metaDataProperty.GetBaseType() = ResourceStrings.PersonMultiType()) And Not (metaDataProperty.GetBaseType() = ResourceStrings.BusinessDataType()) And Not metaDataProperty.GetBaseType().StartsWith(ResourceStrings.TaxonomyType()) And Not (metaDataProperty.GetBaseType() = ResourceStrings.MultiLineType()) Then
                    If metadataFieldSelectorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        'Handling metadata value selected an array of values scenario
                        ValueTextBox.Text = metadataFieldSelectorDialog1.SelectedValues
                    End If
                ElseIf metaDataProperty.GetBaseType() = ResourceStrings.BusinessDataType() Then
                    If businessDataDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' Text must be set before Tag. Setting Text raises
                        ' ValueTextBox_TextChanged, which clears the Tag, so the reverse order
                        ' would lose the encoded key that SetRowValue and the assign buttons store
                        ' in column 3.
                        ValueTextBox.Text = businessDataDialog.ShowFieldValue
                        ValueTextBox.Tag = businessDataDialog.EncodedPropertyKey
                    End If
                ElseIf metaDataProperty.GetBaseType().StartsWith(ResourceStrings.TaxonomyType()) Then
                    If Not IsNothing(termSelectorDialog) AndAlso termSelectorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ValueTextBox.Text = termSelectorDialog.ShowFieldValue
                        ' The term path goes into the Tag so the item grid can store it in column
                        ' 3 while showing the label in column 1.
                        ValueTextBox.Tag = termSelectorDialog.AbsoluteTermPath
                    End If
                ElseIf metaDataProperty.GetBaseType() = ResourceStrings.MultiLineType() Then
                    If multiLineDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ValueTextBox.Text = multiLineDialog.SelectedValues
                    End If
                ElseIf userPicker IsNot Nothing AndAlso userPicker.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' For multi-person fields, each selection is appended with the delimiter after
                    ' it, giving A, delimiter, B, delimiter for both display texts and values. For
                    ' single-person fields, each pass overwrites the previous one, so the last
                    ' selection wins. Both strings start as Nothing, which concatenates as an
                    ' empty string.
                    selectionList = userPicker.GetSelectedItems()
                    For Each selectedOutput As SelectedValueItem In selectionList
                        If choiceBox = True Then
                            selectedValueList = selectedValueList & selectedOutput.DisplayText & ResourceStrings.MultiValueDelimiter()
                            selectedValueTags = selectedValueTags & selectedOutput.Value & ResourceStrings.MultiValueDelimiter()
                        Else
                            selectedValueList = selectedOutput.DisplayText
                            selectedValueTags = selectedOutput.Value
                        End If
                    Next
                    ' When an editor specify option has enabled the specify text box, the chosen
                    ' user goes there. AssignValueToFileButton_Click then stores its Tag in column
                    ' 3.
                    If (SpecifyValueTextBox.Enabled) Then
                        SpecifyValueTextBox.Text = selectedValueList
                        SpecifyValueTextBox.Tag = selectedValueTags
                    Else
                        ValueTextBox.Text = selectedValueList
                        ValueTextBox.Tag = selectedValueTags
                    End If
                End If

            Else
                ' Check-in comment values are built with the macro builder rather than a list
                ' picker.
                GetMacroBuilderValue()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.SelectValuesFailed(), ex.Message)
        Finally
            If userPicker IsNot Nothing Then
                userPicker.Dispose()
                userPicker = Nothing
            End If
            If metadataFieldSelectorDialog1 IsNot Nothing Then
                metadataFieldSelectorDialog1.Dispose()
                metadataFieldSelectorDialog1 = Nothing
            End If
            If multiLineDialog IsNot Nothing Then
                multiLineDialog.Dispose()
                multiLineDialog = Nothing
            End If
            If businessDataDialog IsNot Nothing Then
                businessDataDialog.Dispose()
                businessDataDialog = Nothing
            End If
            If termSelectorDialog IsNot Nothing Then
                termSelectorDialog.Dispose()
                termSelectorDialog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the macro builder on the current value text and, on OK, replaces the text with the
    ''' result, which also clears the Tag. The dialog receives two substitution values. The user
    ''' name comes from the destination site's user context when that is set, and otherwise from the
    ''' host's signed-in user. The file location comes from the task's target list URL, or a
    ''' placeholder value when that URL is empty.
    ''' </summary>
    Private Sub GetMacroBuilderValue()

        Dim macroBuilderDlg As MacroBuilderDialog = Nothing

        Dim macroSupportedDictionary As Dictionary(Of String, String)
        Try

            macroSupportedDictionary = New Dictionary(Of String, String)

            ' setting the dictionary key value pairs
            If Not String.IsNullOrEmpty(Me.settings.DestinationSite.UserContextName) Then
                macroSupportedDictionary.Add(ResourceStrings.UserNameMacroKey(), Me.settings.DestinationSite.UserContextName)
            Else
                macroSupportedDictionary.Add(ResourceStrings.UserNameMacroKey(), MyHost.MyServices2.User.Name)
            End If

            ' settings is cast to TaskBase to read the target list URL. An object of another type
            ' throws, and the exception is logged without the dialog being opened.
            If Not String.IsNullOrEmpty(DirectCast(Me.settings, Pelvera.DocKIT.AllList.TaskBase).GetTargetListUrl()) Then
                macroSupportedDictionary.Add(ResourceStrings.FileLocationMacroKey(), DirectCast(Me.settings, Pelvera.DocKIT.AllList.TaskBase).GetTargetListUrl())
            Else
                macroSupportedDictionary.Add(ResourceStrings.FileLocationMacroKey(), ResourceStrings.SelectFileMacroValue())
            End If

            macroBuilderDlg = New MacroBuilderDialog(ResourceStrings.MacroInfoKey(), ValueTextBox.Text, macroSupportedDictionary)

            ' An empty result is allowed, so OK can clear the value. Macros use square brackets.
            macroBuilderDlg.CanResultBeEmpty = True
            macroBuilderDlg.Text = ResourceStrings.MacroBuilderTitle()

            ' changing the heading and description about the dialog
            macroBuilderDlg.SetMacroHeaderTitle(ResourceStrings.MacroHeaderTitle(), ResourceStrings.MacroHeaderDescription())
            macroBuilderDlg.MacroBraceStyle = MacroFieldParenthesis.Square

            If macroBuilderDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'asing the value back into the control
                Me.ValueTextBox.Text = macroBuilderDlg.Result
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.MacroBuilderFailed(), ex.Message)
        Finally
            macroSupportedDictionary = Nothing
            If Not macroBuilderDlg Is Nothing Then
                macroBuilderDlg.Dispose()
                macroBuilderDlg = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' used to remove the selected file metadata option from the grid.
    ''' </summary>
    Private Sub RemoveFileMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFileMetadataButton.Click
        ' Keeps the remove button enabled only while rows remain, and updates the tab title with
        ' the new count.
        RemoveSelectedOptions(Me.FileMetadataView)
        RemoveFileMetadataButton.Enabled = Me.FileMetadataView.Rows.Count > 0
        UpdateItemMetadataTab()
    End Sub

    ''' <summary>
    ''' used to remove the selected folder metadata option from the grid.
    ''' </summary>
    Private Sub RemoveFolderMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFolderMetadataButton.Click
        RemoveSelectedOptions(Me.FolderMetadataView)
        RemoveFolderMetadataButton.Enabled = Me.FolderMetadataView.Rows.Count > 0
        UpdateFolderMetadataTab()
    End Sub

    ''' <summary>
    ''' Adds the selected field as a folder grid row, or updates the existing row when RowExists
    ''' finds its internal name in column 2. The value comes from the first visible control, checked
    ''' in the order boolean combo, date picker, value text box, options combo. This matches the
    ''' single control that the field selection showed. Nothing happens without a selected field or
    ''' with an empty display name. AddMetadataRow performs the required and numeric checks.
    ''' </summary>
    Private Sub AssignValueToFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignValueToFolderButton.Click
        Dim metadataExists As Boolean = False
        Try

            Dim metaOption As FieldChoice = CType(FieldNameComboBox.SelectedItem, FieldChoice)
            If Not metaOption Is Nothing Then
                Dim metaColumn As String = metaOption.DisplayName
                Dim metaInternalName As String = metaOption.InternalName2
                If Not String.IsNullOrEmpty(metaColumn) Then
                    metadataExists = RowExists(metaInternalName, Me.FolderMetadataView)
                    If (metadataExists = False) Then
                        If (Me.FieldValueComboBox.Visible = True) Then
                            AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                            Me.FieldValueComboBox.Text, metaInternalName, _
                            Me.FieldValueComboBox.Text)
                        ElseIf (Me.FieldValueDateTimePicker.Visible = True) Then
                            AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                            Me.FieldValueDateTimePicker.Text, metaInternalName, _
                            FieldValueDateTimePicker.Text)
                        ElseIf (Me.ValueTextBox.Visible = True) Then
                            ' Business data needs either the encoded key in the Tag, which is
                            ' stored in column 3, or a macro in the text. Anything else is
                            ' rejected with a message.
                            If metaOption.BaseType = ResourceStrings.BusinessDataType() Then
                                If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                                    If ValueTextBox.Text.IndexOf(ResourceStrings.MacroPrefix()) >= 0 Then
                                        AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                                        Me.ValueTextBox.Text, metaInternalName, ValueTextBox.Text)
                                    Else
                                        MessageBox.Show(ResourceStrings.BusinessDataValueRequired(), Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                                    End If
                                ElseIf metaOption.BaseType.StartsWith(ResourceStrings.TaxonomyType()) Then
                                    If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, Me.ValueTextBox.Text)
                                    Else
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, CStr(ValueTextBox.Tag))
                                    End If
                                Else
                                    AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, CStr(ValueTextBox.Tag))
                                End If
                            Else
                                ' Other text-box values are stored in column 3 exactly as shown in
                                ' column 1.
                                AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, Me.ValueTextBox.Text)
                            End If
                        ElseIf (Me.MetadataOptionsComboBox.Visible = True) Then
                            'picks up the metadata value from metadata options combobox

                            If Me.SpecifyPanel.Enabled = True Then
                                ' With a specify option, the specify date picker or specify text
                                ' box gives the value. Otherwise the option label itself is
                                ' stored, and ApplyMetadataOptions maps it to a setting.
                                If Me.SpecifyDateTimePicker.Visible = True Then
                                    AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                                    Me.SpecifyDateTimePicker.Text, metaInternalName, _
                                    Me.SpecifyDateTimePicker.Text)
                                Else
                                    AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                                    Me.SpecifyValueTextBox.Text, metaInternalName, _
                                    Me.SpecifyValueTextBox.Text)
                                End If
                            Else
                                AddMetadataRow(metaOption, Me.FolderMetadataView, metaColumn, _
                                Me.MetadataOptionsComboBox.Text, metaInternalName, _
                                Me.MetadataOptionsComboBox.Text)
                            End If
                        End If
                    Else
                        ' Handles the condition when the user selects an existing metadata
                        UpdateRowValue(Me.FolderMetadataView, metaOption.DisplayName, metaOption.BaseType)
                    End If
                    ' Runs after a row is added, updated or rejected, so the remove button and the
                    ' tab count follow the grid in each of these outcomes.
                    RemoveFolderMetadataButton.Enabled = Me.FolderMetadataView.Rows.Count > 0
                    UpdateFolderMetadataTab()
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.AssignToFolderFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' used to add file option to the grid on click ADD
    ''' </summary>
    Private Sub AssignValueToFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignValueToFileButton.Click
        ' Same flow as the folder button, but for the item grid and with two differences. The
        ' author field is refused when the list's GetUpdateMode returns 1. Picker results held in
        ' a Tag are stored in column 3 while the text is shown in column 1: a business data key, a
        ' term path, person values, or a user picked into the specify text box.
        Dim metadataExists As Boolean = False

        Try

            Dim metaOption As FieldChoice = CType(FieldNameComboBox.SelectedItem, FieldChoice)
            If Not metaOption Is Nothing Then
                Dim metaColumn As String = metaOption.DisplayName
                Dim metaInternalName As String = metaOption.InternalName2
                If Not String.IsNullOrEmpty(metaColumn) Then

                    ' For this property type, do not allow user select more than 1 metadata.
                    If Not Me.targetList Is Nothing AndAlso metaInternalName = ResourceStrings.AuthorField() AndAlso Me.targetList.GetUpdateMode() = 1 Then
                        ' The author field cannot be set in this update mode. The message is
                        ' shown, and no row is added or changed.
                        MessageBox.Show(ResourceStrings.WorkflowStatusSingleValue(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Checks the user selects existing metadata field
                        metadataExists = RowExists(metaInternalName, Me.FileMetadataView)
                        If (metadataExists = False) Then
                            If (Me.FieldValueComboBox.Visible = True) Then
                                AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                Me.FieldValueComboBox.Text, metaInternalName, _
                                Me.FieldValueComboBox.Text)
                            ElseIf (Me.FieldValueDateTimePicker.Visible = True) Then
                                AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                Me.FieldValueDateTimePicker.Text, metaInternalName, FieldValueDateTimePicker.Text)
                            ElseIf (Me.ValueTextBox.Visible = True) Then
                                If metaOption.BaseType = ResourceStrings.BusinessDataType() Then
                                    If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                                        If ValueTextBox.Text.IndexOf(ResourceStrings.MacroPrefix()) >= 0 Then
                                            AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                            Me.ValueTextBox.Text, metaInternalName, ValueTextBox.Text)
                                        Else
                                            MessageBox.Show(ResourceStrings.BusinessDataValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    Else
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, CStr(ValueTextBox.Tag))
                                    End If

                                ElseIf metaOption.BaseType.StartsWith(ResourceStrings.TaxonomyType()) Then
                                    If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, Me.ValueTextBox.Text)
                                    Else
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, CStr(ValueTextBox.Tag))
                                    End If
                                ElseIf metaOption.BaseType.StartsWith(ResourceStrings.PersonType()) Then
                                    If String.IsNullOrEmpty(CStr(ValueTextBox.Tag)) Then
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, Me.ValueTextBox.Text)
                                    Else
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, CStr(ValueTextBox.Tag))
                                    End If
                                Else
                                    AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, Me.ValueTextBox.Text, metaInternalName, Me.ValueTextBox.Text)
                                End If
                            ElseIf (Me.MetadataOptionsComboBox.Visible = True) Then
                                'picks up the metadata value from metadata options combobox
                                If Me.SpecifyPanel.Enabled = True Then
                                    If Me.SpecifyDateTimePicker.Visible = True Then
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                        Me.SpecifyDateTimePicker.Text, metaInternalName, _
                                        Me.SpecifyDateTimePicker.Text)
                                    ElseIf Not String.IsNullOrEmpty(CStr(SpecifyValueTextBox.Tag)) Then
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                       Me.SpecifyValueTextBox.Text, metaInternalName, _
                                       CStr(Me.SpecifyValueTextBox.Tag))
                                    Else
                                        AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                        Me.SpecifyValueTextBox.Text, metaInternalName, _
                                        Me.SpecifyValueTextBox.Text)
                                    End If
                                Else
                                    AddMetadataRow(metaOption, Me.FileMetadataView, metaColumn, _
                                    Me.MetadataOptionsComboBox.Text, metaInternalName, _
                                    Me.MetadataOptionsComboBox.Text)
                                End If
                            End If
                        Else
                            ' Handles the condition when the user selects an existing metadata
                            UpdateRowValue(Me.FileMetadataView, metaOption.DisplayName, metaOption.BaseType)
                        End If
                    End If

                    RemoveFileMetadataButton.Enabled = Me.FileMetadataView.Rows.Count > 0
                    UpdateItemMetadataTab()
                End If
            End If
            ' Repaints the grid after any change to its rows.
            Me.FileMetadataView.Refresh()

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.AssignToFileFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the value and adds a new metadata row to the grid.
    ''' </summary>
    Private Sub AddMetadataRow(ByVal metaOption As FieldChoice, ByVal targetGrid As DataGridView, ByVal metaColumn As String, ByVal displayValue As String, ByVal metaInternalName As String, ByVal processValue As String)
        ' Final check before a row is added in the grid's layout: name, shown value, internal
        ' name, stored value. Required fields need a non-empty shown value, and number or currency
        ' values must pass IsNumeric. Optional number and currency fields accept an empty value or
        ' a numeric one, and other optional types accept anything, including empty. Examples:
        ' required number "" shows the required message, optional number "" adds a row with empty
        ' cells, and optional number "12a" shows the numeric message. Only displayValue is
        ' checked, not processValue.
        Try
            If metaOption.IsRequired Then
                If Not String.IsNullOrEmpty(displayValue) Then
                    If metaOption.BaseType = ResourceStrings.NumberType() Or metaOption.BaseType = ResourceStrings.CurrencyType() Then
                        If IsNumeric(displayValue) Then
                            targetGrid.Rows.Add(metaColumn, displayValue, metaInternalName, processValue)
                        Else
                            MessageBox.Show(ResourceStrings.NumericValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        targetGrid.Rows.Add(metaColumn, displayValue, metaInternalName, processValue)
                    End If
                Else
                    MessageBox.Show(ResourceStrings.RequiredValueMissing(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf metaOption.BaseType = ResourceStrings.NumberType() Or metaOption.BaseType = ResourceStrings.CurrencyType() Then
                If IsNumeric(displayValue) And Not String.IsNullOrEmpty(displayValue) Then
                    targetGrid.Rows.Add(metaColumn, displayValue, metaInternalName, processValue)
                ElseIf String.IsNullOrEmpty(displayValue) Then
                    targetGrid.Rows.Add(metaColumn, displayValue, metaInternalName, processValue)
                Else
                    MessageBox.Show(ResourceStrings.NumericValueRequired(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                targetGrid.Rows.Add(metaColumn, displayValue, metaInternalName, processValue)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.AddRowFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the value controls for the newly selected field. Both specify controls are disabled
    ''' first so that a previous specify choice does not stay active. Seven system fields get
    ''' special handling, and everything else, including check-in comment, goes to
    ''' InitializeSelectedFieldValues. When the selection is cleared, SelectedItem is Nothing,
    ''' reading InternalName2 throws, and the exception is logged with the controls left unchanged.
    ''' </summary>
    Private Sub FieldNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldNameComboBox.SelectedIndexChanged
        Try
            Dim metaOption As FieldChoice = CType(FieldNameComboBox.SelectedItem, FieldChoice)
            Dim metadataOption As String = metaOption.InternalName2

            Me.SpecifyDateTimePicker.Enabled = False
            Me.SpecifyValueTextBox.Enabled = False

            ' For system fields the options combo is the default control and the others are
            ' hidden; the cases below swap in a different control where needed. Clearing
            ' ValueTextBox.Text also clears its Tag.
            If metadataOption = ResourceStrings.CreatedField() Or metadataOption = ResourceStrings.ModifiedField() Or metadataOption = ResourceStrings.AuthorField() Or metadataOption = ResourceStrings.EditorField() Or metadataOption = ResourceStrings.ContentTypeField() Or metadataOption = ResourceStrings.ApprovalStatusField() Or metadataOption = ResourceStrings.ApproverCommentField() Then
                Me.MetadataOptionsComboBox.Visible = True
                Me.ValueTextBox.Visible = False
                Me.FieldValueComboBox.Visible = False
                Me.FieldValueDateTimePicker.Visible = False
                Me.SelectMetadataValuesButton.Enabled = False
                Me.MetadataOptionsComboBox.Text = ""
                Me.ValueTextBox.Text = ""
                Select Case metadataOption
                    Case ResourceStrings.CreatedField()
                        ' Created takes a specific date and time, so the date picker replaces the
                        ' options list.
                        Me.MetadataOptionsComboBox.Visible = False
                        Me.FieldValueDateTimePicker.Visible = True
                        Me.FieldValueDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & ResourceStrings.DateTimeSeparator() & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                    Case ResourceStrings.ModifiedField()
                        ' Items are cleared before adding so the list does not grow on each
                        ' selection. Setting SelectedIndex to 0 raises
                        ' SpecifyMetadataOptionType_SelectedIndexChanged, which disables the
                        ' specify panel for the do-not-change option.
                        Me.MetadataOptionsComboBox.Items.Clear()
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.DateDoNotChangeOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.DateSpecifyOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.DateCurrentOption())
                        Me.MetadataOptionsComboBox.SelectedIndex = 0
                    Case ResourceStrings.AuthorField()
                        ' Author takes a user value that is typed or chosen through the select
                        ' button. GetSelectedFieldValues points selectedField at the author
                        ' mapping so that the button opens the right dialog.
                        Me.MetadataOptionsComboBox.Visible = False
                        Me.ValueTextBox.Visible = True
                        Me.SelectMetadataValuesButton.Enabled = True
                        GetSelectedFieldValues(ResourceStrings.AuthorField())
                    Case ResourceStrings.EditorField()
                        Me.MetadataOptionsComboBox.Items.Clear()
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.UserDoNotChangeOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.UserSpecifyOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.UserCurrentOption())
                        Me.MetadataOptionsComboBox.SelectedIndex = 0
                        ' Editor also needs selectedField, so the select button can open a picker
                        ' when the specify-user option enables it.
                        GetSelectedFieldValues(ResourceStrings.EditorField())
                    Case ResourceStrings.ContentTypeField()
                        Me.MetadataOptionsComboBox.Items.Clear()
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.ContentTypeDefaultOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.ContentTypeSpecifyOption())
                        Me.MetadataOptionsComboBox.SelectedIndex = 0
                    Case ResourceStrings.ApprovalStatusField()
                        Me.MetadataOptionsComboBox.Items.Clear()
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.ApprovalDoNotChangeOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.ApprovedOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.PendingOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.RejectedOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.DraftOption())
                        Me.MetadataOptionsComboBox.Items.Add(ResourceStrings.ScheduledOption())
                        Me.MetadataOptionsComboBox.SelectedIndex = 0
                    Case ResourceStrings.ApproverCommentField()
                        ' Approver comment is free text. The select button stays disabled from the
                        ' setup above.
                        Me.MetadataOptionsComboBox.Visible = False
                        Me.ValueTextBox.Visible = True
                End Select
            Else
                InitializeSelectedFieldValues(metadataOption)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.FieldSelectionFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the specify panel only for the three specify options and shows the control that fits
    ''' each one. A specified date gets the date picker, a content type name gets the text box
    ''' without a picker, and a user gets the text box with the select button. Any other option
    ''' disables the panel, so UpdateRowValue and the assign buttons use the option label. The
    ''' specify text box is cleared on every change.
    ''' </summary>
    Private Sub SpecifyMetadataOptionType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetadataOptionsComboBox.SelectedIndexChanged
        'Clearing the metadata field values
        Dim selectedOption As String = Me.MetadataOptionsComboBox.Text

        Me.SelectMetadataValuesButton.Enabled = False
        Me.SpecifyValueTextBox.Text = ""
        'enable or disable the specify value field for the selected option
        If selectedOption = ResourceStrings.ContentTypeSpecifyOption() Or selectedOption = ResourceStrings.UserSpecifyOption() Or _
        selectedOption = ResourceStrings.DateSpecifyOption() Then
            Me.SpecifyPanel.Enabled = True
            If selectedOption = ResourceStrings.DateSpecifyOption() Then
                Me.SpecifyValueTextBox.Visible = False
                Me.SpecifyDateTimePicker.Visible = True
                Me.SpecifyDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & ResourceStrings.DateTimeSeparator() & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                Me.SpecifyDateTimePicker.Enabled = True
            ElseIf selectedOption = ResourceStrings.ContentTypeSpecifyOption() Then
                Me.SpecifyValueTextBox.Visible = True
                Me.SpecifyDateTimePicker.Visible = False
                Me.SpecifyValueTextBox.Enabled = True
                Me.SelectMetadataValuesButton.Enabled = False

            Else
                Me.SpecifyValueTextBox.Visible = True
                Me.SpecifyDateTimePicker.Visible = False
                Me.SpecifyValueTextBox.Enabled = True
                Me.SelectMetadataValuesButton.Enabled = True
            End If
        Else
            Me.SpecifyPanel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Turns a Created row into settings. The value is parsed with the current culture, as the
    ''' picker shows it, and taken as UTC, so a 10:30 value gives 10:30 UTC. A value that cannot be parsed switches the
    ''' option to DoNotImport while the Import flag stays True.
    ''' </summary>
    Private Sub CreatedDate_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                ' File Created DateTime.
                Dim FileModifiedDT As DateTime = DateTime.MinValue

                ' Checks whether the file created date is valid date.
                settings.Metadata.ImportFileCreatedDate = Not String.IsNullOrEmpty(metaColumn)

                'update file created date and time.
                If settings.Metadata.ImportFileCreatedDate = True Then
                    ' Custom is set first and overwritten only when TryParse fails, so a parsed
                    ' date keeps Custom.
                    settings.Metadata.FileCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Custom
                    ' Gets the custome date from the metaColumn.
                    If DateTime.TryParse(metaColumn, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, FileModifiedDT) = False Then
                        settings.Metadata.FileCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                    End If
                Else
                    settings.Metadata.FileCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                End If

                ' This assignment runs on every file path. An empty value or one that cannot be
                ' parsed therefore leaves the text of DateTime.MinValue, formatted by the current
                ' culture, in FileCreatedDate.
                settings.Metadata.FileCreatedDate = CStr(FileModifiedDT)
            Else
                ' Folder Created DateTime.
                Dim FolderModifiedDT As DateTime = DateTime.MinValue

                settings.Metadata.ImportFolderCreatedDate = Not String.IsNullOrEmpty(metaColumn)
                'update folder created date and time.
                If settings.Metadata.ImportFolderCreatedDate = True Then
                    settings.Metadata.FolderCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Custom
                    ' Gets the custome date from the metaColumn.
                    If DateTime.TryParse(metaColumn, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, FolderModifiedDT) = False Then
                        settings.Metadata.FolderCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                    End If
                Else
                    settings.Metadata.FolderCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                End If

                ' Folders follow the same rule: DateTime.MinValue text is stored when the value is
                ' empty or cannot be parsed.
                settings.Metadata.FolderCreatedDate = CStr(FolderModifiedDT)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.CreatedDateFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the value stored for a Modified row to file or folder settings. The do-not-change label
    ''' gives DoNotImport with the import flag off. The current-date label gives SetToCurrent with
    ''' the flag on. Any other text is treated as a specified date and stored verbatim as Custom,
    ''' without parsing; for example, the picker text from the specify date option becomes Custom
    ''' with that text.
    ''' </summary>
    Private Sub ModifiedDate_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                settings.Metadata.ImportFileModifiedDate = Not metaColumn = ResourceStrings.DateDoNotChangeOption()
                Select Case metaColumn
                    Case ResourceStrings.DateDoNotChangeOption()
                        'update file modified date and time
                        settings.Metadata.FileModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                        settings.Metadata.FileModifiedDate = ""

                    Case ResourceStrings.DateCurrentOption()
                        'update file modified date field or column value with current date and time
                        settings.Metadata.FileModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.SetToCurrent
                        settings.Metadata.FileModifiedDate = ""


                    Case Else
                        'update file modified date and time with the specified date value
                        settings.Metadata.FileModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Custom
                        settings.Metadata.FileModifiedDate = metaColumn

                End Select
            Else
                ' folder metadata
                settings.Metadata.ImportFolderModifiedDate = Not metaColumn = ResourceStrings.DateDoNotChangeOption()
                Select Case metaColumn
                    Case ResourceStrings.DateDoNotChangeOption()
                        'update folder modified date and time
                        settings.Metadata.FolderModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
                        settings.Metadata.FolderModifiedDate = ""

                    Case ResourceStrings.DateCurrentOption()
                        'update folder modified date field or column value with current date and time
                        settings.Metadata.FolderModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.SetToCurrent
                        settings.Metadata.FolderModifiedDate = ""


                    Case Else
                        'update folder modified date and time with the specified date value
                        settings.Metadata.FolderModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Custom
                        settings.Metadata.FolderModifiedDate = metaColumn

                End Select
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ModifiedDateFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the created-by user for files or folders. The option is set to Custom on both paths,
    ''' and the user text is stored as given. Only the import flag depends on the value, turning off
    ''' when it is empty.
    ''' </summary>
    Private Sub CreatedBy_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                ' Checks whether the file created user is valid user.
                settings.Metadata.ImportFileCreatedBy = Not String.IsNullOrEmpty(metaColumn)

                'update file created by user.
                settings.Metadata.FileCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Custom
                settings.Metadata.FileCreatedBy = metaColumn
            Else
                settings.Metadata.ImportFolderCreatedBy = Not String.IsNullOrEmpty(metaColumn)

                'update folder created by user.
                settings.Metadata.FolderCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Custom
                settings.Metadata.FolderCreatedBy = metaColumn
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.CreatedByFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as ModifiedDate_Score, but for users. Do-not-change gives DoNotImport, the
    ''' current-user label gives SetToCurrent, and any other text is a specified user name stored as
    ''' Custom. The import flag is on for everything except do-not-change.
    ''' </summary>
    Private Sub ModifiedBy_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                ' File modified by
                settings.Metadata.ImportFileModifiedBy = Not metaColumn = ResourceStrings.UserDoNotChangeOption()
                Select Case metaColumn
                    Case ResourceStrings.UserDoNotChangeOption()
                        'update file modified by user 
                        settings.Metadata.FileModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
                        settings.Metadata.FileModifiedBy = ""
                    Case ResourceStrings.UserCurrentOption()
                        'update file modified by user column with current user
                        settings.Metadata.FileModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SetToCurrent
                        settings.Metadata.FileModifiedBy = ""
                    Case Else
                        'update file modified by user using the specified user name
                        settings.Metadata.FileModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Custom
                        settings.Metadata.FileModifiedBy = metaColumn
                End Select
            Else
                settings.Metadata.ImportFolderModifiedBy = Not metaColumn = ResourceStrings.UserDoNotChangeOption()
                Select Case metaColumn
                    Case ResourceStrings.UserDoNotChangeOption()
                        'update folder modified by user 
                        settings.Metadata.FolderModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
                        settings.Metadata.FolderModifiedBy = ""
                    Case ResourceStrings.UserCurrentOption()
                        'update folder modified by user column with current user
                        settings.Metadata.FolderModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SetToCurrent
                        settings.Metadata.FolderModifiedBy = ""
                    Case Else
                        'update folder modified by user using the specified user name
                        settings.Metadata.FolderModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Custom
                        settings.Metadata.FolderModifiedBy = metaColumn
                End Select
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ModifiedByFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The default label gives DoNotImport with an empty content type. Any other value, including
    ''' text typed after the specify option, is stored as a Custom content type name.
    ''' </summary>
    Private Sub ContentType_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                If metaColumn = ResourceStrings.ContentTypeDefaultOption() Then
                    settings.Metadata.FileContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.DoNotImport
                    settings.Metadata.FileContentType = ""
                Else
                    settings.Metadata.FileContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.Custom
                    settings.Metadata.FileContentType = metaColumn
                End If
            Else
                If metaColumn = ResourceStrings.ContentTypeDefaultOption() Then
                    settings.Metadata.FolderContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.DoNotImport
                    settings.Metadata.FolderContentType = ""
                Else
                    settings.Metadata.FolderContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.Custom
                    settings.Metadata.FolderContentType = metaColumn
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ContentTypeFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the approval label to a status. A label that matches none of the cases leaves the
    ''' status that SetMetadataValuesFalse set. Only the do-not-change label clears the approval
    ''' comment, so the order of rows matters. If an approver comment row is processed before a
    ''' do-not-change approval row in the same grid, that comment is cleared again.
    ''' </summary>
    Private Sub ContentApprovalStatus_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        Try
            If (fileOption = True) Then
                Select Case metaColumn
                    Case ResourceStrings.ApprovalDoNotChangeOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.DoNotImport
                        settings.Metadata.FileContentApprovalStatusComment = ""

                    Case ResourceStrings.ApprovedOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Approved
                    Case ResourceStrings.DraftOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Draft
                    Case ResourceStrings.PendingOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending
                    Case ResourceStrings.RejectedOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Rejected
                    Case ResourceStrings.ScheduledOption()
                        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Scheduled
                End Select
            Else
                Select Case metaColumn
                    Case ResourceStrings.ApprovalDoNotChangeOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.DoNotImport
                        settings.Metadata.FolderContentApprovalStatusComment = ""
                    Case ResourceStrings.ApprovedOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Approved
                    Case ResourceStrings.DraftOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Draft
                    Case ResourceStrings.PendingOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending
                    Case ResourceStrings.RejectedOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Rejected
                    Case ResourceStrings.ScheduledOption()
                        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Scheduled
                End Select
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ApprovalStatusFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the approver comment as specified and stores the text, even when it is empty.
    ''' </summary>
    Private Sub ContentApproverComment_Score(ByVal metaColumn As String, ByVal fileOption As Boolean)
        'update content approver comment
        Try
            If (fileOption = True) Then
                settings.Metadata.FileApproverCommentsOption = Pelvera.DocKIT.Controls.ApproverCommentOptions.Specify
                settings.Metadata.FileContentApprovalStatusComment = metaColumn
            Else
                settings.Metadata.FolderApproverCommentsOption = Pelvera.DocKIT.Controls.ApproverCommentOptions.Specify
                settings.Metadata.FolderContentApprovalStatusComment = metaColumn
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ApproverCommentFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Shown rather than Load, so the form is visible while the status updater runs the
    ''' screen-load process. Its ProcessStart handler then calls RefreshView.
    ''' </summary>
    Private Sub Screen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        statusUpdater.StartProcess(Me, ResourceStrings.ScreenLoadProcess(), Nothing)
    End Sub

    ''' <summary>
    ''' Closes without calling ApplyMetadataOptions, so changes in the grids are not written to the
    ''' settings.
    ''' </summary>
    Private Sub Cancel_MetadataOptionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMetadataOptionButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Method used to set the settings to false for the checked file ans folder metadata advanced options.
    ''' </summary>
    Private Sub SetMetadataValuesFalse()

        'setting the values to false for all the file and folder metaproperty
        settings.Metadata.ImportFileCreatedDate = False
        ' Resets every system date, user, content type and approval setting for files and folders
        ' to DoNotImport with empty values. ApplyMetadataOptions calls this before reading the
        ' grids. As a result, a system field whose row was removed ends up not imported, and only
        ' rows still in a grid switch their option back on.
        settings.Metadata.FileCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
        settings.Metadata.FileCreatedDate = ""

        settings.Metadata.ImportFolderCreatedDate = False
        settings.Metadata.FolderCreatedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
        settings.Metadata.FolderCreatedDate = ""

        settings.Metadata.ImportFileModifiedDate = False
        settings.Metadata.FileModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
        settings.Metadata.FileModifiedDate = ""

        settings.Metadata.ImportFolderModifiedDate = False
        settings.Metadata.FolderModifiedDateOptions = Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DoNotImport
        settings.Metadata.FolderModifiedDate = ""

        settings.Metadata.ImportFileCreatedBy = False
        settings.Metadata.FileCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
        settings.Metadata.FileCreatedBy = ""

        settings.Metadata.ImportFolderCreatedBy = False
        settings.Metadata.FolderCreatedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
        settings.Metadata.FolderCreatedBy = ""

        settings.Metadata.ImportFileModifiedBy = False
        settings.Metadata.FileModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
        settings.Metadata.FileModifiedBy = ""

        settings.Metadata.ImportFolderModifiedBy = False
        settings.Metadata.FolderModifiedByOptions = Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotImport
        settings.Metadata.FolderModifiedBy = ""

        settings.Metadata.FileContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.DoNotImport
        settings.Metadata.FileContentType = ""

        settings.Metadata.FolderContentTypeOption = Pelvera.DocKIT.Controls.ContentTypeOptions.DoNotImport
        settings.Metadata.FolderContentType = ""

        settings.Metadata.FileContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.DoNotImport
        settings.Metadata.FileContentApprovalStatusComment = ""

        settings.Metadata.FolderContentApprovalStatus = Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.DoNotImport
        settings.Metadata.FolderContentApprovalStatusComment = ""

        settings.Metadata.FileContentApprovalStatusComment = ""

    End Sub

    ''' <summary>
    ''' Stores the metadata values and options of the grids into the task settings.
    ''' </summary>
    Public Sub ApplyMetadataOptions()
        ' Rebuilds the task's metadata from the two grids in a fixed order. First it empties the
        ' file and folder lists taken from settings, then resets the system field options, then
        ' reads each grid row by row. Each row becomes a FileMetadata or FolderMetadata holding
        ' the stored value from column 3 and the shown value from column 1, which
        ' PopulateCurrentMetadataValues reloads next time. System field rows are also passed to
        ' their *_Score method. An exception partway through is logged and leaves the settings
        ' only partly rebuilt.
        Dim metaDisplayValue As String
        Dim metaColumn As String
        Dim metaInternalName As String
        Dim fileCount As Integer
        Dim folderCount As Integer
        Dim metaValue As String
        Try
            fileCount = 0
            folderCount = 0
            metaColumn = String.Empty
            metaDisplayValue = String.Empty
            metaInternalName = String.Empty
            metaValue = String.Empty

            ' The lists taken from settings are emptied here and refilled below, so entries whose
            ' rows were removed from the grids are not kept.
            Me.fileColumns = Me.settings.FileMetadataColumns
            Me.folderColumns = Me.settings.FolderMetadataColumns
            Me.fileColumns.Clear()
            Me.folderColumns.Clear()

            ' setting the values to false for all the file and folder metaproperty
            SetMetadataValuesFalse()

            'adding filemetadata values to the list and handling the metadata types
            For fileCount = 0 To Me.FileMetadataView.Rows.Count - 1
                metaColumn = CStr(Me.FileMetadataView.Rows(fileCount).Cells(0).Value)
                metaDisplayValue = CStr(Me.FileMetadataView.Rows(fileCount).Cells(1).Value)
                metaInternalName = CStr(Me.FileMetadataView.Rows(fileCount).Cells(2).Value)
                metaValue = CStr(Me.FileMetadataView.Rows(fileCount).Cells(3).Value)
                ' The check-in comment field is in this list but has no case below, so for files
                ' it is only kept as a list entry. The folder loop does not list it, which gives
                ' the same result.
                If metaInternalName = ResourceStrings.CreatedField() Or metaInternalName = ResourceStrings.ModifiedField() Or metaInternalName = ResourceStrings.AuthorField() Or metaInternalName = ResourceStrings.EditorField() Or metaInternalName = ResourceStrings.ContentTypeField() Or metaInternalName = ResourceStrings.ApprovalStatusField() Or metaInternalName = ResourceStrings.ApproverCommentField() Or metaInternalName = ResourceStrings.CheckInCommentField() Then
                    Select Case metaInternalName
                        Case ResourceStrings.CreatedField()
                            CreatedDate_Score(metaValue, True)
                        Case ResourceStrings.ModifiedField()
                            ModifiedDate_Score(metaValue, True)
                        Case ResourceStrings.AuthorField()
                            CreatedBy_Score(metaValue, True)
                        Case ResourceStrings.EditorField()
                            ModifiedBy_Score(metaValue, True)
                        Case ResourceStrings.ContentTypeField()
                            ContentType_Score(metaValue, True)
                        Case ResourceStrings.ApprovalStatusField()
                            ContentApprovalStatus_Score(metaValue, True)
                        Case ResourceStrings.ApproverCommentField()
                            ContentApproverComment_Score(metaValue, True)
                    End Select
                    Me.fileColumns.Add(New Pelvera.DocKIT.AllList.Updating.Model.FileMetadata(metaColumn, metaValue, metaInternalName, metaDisplayValue))
                Else
                    Me.fileColumns.Add(New Pelvera.DocKIT.AllList.Updating.Model.FileMetadata(metaColumn, metaValue, metaInternalName, metaDisplayValue))
                End If
            Next

            metaColumn = ""
            metaDisplayValue = ""
            metaInternalName = ""
            metaValue = ""

            For folderCount = 0 To Me.FolderMetadataView.Rows.Count - 1
                metaColumn = CStr(Me.FolderMetadataView.Rows(folderCount).Cells(0).Value)
                metaDisplayValue = CStr(Me.FolderMetadataView.Rows(folderCount).Cells(1).Value)
                metaInternalName = CStr(Me.FolderMetadataView.Rows(folderCount).Cells(2).Value)
                metaValue = CStr(Me.FolderMetadataView.Rows(folderCount).Cells(3).Value)
                If metaInternalName = ResourceStrings.CreatedField() Or metaInternalName = ResourceStrings.ModifiedField() Or metaInternalName = ResourceStrings.AuthorField() Or metaInternalName = ResourceStrings.EditorField() Or metaInternalName = ResourceStrings.ContentTypeField() Or metaInternalName = ResourceStrings.ApprovalStatusField() Or metaInternalName = ResourceStrings.ApproverCommentField() Then
                    Select Case metaInternalName
                        Case ResourceStrings.CreatedField()
                            CreatedDate_Score(metaValue, False)
                        Case ResourceStrings.ModifiedField()
                            ModifiedDate_Score(metaValue, False)
                        Case ResourceStrings.AuthorField()
                            CreatedBy_Score(metaValue, False)
                        Case ResourceStrings.EditorField()
                            ModifiedBy_Score(metaValue, False)
                        Case ResourceStrings.ContentTypeField()
                            ContentType_Score(metaValue, False)
                        Case ResourceStrings.ApprovalStatusField()
                            ContentApprovalStatus_Score(metaValue, False)
                        Case ResourceStrings.ApproverCommentField()
                            ContentApproverComment_Score(metaValue, False)
                    End Select
                    Me.folderColumns.Add(New Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata(metaColumn, metaValue, metaInternalName, metaDisplayValue))
                Else
                    Me.folderColumns.Add(New Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata(metaColumn, metaValue, metaInternalName, metaDisplayValue))
                End If
            Next

            ' Each pair of radio buttons sets two flags to opposite values. All items means
            ' ProcessFolderItems on and ProcessTopLevelOnly off; top-level only means the reverse.
            ' The folder flags follow the same pattern.
            If UpdateAllItemsOption.Checked Then
                settings.FolderOptions.ProcessTopLevelOnly = False
                settings.FolderOptions.ProcessFolderItems = True
            Else
                settings.FolderOptions.ProcessTopLevelOnly = True
                settings.FolderOptions.ProcessFolderItems = False
            End If

            If UpdateAllFoldersOption.Checked Then
                settings.FolderOptions.ProcessTopLevelFolderOnly = False
                settings.FolderOptions.ProcessAllFolders = True
            Else
                settings.FolderOptions.ProcessTopLevelFolderOnly = True
                settings.FolderOptions.ProcessAllFolders = False
            End If

            If optYes.Checked Then
                settings.FileOptions.VersionSuppressRequired = False
            Else
                settings.FileOptions.VersionSuppressRequired = True
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ApplyOptionsFailed(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the fields and the current settings into the dialog.
    ''' </summary>
    Public Sub RefreshView()
        ' Loads the dialog from the current list and settings: the field combo, both grids, the
        ' remove buttons, the item and folder radio buttons and the tab titles. It runs in the
        ' screen-load process after the form is shown. The tab titles use the settings counts,
        ' which match the grid row counts right after PopulateCurrentMetadataValues. For example,
        ' three saved item entries give the item metadata prefix, then 3, then the count suffix.
        Try
            Dim folderCount As Integer
            Dim fileCount As Integer = 0
            folderCount = 0
            GetGroupsFromWebService()
            PopulateCurrentMetadataValues()
            RemoveFileMetadataButton.Enabled = Me.FileMetadataView.Rows.Count > 0
            RemoveFolderMetadataButton.Enabled = Me.FolderMetadataView.Rows.Count > 0

            If settings.FolderOptions.ProcessTopLevelOnly Then
                UpdateTopLevelItemsOnlyOption.Checked = True
            Else
                UpdateAllItemsOption.Checked = True
            End If

            If settings.FolderOptions.ProcessTopLevelFolderOnly Then
                UpdateTopLevelFolderOnlyOption.Checked = True
            Else
                UpdateAllFoldersOption.Checked = True
            End If

            fileCount = settings.FileMetadataColumns.Count
            folderCount = settings.FolderMetadataColumns.Count

            If fileCount > 0 Then
                If fileCount > 1 Then
                    Me.ItemMetadataTab.Text = ResourceStrings.ItemMetadataPrefix() & CStr(fileCount) & ResourceStrings.MetadataCountSuffix()
                Else
                    Me.ItemMetadataTab.Text = ResourceStrings.ItemMetadataPrefix() & CStr(fileCount) & ResourceStrings.MetadataCountSuffix()
                End If
            Else
                ' With no entries, the tab falls back to its plain title.
                Me.ItemMetadataTab.Text = "Item Metadata"
            End If

            If folderCount > 0 Then
                If folderCount > 1 Then
                    Me.FolderMetadataTab.Text = ResourceStrings.FolderMetadataPrefix() & CStr(folderCount) & ResourceStrings.MetadataCountSuffix()
                Else
                    Me.FolderMetadataTab.Text = ResourceStrings.FolderMetadataPrefix() & CStr(folderCount) & ResourceStrings.MetadataCountSuffix()
                End If
            Else
                Me.FolderMetadataTab.Text = "Folder Metadata"
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.RefreshViewFailed(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the item tab title from the live grid row count after rows are added or removed, using
    ''' the same format as RefreshView.
    ''' </summary>
    Private Sub UpdateItemMetadataTab()
        Dim metaColumnCount As Integer = 0
        metaColumnCount = Me.FileMetadataView.Rows.Count
        If metaColumnCount > 0 Then
            If metaColumnCount > 1 Then
                Me.ItemMetadataTab.Text = ResourceStrings.ItemMetadataPrefix() & CStr(metaColumnCount) & ResourceStrings.MetadataCountSuffix()
            Else
                Me.ItemMetadataTab.Text = ResourceStrings.ItemMetadataPrefix() & CStr(metaColumnCount) & ResourceStrings.MetadataCountSuffix()
            End If
        Else
            Me.ItemMetadataTab.Text = "Item Metadata"
        End If
    End Sub

    ''' <summary>
    ''' Folder-tab counterpart of UpdateItemMetadataTab, counting rows in the folder grid.
    ''' </summary>
    Private Sub UpdateFolderMetadataTab()
        Dim metaColumnCount As Integer = 0
        metaColumnCount = Me.FolderMetadataView.Rows.Count
        If metaColumnCount > 0 Then
            If metaColumnCount > 1 Then
                Me.FolderMetadataTab.Text = ResourceStrings.FolderMetadataPrefix() & CStr(metaColumnCount) & ResourceStrings.MetadataCountSuffix()
            Else
                Me.FolderMetadataTab.Text = ResourceStrings.FolderMetadataPrefix() & CStr(metaColumnCount) & ResourceStrings.MetadataCountSuffix()
            End If
        Else
            Me.FolderMetadataTab.Text = "Folder Metadata"
        End If
    End Sub

    ''' <summary>
    ''' Starts the refresh process, whose ProcessStart handler reconnects and replaces targetList.
    ''' GetGroupsFromWebService then rebuilds the field list from targetList and the navigator's
    ''' services flag, and the value controls are cleared. The grids are left as they are, so rows
    ''' added before the refresh stay in place.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        statusUpdater.StartProcess(Me, ResourceStrings.RefreshProcess(), Nothing)
        GetGroupsFromWebService()
        ResetValues()
    End Sub

    ''' <summary>
    ''' Clears the value controls. Clearing ValueTextBox.Text also clears its Tag, so no picker key
    ''' from before the refresh survives.
    ''' </summary>
    Private Sub ResetValues()
        MetadataOptionsComboBox.Text = ""
        FieldValueComboBox.Text = ""
        ValueTextBox.Text = ""
        SpecifyValueTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Does the work for both processes started through the status updater; the marquee is on until
    ''' Finally turns it off. Refresh disposes the Shared web and the list, opens a new connector
    ''' and web, resolves the target again and stores the services probe result on the navigator.
    ''' Screen load fills the dialog through RefreshView.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        Me.statusUpdater.MarqueeStyle = True
        Try
            Dim processName As String = e.ProcessName

            If processName = ResourceStrings.RefreshProcess() Then
                Me.statusUpdater.OnProcessStatusUpdate(ResourceStrings.RefreshStatus())

                If Not documentCenterService Is Nothing Then
                    documentCenterService.Dispose()
                    documentCenterService = Nothing
                End If
                If Not Me.targetList Is Nothing Then
                    ' The web URL must be read before the list is disposed, because OpenWeb below
                    ' uses it to reopen the web.
                    Me.siteUrl = Me.targetList.GetWebUrl()
                    Me.targetList.Dispose()
                    Me.targetList = Nothing
                End If

                ' A fresh connector is built from the stored credential and the destination site's
                ' authentication and provider settings. Its API mode follows the site's UseCsomApi
                ' setting.
                Me.requestManagerObject = New Connections.SiteConnector(Me.credential, RequestEncryptor.EncryptPayload(), Me.settings.DestinationSite.Authentication, Me.settings.DestinationSite.Provider, Nothing)
                Me.requestManagerObject.SetCsomCompatible(Me.settings.DestinationSite.UseCsomApi)
                Dim connectionMessage As String = ""
                documentCenterService = Me.requestManagerObject.OpenWeb(Me.siteUrl, connectionMessage, Nothing)

                ' When the task has no target list URL, the site URL itself is resolved; otherwise
                ' the destination site's target library URL is resolved. Only a resolved list
                ' becomes targetList. Any other object leaves targetList Nothing, and
                ' GetGroupsFromWebService then lists no fields.
                If String.IsNullOrEmpty(DirectCast(Me.settings, Pelvera.DocKIT.AllList.TaskBase).GetTargetListUrl()) = True Then
                    Me.objectUrl = documentCenterService.GetObjectFromUrl(Me.siteUrl, Me.objectType)
                Else
                    Me.objectUrl = documentCenterService.GetObjectFromUrl(Me.settings.DestinationSite.TargetLibraryUrl, Me.objectType)
                End If

                If Me.objectType = RemoteObjectType.List Then
                    Me.targetList = DirectCast(Me.objectUrl, ConnectedList)
                End If

                ' The services probe runs only when the server version family is known. Otherwise
                ' the navigator keeps its previous flag and useDockitServices keeps its earlier
                ' value.
                If documentCenterService.GetServerVersion().GetFamily() <> Pelvera.SharePoint.Remoting.SPVersionFamily.SPVF_Unknown Then
                    Me.useDockitServices = Services2.Probe.HasServices(documentCenterService.GetUrl(), Me.requestManagerObject)
                    DirectCast(Me._caller, ITaskWizardNavigator).HasDocKITServices = Me.useDockitServices
                End If
            ElseIf processName = ResourceStrings.ScreenLoadProcess() Then 'Web service connection status update
                Me.statusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadStatus())
                ' RefreshView reads targetList and the navigator's services flag as they stand,
                ' whether set by the constructor's caller or by an earlier refresh.
                RefreshView()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedOptionDialog", ResourceStrings.ProcessStartFailed(), ex.Message)
        Finally
            Me.statusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Method used to define the metadata value macro condition
    ''' </summary>
    ''' <param name="sender">
    ''' Holds the instance of string
    ''' </param>
    ''' <param name="e">
    ''' Holds the instance of event argument
    ''' </param>
    Private Sub ValueTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueTextBox.TextChanged
        ' Resetting the tag to avoid the value conflict between the macro condition and selected metadata.
        ValueTextBox.Tag = String.Empty
    End Sub

    ''' <summary>
    ''' Item of the field combo box. ToString returns DisplayName, which is what the combo shows.
    ''' InternalName2 is the key written to grid column 2 and matched against field mappings.
    ''' BaseType chooses the validation and picker path, and IsRequired drives AddMetadataRow's
    ''' empty-value check.
    ''' </summary>
    Private Class FieldChoice
        Public DisplayName As String
        Public InternalName2 As String
        Public BaseType As String
        Public IsRequired As Boolean = False

        Public Sub New(ByVal metaOption As String, ByVal metadataId As String, ByVal fieldBaseType As String, ByVal required As Boolean)
            Me.DisplayName = metaOption
            Me.InternalName2 = metadataId
            Me.BaseType = fieldBaseType
            Me.IsRequired = required
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        Public Function GetInternalName() As String
            Return InternalName2
        End Function

    End Class
End Class
End Namespace
