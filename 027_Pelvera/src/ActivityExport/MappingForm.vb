' Edits one column mapping in a wizard-style flow: the user sees a destination column, picks a
' source type and a source value, and picks a fallback value, and the result goes back to the host
' through ModifyListView. Load fetches the shared column settings and then calls SetInitialValues,
' so columnSettings must be assigned before that call. SetInitialValues reads the stored mapping
' from the host, builds the source-type list with FilterSources, and selects a type. That
' selection raises CbosourceType_SelectedIndexChanged, which shows and fills the matching input
' controls. The fields sourceType, sourceValue and alternateValue carry the stored mapping into
' the helper methods, and SetValueButton_Click overwrites them when it saves the mapping to the
' host and the settings store.
Imports System.ComponentModel
Imports System.Globalization
Imports TaskWizard
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace ActivityExport
Partial Public Class MappingForm
    Private columnNames As List(Of String) = New List(Of String)
    Private mappingSettings As MappingSettings
    ''' <summary>
    ''' Cleared in the Finally of SetValueButton_Click after every attempt to set a value, whether
    ''' or not it succeeds.
    ''' </summary>
    Private valueChanged As Boolean
    Private mappingData As DataSet = New DataSet
    Private Const SourceSharePointDefault As String = "SharePoint Default"
    Private Const SourceMetadataFile As String = "Metadata File"
    Private Const SourceFileProperties As String = "File Properties"
    Private Const SourceFileSystem As String = "File System"
    Private Const SourceCustomProperty As String = "Custom Property"
    Private Const SourceSpecificValue As String = "Specific Value"
    Private Const SourceUseFunction As String = "Use Function"
    Private Const SourceAsInDestination As String = "Use as in destination"

    ''' <summary>
    ''' Source value of the mapping being edited. SetInitialValues loads it from the host, the
    ''' helper methods use it to reselect or refill the earlier choice, and SetValueButton_Click
    ''' overwrites it from whichever control is visible.
    ''' </summary>
    Private sourceValue As String = String.Empty
    Private destinationName As String = String.Empty
    ''' <summary>
    ''' Source type stored for the mapping, not the type the combo shows now. The helpers restore
    ''' sourceValue only when this matches the type they handle, so switching to another type shows
    ''' that type's placeholder or first option instead of a value stored for a different kind of
    ''' source.
    ''' </summary>
    Private sourceType As String = String.Empty
    ''' <summary>
    ''' Fallback value. It holds UiText.SourceTypeSharePointDefault when the SharePoint default
    ''' option is chosen, and otherwise holds the text of txtDefault.
    ''' </summary>
    Private alternateValue As String = String.Empty
    Private isLoaded As Boolean
    ''' <summary>
    ''' Mirrors the two fallback option buttons. Their CheckedChanged handlers set it, and
    ''' SetValueButton_Click reads it to choose alternateValue.
    ''' </summary>
    Private useSharePointDefault As Boolean ' select the default
    Private columnIndexes As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Shared settings instance assigned in Load. SetInitialValues and SetValueButton_Click
    ''' enumerate its metadata columns, so it must be set before either one runs.
    ''' </summary>
    Private columnSettings As ColumnManagerSettings
    Private columnListView As ListView = New ListView
    Private hasChanges As Boolean
    Private selectedColumn As String = String.Empty
    ''' <summary>
    ''' Cleared after navigation and after every source-type change. SetValueButton_Click calls
    ''' AcceptChanges on it only while it is set.
    ''' </summary>
    Private mappingTable As DataTable
    Private currentColumn As String
    Private isModified As Boolean
#Region "Set Initial values"
    ''' <summary>
    ''' Stores the host only. No controls are filled until Load runs SetInitialValues.
    ''' </summary>
    Public Sub New(source As AppEnvironmentHost.IMappingHost)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mappingHost = source

    End Sub
#End Region
    ''' <summary>
    ''' The host moves first so that SetInitialValues reads the next mapping's values. The wait
    ''' cursor covers the rebuild of the source lists.
    ''' </summary>
    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click

        ' move to the next screen
        mappingHost.DoNext()
        Cursor.Current = Cursors.WaitCursor
        SetInitialValues()
        Cursor.Current = Cursors.Default
        mappingTable = Nothing

    End Sub

    ''' <summary>
    ''' Mirrors cmdNext_Click: the host steps back, then the form reloads the controls from the
    ''' host's current mapping.
    ''' </summary>
    Private Sub cmdPrevious_Click(sender As Object, e As EventArgs) Handles cmdPrevious.Click

        ' move backwards
        mappingHost.DoPrevious()
        Cursor.Current = Cursors.WaitCursor
        SetInitialValues()
        Cursor.Current = Cursors.Default
        mappingTable = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the whole form from the host's current mapping. It refills the favorite metadata
    ''' columns, restores the stored source, destination and fallback, rebuilds and selects the
    ''' source type, sets the fallback panel, and updates the navigation buttons.
    ''' </summary>
    Private Sub SetInitialValues()
        CboMetadataSource.Items.Clear()
        For Each column As String In columnSettings.ColumnManager.MetadataColumns
            ' Empty names are skipped and names already present are not added again, so each
            ' favorite appears once even if the settings list holds duplicates.
            If Not String.IsNullOrEmpty(column) And Not CboMetadataSource.Items.Contains(column) Then
                CboMetadataSource.Items.Add(column)
            End If
        Next
        ' With no host, only the favorites list is filled and every other control keeps its
        ' current state.
        If Not mappingHost Is Nothing Then
            ' Set the initial value of the comboboxes
            sourceValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).Source
            alternateValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).AlternateValue
            sourceType = CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType
            alternateValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).AlternateValue
            ' Setting the destination text raises txtDestination_TextChanged, which enables or
            ' disables SetValueButton according to the host's content approval settings for that
            ' destination.
            txtDestination.Text = CType(mappingHost, AppEnvironmentHost.IFormComponents).Destination

            ' populate the next boxes's values
            FilterSources(CType(mappingHost, AppEnvironmentHost.IFormComponents).Destination, CType(mappingHost, AppEnvironmentHost.IFormComponents).ISFile)

            ' FilterSources has just refilled CbosourceType for this destination, and the stored
            ' type is reselected only if it is still offered. Changing SelectedIndex raises
            ' CbosourceType_SelectedIndexChanged, which builds the input controls from sourceType
            ' and sourceValue, so those fields must already be assigned here.
            If CbosourceType.Items.Contains(CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType) Then
                ' set the source of the selected SourceType.
                CbosourceType.SelectedIndex = CbosourceType.FindStringExact(CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType)
            Else
                ' Set some default value for the SourceType
                If CbosourceType.Items.Count > 1 Then CbosourceType.SelectedIndex = 1
                If CbosourceType.Items.Count > 0 Then CbosourceType.SelectedIndex = 0
            End If
            ' The fallback panel is disabled for the approval status and formatted content columns
            ' and for a Specific Value or SharePoint Default source. Otherwise an alternate value equal to the
            ' SharePoint Default marker checks that option. Any other value, including an empty
            ' one, goes to "use value" with its text.
            If Not String.Equals(CType(mappingHost, AppEnvironmentHost.IFormComponents).Destination, UiText.DestinationApprovalStatus, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(CType(mappingHost, AppEnvironmentHost.IFormComponents).Destination, UiText.DestinationFormattedContent, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(Convert.ToString(CbosourceType.SelectedItem), UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(Convert.ToString(CbosourceType.SelectedItem), UiText.SourceTypeSharePointDefault, StringComparison.InvariantCultureIgnoreCase) Then
                pnlDefault.Enabled = True
                If String.Equals(alternateValue, UiText.SourceTypeSharePointDefault, StringComparison.InvariantCultureIgnoreCase) Then
                    optuseSharepointDefault.Checked = True
                Else
                    ' Checking this option raises optUsethisValue_CheckedChanged, which enables
                    ' txtDefault and clears useSharePointDefault before the stored text is put in.
                    optUsethisValue.Checked = True
                    txtDefault.Text = alternateValue
                End If
            Else
                pnlDefault.Enabled = False
            End If
            ' The navigation buttons reflect the host's position after each reload, so the first
            ' and last mappings disable Previous and Next.
            cmdNext.Enabled = mappingHost.CanMoveNext()
            cmdPrevious.Enabled = mappingHost.CanMovePrevious()

        End If

    End Sub
#Region "Function Builder Button"
    ''' <summary>
    ''' Opens FormulaDialog with the current source text and destination. On OK it stores the
    ''' formula with every leading '=' removed, so "=SUM(A)" becomes "SUM(A)" and "==X" becomes "X".
    ''' The Using block disposes the dialog on every path. Without a destination it shows a message
    ''' and opens nothing.
    ''' </summary>
    Private Sub FunctionButton_Click(sender As Object, e As EventArgs) Handles FunctionButton.Click
        Try
            If Not String.IsNullOrEmpty(txtDestination.Text) Then
                Using frmfunctionBilder As FormulaDialog = New FormulaDialog(txtSource.Text, txtDestination.Text)
                    If frmfunctionBilder.ShowDialog(Me) = DialogResult.OK Then
                        txtSource.Text = frmfunctionBilder.Formula.TrimStart("="c)
                    End If
                End Using
            Else
                MessageBox.Show(UiText.DestinationMissingMessage, UiText.FunctionBuilderCaption)
            End If
        Catch ex As Exception
            ' Failures are written to the error log only, and txtSource keeps its previous text.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.FunctionBuilderLogTitle, ex.Message)

        End Try

    End Sub
#End Region
#Region "Select the Source type "
    ''' <summary>
    ''' Rebuilds the source input area for the chosen source type and the destination with
    ''' UiText.DestinationSuffix removed. Each case fills and shows one of CboSource,
    ''' CboMetadataSource, txtSource or the date picker. The steps after the Select then decide the
    ''' fallback panel, the function and macro buttons, the final visibility of each input, and the
    ''' caption of the SharePoint default option.
    ''' </summary>
    Private Sub CbosourceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbosourceType.SelectedIndexChanged
        ' set the values available for the source type;
        Try
            Dim destionationMapping As String
            Dim varSourceMapping As String
            ' If nothing is selected, SelectedItem is Nothing and ToString throws a
            ' NullReferenceException. The Catch logs it and no control is changed.
            varSourceMapping = CbosourceType.SelectedItem.ToString()
            destionationMapping = txtDestination.Text.Replace(UiText.DestinationSuffix, "")
            ' set the source in the combobox for the selected source
            SetDefaultValues()
            Select Case varSourceMapping
                ' FileSystem fills CboSource with the fixed file system properties and reselects
                ' the stored one.
                Case UiText.SourceTypeFileSystem
                    SetFilesystemValues()
                    CboSource.Visible = True
                    CboMetadataSource.Visible = False
                    SpecifyDateTimePicker.Visible = False
                ' Metadata file shows the favorites combo, and SetFilesystemValues puts the stored
                ' column name back into it when the stored type matches.
                Case UiText.SourceTypeMetadataFile
                    SetFilesystemValues()
                    CboSource.Visible = False
                    CboMetadataSource.Visible = True
                    txtSource.Visible = False
                    SpecifyDateTimePicker.Visible = False
                ' A specific value's input depends on the destination. Yes/No uses a fixed choice
                ' list, date destinations use the picker, and every other destination uses free
                ' text.
                Case UiText.SourceTypeSpecificValue
                    txtSource.ReadOnly = False
                    CboMetadataSource.Visible = False
                    FunctionButton.Visible = False
                    If String.Equals(destionationMapping, UiText.DestinationYesNo, StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = True
                        txtSource.Visible = False
                        CboSource.Items.Clear()
                        CboSource.Items.AddRange(New String() {UiText.YesNoChoice1, UiText.YesNoChoice2, UiText.YesNoChoice3, UiText.YesNoChoice4, UiText.YesNoChoice5})
                        ' FindString matches items that start with the given text, without regard
                        ' to case, so a stored value selects the first choice it prefixes. With no
                        ' match the first choice is selected.
                        If CboSource.FindString(sourceValue) <> -1 Then
                            CboSource.SelectedIndex = CboSource.FindString(sourceValue)
                        Else
                            CboSource.SelectedIndex = 0
                        End If
                    ElseIf String.Equals(destionationMapping, UiText.DestinationFileApproval, StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = False
                        If String.Equals(sourceType, UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then
                            txtSource.Text = sourceValue
                        Else
                            txtSource.Text = UiText.FileApprovalDefaultText
                        End If
                    ElseIf String.Equals(destionationMapping, UiText.DestinationNotes, StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = False
                        If String.Equals(sourceType, UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then
                            txtSource.Text = sourceValue
                        Else
                            txtSource.Text = UiText.NotesDefaultText
                        End If
                    ElseIf String.Equals(destionationMapping, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = False
                        txtSource.Visible = False
                        SpecifyDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                        If String.Equals(sourceType, UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then
                            ' CDate parses with the current culture. A stored value it cannot
                            ' parse raises an exception that the Catch logs, and the visibility
                            ' steps after the Select are then skipped.
                            SpecifyDateTimePicker.Value = CDate(sourceValue)
                        End If
                    Else
                        ' Other destinations take free text, shown either as the stored value or
                        ' as a gray placeholder.
                        SetdefaultDestiatnionMapping()
                        CboSource.Visible = False
                    End If
                ' Custom property names are typed into txtSource, which SetCustomPropertyValue
                ' fills with the stored name or a placeholder.
                Case UiText.SourceTypeCustomProperty
                    SetCustomPropertyValue()
                    CboSource.Visible = False
                    CboMetadataSource.Visible = False
                    txtSource.Visible = True
                ' Function text is read-only and can only be changed through FunctionButton and
                ' FormulaDialog.
                Case UiText.SourceTypeUseFunction
                    SetFunctionValue()
                    txtSource.Visible = True
                    CboSource.Visible = False
                    CboMetadataSource.Visible = False
                    FunctionButton.Visible = True
                Case UiText.SourceTypeFileProperties
                    ' The marker is searched in the full destination text, before the suffix is
                    ' removed. When it is present, the date list is cut to two options instead of
                    ' five and the text list to two instead of four.
                    Dim isDestinationSingleLine As Boolean = (txtDestination.Text.Contains(UiText.SingleLineMarker))

                    If String.Equals(destionationMapping, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDateTime2, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDateTime3, StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Items.Clear()
                        If isDestinationSingleLine Then
                            CboSource.Items.AddRange(New String() {UiText.DateOption1, UiText.DateOption2})
                        Else
                            CboSource.Items.AddRange(New String() {UiText.DateOption1, UiText.DateOption2, UiText.DateOption3, UiText.DateOption4, UiText.DateOption5})
                        End If
                    ElseIf String.Equals(destionationMapping, UiText.DestinationSingleLine, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationMultiLine, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationTextField3, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationTextField4, StringComparison.InvariantCultureIgnoreCase) Then
                        'if it is text     
                        CboSource.Items.Clear()
                        If isDestinationSingleLine Then
                            CboSource.Items.AddRange(New String() {UiText.TextOption1, UiText.TextOption2})
                        Else
                            CboSource.Items.AddRange(New String() {UiText.TextOption1, UiText.TextOption2, UiText.TextOption3, UiText.TextOption4})
                        End If
                    Else
                        CboSource.Items.Clear()
                        CboSource.Items.AddRange(New String() {UiText.TextOption1, UiText.TextOption2, UiText.DateOption1, UiText.DateOption2})
                    End If

                    CboSource.Visible = True
                    CboMetadataSource.Visible = False
                    ' Items.Contains needs an exact, case-sensitive match of the stored value. Any
                    ' other value falls back to the first option.
                    If CboSource.Items.Contains(sourceValue) Then
                        CboSource.SelectedIndex = CboSource.FindStringExact(sourceValue)
                    Else
                        CboSource.SelectedIndex = 0
                    End If
                ' SharePoint default offers one fixed entry that names the default for the
                ' destination kind, so index 0 is always valid here.
                Case UiText.SourceTypeSharePointDefault
                    CboSource.Items.Clear()

                    If (String.Equals(destionationMapping, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or (String.Equals(destionationMapping, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase))) Then
                        CboSource.Items.Add(UiText.DateDefaultText)
                    ElseIf (String.Equals(destionationMapping, UiText.DestinationSingleLine, StringComparison.InvariantCultureIgnoreCase) Or (String.Equals(destionationMapping, UiText.DestinationMultiLine, StringComparison.InvariantCultureIgnoreCase))) Then
                        CboSource.Items.Add(UiText.TextDefaultText)
                    ElseIf (String.Equals(destionationMapping, UiText.DestinationNumber, StringComparison.InvariantCultureIgnoreCase)) Then
                        CboSource.Items.Add(UiText.NumberDefaultText)
                    ElseIf (String.Equals(destionationMapping, UiText.DestinationYesNo, StringComparison.InvariantCultureIgnoreCase)) Then
                        CboSource.Items.Add(UiText.YesNoDefaultText)
                    Else
                        CboSource.Items.Add(UiText.GeneralDefaultText)
                    End If
                    CboSource.Visible = True
                    CboMetadataSource.Visible = False
                    CboSource.SelectedIndex = 0
                ' Use as in destination offers one general entry, so index 0 is always valid here.
                Case UiText.SourceTypeAsInDestination
                    CboSource.Items.Clear()
                    CboSource.Items.Add(UiText.GeneralDefaultText)
                    CboSource.Visible = True
                    CboMetadataSource.Visible = False

                    CboSource.SelectedIndex = 0
            End Select

            ' A specific value never takes a fallback, so the panel is disabled. The picker is
            ' shown only for the DateTime and Date destinations.
            If String.Equals(varSourceMapping, UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then

                pnlDefault.Enabled = False
                SpecifyDateTimePicker.Visible = String.Equals(destionationMapping, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase)
                ShowMacroBuilderButton.Visible = Not SpecifyDateTimePicker.Visible And Not CboSource.Visible And Not CboMetadataSource.Visible And (String.Equals(destionationMapping, UiText.DestinationNotes, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationFileApproval, StringComparison.InvariantCultureIgnoreCase))
            Else
                ' Approval status and formatted content never take a fallback. For other
                ' destinations the panel is disabled only when the source itself is the SharePoint
                ' default.
                If (String.Equals(destionationMapping, UiText.DestinationApprovalStatus, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationFormattedContent, StringComparison.InvariantCultureIgnoreCase)) Then
                    pnlDefault.Enabled = False
                Else

                    pnlDefault.Enabled = Not String.Equals(varSourceMapping, UiText.SourceTypeSharePointDefault, StringComparison.InvariantCultureIgnoreCase)
                End If

                SpecifyDateTimePicker.Visible = False
                FunctionButton.Visible = String.Equals(varSourceMapping, UiText.SourceTypeUseFunction, StringComparison.InvariantCultureIgnoreCase)

            End If
            ' The picker takes precedence over CboSource. txtSource is shown only when none of the
            ' picker, CboSource or CboMetadataSource is visible, so free text is the input of last
            ' resort.
            CboSource.Visible = CboSource.Visible And Not SpecifyDateTimePicker.Visible
            txtSource.Visible = Not CboSource.Visible And Not SpecifyDateTimePicker.Visible And Not CboMetadataSource.Visible
            ' The "add to favorites" checkbox appears only with the metadata combo, because only
            ' metadata column names are saved as favorites.
            metadatafavorite.Visible = CboMetadataSource.Visible
            ' This assignment replaces the one made in the Specific Value branch. The macro button
            ' is shown only for visible free text for Notes or File Approval, and never in
            ' function mode.
            ShowMacroBuilderButton.Visible = txtSource.Visible And Not FunctionButton.Visible And (String.Equals(destionationMapping, UiText.DestinationNotes, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationFileApproval, StringComparison.InvariantCultureIgnoreCase))

            ' The caption names the default that applies to the destination kind. For a Date
            ' destination it is DefaultValueFormat filled with the prefix and the date default
            ' text, and unknown kinds get the generic caption.
            If String.Equals(destionationMapping, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase) Then
                optuseSharepointDefault.Text = String.Format(UiText.DefaultValueFormat, UiText.DefaultValuePrefix, UiText.DateDefaultText)
            ElseIf String.Equals(destionationMapping, UiText.DestinationSingleLine, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destionationMapping, UiText.DestinationMultiLine, StringComparison.InvariantCultureIgnoreCase) Then
                optuseSharepointDefault.Text = String.Format(UiText.DefaultValueFormat, UiText.DefaultValuePrefix, UiText.TextDefaultText)
            ElseIf String.Equals(destionationMapping, UiText.DestinationNumber, StringComparison.InvariantCultureIgnoreCase) Then
                optuseSharepointDefault.Text = String.Format(UiText.DefaultValueFormat, UiText.DefaultValuePrefix, UiText.NumberDefaultText)
            ElseIf String.Equals(destionationMapping, UiText.DestinationYesNo, StringComparison.InvariantCultureIgnoreCase) Then
                optuseSharepointDefault.Text = String.Format(UiText.DefaultValueFormat, UiText.DefaultValuePrefix, UiText.YesNoDefaultText)
            Else
                optuseSharepointDefault.Text = UiText.UseSharePointDefaultText
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.SourceTypeLogTitle, ex.Message)

        Finally
            ' Runs on every exit, including a logged failure.
            mappingTable = Nothing
        End Try

    End Sub
#End Region
#Region "Select Use Default"
    ''' <summary>
    ''' Acts only on the option becoming checked. Unchecking this option also raises the event, and
    ''' the handler of the newly checked option does the work.
    ''' </summary>
    Private Sub optuseSharepointDefault_CheckedChanged(sender As Object, e As EventArgs) Handles optuseSharepointDefault.CheckedChanged
        If optuseSharepointDefault.Checked Then
            txtDefault.Enabled = False
            useSharePointDefault = True
        End If
    End Sub
#End Region
#Region "Select Use this Value"

    ''' <summary>
    ''' Same pattern as the SharePoint default option: txtDefault is editable only while this option
    ''' is checked.
    ''' </summary>
    Private Sub optUsethisValue_CheckedChanged(sender As Object, e As EventArgs) Handles optUsethisValue.CheckedChanged
        If optUsethisValue.Checked Then
            txtDefault.Enabled = True
            useSharePointDefault = False
        End If
    End Sub
#End Region
#Region "Specified Default SharePoint Value sets blank "
    ''' <summary>
    ''' Text that starts with PlaceholderStart and ends with PlaceholderEnd is treated as a
    ''' placeholder and cleared on focus, in black, so the user types into an empty box. This also
    ''' clears a typed value that happens to have that shape.
    ''' </summary>
    Private Sub txtSource_Enter(sender As Object, e As EventArgs) Handles txtSource.Enter
        If txtSource.Text.Trim().EndsWith(UiText.PlaceholderEnd) And txtSource.Text.Trim().StartsWith(UiText.PlaceholderStart) Then
            txtSource.Text = String.Empty
            txtSource.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    ''' <summary>
    ''' Focusing the combo clears a placeholder left in txtSource, using the same start and end test
    ''' as txtSource_Enter.
    ''' </summary>
    Private Sub CboSource_Enter(sender As Object, e As EventArgs) Handles CboSource.Enter
        If txtSource.Text.Trim().EndsWith(UiText.PlaceholderEnd) And txtSource.Text.Trim().StartsWith(UiText.PlaceholderStart) Then
            txtSource.Text = String.Empty
            txtSource.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
#End Region
#Region "Combobox and set the value and sheckpoint value Populated "
    ''' <summary>
    ''' Acts only when the selected type is File System or Metadata File, and does nothing for other
    ''' types. File System rebuilds the 31 fixed property items and reselects the stored value after
    ''' trimming it. Metadata File shows the favorites combo.
    ''' </summary>
    Private Sub SetFilesystemValues()
        Try
            If String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeFileSystem, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeMetadataFile, StringComparison.InvariantCultureIgnoreCase) Then
                ' set the items for the combobox which already exists only if the sources is a file system
                ' Create items for combobox

                If String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeFileSystem, StringComparison.InvariantCultureIgnoreCase) Then

                    CboSource.Visible = True
                    txtSource.Visible = False
                    CboMetadataSource.Visible = False

                    CboSource.Items.Clear()
                    CboSource.Items.AddRange(New String() {UiText.FileSystemProperty1, UiText.FileSystemProperty2, UiText.FileSystemProperty3, UiText.FileSystemProperty4, UiText.FileSystemProperty5, UiText.FileSystemProperty6, UiText.FileSystemProperty7, UiText.FileSystemProperty8, UiText.FileSystemProperty9, UiText.FileSystemProperty10, UiText.FileSystemProperty11, UiText.FileSystemProperty12, UiText.FileSystemProperty13, UiText.FileSystemProperty14, UiText.FileSystemProperty15, UiText.FileSystemProperty16, UiText.FileSystemProperty17, UiText.FileSystemProperty18, UiText.FileSystemProperty19, UiText.FileSystemProperty20, UiText.FileSystemProperty21, UiText.FileSystemProperty22, UiText.FileSystemProperty23, UiText.FileSystemProperty24, UiText.FileSystemProperty25, UiText.FileSystemProperty26, UiText.FileSystemProperty27, UiText.FileSystemProperty28, UiText.FileSystemProperty29, UiText.FileSystemProperty30, UiText.FileSystemProperty31})
                    ' Items.Contains and IndexOf compare the trimmed stored value exactly. A miss
                    ' selects the first property.
                    If CboSource.Items.Contains(sourceValue.Trim()) Then
                        CboSource.SelectedIndex = CboSource.Items.IndexOf(sourceValue.Trim())
                    Else
                        CboSource.SelectedIndex = 0
                    End If

                Else
                    CboSource.Visible = False
                    txtSource.Visible = False
                    CboMetadataSource.Visible = True

                    ' The stored column is put back as combo text only when the stored type was
                    ' Metadata File. This text may name a column that is not in the favorites
                    ' list.
                    If String.Equals(sourceType, UiText.SourceTypeMetadataFile, StringComparison.InvariantCultureIgnoreCase) Then
                        CboMetadataSource.Text = sourceValue
                    End If

                End If
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.FileSystemLogTitle, ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Restores a stored specific value only when the stored type matches and the value is
    ''' non-empty. Otherwise it shows a gray placeholder, which ValidateControls rejects and
    ''' txtSource_Enter clears.
    ''' </summary>
    Private Sub SetdefaultDestiatnionMapping()
        Try
            If String.Equals(sourceType, UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) And Not String.IsNullOrEmpty(sourceValue) Then
                txtSource.Text = sourceValue
                txtSource.ForeColor = System.Drawing.Color.Black
            Else
                txtSource.Text = UiText.SpecificValuePlaceholder
                txtSource.ForeColor = System.Drawing.Color.Gray
            End If
            txtSource.ReadOnly = False
        Catch ex As Exception
            Dim logWriter As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            ' This log call passes the message and the stack trace together as an object array,
            ' unlike the other handlers, which pass only the message.
            logWriter.WriteToLog(UiText.LogSourceMapping, UiText.DefaultMappingLogTitle, New Object() {ex.Message, ex.StackTrace})
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as SetdefaultDestiatnionMapping, but it restores the value only when the stored
    ''' type was Custom Property and uses the custom property placeholder.
    ''' </summary>
    Private Sub SetCustomPropertyValue()

        Try
            If String.Equals(sourceType, UiText.SourceTypeCustomProperty, StringComparison.InvariantCultureIgnoreCase) And Not String.IsNullOrEmpty(sourceValue) Then
                txtSource.Text = sourceValue
                txtSource.ForeColor = System.Drawing.Color.Black
            Else
                txtSource.Text = UiText.CustomPropertyPlaceholder
                txtSource.ForeColor = System.Drawing.Color.Gray
            End If

            txtSource.ReadOnly = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.CustomPropertyLogTitle, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' No placeholder is shown for functions. The text is either the stored function or empty, in
    ''' black and read-only. Empty text fails ValidateControls until a formula is built with
    ''' FunctionButton.
    ''' </summary>
    Private Sub SetFunctionValue()

        Try
            If String.Equals(sourceType, UiText.SourceTypeUseFunction, StringComparison.InvariantCultureIgnoreCase) Then
                txtSource.Text = sourceValue
            Else
                txtSource.Text = String.Empty
            End If
            txtSource.ForeColor = System.Drawing.Color.Black
            txtSource.ReadOnly = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.FunctionValueLogTitle, ex.Message)
        End Try
    End Sub
#End Region
#Region "Validation for sourcetype,My source must be specified. "
    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message and returns False.
    ''' Visible txtSource must be neither empty nor a placeholder, a destination must exist, and a
    ''' visible metadata combo must not be blank. If an exception is logged, the function ends
    ''' without a Return and yields False.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Try
            If txtSource.Visible Then
                If String.IsNullOrEmpty(txtSource.Text) Or (txtSource.Text.Trim().StartsWith(UiText.PlaceholderStart) And txtSource.Text.Trim().EndsWith(UiText.PlaceholderEnd)) Then
                    MessageBox.Show(UiText.SourceMissingMessage, UiText.SourceTypeSpecificValue, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If

            If String.IsNullOrEmpty(txtDestination.Text) Then
                MessageBox.Show(UiText.DestinationColumnMissingMessage, UiText.DestinationColumnCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If (CboMetadataSource.Visible) Then
                If String.IsNullOrEmpty(CboMetadataSource.Text.Trim()) Then
                    MessageBox.Show(UiText.MetadataColumnMissingMessage, UiText.MetadataColumnCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMapping, UiText.ValidationLogTitle, ex.Message)
        End Try
    End Function

#End Region
#Region "Dialog Loading - Set the screen position "
    ''' <summary>
    ''' Settings must be fetched before SetInitialValues, which reads their metadata columns.
    ''' CboMetadataSource is cleared first so the list starts empty before SetInitialValues refills
    ''' it.
    ''' </summary>
    Private Sub FieldSettingsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Try
            columnSettings = ColumnManagerSettings.GetSharedInstance()
            CboMetadataSource.Items.Clear()
            SetInitialValues()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSettings, UiText.DialogLoadLogTitle, ex.Message)
        Finally
            ' Runs even if loading failed. It shows the status note when
            ' txtDestination_TextChanged disabled SetValueButton for a destination whose content
            ' approval is off.
            If SetValueButton.Enabled = False Then
                statusLabel.Visible = True
            End If
        End Try
    End Sub
#Region "Dialog - Set the Value button click "
    ''' <summary>
    ''' Runs only after ValidateControls passes. It reads the source value from the control that
    ''' belongs to the selected type, chooses the fallback, sends the mapping to the host, and then
    ''' saves the favorite metadata columns and refills the combo from them.
    ''' </summary>
    Private Sub SetValueButton_Click(sender As Object, e As EventArgs) Handles SetValueButton.Click
        Try
            ' set the value for the specified source.
            ' Make sure if the source is specified
            If ValidateControls() Then
                ' The destination name has the suffix removed and is trimmed, so it compares equal
                ' to the plain UiText destination names.
                destinationName = txtDestination.Text.Replace(UiText.DestinationSuffix, "").Trim()

                ' Updating the stored type makes later type switches treat this choice as the
                ' saved one when the helpers decide whether to restore sourceValue.
                sourceType = CbosourceType.SelectedItem.ToString()
                ' Set the source
                If String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then
                    If String.Equals(destinationName, UiText.DestinationYesNo, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Yes/No specific values come from the choice combo, which the type
                        ' handler always gives a selection.
                        sourceValue = CboSource.SelectedItem.ToString()
                    ElseIf (String.Equals(destinationName, UiText.DestinationDateTime, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, UiText.DestinationDate, StringComparison.InvariantCultureIgnoreCase)) Then
                        'set the source in the case of date
                        If String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeSpecificValue, StringComparison.InvariantCultureIgnoreCase) Then
                            ' ToString formats the date with the current culture, the same culture
                            ' CDate uses when the type handler reads the value back.
                            sourceValue = SpecifyDateTimePicker.Value.ToString()
                        Else
                            sourceValue = txtSource.Text
                        End If
                    Else
                        sourceValue = txtSource.Text
                    End If


                ElseIf (String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeUseFunction, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeCustomProperty, StringComparison.InvariantCultureIgnoreCase)) Then
                    ' Function and custom property values are the raw text of txtSource.
                    sourceValue = txtSource.Text
                ElseIf String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeMetadataFile, StringComparison.InvariantCultureIgnoreCase) Then
                    ' The combo text is used, so a column name typed by hand is accepted even when
                    ' it is not a favorite.
                    sourceValue = CboMetadataSource.Text
                Else
                    sourceValue = CboSource.SelectedItem.ToString()

                End If

                ' The fallback is read even when pnlDefault is disabled, so it carries whichever
                ' option was last checked.
                If useSharePointDefault = True Then
                    alternateValue = UiText.SourceTypeSharePointDefault
                Else
                    alternateValue = txtDefault.Text
                End If

                ' The host receives the mapping before the favorites are saved, so a failure while
                ' saving settings does not undo the update to the list view.
                UpdateListView()

                ' A metadata column is added to favorites only when the combo is visible, the
                ' checkbox is ticked and the name is not already stored.
                If CboMetadataSource.Visible And metadatafavorite.Checked And Not columnSettings.ColumnManager.MetadataColumns.Contains(sourceValue) Then
                    columnSettings.ColumnManager.MetadataColumns.Add(sourceValue)
                End If

                ' Settings are saved on every successful Set Value. The combo is then rebuilt with
                ' the same empty and duplicate filtering that SetInitialValues uses.
                columnSettings.Save()
                CboMetadataSource.Items.Clear()

                For Each column As String In columnSettings.ColumnManager.MetadataColumns
                    If Not String.IsNullOrEmpty(column) And Not CboMetadataSource.Items.Contains(column) Then
                        CboMetadataSource.Items.Add(column)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSettings, UiText.SetValueLogTitle, ex.Message)
        Finally
            ' The favorite checkbox is cleared on every attempt, so each new column must be ticked
            ' again to be saved as a favorite.
            metadatafavorite.Checked = False
            valueChanged = False
            If mappingTable IsNot Nothing Then

                mappingTable.AcceptChanges()

            End If
            Try
                If String.Equals(CbosourceType.SelectedItem.ToString(), UiText.SourceTypeUseFunction, StringComparison.InvariantCultureIgnoreCase) Then
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSettings, UiText.SetValueLogTitle, ex.Message)
            End Try
        End Try
    End Sub
#End Region
#End Region
#Region "Window Position"
    ''' <summary>
    ''' Centers the form on the primary screen. A 1920x1080 screen and an 800x600 form give (560,
    ''' 240). CInt rounds halves to even, so a 1921-pixel width gives 1121 / 2 = 560.5, which
    ''' becomes 560.
    ''' </summary>
    Private Sub SetWindowPosition()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim remainingWidth As Integer = screenWidth - Me.Width
        Dim remainingHeight As Integer = screenHeight - Me.Height
        Location = New Point(CInt((remainingWidth) / 2), CInt((remainingHeight) / 2))
    End Sub
#End Region

    Private Sub UpdateListView()
        ' The full destination text is passed, suffix included, together with the current type,
        ' source and fallback fields.
        mappingHost.ModifyListView(txtDestination.Text, sourceType, sourceValue, alternateValue, True)
    End Sub

    ''' <summary>
    ''' Checking the SharePoint default option raises its handler, which disables txtDefault and
    ''' sets useSharePointDefault. A mapping therefore reverts to the SharePoint default fallback
    ''' each time its source type changes.
    ''' </summary>
    Private Sub SetDefaultValues()

        If CboSource.Items.Count > 0 Then
            CboSource.SelectedIndex = 0
        End If

        txtSource.Text = ""
        CboMetadataSource.Text = ""
        optuseSharepointDefault.Checked = True

    End Sub

    ''' <summary>
    ''' Builds the list of source types offered for a destination. File mappings usually get Custom
    ''' Property in addition. For non-file mappings the suffix is removed before matching, while for
    ''' files it stays, so a file destination that still carries the suffix matches no named case
    ''' and gets the Case Else list. Non-file mappings for DestinationOther or an unlisted
    ''' destination end with an empty list.
    ''' </summary>
    Private Sub FilterSources(ByVal destination As String, isFile As Boolean)
        Try

            If Not isFile Then destination = destination.Replace(UiText.DestinationSuffix, "")
            CbosourceType.Items.Clear()
            Select Case destination
                Case UiText.DestinationApprovalStatus
                    CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue, UiText.SourceTypeUseFunction})
                Case UiText.DestinationDateTime
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue})
                    End If
                Case UiText.DestinationDate
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue, UiText.SourceTypeAsInDestination})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue, UiText.SourceTypeAsInDestination})
                    End If
                Case UiText.DestinationSingleLine
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue})
                    End If
                Case UiText.DestinationMultiLine
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue, UiText.SourceTypeAsInDestination})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue, UiText.SourceTypeAsInDestination})
                    End If
                Case UiText.DestinationNumber
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeSpecificValue, UiText.SourceTypeUseFunction})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue, UiText.SourceTypeUseFunction})
                    End If
                Case UiText.DestinationYesNo
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeCustomProperty, UiText.SourceTypeSpecificValue})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue})
                    End If
                Case UiText.DestinationFileApproval
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue})
                    Else
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue})
                    End If
                Case UiText.DestinationOther
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeSharePointDefault, UiText.SourceTypeMetadataFile, UiText.SourceTypeSpecificValue, UiText.SourceTypeUseFunction})
                    End If
                Case Else
                    If isFile Then
                        CbosourceType.Items.AddRange(New String() {UiText.SourceTypeMetadataFile, UiText.SourceTypeFileSystem, UiText.SourceTypeCustomProperty, UiText.SourceTypeFileProperties, UiText.SourceTypeSpecificValue, UiText.SourceTypeUseFunction})
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSettings, UiText.FilterSourcesLogTitle, ex.Message)
        End Try

    End Sub

    Private Sub txtdestinationType_TextChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click

    End Sub

    Private Sub FieldSettingsDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Resets the owning form's cursor to the default when this form closes.
        Owner.Cursor = Cursors.Default
    End Sub
#Region "Macro Button for Specified Value"
    ''' <summary>
    ''' Opens MacroBuilderDialog for the free text source. File Approval destinations get four
    ''' tokens and the date template, and all other destinations get three tokens and the text
    ''' template. On OK, Result replaces txtSource, and an empty result is allowed. Each branch
    ''' disposes the dialog in its Finally, even after a logged failure.
    ''' </summary>
    Private Sub MacroBuilder()

        Dim frmMacroBuilder As MacroBuilderDialog = Nothing

        If [String].Equals(txtDestination.Text.Replace(UiText.DestinationSuffix, ""), UiText.DestinationFileApproval, StringComparison.InvariantCultureIgnoreCase) Then

            Dim selectDateTimeTokens As Dictionary(Of String, String)
            Try
                selectDateTimeTokens = New Dictionary(Of String, String)()
                selectDateTimeTokens.Clear()
                ' Dictionary.Add throws ArgumentException on a repeated key. The Catch then logs
                ' the error and no dialog is shown.
                selectDateTimeTokens.Add(UiText.MacroTokenKey1, UiText.DestinationYesNo)
                selectDateTimeTokens.Add(UiText.MacroTokenKey2, UiText.MacroTokenValue2)
                selectDateTimeTokens.Add(UiText.MacroTokenKey3, UiText.MacroTokenValue3)
                selectDateTimeTokens.Add(UiText.MacroTokenKey4, UiText.MacroTokenValue4)

                frmMacroBuilder = New MacroBuilderDialog(UiText.DateMacroTemplate, txtSource.Text, selectDateTimeTokens)


                ' Specify if the result can be empty
                frmMacroBuilder.CanResultBeEmpty = True
                frmMacroBuilder.Text = UiText.DateMacroTitle
                frmMacroBuilder.SetMacroHeaderTitle(UiText.MacroHeaderTitle, UiText.MacroHeaderDescription)
                ' Macro fields are written in square brackets in both branches.
                frmMacroBuilder.MacroBraceStyle = MacroFieldParenthesis.Squares


                If frmMacroBuilder.ShowDialog() = DialogResult.OK Then
                    'set the target and it's value
                    txtSource.Text = frmMacroBuilder.Result
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMacro, UiText.MacroBuilderButtonName, ex.Message)
            Finally
                selectDateTimeTokens = Nothing
                If frmMacroBuilder IsNot Nothing Then
                    DirectCast(frmMacroBuilder, Component).Dispose()
                    frmMacroBuilder = Nothing
                End If
            End Try


        Else
            Dim selectNumberTokens As Dictionary(Of String, String)
            Try

                selectNumberTokens = New Dictionary(Of String, String)()
                selectNumberTokens.Clear()
                selectNumberTokens.Add(UiText.MacroTokenKey2, UiText.MacroTokenValue2)
                selectNumberTokens.Add(UiText.MacroTokenKey3, UiText.MacroTokenValue3)
                selectNumberTokens.Add(UiText.MacroTokenKey5, UiText.MacroTokenValue4)
                frmMacroBuilder = New MacroBuilderDialog(UiText.TextMacroTemplate, txtSource.Text, selectNumberTokens)
                frmMacroBuilder.CanResultBeEmpty = True
                frmMacroBuilder.Text = UiText.DestinationNotes
                frmMacroBuilder.SetMacroHeaderTitle(UiText.MacroHeaderTitle, UiText.MacroHeaderDescription)
                frmMacroBuilder.MacroBraceStyle = MacroFieldParenthesis.Squares
                If frmMacroBuilder.ShowDialog() = DialogResult.OK Then
                    txtSource.Text = frmMacroBuilder.Result
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceMacro, UiText.MacroBuilderLogTitle, ex.Message)
            Finally
                selectNumberTokens = Nothing
                If frmMacroBuilder IsNot Nothing Then
                    DirectCast(frmMacroBuilder, Component).Dispose()
                    frmMacroBuilder = Nothing
                End If
            End Try

        End If

    End Sub

    Private Sub ShowMacroBuilderButton_Click(sender As Object, e As EventArgs) Handles ShowMacroBuilderButton.Click

        ' The button is visible only when the type handler allows macros: free text for Notes or
        ' File Approval, outside function mode.
        MacroBuilder()
    End Sub

#End Region

    Private Sub txtDestination_TextChanged(sender As Object, e As EventArgs) Handles txtDestination.TextChanged

        ' The raw text, suffix included, is compared with the approval destinations. Only file or
        ' folder approval depends on the host's content approval setting, and every other
        ' destination enables SetValueButton.
        If String.Equals(txtDestination.Text, UiText.DestinationFileApproval, StringComparison.InvariantCultureIgnoreCase) Then
            SetValueButton.Enabled = mappingHost.IsFileContentApprovalEnabled()
        ElseIf String.Equals(txtDestination.Text, UiText.DestinationFolderApproval, StringComparison.InvariantCultureIgnoreCase) Then
            SetValueButton.Enabled = mappingHost.IsFolderContentApprovalEnabled()
        Else
            SetValueButton.Enabled = True
        End If
        If SetValueButton.Enabled = False Then
            ' The note appears at the button's position for 3000 ms, which is 3 seconds, whenever
            ' setting a value is blocked.
            ToolTip1.Show(UiText.ContentApprovalNote, Me, SetValueButton.Location, 3000)
            ToolTip1.Show(UiText.ContentApprovalNote, Me, SetValueButton.Location, 3000)
        End If

        ' The status label stays visible for as long as the button is disabled, so the note
        ' outlasts the tooltip.
        statusLabel.Visible = (SetValueButton.Enabled = False)
    End Sub


End Class
End Namespace
