' Collects per-field metadata assignments for a connected list in two grids, one for files (items)
' and one for folders, and writes them back into a TaskSettings object. Loading waits until the
' form is shown: the status updater raises ProcessStart, whose handler calls Load, which fills the
' field chooser from the list and rebuilds both grids from the settings. Picking a field shows one
' matching input control. The assign buttons then add a grid row, or overwrite the existing one,
' after checking the value. OK runs Save, which empties the settings lists and system options and
' rebuilds them from the grid rows. The text boxes' Tag carries a process value chosen in a picker
' and is dropped on any text change, and _field carries the picked field into the picker button;
' nearly every method catches and only logs its own exceptions.
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.Model
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Globalization
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports Pelvera.DMS.TaskManager
Imports Pelvera.Dockit.AllList.Exporting
Imports Pelvera.Dockit.AllList.Updating.ProcessManagement
Imports Pelvera.DMS.Providers
Imports Pelvera.Dockit.AllList
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement
Partial Public Class MetadataOptionsDialog
    Inherits Form

    Private _fieldType As String = String.Empty
    Private errorLogWriter As Pelvera.Windows.Application.Logging.IErrorLogWriter

    ''' <summary>
    ''' Read by Load and written by Save; the two column lists inside it are the ones the grids are
    ''' loaded from and saved back into.
    ''' </summary>
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Save points this at the settings' own list, and List(Of T) is a reference type, so the Clear
    ''' and Add calls made through it rewrite the list held by the settings.
    ''' </summary>
    Private _fileMetadataColumns As List(Of FileMetadata)
    ''' <summary>
    ''' Same sharing as the file list: Save clears and refills the settings' folder list through
    ''' this reference.
    ''' </summary>
    Private _folderMetadataColumns As List(Of FolderMetadata)

    ''' <summary>
    ''' Set by LoadValues or LoadSystemFields to the field whose internal name matches the chosen
    ''' entry. SelectMetadataValuesButton_Click reads it to pick a dialog. System fields other than
    ''' Editor and Modified By leave it at its previous value.
    ''' </summary>
    Private _field As ISharePointField = Nothing
    Private _fieldValues As List(Of String) = Nothing
    ''' <summary>
    ''' Cast to ITaskContext both to read and to store whether the site has the services flag; a
    ''' navigator that does not implement that interface makes the cast throw inside the callers'
    ''' Try blocks.
    ''' </summary>
    Private _navigator As Pelvera.Windows.Application.UI.INavigator = Nothing

    ''' <summary>
    ''' Declared WithEvents so that ProcessStart reaches processStatusUpdater_ProcessStart. The
    ''' process name passed to StartProcess selects what that handler does.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)

    ''' <summary>
    ''' Kept only so that a refresh can build a new RequestManager for the same site.
    ''' </summary>
    Private _credentials As ICredentials = Nothing
    ''' <summary>
    ''' Server-relative URL of the list's parent web, read just before the list is disposed on
    ''' refresh and then used to reconnect; it stays Nothing if no list was ever connected.
    ''' </summary>
    Private _webURL As String = Nothing
    ''' <summary>
    ''' Starts as the request manager of the web given to the constructor and is replaced on
    ''' refresh. The picker dialogs receive whichever instance is current.
    ''' </summary>
    Private _requestManager As RequestManager = Nothing
    ''' <summary>
    ''' Passed to GetRemoteObject and then compared with RemoteObjectType.List to decide whether the
    ''' returned object can be used as the destination list.
    ''' </summary>
    Private _objectType As RemoteObjectType = Nothing
    Private _remoteObject As Object = Nothing
    ''' <summary>
    ''' Result of the services check made on refresh; it is copied into the task context, and
    ''' LoadFields reads it from there rather than from this field.
    ''' </summary>
    Private _hasDocKITServices As Boolean = False
    ''' <summary>
    ''' Source of the fields offered in the chooser and searched by LoadValues and LoadSystemFields.
    ''' When it is Nothing, LoadFields leaves the chooser empty.
    ''' </summary>
    Private _destinationList As DocKitList

    Const USE_SPECIFIED_TIME = "Set this date"
    Const USE_UPDATE_TIME = "Set to current date at the time of update"
    Const USE_DATE_IN_LAST_VERSION = "Use date in last available version"
    Const USE_SPECIFIED_VALUE = "Set this user name"
    Const USE_DEFAULT_USER = "Set to current user performing the update"
    Const USE_USER_IN_LAST_VERSION = "Use user name in last available version"
    Const USE_DEFAULT = "Use default"
    Const USE_SPECIFIED = "Use specified"

    ''' <summary>
    ''' Shared, so every instance of this dialog sees one web. Each constructor call overwrites it,
    ''' and a refresh disposes it and replaces it for all of them.
    ''' </summary>
    Shared _destinationWeb As DocKitWeb = Nothing

    ''' <summary>
    ''' InitializeComponent runs first so the designer controls exist before anything touches them.
    ''' The constructor only stores references; fields and grids are filled later, when the form is
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal web As DocKitWeb, ByVal connectedList As DocKitList, ByVal settings As TaskSettings, ByVal navigator As Pelvera.Windows.Application.UI.INavigator, ByVal credentials As ICredentials)
        InitializeComponent()
        _destinationWeb = web
        _destinationList = connectedList
        _taskSettings = settings

        _navigator = navigator
        _credentials = credentials
        _requestManager = web.RequestManager
    End Sub

    ''' <summary>
    ''' Only copies the grids into the settings; the rows themselves were already checked when they
    ''' were added or overwritten.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Save()
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Scans column 2, the internal-name column, and stops at the first match. For rows with
    ''' internal names A and B, asking for B returns True at the second row. An exception, for
    ''' example from calling Equals on a cell whose Value is Nothing, is logged and reported as
    ''' False, so the caller goes on to add a new row.
    ''' </summary>
    Public Function CheckColumnAlreadyExist(ByVal columnName As String, ByVal gridView As DataGridView) As Boolean
        Dim return_Value As Boolean

        Try
            Dim i As Integer = 0

            For i = 0 To gridView.Rows.Count - 1
                If (gridView(2, i).Value.Equals(columnName)) Then
                    return_Value = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Metadata Option Dialog", "Check column already exists", ex.Message)
            Return False
        End Try
        Return return_Value
    End Function

    ''' <summary>
    ''' Overwrites the value of a row that already exists for the field, matched by column 0, which
    ''' holds the field's display title. The source control is chosen as in the assign buttons: the
    ''' options combo and its specify controls first, then a control chosen by field type. The
    ''' return value is always Nothing.
    ''' </summary>
    Public Function AppendColumnValue(ByVal gridView As DataGridView, ByVal fieldName As String, ByVal fieldType As String) As Object
        Dim return_value As Object = Nothing

        Try
            For i As Integer = 0 To gridView.Rows.Count - 1
                If (gridView(0, i).Value.Equals(fieldName)) Then
                    ' The options combo is visible only for system fields. With the specify panel
                    ' enabled, the specific date or text is used; otherwise the chosen option's
                    ' text itself becomes the value.
                    If (MetadataOptionsComboBox.Visible = True) Then
                        If (SpecifyPanel.Enabled = True) Then
                            If (SpecifyDateTimePicker.Visible = True) Then
                                OverwriteMetadataValue(gridView, i, SpecifyDateTimePicker.Text, fieldType)
                            Else
                                OverwriteMetadataValue(gridView, i, SpecifyValueTextBox.Text, fieldType)
                            End If
                        Else
                            OverwriteMetadataValue(gridView, i, MetadataOptionsComboBox.Text, fieldType)
                        End If
                    Else
                        ' For ordinary fields the control depends on type: date picker for dates,
                        ' the yes/no combo, or the text box for everything else. Numbers and
                        ' currency are rejected here before OverwriteMetadataValue checks them a
                        ' second time.
                        Select Case fieldType
                            Case My.Resources.DateTimeField
                                OverwriteMetadataValue(gridView, i, FieldValueDateTimePicker.Text, fieldType)
                            Case My.Resources.Choice, My.Resources.SingleLineOfText
                                OverwriteMetadataValue(gridView, i, ValueTextBox.Text, fieldType)
                            Case My.Resources.MultiChoice, My.Resources.MultilineOfText
                                OverwriteMetadataValue(gridView, i, ValueTextBox.Text, fieldType)
                            Case My.Resources.Hyperlink
                                OverwriteMetadataValue(gridView, i, ValueTextBox.Text, fieldType)
                            Case My.Resources.YesNoField
                                OverwriteMetadataValue(gridView, i, FieldValueComboBox.Text, fieldType)
                            Case My.Resources.CurrencyField, My.Resources.NumberField
                                If IsNumeric(ValueTextBox.Text) Then
                                    OverwriteMetadataValue(gridView, i, ValueTextBox.Text, fieldType)
                                Else
                                    MessageBox.Show(My.Resources.Information_NumericValueNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Case Else
                                OverwriteMetadataValue(gridView, i, ValueTextBox.Text, fieldType)
                        End Select
                        ' This exit applies only on the ordinary-field path; on the options-combo
                        ' path the loop goes on checking later rows.
                        Exit For
                    End If
                End If
            Next i
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.ErrorAppendingColumnValue, ex.Message)
        End Try
        Return return_value
    End Function

#Region "Overwrite Metadata Values"

    ''' <summary>
    ''' Writes columns 1 and 3 of one row. When a check fails it shows a message and leaves the row
    ''' unchanged. The return value is always Nothing.
    ''' </summary>
    Private Function OverwriteMetadataValue(ByVal gridView As DataGridView, ByVal rowIndex As Integer, ByVal fieldValue As String, ByVal fieldType As String) As Object
        Dim return_value As Object = Nothing

        Try

            ' Column 1 is what the user sees and column 3 what is processed; for users in the file
            ' grid column 3 takes the picked names left in Tag, as adding does, otherwise the same
            ' text.
            If (fieldType = My.Resources.PersonOrGroup Or fieldType = My.Resources.UserField) Then

                gridView(1, rowIndex).Value = fieldValue
                If (gridView Is FileMetadataView AndAlso MetadataOptionsComboBox.Visible AndAlso SpecifyPanel.Enabled AndAlso Not String.IsNullOrEmpty(SpecifyValueTextBox.Tag)) Then
                    gridView(3, rowIndex).Value = SpecifyValueTextBox.Tag
                ElseIf (gridView Is FileMetadataView AndAlso Not MetadataOptionsComboBox.Visible AndAlso Not String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                    gridView(3, rowIndex).Value = ValueTextBox.Tag
                Else
                    gridView(3, rowIndex).Value = fieldValue
                End If

            ElseIf (fieldType = My.Resources.Hyperlink) Then
                ' With no Tag, meaning no record was picked, hyperlink text is accepted only if it
                ' contains the Comma resource string. When a record was picked, its key from the
                ' Tag becomes the process value while the text is shown.
                If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                    If (ValueTextBox.Text.IndexOf(My.Resources.Comma) >= 0) Then
                        gridView(1, rowIndex).Value = fieldValue
                        gridView(3, rowIndex).Value = fieldValue
                    Else
                        MessageBox.Show(My.Resources.Value_CommasNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    gridView(1, rowIndex).Value = fieldValue
                    gridView(3, rowIndex).Value = ValueTextBox.Tag
                End If
            Else

                ' Unlike AddMetadataEntries, which accepts an empty value for a field that is not
                ' required, overwriting with an empty value is always refused for these types.
                If (Not String.IsNullOrEmpty(fieldValue)) Then
                    If (fieldType = My.Resources.CurrencyField Or fieldType = My.Resources.NumberField) Then
                        If (IsNumeric(fieldValue)) Then
                            gridView(1, rowIndex).Value = fieldValue
                            gridView(3, rowIndex).Value = fieldValue
                        Else
                            MessageBox.Show(My.Resources.Information_NumericValueNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        If (fieldType = My.Resources.DateTimeField) Then
                            gridView(1, rowIndex).Value = fieldValue
                            gridView(3, rowIndex).Value = fieldValue
                        Else
                            gridView(1, rowIndex).Value = fieldValue
                            ' A Tag left by a picker, such as a taxonomy term path or lookup
                            ' names, becomes the process value; without one the shown text is
                            ' processed as is.
                            If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                gridView(3, rowIndex).Value = fieldValue
                            Else
                                gridView(3, rowIndex).Value = ValueTextBox.Tag
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show(My.Resources.Value_Cannotbe_empty, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.OverwriteMetadataValue, ex.Message)
        End Try
        Return return_value
    End Function

#End Region

    ''' <summary>
    ''' Rebuilds the field chooser and the services indicator. A field that throws is logged and
    ''' skipped, and the method still returns True. It returns False only when the outer block
    ''' fails, because return_value is never assigned.
    ''' </summary>
    Private Function LoadFields() As Boolean
        FieldNameComboBox.Items.Clear()
        SelectMetadataValuesButton.Enabled = False
        Dim return_value As Boolean
        Dim taskContext As ITaskContext = Nothing


        Try

            ' Throws InvalidCastException when the navigator does not implement ITaskContext. The
            ' outer Catch then logs it, leaving the chooser empty and the result False.
            taskContext = DirectCast(_navigator, ITaskContext)

            If taskContext.HasDocKITServices = True Then
                WebServiceStatusBox.Image = My.Resources.WS_Green
                WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, (My.Resources.WS_Enabled))
            Else
                WebServiceStatusBox.Image = My.Resources.WS_Grey
                WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, (My.Resources.WS_Disabled))
            End If

            If (Not _destinationList Is Nothing) Then
                For Each field As ISharePointField In _destinationList.Fields

                    Dim fieldName As String = String.Empty

                    Try
                        fieldName = field.Title
                        ' Hidden fields are dropped before any type test, so none of the later
                        ' branches ever sees one.
                        If field.Hidden Then
                            Continue For
                        End If

                        ' Read-only or sealed fields are offered whatever their type, except
                        ' calculated and document-icon fields, and this test runs before the type
                        ' list below.
                        If (field.ReadOnlyField Or field.Sealed) Then

                            If (field.TypeAsString <> My.Resources.CalculatedField And field.TypeAsString <> My.Resources.DocIconField) Then

                                FieldNameComboBox.Items.Add(New FieldInfo(field.Title, field.InternalName, field.TypeAsString, field.Required))
                            End If
                        ElseIf (field.TypeAsString = My.Resources.Computed Or field.TypeAsString = My.Resources.Note Or field.TypeAsString = My.Resources.DateTimeField Or field.TypeAsString = My.Resources.SingleLineOfText Or field.TypeAsString = My.Resources.Choice Or field.TypeAsString = My.Resources.MultilineOfText Or field.TypeAsString = My.Resources.NumberField Or field.TypeAsString = My.Resources.CurrencyField Or field.TypeAsString = My.Resources.PersonOrGroup Or field.TypeAsString = My.Resources.UserField) Then
                            ' Editable fields reach this test only if their type is in the list
                            ' above. With the services, every such field is offered. Without them,
                            ' person-or-group is the only one of those types that passes, so
                            ' editable yes/no, lookup or hyperlink fields never appear.
                            If (taskContext.HasDocKITServices = True Or field.Hidden = True) Then
                                FieldNameComboBox.Items.Add(New FieldInfo(field.Title, field.InternalName, field.TypeAsString, field.Required))
                            Else

                                If (field.TypeAsString = My.Resources.CalculatedField Or field.TypeAsString = My.Resources.PersonOrGroup) Then

                                    FieldNameComboBox.Items.Add(New FieldInfo(field.Title, field.InternalName, field.TypeAsString, field.Required))

                                End If
                            End If
                        End If

                    Catch ex As Exception
                        ' Logs the title of the failing field; the loop carries on with the next
                        ' field.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.LoadFields_ErrorloadingField_field, fieldName, ex.Message)
                    End Try
                Next
            End If

            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.LoadFields_ErrorloadingField_field, ex.Message)
        End Try
        Return return_value
    End Function

    ''' <summary>
    ''' Each grid row is {display name, shown value, internal name, process value}. When no display
    ''' value is stored, the process value is shown. For example, a column with ColumnName "Status",
    ''' Value "Open" and an empty DisplayValue becomes {"Status", "Open", internal name, "Open"}.
    ''' </summary>
    Private Sub AddMetadataColumns()

        FileMetadataView.Rows.Clear()

        For Each FileMetadataColumn As FileMetadata In _taskSettings.FileMetadataColumns

            If (String.IsNullOrEmpty(FileMetadataColumn.DisplayValue)) Then
                FileMetadataView.Rows.Add(New Object() {FileMetadataColumn.ColumnName, FileMetadataColumn.Value, FileMetadataColumn.InternalName, FileMetadataColumn.Value})
            Else
                FileMetadataView.Rows.Add(New Object() {FileMetadataColumn.ColumnName, FileMetadataColumn.DisplayValue, FileMetadataColumn.InternalName, FileMetadataColumn.Value})
            End If
        Next

        FolderMetadataView.Rows.Clear()

        For Each FolderMetadataColumn As FolderMetadata In _taskSettings.FolderMetadataColumns
            If (String.IsNullOrEmpty(FolderMetadataColumn.DisplayValue)) Then
                FolderMetadataView.Rows.Add(New Object() {FolderMetadataColumn.ColumnName, FolderMetadataColumn.Value, FolderMetadataColumn.InternalName, FolderMetadataColumn.Value})
            Else
                FolderMetadataView.Rows.Add(New Object() {FolderMetadataColumn.ColumnName, FolderMetadataColumn.DisplayValue, FolderMetadataColumn.InternalName, FolderMetadataColumn.Value})
            End If
        Next
        ' VersionSuppressRequired True checks optNo, and Save maps optYes back to False, so the
        ' two radio buttons and the flag stay inverses.
        If _taskSettings.FileOptions.VersionSuppressRequired = True Then
            optNo.Checked = True
        Else
            optYes.Checked = True
        End If
        FileMetadataView.Refresh()
    End Sub

    ''' <summary>
    ''' Only looks up the field by internal name for the picker button; no controls change. When no
    ''' field matches, _field keeps whatever it held before.
    ''' </summary>
    Private Sub LoadSystemFields(ByVal fieldName As String)
        Try
            Dim disp As String = String.Empty
            For Each field As ISharePointField In _destinationList.Fields

                If (fieldName = field.InternalName) Then
                    _field = field
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.LoadSystemFieldsError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the field by internal name, keeps it in _field and shows one input control suited to
    ''' its type, prefilled from UserSetValue. The loop does not stop at a match, so if internal
    ''' names repeated, the last matching field would win.
    ''' </summary>
    Private Sub LoadValues(ByVal fieldName As String)
        Try
            Dim disp As String = String.Empty
            Dim columns As New System.Collections.Specialized.StringCollection()
            Dim s As String = String.Empty
            Dim k As String = String.Empty

            For Each field As ISharePointField In _destinationList.Fields

                If (fieldName = field.InternalName) Then
                    _field = field
                    Select Case field.TypeAsString
                        Case My.Resources.DateTimeField

                            FieldValueDateTimePicker.Visible = True
                            ' Short date pattern, the Space_Slash_Space resource and the short
                            ' time pattern. TryParseCreatedDate builds the same format to read
                            ' this picker's text back.
                            FieldValueDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & My.Resources.Space_Slash_Space & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                            ValueTextBox.Visible = False
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            SelectMetadataValuesButton.Enabled = False
                            ' An empty stored value, or the Default resource text, shows today;
                            ' any other stored text is handed to the picker as its text.
                            If (Not String.IsNullOrEmpty(_field.UserSetValue)) Then
                                If (_field.UserSetValue = My.Resources.Default) Then
                                    FieldValueDateTimePicker.Text = Date.Today
                                Else
                                    FieldValueDateTimePicker.Text = _field.UserSetValue
                                End If
                            Else
                                FieldValueDateTimePicker.Text = Date.Today
                            End If
                        Case My.Resources.SingleLineOfText

                            ' Text fields get the text box and the picker button, which opens the
                            ' generic values dialog for this type.
                            ValueTextBox.Visible = True
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True
                            Dim s1 = _field.GetDisplayValue()

                        Case My.Resources.MultilineOfText

                            ValueTextBox.Visible = True
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True
                            Dim s1 = _field.GetDisplayValue()

                        Case My.Resources.Hyperlink

                            ValueTextBox.Visible = True
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True
                            Dim s1 = _field.GetDisplayValue()
                        Case My.Resources.CurrencyField

                            ValueTextBox.Visible = True

                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True

                        Case My.Resources.YesNoField

                            ' The yes/no combo is refilled on every selection, so repeated
                            ' selections do not pile up items; its text is then set from
                            ' UserSetValue.
                            FieldValueComboBox.Visible = True
                            MetadataOptionsComboBox.Visible = False
                            ValueTextBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            SelectMetadataValuesButton.Enabled = False

                            FieldValueComboBox.Items.Clear()

                            FieldValueComboBox.Items.Add(My.Resources.Yes)
                            FieldValueComboBox.Items.Add(My.Resources.No)
                            FieldValueComboBox.Text = _field.UserSetValue

                        Case My.Resources.NumberField

                            ValueTextBox.Visible = True
                            FieldValueComboBox.Visible = False

                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True
                            Dim s1 = _field.GetDisplayValue()

                        Case My.Resources.DocIconField

                            ValueTextBox.Visible = True
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            ValueTextBox.Text = _field.UserSetValue
                            SelectMetadataValuesButton.Enabled = True
                            Dim s1 = _field.GetDisplayValue()

                        ' Any type without its own case gets a plain text box with the picker
                        ' button off. ValueTextBox is cleared and then set, and each assignment
                        ' also clears its Tag through TextChanged.
                        Case Else
                            ValueTextBox.Visible = True
                            ValueTextBox.Text = ""
                            FieldValueComboBox.Visible = False
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = False
                            SelectMetadataValuesButton.Enabled = False
                            ValueTextBox.Text = _field.UserSetValue
                    End Select
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.LoadfieldValuesError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current row. If that row was the last one, the new last row is selected. With
    ''' three rows and the row at index 2 removed, GetLastRow gives 1, and since 2 &gt; 1, row 1 is
    ''' selected. Removing index 0 of three leaves the selection to the grid. Nothing happens when
    ''' there is no current row.
    ''' </summary>
    Private Sub RemoveItem(ByVal gridView As DataGridView)
        Try
            Dim rw = gridView.CurrentRow
            If (rw IsNot Nothing) Then
                Dim index As Integer = rw.Index
                gridView.Rows.RemoveAt(index)

                Dim lastIndex As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)

                If (lastIndex <> -1 AndAlso index > lastIndex) Then
                    If (lastIndex < gridView.Rows.Count) Then
                        gridView.Rows(lastIndex).Selected = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.RemoveItem, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both settings lists, in grid order, and the folder and version options from the
    ''' dialog. Everything runs in one Try, so an exception part-way through leaves the lists partly
    ''' rebuilt and the options after that point unchanged, and only a log entry shows it.
    ''' </summary>
    Public Sub Save()

        Try
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim colName As String = String.Empty
            Dim displayValue As String = String.Empty
            Dim intName As String = String.Empty
            Dim procValue As String = String.Empty

            _fileMetadataColumns = _taskSettings.FileMetadataColumns
            _folderMetadataColumns = _taskSettings.FolderMetadataColumns

            _fileMetadataColumns.Clear()
            _folderMetadataColumns.Clear()

            ' Must run before the loops: the Update helpers set options only for system columns
            ' that have a row, so this reset is what returns a removed system row to its default.
            InitializeMetadataValues()

            For i = 0 To FileMetadataView.Rows.Count - 1
                ' Cell values are Objects converted to String late-bound; an empty cell gives
                ' Nothing, which is stored as such.
                colName = FileMetadataView.Rows(i).Cells(0).Value
                displayValue = FileMetadataView.Rows(i).Cells(1).Value
                intName = FileMetadataView.Rows(i).Cells(2).Value
                procValue = FileMetadataView.Rows(i).Cells(3).Value
                Select Case intName

                    ' System columns go through a helper that sets the matching Metadata option.
                    ' WorkflowVersion is in the outer list but has no inner case, so such rows are
                    ' only stored as ordinary columns.
                    Case My.Resources.DateAndTimeFieldCreated, My.Resources.DateAndTimeFieldModified, My.Resources.Editor, My.Resources.Modified_By, My.Resources.contenttype, My.Resources.ContentApprovalStatus, My.Resources.ApproverComments, My.Resources.WorkflowVersion
                        Select Case intName
                            Case My.Resources.DateAndTimeFieldCreated
                                UpdateSystemCreatedDate(procValue, True)
                            Case My.Resources.DateAndTimeFieldModified
                                UpdateSystemModifiedDate(procValue, True)
                            ' A row with the Editor internal name feeds the created-by settings.
                            Case My.Resources.Editor
                                UpdateSystemCreatedBy(procValue, True)
                            Case My.Resources.Modified_By
                                UpdateSystemModifiedBy(procValue, True)
                            Case My.Resources.contenttype
                                UpdateContentType(procValue, True)
                            Case My.Resources.ContentApprovalStatus
                                UpdateContentApproval(procValue, True)
                            Case My.Resources.ApproverComments
                                UpdateApproverComments(procValue, True)
                        End Select

                        ' System rows are stored as columns as well, so AddMetadataColumns shows
                        ' them again the next time the dialog opens.
                        _fileMetadataColumns.Add(New FileMetadata(colName,
                                                                  procValue, intName, displayValue))
                    Case Else


                        _fileMetadataColumns.Add(New FileMetadata(colName,
                                                                  procValue, intName, displayValue))
                End Select


            Next

            colName = ""
            displayValue = ""
            intName = ""
            procValue = ""

            For j = 0 To FolderMetadataView.Rows.Count - 1

                colName = FolderMetadataView.Rows(j).Cells(0).Value
                displayValue = FolderMetadataView.Rows(j).Cells(1).Value
                intName = FolderMetadataView.Rows(j).Cells(2).Value
                procValue = FolderMetadataView.Rows(j).Cells(3).Value

                Select Case intName

                    ' WorkflowVersion is not listed for folders, so such rows take the Case Else
                    ' path; the stored column is the same either way.
                    Case My.Resources.DateAndTimeFieldCreated, My.Resources.DateAndTimeFieldModified, My.Resources.Editor, My.Resources.Modified_By, My.Resources.contenttype, My.Resources.ContentApprovalStatus, My.Resources.ApproverComments

                        Select Case intName
                            Case My.Resources.DateAndTimeFieldCreated
                                UpdateSystemCreatedDate(procValue, False)
                            Case My.Resources.DateAndTimeFieldModified
                                UpdateSystemModifiedDate(procValue, False)
                            Case My.Resources.Editor
                                UpdateSystemCreatedBy(procValue, False)
                            Case My.Resources.Modified_By
                                UpdateSystemModifiedBy(procValue, False)
                            Case My.Resources.contenttype
                                UpdateContentType(procValue, False)
                            Case My.Resources.ContentApprovalStatus
                                UpdateContentApproval(procValue, False)
                            Case My.Resources.ApproverComments
                                UpdateApproverComments(procValue, False)
                        End Select

                        _folderMetadataColumns.Add(New FolderMetadata(colName, procValue, intName, displayValue))
                    Case Else
                        _folderMetadataColumns.Add(New FolderMetadata(colName, procValue, intName, displayValue))
                End Select


            Next
            ' Each radio pair sets two complementary flags, so exactly one of top-level-only and
            ' process-all is True for items, and likewise for folders.
            If UpdateAllItemsOption.Checked = True Then
                _taskSettings.FolderOptions.ProcessTopLevelOnly = False
                _taskSettings.FolderOptions.ProcessFolderItems = True
            Else
                _taskSettings.FolderOptions.ProcessTopLevelOnly = True
                _taskSettings.FolderOptions.ProcessFolderItems = False
            End If

            If UpdateAllFoldersOption.Checked = True Then
                _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = False
                _taskSettings.FolderOptions.ProcessAllFolders = True

            Else
                _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = True
                _taskSettings.FolderOptions.ProcessAllFolders = False
            End If
            ' optYes means versions are not suppressed; this is the inverse of the mapping that
            ' AddMetadataColumns applies on load.
            If (optYes.Checked) Then
                _taskSettings.FileOptions.VersionSuppressRequired = False
            Else
                _taskSettings.FileOptions.VersionSuppressRequired = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.AcceptError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every import flag to False, every date, user, content-type and approval option to its
    ''' UseDefault value, and the matching values and comments to empty strings, ready for Save to
    ''' set only the columns present in the grids.
    ''' </summary>
    Private Sub InitializeMetadataValues()
        _taskSettings.Metadata.ImportFileCreatedDate = False
        _taskSettings.Metadata.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
        _taskSettings.Metadata.FileCreatedDate = ""
        _taskSettings.Metadata.ImportFolderCreatedDate = False
        _taskSettings.Metadata.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
        _taskSettings.Metadata.FolderCreatedDate = ""
        _taskSettings.Metadata.ImportFileModifiedDate = False
        _taskSettings.Metadata.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
        _taskSettings.Metadata.FileModifiedDate = ""
        _taskSettings.Metadata.ImportFolderModifiedDate = False
        _taskSettings.Metadata.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
        _taskSettings.Metadata.FolderModifiedDate = ""
        _taskSettings.Metadata.ImportFolderCreatedBy = False
        _taskSettings.Metadata.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.UseDefault
        _taskSettings.Metadata.FolderCreatedBy = ""
        _taskSettings.Metadata.ImportFileModifiedBy = False
        _taskSettings.Metadata.FileModifiedByOptions = MetadataSystemUserUpdateOptions.UseDefault
        _taskSettings.Metadata.FileModifiedBy = ""
        _taskSettings.Metadata.ImportFolderModifiedBy = False
        _taskSettings.Metadata.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.UseDefault
        _taskSettings.Metadata.FolderModifiedBy = ""
        _taskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.UseDefault
        _taskSettings.Metadata.FileContentType = ""
        _taskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.UseDefault
        _taskSettings.Metadata.FolderContentType = ""
        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.UseDefault
        _taskSettings.Metadata.FileContentApprovalStatusComment = ""
        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.UseDefault
        _taskSettings.Metadata.FolderContentApprovalStatusComment = ""
        _taskSettings.Metadata.ImportFileCreatedBy = False
        _taskSettings.Metadata.FileCreatedByOptions = MetadataSystemUserUpdateOptions.UseDefault
        _taskSettings.Metadata.FileCreatedBy = ""
    End Sub

    ''' <summary>
    ''' Runs inside the status updater's ProcessStart handler when the form is first shown.
    ''' LoadFields fills the chooser and AddMetadataColumns rebuilds the grids from the settings.
    ''' Then the remove buttons, radio buttons and tab captions are brought in line with that data.
    ''' </summary>
    Public Sub Load()
        Try
            Dim FileProcessItemsCount = 0
            Dim FolderProcessItemsCount As Integer = 0

            LoadFields()
            AddMetadataColumns()

            ' The remove buttons are enabled only while their grid has at least one row.
            RemoveFileMetadataButton.Enabled = FileMetadataView.Rows.Count > 0
            RemoveFolderMetadataButton.Enabled = FolderMetadataView.Rows.Count > 0

            ' A settings flag chooses which radio button of each pair starts checked; Save writes
            ' the pair back as two complementary flags.
            If _taskSettings.FolderOptions.ProcessTopLevelOnly = True Then
                UpdateTopLevelItemsOnlyOption.Checked = True
            Else
                UpdateAllItemsOption.Checked = True
            End If

            If _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = True Then
                UpdateTopLevelFolderOnlyOption.Checked = True
            Else
                UpdateAllFoldersOption.Checked = True
            End If

            ' Captions come from the settings counts, which equal the row counts just built. Both
            ' the "more than one" and the "exactly one" branch produce Items, the count and
            ' Space_Item_Items, for example Items & 3 & Space_Item_Items.
            FileProcessItemsCount = _taskSettings.FileMetadataColumns.Count
            FolderProcessItemsCount = _taskSettings.FolderMetadataColumns.Count
            If FileProcessItemsCount > 0 Then
                If FileProcessItemsCount > 1 Then
                    ItemMetadataTab.Text = My.Resources.Items & FileProcessItemsCount & My.Resources.Space_Item_Items
                Else
                    ItemMetadataTab.Text = My.Resources.Items & FileProcessItemsCount & My.Resources.Space_Item_Items
                End If
            Else
                ItemMetadataTab.Text = My.Resources.ItemMetadata_Item
            End If
            If FolderProcessItemsCount > 0 Then
                If FolderProcessItemsCount > 1 Then
                    FolderMetadataTab.Text = My.Resources.Folders & FolderProcessItemsCount & My.Resources.Space_Item_Items
                Else
                    FolderMetadataTab.Text = My.Resources.Folders & FolderProcessItemsCount & My.Resources.Space_Item_Items
                End If
            Else
                FolderMetadataTab.Text = My.Resources.FolderMetadata_Item
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.OptionMetadataError, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Loading is deferred until the form is on screen and routed through the status updater; the
    ''' ProcessStart handler calls Load for this process name.
    ''' </summary>
    Private Sub MetadataOptionsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        processStatusUpdater.StartProcess(Me, My.Resources.LoadingMetadataOptions, Nothing)

    End Sub

    ''' <summary>
    ''' Closes without Save. Adding, overwriting and removing rows touch only the grids, so the
    ''' settings keep their earlier values.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMetadataOptionButton.Click
        Me.Close()
    End Sub

#Region "Properties"

#Region "FieldInfo class"

    ''' <summary>
    ''' Item type of the field chooser: ToString supplies the title that the combo shows, and the
    ''' handlers cast SelectedItem back to read the internal name, type and required flag.
    ''' </summary>
    Private Class FieldInfo

        Public FieldName As String
        Public FieldInternalName As String
        Public FieldType As String
        Public IsValueRequired As Boolean = False

        Public Sub New(ByVal fieldName As String, ByVal internalName As String, ByVal fieldType As String, ByVal isRequired As Boolean)
            Me.FieldName = fieldName
            Me.FieldInternalName = internalName
            Me.FieldType = fieldType
            Me.IsValueRequired = isRequired
        End Sub

        Public Overrides Function ToString() As String

            Return Me.FieldName

        End Function

        Public Function InternalName() As String
            Return Me.FieldInternalName
        End Function

    End Class

#End Region

#Region "cboFieldNames_SelectedIndexChanged"

    ''' <summary>
    ''' Turns off both specify controls, then sets up the inputs for the chosen field. System
    ''' columns get the options combo or a special control; all other fields go to LoadValues. A
    ''' Nothing selection makes the cast throw, and the error is only logged.
    ''' </summary>
    Private Sub cboFieldNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldNameComboBox.SelectedIndexChanged

        Try
            Dim internalName As String = (DirectCast((FieldNameComboBox.SelectedItem), FieldInfo)).FieldInternalName
            SpecifyDateTimePicker.Enabled = False
            SpecifyValueTextBox.Enabled = False
            Select Case internalName

                Case My.Resources.DateAndTimeFieldCreated, My.Resources.DateAndTimeFieldModified, My.Resources.Editor, My.Resources.Modified_By, My.Resources.contenttype, My.Resources.ContentApprovalStatus, My.Resources.ApproverComments

                    ' Shared starting state for system columns: options combo shown, other inputs
                    ' hidden, picker button off. The inner cases then swap in the control each
                    ' column needs. Clearing ValueTextBox's text also clears its Tag.
                    MetadataOptionsComboBox.Visible = True
                    ValueTextBox.Visible = False
                    FieldValueComboBox.Visible = False
                    FieldValueDateTimePicker.Visible = False
                    SelectMetadataValuesButton.Enabled = False
                    MetadataOptionsComboBox.Text = ""
                    ValueTextBox.Text = ""

                    Select Case internalName
                        ' Created date uses the plain date picker, starting today; Save passes the
                        ' picker's text to UpdateSystemCreatedDate, which parses it back.
                        Case My.Resources.DateAndTimeFieldCreated
                            MetadataOptionsComboBox.Visible = False
                            FieldValueDateTimePicker.Visible = True
                            FieldValueDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & My.Resources.Space_Slash_Space & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                            FieldValueDateTimePicker.Text = Date.Today
                        ' Modified date offers default, a specified date and the update time.
                        ' Setting SelectedIndex to 0 after refilling raises
                        ' MetadataOptionsComboBox_SelectedIndexChanged, which disables the specify
                        ' panel for the default option.
                        Case My.Resources.DateAndTimeFieldModified
                            MetadataOptionsComboBox.Items.Clear()
                            MetadataOptionsComboBox.Items.Add(My.Resources.Default)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Use_specified_Date)
                            MetadataOptionsComboBox.Items.Add(My.Resources.USE_UPDATE_TIME)
                            MetadataOptionsComboBox.SelectedIndex = 0
                        ' Editor uses a free text box with the picker button; LoadSystemFields
                        ' points _field at that field so the button opens a dialog for its type.
                        Case My.Resources.Editor
                            MetadataOptionsComboBox.Visible = False
                            ValueTextBox.Visible = True
                            SelectMetadataValuesButton.Enabled = True
                            LoadSystemFields(My.Resources.Editor)
                        ' Modified By offers default, the current-user option and the UserName
                        ' resource text. Of these, only the current-user option enables the
                        ' specify box and the picker button in the options handler.
                        Case My.Resources.Modified_By
                            MetadataOptionsComboBox.Items.Clear()
                            MetadataOptionsComboBox.Items.Add(My.Resources.Default)
                            MetadataOptionsComboBox.Items.Add(My.Resources.USE_DEFAULT_USER)
                            MetadataOptionsComboBox.Items.Add(My.Resources.UserName)
                            MetadataOptionsComboBox.SelectedIndex = 0
                            LoadSystemFields(My.Resources.Modified_By)
                        Case My.Resources.contenttype
                            MetadataOptionsComboBox.Items.Clear()
                            MetadataOptionsComboBox.Items.Add(My.Resources.Default)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Use_specified_Value)
                            MetadataOptionsComboBox.SelectedIndex = 0
                        ' Each option's text is later matched by UpdateContentApproval; choosing
                        ' Approved, for example, stores
                        ' MetadataContentApprovalStatusOptions.Approved.
                        Case My.Resources.ContentApprovalStatus
                            MetadataOptionsComboBox.Items.Clear()
                            MetadataOptionsComboBox.Items.Add(My.Resources.Default)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Approved)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Pending)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Draft)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Rejected)
                            MetadataOptionsComboBox.Items.Add(My.Resources.Scheduled)
                            MetadataOptionsComboBox.SelectedIndex = 0
                        ' Approver comments take free text with no picker; the text ends up in the
                        ' approval comment setting on Save.
                        Case My.Resources.ApproverComments
                            MetadataOptionsComboBox.Visible = False
                            ValueTextBox.Visible = True
                        Case My.Resources.WorkflowVersion
                            MetadataOptionsComboBox.Visible = False
                            ValueTextBox.Visible = True
                    End Select

                Case Else
                    ' Ordinary fields, and any system column not in the outer list, are set up by
                    ' LoadValues from the field definition.
                    LoadValues(internalName)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.FieldInfoError, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens the picker that suits _field and copies its result into a text box, with the process
    ''' value in Tag where the picker provides one. A generic values dialog is always created.
    ''' Type-specific dialogs are created as needed, only one is shown, and every one created is
    ''' disposed in Finally.
    ''' </summary>
    Private Sub SelectMetadataValuesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectMetadataValuesButton.Click
        Dim dialog As CustomMetadataValuesDialog = Nothing
        Dim mField As ISharePointField = Nothing
        Dim filedValues As New List(Of String)
        Dim configuration As HyperLinkFieldFormProvider = Nothing
        Dim lookupValue As List(Of LookupFieldValue) = Nothing
        Dim LookupValues As String = Nothing
        Dim nameValues As String = Nothing
        Dim activeLookup As Boolean = False
        Dim record As BdcRecordsViewerDialog = Nothing
        Dim taxcount As TaxonomySearchDialog = Nothing
        Dim multiline As MutlilineMetadataValuesDialog = Nothing


        Try

            mField = _field

            ' Created before the type switch so that the branch for plain types has a dialog
            ' ready; its initial text is the current value.
            dialog = New CustomMetadataValuesDialog(mField, ValueTextBox.Text)
            Try
                Select Case mField.TypeAsString
                    Case My.Resources.Note
                        ' Note fields get a separate multi-line dialog; the generic dialog built
                        ' above stays unused for them.
                        multiline = New MutlilineMetadataValuesDialog(mField, ValueTextBox.Text)
                    Case My.Resources.SingleLineOfText
                        ' The two flags pick between a single value or a checked list, and between
                        ' a choice list or free values.
                        dialog.IsViewCheckedList = False
                        dialog.IsChoiceField = False
                    Case My.Resources.MultilineOfText
                        dialog.IsViewCheckedList = True
                        dialog.IsChoiceField = False
                    Case My.Resources.Choice
                        dialog.IsViewCheckedList = False
                        dialog.IsChoiceField = True
                    Case My.Resources.MultiChoice
                        dialog.IsViewCheckedList = True
                        dialog.IsChoiceField = True
                    Case My.Resources.User
                        dialog.IsViewCheckedList = False
                        ' User fields use the form provider in single-value mode; the loop below
                        ' then keeps only the last returned value instead of joining them.
                        configuration = New Pelvera.DMS.Providers.HyperLinkFieldFormProvider(_destinationWeb, True)

                        activeLookup = False
                    Case My.Resources.Lookup
                        dialog.IsViewCheckedList = True
                        ' Lookup fields use the provider in its other mode. Each returned value
                        ' and display is appended with the Semicolon resource string after it, so
                        ' two values give value1, separator, value2, separator.
                        configuration = New Pelvera.DMS.Providers.HyperLinkFieldFormProvider(_destinationWeb, False)

                        activeLookup = True
                    Case My.Resources.Hyperlink
                        ' Hyperlink and taxonomy pickers query the site's anonymous root web
                        ' through the current request manager.
                        record = New BdcRecordsViewerDialog(_destinationWeb.RootWebAsAnonymous, _requestManager, mField)
                    Case My.Resources.TaxonomyType, My.Resources.TaxonomyMultiType
                        taxcount = New TaxonomySearchDialog(_destinationWeb.RootWebAsAnonymous, _requestManager, mField)
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.DisplaySelectionDialogError, ex.Message)
                ' A failure while preparing the dialogs is both logged and shown; the code then
                ' carries on to the show step with whatever dialogs exist.
                MessageBox.Show(My.Resources.UnableToGetChoiceValues & ex.Message, MyBase.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' The WorkflowVersion field opens the macro builder instead of any value picker.
            If mField.InternalName <> My.Resources.WorkflowVersion Then

                ' Types without a specialised picker fall to the generic dialog, whose selection
                ' simply replaces the text.
                If (mField.TypeAsString <> My.Resources.User And mField.TypeAsString <> My.Resources.Lookup And mField.TypeAsString <> My.Resources.Hyperlink And Not mField.TypeAsString.StartsWith(My.Resources.TaxonomyType) And mField.TypeAsString <> My.Resources.Note) Then
                    If (dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                        ValueTextBox.Text = dialog.SelectedValues
                    End If
                ElseIf (mField.TypeAsString = My.Resources.Hyperlink) Then
                    If (record.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                        ' Text must be set before Tag: setting Text raises TextChanged, which
                        ' empties Tag, so the reverse order would lose the record key.
                        ValueTextBox.Text = record.ShowFieldValue
                        ValueTextBox.Tag = record.EncodedPropertyKey
                    End If
                ElseIf (mField.TypeAsString.StartsWith(My.Resources.TaxonomyType)) Then
                    If (taxcount IsNot Nothing) Then

                        If taxcount.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            ValueTextBox.Text = taxcount.ShowFieldValue
                            ' Same ordering as for hyperlinks: the term path survives because it
                            ' is stored after the shown text.
                            ValueTextBox.Tag = taxcount.AbsoluteTermPath

                        End If
                    End If
                ElseIf (mField.TypeAsString = My.Resources.Note) Then
                    If (multiline.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                        ValueTextBox.Text = multiline.SelectedValues
                    End If
                Else

                    If (configuration IsNot Nothing) Then
                        If (configuration.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                            lookupValue = configuration.LookupValues
                            For Each look As LookupFieldValue In lookupValue
                                If (activeLookup) Then
                                    LookupValues = LookupValues & look.ActiveFieldValue & My.Resources.Semicolon
                                    nameValues = nameValues & look.ActiveFieldDisplay & My.Resources.Semicolon
                                Else
                                    LookupValues = look.ActiveFieldValue
                                    nameValues = look.ActiveFieldDisplay
                                End If
                            Next
                            ' The specify box is enabled only while Modified By is set to the
                            ' current-user option, so picker results land there in that mode and
                            ' in the main text box otherwise. Text holds the field values and Tag
                            ' the display names.
                            If (SpecifyValueTextBox.Enabled) Then
                                SpecifyValueTextBox.Text = LookupValues
                                SpecifyValueTextBox.Tag = nameValues
                            Else
                                ValueTextBox.Text = LookupValues
                                ValueTextBox.Tag = nameValues
                            End If
                        End If
                    End If
                End If
            Else
                ShowMacrobuilderDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.Metadataoption_valueerror, ex.Message)
        Finally
            'Resource cleanup
            If (configuration IsNot Nothing) Then
                configuration.Dispose()
                configuration = Nothing
            End If

            If (dialog IsNot Nothing) Then
                dialog.Dispose()
                dialog = Nothing
            End If
            If (record IsNot Nothing) Then
                record.Dispose()
            End If
            If (taxcount IsNot Nothing) Then
                taxcount.Dispose()
            End If
            If (multiline IsNot Nothing) Then
                multiline.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Offers the user-name and task-name macros with fallbacks. The context user name is used if
    ''' set, otherwise the current principal's name; the task name is used if set, otherwise the
    ''' DocumentLibrary resource. An OK result, which may be empty, replaces the text box content.
    ''' </summary>
    Private Sub ShowMacrobuilderDialog()

        Dim macrodialog As Pelvera.Windows.Application.UI.MacroBuilderDialog = Nothing
        Dim hash As Dictionary(Of String, String)

        Try

            hash = New Dictionary(Of String, String)
            If Not String.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName) Then
                hash.Add(My.Resources.User_Name, _taskSettings.DestinationSite.UserContextName)
            Else
                hash.Add(My.Resources.User_Name, My.User.Name)
            End If
            If Not String.IsNullOrEmpty(_taskSettings.TaskName) Then
                hash.Add(My.Resources.Task_Name, _taskSettings.TaskName)
            Else
                hash.Add(My.Resources.Task_Name, My.Resources.DocumentLibrary)
            End If

            macrodialog = New Pelvera.Windows.Application.UI.MacroBuilderDialog(My.Resources.DocumentLibrary, ValueTextBox.Text, hash)
            macrodialog.CanResultBeEmpty = True
            macrodialog.Text = My.Resources.MacroBuilderProviderdefault
            macrodialog.SetMacroHeaderTitle(My.Resources.Macros, My.Resources.SelectField)
            macrodialog.MacroBraceStyle = Pelvera.Windows.Application.UI.MacroFieldParenthesis.Braces
            ' Only OK changes the text; cancelling keeps the previous value.
            If macrodialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ValueTextBox.Text = macrodialog.Result
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.MacroBuilder_Error, ex.Message)
        Finally
            hash = Nothing
            If (macrodialog IsNot Nothing) Then
                macrodialog.Dispose()
                macrodialog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' After removal, the button state and the tab caption are recomputed from the grid so that
    ''' both match the remaining rows.
    ''' </summary>
    Private Sub RemoveFileMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFileMetadataButton.Click
        RemoveItem(FileMetadataView)
        RemoveFileMetadataButton.Enabled = FileMetadataView.Rows.Count > 0
        DiplayItemPropertiesCount()
    End Sub

    Private Sub RemoveFolderMetadataButton_Click(sender As System.Object, e As System.EventArgs) Handles RemoveFolderMetadataButton.Click
        RemoveItem(FolderMetadataView)
        RemoveFolderMetadataButton.Enabled = FolderMetadataView.Rows.Count > 0
        DisplayFolderPropertiesCount()
    End Sub

    ''' <summary>
    ''' Adds a folder row for the chosen field, or overwrites the existing one. The first visible
    ''' control, in the order yes/no combo, date picker, text box, options combo, supplies the
    ''' value. Rows are {title, shown value, internal name, process value}.
    ''' </summary>
    Private Sub AssignValueToFolderButton_Click(sender As System.Object, e As System.EventArgs) Handles AssignValueToFolderButton.Click

        Try

            Dim info As FieldInfo = DirectCast(FieldNameComboBox.SelectedItem, FieldInfo)
            If (info IsNot Nothing) Then
                Dim internalName As String = String.Empty
                Dim fieldName As String = String.Empty
                fieldName = info.FieldName
                internalName = info.FieldInternalName
                If Not String.IsNullOrEmpty(fieldName) Then

                    ' Duplicate detection uses the internal name in column 2, while overwriting in
                    ' AppendColumnValue finds the row by its title in column 0.
                    If (Not CheckColumnAlreadyExist(internalName, FolderMetadataView)) Then

                        If (FieldValueComboBox.Visible = True) Then
                            AddMetadataEntries(info, FolderMetadataView, fieldName, FieldValueComboBox.Text, internalName, FieldValueComboBox.Text)
                        ElseIf (FieldValueDateTimePicker.Visible) Then
                            AddMetadataEntries(info, FolderMetadataView, fieldName, FieldValueDateTimePicker.Text, internalName, FieldValueDateTimePicker.Text)
                        ElseIf (ValueTextBox.Visible) Then
                            ' Same hyperlink rule as OverwriteMetadataValue: typed text needs a
                            ' comma, and a picked record's key from Tag becomes the process value.
                            If (info.FieldType = My.Resources.Hyperlink) Then
                                If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                    If (ValueTextBox.Text.IndexOf(My.Resources.Comma) >= 0) Then
                                        AddMetadataEntries(info, FolderMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                    Else
                                        MessageBox.Show(My.Resources.Value_CommasNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                Else
                                    AddMetadataEntries(info, FolderMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                End If
                            ElseIf (info.FieldType.StartsWith(My.Resources.TaxonomyType)) Then
                                If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                    AddMetadataEntries(info, FolderMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                Else
                                    AddMetadataEntries(info, FolderMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                End If
                            Else
                                AddMetadataEntries(info, FolderMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                            End If

                        ElseIf (MetadataOptionsComboBox.Visible) Then
                            If (SpecifyPanel.Enabled = True) Then
                                If (SpecifyDateTimePicker.Visible = True) Then
                                    AddMetadataEntries(info, FolderMetadataView, fieldName, SpecifyDateTimePicker.Text, internalName, SpecifyDateTimePicker.Text)
                                Else
                                    AddMetadataEntries(info, FolderMetadataView, fieldName, SpecifyValueTextBox.Text, internalName, SpecifyValueTextBox.Text)
                                End If
                            Else
                                ' With the specify panel off, the option's own text is stored, for
                                ' example the default option, and Save's helpers map that text to
                                ' a setting.
                                AddMetadataEntries(info, FolderMetadataView, fieldName, MetadataOptionsComboBox.Text, internalName, MetadataOptionsComboBox.Text)
                            End If
                        End If
                    Else
                        ' An existing row is overwritten rather than duplicated, using the same
                        ' value rules.
                        AppendColumnValue(FolderMetadataView, info.FieldName, info.FieldType)

                    End If
                    ' Runs even when validation refused the value, so the button and caption
                    ' always match the grid.
                    RemoveFolderMetadataButton.Enabled = FolderMetadataView.Rows.Count > 0
                    DisplayFolderPropertiesCount()
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.AssignValueToFolderButton_Click, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' File counterpart of the folder handler. It also refuses the Editor column when the list's
    ''' ItemCount is 1. Unlike the folder handler, it keeps picker names from Tag for user types and
    ''' in specify mode.
    ''' </summary>
    Private Sub AssignValueToFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignValueToFileButton.Click

        Try

            Dim info As FieldInfo = DirectCast(FieldNameComboBox.SelectedItem, FieldInfo)
            If (info IsNot Nothing) Then
                Dim internalName As String = String.Empty
                Dim fieldName As String = String.Empty
                fieldName = info.FieldName
                internalName = info.FieldInternalName
                If Not String.IsNullOrEmpty(fieldName) Then
                    ' For Editor on a list with ItemCount 1, only a message is shown: no row is
                    ' added and the count is not refreshed.
                    If ((_destinationList IsNot Nothing) And internalName = My.Resources.Editor) And (_destinationList.ItemCount = 1) Then
                        MessageBox.Show(My.Resources.CreatedBycolumnhasbeenremoved, DirectCast(Me, Form).Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If (Not CheckColumnAlreadyExist(internalName, FileMetadataView)) Then

                            If (FieldValueComboBox.Visible = True) Then
                                AddMetadataEntries(info, FileMetadataView, fieldName, FieldValueComboBox.Text, internalName, FieldValueComboBox.Text)
                            ElseIf (FieldValueDateTimePicker.Visible) Then
                                AddMetadataEntries(info, FileMetadataView, fieldName, FieldValueDateTimePicker.Text, internalName, FieldValueDateTimePicker.Text)
                            ElseIf (ValueTextBox.Visible) Then
                                If (info.FieldType = My.Resources.Hyperlink) Then
                                    If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                        If (ValueTextBox.Text.IndexOf(My.Resources.Comma) >= 0) Then
                                            AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                        Else
                                            MessageBox.Show(My.Resources.Value_CommasNeeded, DirectCast(Me, Form).Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    Else
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                    End If
                                ElseIf (info.FieldType.StartsWith(My.Resources.TaxonomyType)) Then
                                    If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                    Else
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                    End If
                                ElseIf (info.FieldType.StartsWith(My.Resources.TaxonomyType)) Then
                                    If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                    Else
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                    End If
                                ElseIf (info.FieldType.StartsWith(My.Resources.User)) Then
                                    If (String.IsNullOrEmpty(ValueTextBox.Tag)) Then
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                    Else
                                        AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Tag)
                                    End If

                                Else
                                    AddMetadataEntries(info, FileMetadataView, fieldName, ValueTextBox.Text, internalName, ValueTextBox.Text)
                                End If

                            ElseIf (MetadataOptionsComboBox.Visible) Then

                                If (SpecifyPanel.Enabled = True) Then
                                    If (SpecifyDateTimePicker.Visible = True) Then
                                        AddMetadataEntries(info, FileMetadataView, fieldName, SpecifyDateTimePicker.Text, internalName, SpecifyDateTimePicker.Text)
                                    Else
                                        ' In Modified By's current-user mode, the names a picker
                                        ' put in the specify box's Tag are processed in place of
                                        ' its text.
                                        If (Not String.IsNullOrEmpty(SpecifyValueTextBox.Tag)) Then
                                            AddMetadataEntries(info, FileMetadataView, fieldName, SpecifyValueTextBox.Text, internalName, SpecifyValueTextBox.Tag)
                                        Else
                                            AddMetadataEntries(info, FileMetadataView, fieldName, SpecifyValueTextBox.Text, internalName, SpecifyValueTextBox.Text)
                                        End If
                                    End If
                                Else
                                    AddMetadataEntries(info, FileMetadataView, fieldName, MetadataOptionsComboBox.Text, internalName, MetadataOptionsComboBox.Text)
                                End If
                            End If
                        Else
                            AppendColumnValue(FileMetadataView, info.FieldName, info.FieldType)

                        End If
                        RemoveFileMetadataButton.Enabled = FileMetadataView.Rows.Count > 0
                        DiplayItemPropertiesCount()
                    End If
                End If
            End If
            ' Repaints the file grid after the add or overwrite, including when an exception
            ' skipped part of the work.
            FileMetadataView.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.AssignValueToFileButtonClick, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row after checking the value. A required field needs a non-empty value. Number and
    ''' currency values must be numeric when not empty. For a field that is not required, "" is
    ''' added as an empty row, "12" is added, and "12a" is refused with a message; a required field
    ''' also refuses "".
    ''' </summary>
    Private Sub AddMetadataEntries(ByVal fieldInfo As FieldInfo, ByVal gridView As DataGridView, ByVal fieldName As String, ByVal displayValue As String, ByVal internalName As String, ByVal processValue As String)

        Try
            If (fieldInfo.IsValueRequired = True) Then
                If Not String.IsNullOrEmpty(displayValue) Then
                    If (fieldInfo.FieldType = My.Resources.CurrencyField Or fieldInfo.FieldType = My.Resources.NumberField) Then
                        If (IsNumeric(displayValue)) Then
                            gridView.Rows.Add(New Object() {fieldName, displayValue, internalName, processValue})
                        Else
                            MessageBox.Show(My.Resources.Information_NumericValueNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        gridView.Rows.Add(New Object() {fieldName, displayValue, internalName, processValue})
                    End If
                Else

                    MessageBox.Show(My.Resources.Value_Cannotbe_empty_Specifyavalue, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If (fieldInfo.FieldType = My.Resources.CurrencyField Or fieldInfo.FieldType = My.Resources.NumberField) Then
                    If (IsNumeric(displayValue) And Not String.IsNullOrEmpty(displayValue)) Then
                        gridView.Rows.Add(New Object() {fieldName, displayValue, internalName, processValue})
                    Else
                        If (String.IsNullOrEmpty(displayValue)) Then
                            gridView.Rows.Add(New Object() {fieldName, displayValue, internalName, processValue})
                        Else
                            MessageBox.Show(My.Resources.Information_NumericValueNeeded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    gridView.Rows.Add(New Object() {fieldName, displayValue, internalName, processValue})
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.AddMetadataEntries, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the specify panel on only for the specified-value, current-user and specified-date
    ''' options. The date option shows a picker set to today. The value option shows a text box
    ''' without a picker. The current-user option shows the text box with the picker button.
    ''' Clearing the specify text also drops its Tag.
    ''' </summary>
    Private Sub MetadataOptionsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetadataOptionsComboBox.SelectedIndexChanged

        Dim value As String = MetadataOptionsComboBox.Text
        SelectMetadataValuesButton.Enabled = False
        SpecifyValueTextBox.Text = ""
        If (value = My.Resources.Use_specified_Value Or value = My.Resources.USE_DEFAULT_USER Or value = My.Resources.Use_specified_Date) Then
            SpecifyPanel.Enabled = True
            If (value = My.Resources.Use_specified_Date) Then
                SpecifyValueTextBox.Visible = False
                SpecifyDateTimePicker.Visible = True
                SpecifyDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & My.Resources.Space_Slash_Space & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                SpecifyDateTimePicker.Text = Date.Today
                SpecifyDateTimePicker.Enabled = True
            ElseIf (value = My.Resources.Use_specified_Value) Then
                SpecifyValueTextBox.Visible = True
                SpecifyDateTimePicker.Visible = False
                SpecifyValueTextBox.Enabled = True
                SelectMetadataValuesButton.Enabled = False

            Else
                SpecifyValueTextBox.Visible = True
                SpecifyDateTimePicker.Visible = False
                SpecifyValueTextBox.Enabled = True
                SelectMetadataValuesButton.Enabled = True
            End If
        Else
            ' Any other option, such as the default or an approval status, disables the panel, so
            ' the option text itself is stored.
            SpecifyPanel.Enabled = False
        End If

    End Sub


#End Region

#Region "Update System Created Date"

    Private Sub UpdateSystemCreatedDate(ByVal columnValue As String, ByVal isItem As Boolean)

        Try
            ' An empty value clears the import flag and leaves the option at default. Whatever the
            ' outcome, the date written at the end is createdDate, which stays MinValue when the
            ' value is empty or cannot be parsed.
            If (isItem = True) Then

                Dim createdDate As DateTime = DateTime.MinValue

                _taskSettings.Metadata.ImportFileCreatedDate = Not String.IsNullOrEmpty(columnValue)

                If (_taskSettings.Metadata.ImportFileCreatedDate) Then
                    _taskSettings.Metadata.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseSpecifiedDate
                    ' The value is parsed in the picker's current-culture format as local time and
                    ' converted to UTC; other text is parsed with the invariant culture and read as
                    ' UTC, for example "2012-02-25 10:00" gives 10:00 UTC. A string that does not
                    ' parse leaves createdDate at MinValue and the option falls back to UseDefault.
                    If Not (TryParseCreatedDate(columnValue, createdDate)) Then
                        _taskSettings.Metadata.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                    End If
                Else
                    _taskSettings.Metadata.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                End If

                _taskSettings.Metadata.FileCreatedDate = createdDate
            Else

                ' Folder branch, with the same rules stored in the folder settings.
                Dim folderCreatedDate As DateTime = DateTime.MinValue

                _taskSettings.Metadata.ImportFolderCreatedDate = Not String.IsNullOrEmpty(columnValue)

                If (_taskSettings.Metadata.ImportFolderCreatedDate) Then

                    _taskSettings.Metadata.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.UseSpecifiedDate

                    If Not (TryParseCreatedDate(columnValue, folderCreatedDate)) Then
                        _taskSettings.Metadata.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                    End If
                Else
                    _taskSettings.Metadata.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                End If

                _taskSettings.Metadata.FolderCreatedDate = folderCreatedDate

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.UpdateSystemCreatedDate, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tries the picker's own format first and then a looser invariant parse. When both fail,
    ''' DateTime.TryParse leaves result at DateTime.MinValue, which the caller stores as is.
    ''' </summary>
    Private Function TryParseCreatedDate(ByVal value As String, ByRef result As DateTime) As Boolean
        Dim pickerFormat As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & My.Resources.Space_Slash_Space & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        ' AssumeLocal with AdjustToUniversal turns picker time into UTC; in a culture at UTC+2,
        ' picker text for 10:00 yields 08:00 UTC.
        If DateTime.TryParseExact(value, pickerFormat, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal Or DateTimeStyles.AdjustToUniversal, result) Then
            Return True
        End If
        Return DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, result)
    End Function

#End Region


    ''' <summary>
    ''' The Default text means keep the server value, the update-time text means stamp the time of
    ''' the update, and any other text, such as a date from the specify picker, is stored unparsed
    ''' as a specified date.
    ''' </summary>
    Private Sub UpdateSystemModifiedDate(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then

                ' The import flag is True for every value except Default, including the
                ' update-time option.
                _taskSettings.Metadata.ImportFileModifiedDate = (Not columnValue = My.Resources.Default)
                Select Case columnValue

                    Case My.Resources.Default
                        _taskSettings.Metadata.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                        _taskSettings.Metadata.FileModifiedDate = ""
                    Case My.Resources.USE_UPDATE_TIME
                        _taskSettings.Metadata.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.UseUpdateTime
                        _taskSettings.Metadata.FileModifiedDate = ""
                    Case Else
                        _taskSettings.Metadata.FileModifiedDateOptions = MetadataSystemDateUpdateOptions.UseSpecifiedDate
                        _taskSettings.Metadata.FileModifiedDate = columnValue
                End Select
            Else

                _taskSettings.Metadata.ImportFolderModifiedDate = (Not columnValue = My.Resources.Default)

                Select Case columnValue

                    Case My.Resources.Default
                        _taskSettings.Metadata.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.UseDefault
                        _taskSettings.Metadata.FolderModifiedDate = ""
                    Case My.Resources.USE_UPDATE_TIME
                        _taskSettings.Metadata.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.UseUpdateTime
                        _taskSettings.Metadata.FolderModifiedDate = ""
                    Case Else
                        _taskSettings.Metadata.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.UseSpecifiedDate
                        _taskSettings.Metadata.FolderModifiedDate = columnValue
                End Select
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.UpdateSystemModifiedDateError, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Always records UseSpecifiedUser with the given text, even an empty one; only the import flag
    ''' shows whether a user was given.
    ''' </summary>
    Private Sub UpdateSystemCreatedBy(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then

                _taskSettings.Metadata.ImportFileCreatedBy = Not String.IsNullOrEmpty(columnValue)
                _taskSettings.Metadata.FileCreatedByOptions = MetadataSystemUserUpdateOptions.UseSpecifiedUser
                _taskSettings.Metadata.FileCreatedBy = columnValue
            Else

                _taskSettings.Metadata.ImportFolderCreatedBy = Not String.IsNullOrEmpty(columnValue)
                _taskSettings.Metadata.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.UseSpecifiedUser
                _taskSettings.Metadata.FolderCreatedBy = columnValue

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.UpdateSystemCreatedByError, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Default resets to default. Any other value, whether names from the specify box or another
    ''' option's text, is stored as a specified user.
    ''' </summary>
    Private Sub UpdateSystemModifiedBy(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then

                _taskSettings.Metadata.ImportFileModifiedBy = (Not columnValue = My.Resources.Default)
                Select Case columnValue
                    Case My.Resources.Default
                        _taskSettings.Metadata.FileModifiedByOptions = MetadataSystemUserUpdateOptions.UseDefault
                        _taskSettings.Metadata.FileModifiedBy = ""
                    Case Else
                        _taskSettings.Metadata.FileModifiedByOptions = MetadataSystemUserUpdateOptions.UseSpecifiedUser
                        _taskSettings.Metadata.FileModifiedBy = columnValue
                End Select
            Else

                _taskSettings.Metadata.ImportFolderModifiedBy = (Not columnValue = My.Resources.Default)
                Select Case columnValue
                    Case My.Resources.Default
                        _taskSettings.Metadata.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.UseDefault
                        _taskSettings.Metadata.FolderModifiedBy = ""
                    Case Else
                        _taskSettings.Metadata.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.UseSpecifiedUser
                        _taskSettings.Metadata.FolderModifiedBy = columnValue
                End Select
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.UpdateSystemModifiedByError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Default text keeps the default content type; any other text becomes the specified
    ''' content type name.
    ''' </summary>
    Private Sub UpdateContentType(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then

                If (columnValue = My.Resources.Default) Then
                    _taskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.UseDefault
                    _taskSettings.Metadata.FileContentType = ""
                Else

                    _taskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.UseSpecified
                    _taskSettings.Metadata.FileContentType = columnValue
                End If
            Else

                If (columnValue = My.Resources.Default) Then
                    _taskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.UseDefault
                    _taskSettings.Metadata.FolderContentType = ""
                Else

                    _taskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.UseSpecified
                    _taskSettings.Metadata.FolderContentType = columnValue
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.updateContentTypeError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the approval option text to the status enum. Text matching none of the six options
    ''' leaves the status at the default set by InitializeMetadataValues.
    ''' </summary>
    Private Sub UpdateContentApproval(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then

                Select Case columnValue
                    ' Default clears the comment only when no approver comment row has set it, so
                    ' the result does not depend on the order of the rows.
                    Case My.Resources.Default
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.UseDefault
                        If (_taskSettings.Metadata.FileApproverCommentsOption <> MetadataApproverCommentOptions.UseSpecified) Then
                            _taskSettings.Metadata.FileContentApprovalStatusComment = ""
                        End If
                    Case My.Resources.Approved
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.Approved
                    Case My.Resources.Rejected
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.Rejected
                    Case My.Resources.Pending
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.Pending
                    Case My.Resources.Draft
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.Draft
                    Case My.Resources.Scheduled
                        _taskSettings.Metadata.FileContentApprovalStatus = MetadataContentApprovalStatusOptions.Scheduled
                End Select

            Else

                Select Case columnValue
                    Case My.Resources.Default
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.UseDefault
                        If (_taskSettings.Metadata.FolderApproverCommentsOption <> MetadataApproverCommentOptions.UseSpecified) Then
                            _taskSettings.Metadata.FolderContentApprovalStatusComment = ""
                        End If
                    Case My.Resources.Approved
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Approved
                    Case My.Resources.Rejected
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Rejected
                    Case My.Resources.Pending
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Pending
                    Case My.Resources.Draft
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Draft
                    Case My.Resources.Scheduled
                        _taskSettings.Metadata.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Scheduled
                End Select
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.updatecontentapproval, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Any approver comment row, even one with empty text, marks the comment as specified.
    ''' </summary>
    Private Sub UpdateApproverComments(ByVal columnValue As String, ByVal isItem As Boolean)
        Try
            If (isItem = True) Then
                ' The comment goes into the same ...Comment setting that a Default approval row
                ' clears when no comment was specified.
                _taskSettings.Metadata.FileApproverCommentsOption = MetadataApproverCommentOptions.UseSpecified
                _taskSettings.Metadata.FileContentApprovalStatusComment = columnValue
            Else
                _taskSettings.Metadata.FolderApproverCommentsOption = MetadataApproverCommentOptions.UseSpecified
                _taskSettings.Metadata.FolderContentApprovalStatusComment = columnValue
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.UpdateApproverCommentsError, ex.Message)
        End Try
    End Sub

#Region "Display Selected Count"

    ''' <summary>
    ''' Same caption rule as Load, but counted from the grid, so it reflects rows added or removed
    ''' since the last save.
    ''' </summary>
    Private Sub DiplayItemPropertiesCount()
        Dim FileProcessItemsCount As Integer = 0
        FileProcessItemsCount = FileMetadataView.Rows.Count
        If FileProcessItemsCount > 0 Then
            If FileProcessItemsCount > 1 Then
                ItemMetadataTab.Text = My.Resources.Items & FileProcessItemsCount & My.Resources.Space_Item_Items
            Else
                ItemMetadataTab.Text = My.Resources.Items & FileProcessItemsCount & My.Resources.Space_Item_Items
            End If
        Else
            ItemMetadataTab.Text = My.Resources.ItemMetadata_Item
        End If
    End Sub

    ''' <summary>
    ''' Folder counterpart, counted from the folder grid.
    ''' </summary>
    Private Sub DisplayFolderPropertiesCount()
        Dim FolderProcessItemsCount As Integer = 0
        FolderProcessItemsCount = FolderMetadataView.Rows.Count
        If FolderProcessItemsCount > 0 Then
            If FolderProcessItemsCount > 1 Then
                FolderMetadataTab.Text = My.Resources.Folders & FolderProcessItemsCount & My.Resources.Space_Item_Items
            Else
                FolderMetadataTab.Text = My.Resources.Folders & FolderProcessItemsCount & My.Resources.Space_Item_Items
            End If
        Else
            FolderMetadataTab.Text = My.Resources.FolderMetadata_Item
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The LoadingData branch of the ProcessStart handler reconnects and replaces the list that
    ''' LoadFields reads; the inputs are then cleared, since they may hold values of a field that no
    ''' longer applies.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        processStatusUpdater.StartProcess(Me, My.Resources.LoadingData, Nothing)
        LoadFields()
        ClearAllValues()

    End Sub

    ''' <summary>
    ''' Setting the two text boxes' text also clears their Tags through their TextChanged handlers,
    ''' so no stale picker value is left behind.
    ''' </summary>
    Private Sub ClearAllValues()
        MetadataOptionsComboBox.Text = ""
        FieldValueComboBox.Text = ""
        ValueTextBox.Text = ""
        SpecifyValueTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Runs the work named by StartProcess: LoadingData reconnects to the site and
    ''' LoadingMetadataOptions loads the dialog. The marquee is turned off in Finally, so it stops
    ''' after a failure too.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        processStatusUpdater.MarqueeStyle = True

        Try
            Select Case e.ProcessName
                Case My.Resources.LoadingData
                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.LoadingFieldsstatus)
                    ' The web and list are disposed before reconnecting. The parent web's URL is
                    ' read from the list first; with no list, _webURL keeps its previous value.
                    If _destinationWeb IsNot Nothing Then
                        DirectCast(_destinationWeb, IDisposable).Dispose()
                        _destinationWeb = Nothing
                    End If
                    If _destinationList IsNot Nothing Then
                        _webURL = _destinationList.ParentWeb.ServerRelativeUrl

                        DirectCast(_destinationList, IDisposable).Dispose()
                        _destinationList = Nothing
                    End If

                    Dim top As String = String.Empty
                    ' A fresh request manager is built from the stored credentials and the
                    ' destination site's authentication, provider and API settings. An empty
                    ' string is passed as top.
                    _requestManager = New RequestManager(_credentials, RequestParityProvider.GetRequestParity, _taskSettings.DestinationSite.Authentication, _taskSettings.DestinationSite.Provider)


                    ' The temporary folder is created when missing, before the request manager is
                    ' told to use it.
                    If (Not System.IO.Directory.Exists(TempFolderPath)) Then
                        System.IO.Directory.CreateDirectory(TempFolderPath)
                    End If
                    _requestManager.TempFolder = TempFolderPath
                    _requestManager.UseCsom = _taskSettings.DestinationSite.UseCsomApi
                    _destinationWeb = _requestManager.GetConnectedWeb(_webURL, top, Nothing)

                    ' With no task name, the web URL itself is resolved; otherwise the task's
                    ' target library URL is resolved.
                    If (String.IsNullOrEmpty(_taskSettings.TaskName)) Then
                        _remoteObject = _destinationWeb.GetRemoteObject(_webURL, _objectType)
                    Else
                        _remoteObject = _destinationWeb.GetRemoteObject(_taskSettings.DestinationSite.TargetLibraryUrl, _objectType)
                    End If

                    ' Only a list result becomes the destination. Any other type leaves
                    ' _destinationList as Nothing, which gives an empty field chooser.
                    If (_objectType = RemoteObjectType.List) Then
                        _destinationList = DirectCast(_remoteObject, DocKitList)
                    End If

                    ' Family15 servers skip the services check, and the task context flag keeps
                    ' its earlier value.
                    If (Not _destinationWeb.ServerInfo.Family = SPVersionFamily.Family15) Then

                        _hasDocKITServices = SPFeatureVerifier.VerifyDockitServicesExistence(_destinationWeb.RootWebAsAnonymous, _requestManager, _destinationWeb.ServerInfo)
                        DirectCast(_navigator, ITaskContext).HasDocKITServices = _hasDocKITServices
                    End If

                Case My.Resources.LoadingMetadataOptions

                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.LoadingMetadataOptionsStatus)

                    ' Load runs here, inside the status updater's process, when the dialog is
                    ' first shown.
                    Load()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.OptionMetadata, My.Resources.ErrorLoadingMetadataOptions, ex.Message)
        Finally

            processStatusUpdater.MarqueeStyle = False

        End Try
    End Sub

#Region "ValueTextBox_TextChanged"
    ''' <summary>
    ''' Any text change, typed or set in code, drops the Tag. Code that fills both must set Text
    ''' first and Tag second.
    ''' </summary>
    Private Sub ValueTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueTextBox.TextChanged
        ValueTextBox.Tag = String.Empty
    End Sub
#End Region

    Private Sub SpecifyValueTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifyValueTextBox.TextChanged
        ' As with ValueTextBox, a text change drops the names a picker left in Tag.
        SpecifyValueTextBox.Tag = String.Empty
    End Sub

End Class
End Namespace
