' Edits a single column mapping on a wizard column page. Each mapping pairs a destination column
' with a source type (destination default, metadata file column, specific value or source
' SharePoint column), a source value and an alternate value. LoadCOlumns reads the page's current
' item through AppHost.IFormState. CollectDestination then lists the source types that destination
' allows, and selecting a type runs CbosourceType_SelectedIndexChanged to show the matching input
' control. SetValueButton validates the input, copies it into the shared fields
' SharepointcolumnValue, metadatacolumnValue and SourceColumnType, and hands them to
' columnPage.ModifyListView. It also persists favorite columns through ColumnStoreManager, which
' the Load handler must fetch before any column list is built.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports WizardViews
Imports System.Data
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Management
Imports Pelvera.XPlica
Imports ExportWizard

Namespace ActivityLogExport
Partial Public Class MappingEditorForm

#Region "VarDec"
    Dim dictMetadataSource As List(Of String) = New List(Of String)()
    Dim mappingSettings As Pelvera.XPlica.MappingSettings
    Dim bEdit As Boolean
    Dim tableData As DataSet = New DataSet()
    ''' <summary>
    ''' Column store fetched in the Load handler. Its ColumnManager holds the favorite lists
    ''' MetadataColumns and SourceSharePointColumns that fill both combos, so every method that
    ''' fills a combo needs it set first.
    ''' </summary>
    Private propcolumnstoremanager As ColumnStoreManager
    Const sharepointDefaultColumns = "Destination Default"
    Const metadataColumns = "Metadata File"
    Const specificValue = "Specific Value"
    Const OthersharepointColumns = "From source SharePoint"
    ''' <summary>
    ''' Source value of the mapping being edited: a column name, a metadata file column, free text
    ''' or date text. It is loaded from IFormState.Source and overwritten by AddValue before saving.
    ''' </summary>
    Private SharepointcolumnValue As String = String.Empty
    ''' <summary>
    ''' Destination name as AddValue derives it, with DestinationMarker removed and surrounding
    ''' spaces trimmed.
    ''' </summary>
    Private destination As String = String.Empty
    ''' <summary>
    ''' Source type name of the saved mapping. The type handlers compare it with the selected type
    ''' so that a saved value is restored only into the control of the same type.
    ''' </summary>
    Private metadatacolumnValue As String = String.Empty
    ''' <summary>
    ''' Alternate value of the mapping. It holds either the DestinationDefaultType name as a
    ''' sentinel meaning "use the destination default", or the text typed in DefaultTextBox.
    ''' </summary>
    Private SourceColumnType As String = String.Empty
    Private booluseSpecificValue As Boolean
    ''' <summary>
    ''' Set by the two radio handlers. AddValue reads it to choose between the sentinel and
    ''' DefaultTextBox text for SourceColumnType.
    ''' </summary>
    Private booluseSharepointDefault As Boolean
    Private isUserAddColumn As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
    Private listmetadatasource As New ListView()
    Dim bfromPrevNext As Boolean
    Dim sourceValue As String = String.Empty
    ''' <summary>
    ''' Optional table whose pending changes are accepted after a save or rejected on cancel. Both
    ''' uses check for Nothing first, and the navigation and type handlers reset it to Nothing.
    ''' </summary>
    Dim mappingTable As DataTable
    Private SelectedDestination As String
    Private isEditMode As Boolean
    ''' <summary>
    ''' Starts from the constructor's bEdit flag and is refreshed from IFormState.ISCustomField on
    ''' every navigation. When True, LoadCOlumns starts with the alternate-value panel disabled.
    ''' </summary>
    Private isCustomField As Boolean = False
#End Region

#Region "Constructor"
    ''' <summary>
    ''' New constructor to update metadata
    ''' </summary>
    Public Sub New(ByVal columnPage As AppHost.IColumnPage, ByVal SelectedDestination As String, ByVal bEdit As Boolean)
        InitializeComponent()
        ' Stores the page before any load runs, because LoadCOlumns, navigation and saving all go
        ' through columnPage.
        Me.columnPage = columnPage
        Me.SelectedDestination = SelectedDestination
        Me.isCustomField = bEdit
    End Sub

#End Region

#Region "NextButtonClick"
    ''' <summary>
    ''' Moves the page to its next item, reloads every control from that item, and then reapplies
    ''' the custom-field rule to the alternate-value panel.
    ''' </summary>
    Private Sub Nextbuttonclick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' The page is advanced first, so the IFormState values read afterwards belong to the new
        ' item.
        columnPage.DoNext()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Read before LoadCOlumns, because LoadCOlumns uses this flag to decide whether
        ' DefaultPanel starts disabled.
        isCustomField = CType(columnPage, AppHost.IFormState).ISCustomField
        LoadCOlumns()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        mappingTable = Nothing
        ' Runs after LoadCOlumns has disabled the panel for custom fields. It re-enables the panel
        ' only when the item's source type equals SourceSharePointType, compared without regard to
        ' case.
        If (isCustomField) Then
            DefaultPanel.Enabled = String.Equals(CType(columnPage, AppHost.IFormState).SourceType, Strings2.SourceSharePointType(), StringComparison.InvariantCultureIgnoreCase)
        End If
    End Sub

#End Region

#Region "PrevButtonClick"
    ''' <summary>
    ''' Mirror of Nextbuttonclick for the previous item: step back, reload, and reapply the
    ''' custom-field rule for DefaultPanel.
    ''' </summary>
    Private Sub Previousbuttonclick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
        columnPage.DoPrevious()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        isCustomField = CType(columnPage, AppHost.IFormState).ISCustomField
        LoadCOlumns()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        mappingTable = Nothing
        If (isCustomField) Then
            DefaultPanel.Enabled = String.Equals(CType(columnPage, AppHost.IFormState).SourceType, Strings2.SourceSharePointType(), StringComparison.InvariantCultureIgnoreCase)
        End If
    End Sub
#End Region

#Region "LoadColumns"

    ''' <summary>
    ''' this method loads column in combobox and also shows values one by on when user clicks on next and previous buttons
    ''' </summary>
    Private Sub LoadCOlumns()
        ' Rebuilds the metadata combo from the favorites. Empty names are skipped and repeated
        ' names are added once, so a list such as "A", "", "A", "B" yields the items A and B.
        Me.MetadataSourceCombo.Items.Clear()
        Me.DefaultPanel.Enabled = True
        For Each columnName As String In propcolumnstoremanager.ColumnManager.MetadataColumns
            If Not String.IsNullOrEmpty(columnName) And Not Me.MetadataSourceCombo.Items.Contains(columnName) Then
                Me.MetadataSourceCombo.Items.Add(columnName)
            End If
        Next
        ' Same rebuild for the source SharePoint combo, using the SourceSharePointColumns
        ' favorites.
        Me.SourceCombo.Items.Clear()
        For Each sourceColumnName As String In propcolumnstoremanager.ColumnManager.SourceSharePointColumns
            If Not String.IsNullOrEmpty(sourceColumnName) And Not Me.SourceCombo.Items.Contains(sourceColumnName) Then
                Me.SourceCombo.Items.Add(sourceColumnName)
            End If
        Next
        DefaultTextBox.Text = ""
        ' Custom fields begin with the alternate-value panel disabled. Later steps
        ' (CollectDestination and the type handler) can change Enabled again, so the final state
        ' depends on the destination and the source type.
        If (isCustomField) Then
            DefaultPanel.Enabled = False
        Else
            DefaultPanel.Enabled = True
        End If
        ' Everything below requires a page. Without one, the combos are filled but no mapping is
        ' shown and the navigation buttons are left unchanged.
        If Not columnPage Is Nothing Then
            ' Copies the page's current mapping into the shared fields before the source type is
            ' selected. The SelectedIndexChanged handler reads these fields when it restores saved
            ' values.
            SharepointcolumnValue = CType(columnPage, AppHost.IFormState).Source
            SourceColumnType = CType(columnPage, AppHost.IFormState).AlternateValue
            metadatacolumnValue = CType(columnPage, AppHost.IFormState).SourceType
            Me.DestinationTextBox.Text = CType(columnPage, AppHost.IFormState).Destination
            ' Replaces the source-type items with those allowed for this destination. Every branch
            ' of CollectDestination adds at least two items, so indexes 0 and 1 below exist.
            CollectDestination(CType(columnPage, AppHost.IFormState).Destination, CType(columnPage, AppHost.IFormState).ISFile)
            Me.SourceTypeCombo.SelectedIndex = 0
            ' FindStringExact finds the saved type's position. Setting SelectedIndex raises
            ' SelectedIndexChanged, which configures the controls for that type.
            If Me.SourceTypeCombo.Items.Contains(CType(columnPage, AppHost.IFormState).SourceType) Then
                Me.SourceTypeCombo.SelectedIndex = Me.SourceTypeCombo.FindStringExact(CType(columnPage, AppHost.IFormState).SourceType)
            Else
                ' When the saved type is not offered, the index moves to 1 and back to 0, which
                ' raises SelectedIndexChanged again so the handler runs with the first item
                ' selected.
                Me.SourceTypeCombo.SelectedIndex = 1
                Me.SourceTypeCombo.SelectedIndex = 0
            End If
            ' Must run after the type selection, because the handler calls ClearControls, which
            ' checks the default radio. Setting the radio here restores the saved alternate value
            ' instead of that reset.
            If String.Equals(SourceColumnType, Strings2.DestinationDefaultType(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.UseSharePointDefaultRadio.Checked = True
            Else
                Me.UseSpecificValueRadio.Checked = True
                DefaultTextBox.Text = SourceColumnType
            End If
            ' Puts the saved source value into the control of the saved type and brings that
            ' control to the front of the shared area.
            If CType(columnPage, AppHost.IFormState).SourceType = Strings2.SourceSharePointType() Then
                SourceCombo.Text = SharepointcolumnValue
                Me.SourceCombo.BringToFront()
            ElseIf CType(columnPage, AppHost.IFormState).SourceType = Strings2.MetadataFileType() Then
                MetadataSourceCombo.Text = SharepointcolumnValue
                Me.MetadataSourceCombo.BringToFront()
            ElseIf CType(columnPage, AppHost.IFormState).SourceType = Strings2.SpecificValueType() Then
                Me.SourceTextBox.Text = SharepointcolumnValue
                Me.SourceTextBox.BringToFront()
            End If
            ' The macro builder button is shown only for the SourceSharePointType case. Other
            ' cases hide it until the type handler recomputes its visibility.
            If CType(columnPage, AppHost.IFormState).SourceType = Strings2.SourceSharePointType() Then
                Me.MacroBuilderButton.Visible = True
            Else
                Me.MacroBuilderButton.Visible = False
            End If
            ' Button states come from the page, so the first item disables Previous and the last
            ' item disables Next.
            NextButton.Enabled = columnPage.CanMoveNext()
            PreviousButton.Enabled = columnPage.CanMovePrevious()
        End If
    End Sub

#End Region

#Region "SourceTypeComboClick"
    ''' <summary>
    ''' It will run when the source type combobox's selected index is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CbosourceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceTypeCombo.SelectedIndexChanged
        ' Rebuilds the source input area for the selected type. All failures are logged, and
        ' mappingTable is always cleared in Finally.
        Try
            ' Collect the current destination column
            Dim sourcetypecolumn As String
            ' When no item is selected, SelectedItem is Nothing and ToString throws. The Catch
            ' below logs that case.
            sourcetypecolumn = SourceTypeCombo.SelectedItem.ToString()

            ' Every destination comparison in this handler uses the name with DestinationMarker
            ' removed, compared without regard to case.
            Dim destinationName As String = Me.DestinationTextBox.Text.Replace(Strings2.DestinationMarker(), "")

            ' Resets the input controls and checks the default radio before the branch below
            ' configures them.
            ClearControls()
            Select Case sourcetypecolumn
                ' The metadata case shows only the metadata combo, and ComboBoxMetadataSource
                ' restores the saved value when the saved type was also MetadataFileType.
                Case Strings2.MetadataFileType()
                    ' Runs when the user selects the metadata file and shows its combo box
                    ComboBoxMetadataSource()
                    SourceCombo.Visible = False
                    MetadataSourceCombo.Visible = True
                    SourceTextBox.Visible = False
                    SpecifyDateTimePicker.Visible = False
                    MacroBuilderButton.Visible = False
                Case Strings2.SpecificValueType()
                    'Runs when the user selects a specific value and shows the matching control
                    SourceTextBox.ReadOnly = False
                    MetadataSourceCombo.Visible = False
                    MacroBuilderButton.Visible = False
                    ' For the content type destination, a specific value is chosen from five fixed
                    ' options in SourceCombo instead of typed text.
                    If (String.Equals(destinationName, Strings2.ContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase)) Then

                        SourceCombo.Visible = True
                        SourceTextBox.Visible = False
                        SourceCombo.Items.Clear()

                        SourceCombo.Items.AddRange(New String() {Strings2.ContentTypeOption1(), Strings2.ContentTypeOption2(), Strings2.ContentTypeOption3(), Strings2.ContentTypeOption4(), Strings2.ContentTypeOption5()})
                        SourceCombo.Enabled = True

                        ' FindString matches the start of an item without regard to case, so a
                        ' saved value that begins an option selects that option. With no match,
                        ' the first option is selected.
                        If (SourceCombo.FindString(SharepointcolumnValue) <> -1) Then
                            SourceCombo.SelectedIndex = SourceCombo.FindString(SharepointcolumnValue)
                        Else
                            SourceCombo.SelectedIndex = 0
                        End If
                    ElseIf String.Equals(destinationName, Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        SourceCombo.Visible = False
                        If String.Equals(metadatacolumnValue, Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase) Then
                            SourceTextBox.Text = SharepointcolumnValue
                        Else
                            SourceTextBox.Text = Strings2.FileNameDefault()
                        End If

                    ElseIf String.Equals(destinationName, Strings2.ParentFolderColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        SourceCombo.Visible = False
                        If String.Equals(metadatacolumnValue, Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase) Then
                            SourceTextBox.Text = SharepointcolumnValue
                        Else
                            SourceTextBox.Text = Strings2.ParentFolderDefault()
                        End If
                    ElseIf String.Equals(destinationName, Strings2.CreatedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Then

                        SourceCombo.Visible = False
                        SourceTextBox.Visible = False
                        SpecifyDateTimePicker.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                        If String.Equals(metadatacolumnValue, Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase) Then
                            ' CDate parses the saved text with the current culture. Text that is
                            ' not a date throws, and the Catch below logs it.
                            SpecifyDateTimePicker.Value = CDate(SharepointcolumnValue)
                        End If
                    Else
                        ' Any other destination gets free text. LoadSourceTextBox shows either the
                        ' saved value or a gray placeholder.
                        LoadSourceTextBox()
                        SourceCombo.Visible = False
                    End If
                ' The source SharePoint case rebuilds SourceCombo from the favorites, restores the
                ' saved value, and then makes sure the well-known column that matches the
                ' destination is present and selected.
                Case Strings2.SourceSharePointType()
                    'Runs when the user selects a source SharePoint column and fills the combo box
                    SourceCombo.Items.Clear()

                    For Each ColumnName As String In propcolumnstoremanager.ColumnManager.SourceSharePointColumns
                        If Not String.IsNullOrEmpty(ColumnName) And Not Me.SourceCombo.Items.Contains(ColumnName) Then
                            SourceCombo.Items.Add(ColumnName)
                        End If
                    Next
                    SourceCombo.Enabled = True
                    SourceCombo.Text = ""
                    MacroBuilderButton.Visible = True
                    MetadataSourceCombo.Visible = False
                    SourceCombo.Visible = True
                    MetadataFavoriteCheck.Visible = True
                    ' Restores the saved text only if the saved type was SourceSharePointType. The
                    ' SelectedIndex assignment below still replaces that selection.
                    ComboBoxMetadataSource()

                    ' Receives the index to select. Items.Add returns the new item's index. For
                    ' example, with three items present, adding CreatedByColumn returns 3. When no
                    ' destination branch matches, the value stays 0 and the first item is
                    ' selected.
                    Dim LocCBoffSet As Integer
                    If (String.Equals(destinationName, Strings2.DocumentLocationDestination(), StringComparison.InvariantCultureIgnoreCase)) Then
                        If Not SourceCombo.Items.Contains(Strings2.DocumentLocationColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.DocumentLocationColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.DocumentLocationColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.CreatedByDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.CreatedByColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.CreatedByColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.CreatedByColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.ModifiedByDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.ModifiedByColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.ModifiedByColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.ModifiedByColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.CheckedOutByDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.CheckedOutByColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.CheckedOutByColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.CheckedOutByColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.OwnerDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.OwnerColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.OwnerColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.OwnerColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.EmailDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.EmailColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.EmailColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.EmailColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.FolderDestination(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.ParentFolderColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.ParentFolderColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.ParentFolderColumn())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.DateColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.DateColumn()) Then
                            LocCBoffSet = SourceCombo.Items.Add(Strings2.DateColumn())
                        Else
                            LocCBoffSet = SourceCombo.FindStringExact(Strings2.DateColumn())
                        End If
                    End If
                    ' Guards the assignment, because setting SelectedIndex to 0 on an empty combo
                    ' throws.
                    If (SourceCombo.Items.Count > 0) Then
                        SourceCombo.SelectedIndex = LocCBoffSet
                    End If
                    DefaultPanel.Enabled = True
                ' The destination default case shows a disabled SourceCombo holding a single label
                ' item chosen by destination kind. The item is appended to whatever the combo
                ' already lists if it is absent there.
                Case Strings2.DestinationDefaultType()
                    'Runs when the user selects the destination default and shows the default item

                    DefaultPanel.Enabled = False
                    Dim defaultOffset As Integer
                    If (String.Equals(destinationName, Strings2.CreatedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedDateColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                        If Not SourceCombo.Items.Contains(Strings2.DefaultDateItem()) Then
                            defaultOffset = SourceCombo.Items.Add(Strings2.DefaultDateItem())
                        Else
                            defaultOffset = SourceCombo.FindStringExact(Strings2.DefaultDateItem())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.CreatedByColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedByColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.DefaultUserItem()) Then
                            defaultOffset = SourceCombo.Items.Add(Strings2.DefaultUserItem())
                        Else
                            defaultOffset = SourceCombo.FindStringExact(Strings2.DefaultUserItem())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.EmailColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.DefaultEmailItem()) Then
                            defaultOffset = SourceCombo.Items.Add(Strings2.DefaultEmailItem())
                        Else
                            defaultOffset = SourceCombo.FindStringExact(Strings2.DefaultEmailItem())
                        End If
                    ElseIf String.Equals(destinationName, Strings2.ContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not SourceCombo.Items.Contains(Strings2.DefaultContentTypeItem()) Then
                            defaultOffset = SourceCombo.Items.Add(Strings2.DefaultContentTypeItem())
                        Else
                            defaultOffset = SourceCombo.FindStringExact(Strings2.DefaultContentTypeItem())
                        End If
                    Else
                        If Not SourceCombo.Items.Contains(Strings2.DefaultValueItem()) Then
                            defaultOffset = SourceCombo.Items.Add(Strings2.DefaultValueItem())
                        Else
                            defaultOffset = SourceCombo.FindStringExact(Strings2.DefaultValueItem())
                        End If
                    End If
                    ' Always valid here, because each branch either just added the item or found
                    ' its index.
                    SourceCombo.SelectedIndex = defaultOffset
                    SourceCombo.Visible = True
                    MetadataSourceCombo.Visible = False
                    SourceCombo.Enabled = False

            End Select
            'Handle the date picker and text box layout according to the changed destination
            If (String.Equals(sourcetypecolumn, Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase)) Then
                DefaultPanel.Enabled = False
                SpecifyDateTimePicker.Visible = String.Equals(destinationName, Strings2.CreatedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedDateColumn(), StringComparison.InvariantCultureIgnoreCase)
                ' The macro button appears for a specific value only when the free text box is in
                ' use for the parent folder or file name destination.
                MacroBuilderButton.Visible = Not SpecifyDateTimePicker.Visible And Not SourceCombo.Visible And Not MetadataSourceCombo.Visible And _
                    (String.Equals(destinationName, Strings2.ParentFolderColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase))
            Else
                DefaultPanel.Enabled = String.Equals(sourcetypecolumn, Strings2.SourceSharePointType(), StringComparison.InvariantCultureIgnoreCase)
                SpecifyDateTimePicker.Visible = False
            End If

            ' Ensures the combo and the date picker are never both shown.
            SourceCombo.Visible = SourceCombo.Visible And Not SpecifyDateTimePicker.Visible
            SourceTextBox.Visible = Not SourceCombo.Visible And Not SpecifyDateTimePicker.Visible And Not MetadataSourceCombo.Visible
            ' The favorite checkbox is shown only while a column combo is visible, because
            ' AddValue stores favorites only from those combos.
            MetadataFavoriteCheck.Visible = MetadataSourceCombo.Visible Or SourceCombo.Visible
            MacroBuilderButton.Visible = If(sourcetypecolumn = Strings2.SourceSharePointType(), 1, If(SourceTextBox.Visible And (String.Equals(destinationName, Strings2.ParentFolderColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase)), 1, 0)) = 1
            ' Relabels the default radio to describe what the default means for this destination:
            ' a date, a user, an email, or the generic SharePoint default.
            If (String.Equals(destinationName, Strings2.CreatedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedDateColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                UseSharePointDefaultRadio.Text = Strings2.DefaultDateText()
            ElseIf (String.Equals(destinationName, Strings2.CreatedByColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, Strings2.ModifiedByColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                UseSharePointDefaultRadio.Text = Strings2.DefaultUserText()
            ElseIf (String.Equals(destinationName, Strings2.EmailColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                UseSharePointDefaultRadio.Text = Strings2.DefaultEmailText()
            ElseIf (String.Equals(destinationName, Strings2.DateColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                UseSharePointDefaultRadio.Text = Strings2.DefaultDateText()
            Else
                UseSharePointDefaultRadio.Text = Strings2.UseSharePointDefaultText()
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource(), Strings2.SourceTypeErrorMessage(), ex.Message)
        Finally
            ' Runs on success and on failure, so any table reference is dropped after every type
            ' change.
            mappingTable = Nothing
        End Try

    End Sub

#End Region

#Region "AlternateValueEnablingEvents"

    ''' <summary>
    ''' Specific-value radio: enables the alternate-value text box and tells AddValue to save that
    ''' text as the alternate value.
    ''' </summary>
    Private Sub EnableAlternateValue(ByVal sender As Object, ByVal e As EventArgs) Handles UseSpecificValueRadio.CheckedChanged
        If UseSpecificValueRadio.Checked Then
            DefaultTextBox.Enabled = True
            booluseSharepointDefault = False 'It means use Specify Value is selcted so copy value
        End If
    End Sub

    ''' <summary>
    ''' Default radio: disables the text box and tells AddValue to save the DestinationDefaultType
    ''' sentinel instead of the text.
    ''' </summary>
    Private Sub DisbaleAlternateValue(ByVal sender As Object, ByVal e As EventArgs) Handles UseSharePointDefaultRadio.CheckedChanged
        If UseSharePointDefaultRadio.Checked Then
            DefaultTextBox.Enabled = False
            booluseSharepointDefault = True 'It means use sharepoint default value is selected dont copy value
        End If
    End Sub
#End Region

#Region "SourceCombo_Get"
    Private Sub SourceCombo_Get(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceCombo.Enter
        ' Entering the combo clears the source text box when it still shows the placeholder,
        ' meaning its trimmed text starts with PlaceholderStart and ends with PlaceholderEnd.
        If SourceTextBox.Text.Trim.EndsWith(Strings2.PlaceholderEnd()) And SourceTextBox.Text.Trim.StartsWith(Strings2.PlaceholderStart()) Then
            SourceTextBox.Text = ""

            ' Restores normal text color, because LoadSourceTextBox draws the placeholder in gray.
            SourceTextBox.ForeColor = Color.Black

        End If
    End Sub

#End Region

#Region "txtSource_Get"
    Private Sub txtSource_Get(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceTextBox.Enter
        ' Same placeholder check as the combo Enter handler, applied when the user enters the text
        ' box itself, so typing starts in an empty black box.
        If SourceTextBox.Text.Trim.EndsWith(Strings2.PlaceholderEnd()) And SourceTextBox.Text.Trim.StartsWith(Strings2.PlaceholderStart()) Then
            SourceTextBox.Text = ""

            SourceTextBox.ForeColor = Color.Black

        End If
    End Sub

#End Region

#Region "Combo"

    ''' <summary>
    ''' Shows the combo box that matches the selected source type and restores its saved value
    ''' </summary>

    Private Sub ComboBoxMetadataSource()
        ' Chooses the visible control from the selected type. The saved value is copied in only
        ' when metadatacolumnValue names the same type, so switching types does not carry a value
        ' across. Errors are logged.
        Try

            If String.Equals(SourceTypeCombo.SelectedItem.ToString(), Strings2.MetadataFileType(), StringComparison.InvariantCultureIgnoreCase) Then

                SourceCombo.Visible = False
                SourceTextBox.Visible = False
                MetadataSourceCombo.Visible = True

                If String.Equals(metadatacolumnValue, Strings2.MetadataFileType(), StringComparison.InvariantCultureIgnoreCase) Then
                    MetadataSourceCombo.Text = SharepointcolumnValue
                End If

            Else
                If String.Equals(SourceTypeCombo.SelectedItem.ToString(), Strings2.SourceSharePointType(), StringComparison.InvariantCultureIgnoreCase) Then
                    SourceCombo.Visible = True
                    SourceTextBox.Visible = False
                    MetadataSourceCombo.Visible = False
                    If String.Equals(metadatacolumnValue, Strings2.SourceSharePointType(), StringComparison.InvariantCultureIgnoreCase) Then
                        SourceCombo.Text = SharepointcolumnValue
                    End If
                End If

            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ControlLogSource(), Strings2.NavigateErrorKey(), ex.Message)

        End Try
    End Sub



#End Region


#Region "Textbox"
    Private Sub LoadSourceTextBox()
        Try
            ' Shows the saved value in black when the saved type was SpecificValueType and the
            ' value is not empty. Otherwise it shows the gray placeholder that the Enter handlers
            ' and ValidateForm recognize.
            If String.Equals(metadatacolumnValue, Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase) And
                Not String.IsNullOrEmpty(SharepointcolumnValue) Then
                SourceTextBox.Text = SharepointcolumnValue
                SourceTextBox.ForeColor = Color.Black
            Else
                SourceTextBox.Text = Strings2.DefaultValuePlaceholder()
                SourceTextBox.ForeColor = Color.Gray
            End If

            SourceTextBox.ReadOnly = False

        Catch ex As Exception

            Logging.LogManager.GetLogger().WriteToLog(Strings2.ControlLogSource(), Strings2.TextBoxErrorMessage(), ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region


#Region "Validation"
    ''' <summary>
    '''  validation to check text is empty or not
    ''' and if has empty value it wil show appropriate message box for the user and focus back the column
    ''' </summary>

    Private Function ValidateForm() As Boolean
        Try
            ' Validating for the source value

            If SourceTextBox.Visible And (String.IsNullOrEmpty(SourceTextBox.Text) Or SourceTextBox.Text.Trim.StartsWith(Strings2.PlaceholderStart()) And SourceTextBox.Text.Trim.EndsWith(Strings2.PlaceholderEnd())) Then
                MessageBox.Show(Strings2.EnterValueMessage(), Strings2.FormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SourceTextBox.Focus()
                Return False

            End If
            ' Checks the destination next. Checks stop at the first failure, and the focus moves
            ' to the offending control.
            If String.IsNullOrEmpty(DestinationTextBox.Text) Then
                MessageBox.Show(Strings2.ColumnNameRequiredMessage(), Strings2.FormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                DestinationTextBox.Focus()
                Return False
            End If

            'Validating for the metadata column
            If MetadataSourceCombo.Visible And String.IsNullOrEmpty(MetadataSourceCombo.Text.Trim) Then
                MessageBox.Show(Strings2.FileSelectionMessage(), Strings2.FormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MetadataSourceCombo.Focus()
                Return False
            End If


            'Validating for the source column
            If SourceCombo.Visible And String.IsNullOrEmpty(SourceCombo.Text.Trim) Then
                MessageBox.Show(Strings2.ColumnNameRequiredMessage(), Strings2.FormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SourceCombo.Focus()
                Return False
            End If

            'Validating the Textbox from UseSpecificValue is Empty or not
            If DefaultPanel.Enabled = True AndAlso UseSpecificValueRadio.Checked = True Then
                If String.IsNullOrEmpty(DefaultTextBox.Text) Then
                    MessageBox.Show(Strings2.SpecificValueRequiredMessage(), Strings2.FormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    DefaultTextBox.Focus()
                    Return False
                End If

            End If
            Return True
        Catch ex As Exception
            ' After an exception the function ends without a Return, so it yields False, the
            ' Boolean default, and the save is skipped.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource(), Strings2.ValidationErrorMessage(), ex.Message)

        End Try
    End Function
#End Region

#Region "FormLoad"

    Private Sub MetadataDefaultSettingsForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Must come before LoadCOlumns, which reads both favorite lists through this manager.
            ' If this throws, the error is logged and nothing is loaded.
            propcolumnstoremanager = Pelvera.XPlica.ColumnStoreManager.GetProperColumnManager()

            Me.MetadataSourceCombo.Items.Clear()
            LoadCOlumns()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource(), Strings2.GetLogSource(), ex.Message)

        Finally
            ' Showing the destination during the load raises TextChanged, which may disable
            ' SetValueButton. The status label then explains why.
            If SetValueButton.Enabled = False Then
                StatusLabel.Visible = True
            End If
        End Try
    End Sub


#End Region

#Region "AddColumnToComboBox"

    ''' <summary>
    ''' Saves the mapping: validate, copy the inputs into the shared fields, push them to the page,
    ''' record any favorite, persist the store, and rebuild both combos from the updated lists.
    ''' </summary>
    Private Sub AddValue(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetValueButton.Click
        Try
            If ValidateForm() Then
                ' Removes the marker and trims, so " Created" with a marker and spaces compares
                ' equal to the plain destination name.
                destination = Me.DestinationTextBox.Text.Replace(Strings2.DestinationMarker(), "").Trim()
                metadatacolumnValue = Me.SourceTypeCombo.SelectedItem.ToString()

                ' For a specific value, the source depends on the destination: the content type
                ' option from SourceCombo, the picker's date text for created or modified, or the
                ' free text otherwise.
                If (String.Equals(Me.SourceTypeCombo.SelectedItem.ToString(), Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase)) Then
                    If (String.Equals(destination, Strings2.ContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                        SharepointcolumnValue = SourceCombo.SelectedItem.ToString()
                    ElseIf (String.Equals(destination, Strings2.CreatedDateColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destination, Strings2.ModifiedDateColumn(), StringComparison.InvariantCultureIgnoreCase)) Then
                        If (String.Equals(Me.SourceTypeCombo.SelectedItem.ToString(), Strings2.SpecificValueType(), StringComparison.InvariantCultureIgnoreCase)) Then
                            SharepointcolumnValue = SpecifyDateTimePicker.Value.ToString()
                        Else
                            SharepointcolumnValue = SourceTextBox.Text
                        End If
                    Else
                        SharepointcolumnValue = SourceTextBox.Text
                    End If
                ElseIf (String.Equals(Me.SourceTypeCombo.SelectedItem.ToString(), Strings2.MetadataFileType(), StringComparison.InvariantCultureIgnoreCase)) Then

                    ' Both remaining types read the text of the combo they use, so a column typed
                    ' by hand is saved even if it is not in the list.
                    SharepointcolumnValue = MetadataSourceCombo.Text
                Else

                    SharepointcolumnValue = SourceCombo.Text
                End If
                ' The alternate value becomes either the DestinationDefaultType sentinel or the
                ' user's text, depending on which radio last fired.
                If (booluseSharepointDefault) Then
                    SourceColumnType = Strings2.DestinationDefaultType()
                Else
                    SourceColumnType = DefaultTextBox.Text
                End If

                '------------------------------to save value into mappingsetting class--------------------------------

                saveMApping()

                '-----------------------------------------------------------------------------------------------------

                If ((Me.metadatacolumnValue = Strings2.MetadataFileType() AndAlso MetadataSourceCombo.Visible = True) And MetadataFavoriteCheck.Checked = True And Not propcolumnstoremanager.ColumnManager.MetadataColumns.Contains(SharepointcolumnValue)) Then
                    propcolumnstoremanager.ColumnManager.MetadataColumns.Add(SharepointcolumnValue)
                ElseIf ((Me.metadatacolumnValue = Strings2.SourceSharePointType() AndAlso SourceCombo.Visible = True) And MetadataFavoriteCheck.Checked = True And Not propcolumnstoremanager.ColumnManager.SourceSharePointColumns.Contains(SharepointcolumnValue)) Then
                    propcolumnstoremanager.ColumnManager.SourceSharePointColumns.Add(SharepointcolumnValue)

                End If

                ' Persists the store whether or not a favorite was added in this call.
                propcolumnstoremanager.Save()


                ' Rebuilds both combos from the stored lists, skipping empty and repeated names,
                ' so a new favorite appears right away.
                MetadataSourceCombo.Items.Clear()
                For Each MetadataColumns1 As String In propcolumnstoremanager.ColumnManager.MetadataColumns
                    If Not String.IsNullOrEmpty(MetadataColumns1) And Not Me.MetadataSourceCombo.Items.Contains(MetadataColumns1) Then
                        Me.MetadataSourceCombo.Items.Add(MetadataColumns1)
                    End If
                Next
                SourceCombo.Items.Clear()
                For Each SourceSharePoint As String In propcolumnstoremanager.ColumnManager.SourceSharePointColumns
                    If Not String.IsNullOrEmpty(SourceSharePoint) And Not Me.SourceCombo.Items.Contains(SourceSharePoint) Then
                        Me.SourceCombo.Items.Add(SourceSharePoint)
                    End If
                Next


            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource(), Strings2.SaveErrorMessage(), ex.Message)
        Finally
            ' Runs even when validation fails: the favorite box is unchecked and any table changes
            ' are accepted.
            MetadataFavoriteCheck.Checked = False
            bEdit = False
            If (Not mappingTable Is Nothing) Then
                mappingTable.AcceptChanges()
            End If

        End Try
    End Sub
#End Region


#Region "Centre From"
    ''' <summary>
    ''' Centers the form on the primary screen. For a 1920x1080 screen and an 800x600 form, the
    ''' leftover space is 1120x480, giving the location (560, 240). CInt rounds a .5 result to the
    ''' even number.
    ''' </summary>
    Private Sub CentreForm()
        Dim thisScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Dim thisScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        Dim remWidth As Integer = thisScreenWidth - Me.Width
        Dim remHeight As Integer = thisScreenHeight - Me.Height

        Me.Location = New Drawing.Point(CInt(remWidth / 2), CInt(remHeight / 2))
    End Sub
#End Region


#Region "saveMapping"


    Private Sub saveMApping()
        ' Passes the destination text as shown, with any marker still present. The final True is
        ' passed to the page along with the new type, value and alternate value.
        columnPage.ModifyListView(DestinationTextBox.Text, metadatacolumnValue, SharepointcolumnValue, SourceColumnType, True)

    End Sub
#End Region

#Region "ClearDatas"
    ''' <summary>
    ''' Resets the inputs before a type change. Checking the default radio raises its CheckedChanged
    ''' when it was unchecked, which disables DefaultTextBox and sets booluseSharepointDefault.
    ''' </summary>
    Private Sub ClearControls()
        ' Setting index 0 on an empty combo would throw, hence the count check.
        If SourceCombo.Items.Count > 0 Then
            SourceCombo.SelectedIndex = 0
        End If
        SourceTextBox.Text = ""
        MetadataSourceCombo.Text = ""
        UseSharePointDefaultRadio.Checked = True
    End Sub
#End Region

#Region "Combo loading"
    ''' <summary>
    ''' Fills the source-type combo with the types this destination allows. When hasEnv is False,
    ''' the marker is removed before the name is compared.
    ''' </summary>
    Private Sub CollectDestination(ByVal destinationName As String, ByVal hasEnv As Boolean)
        Try
            If Not hasEnv Then
                destinationName = destinationName.Replace(Strings2.DestinationMarker(), "")
            End If
            Me.SourceTypeCombo.Items.Clear()
            ' The content type offers only the metadata and SharePoint types. The file name and
            ' document location omit the destination default. Every other destination gets all
            ' four types, with the destination default first, so index 0 selects it.
            If String.Equals(destinationName, Strings2.ContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.SourceTypeCombo.Items.AddRange(New String() {Strings2.MetadataFileType(), Strings2.SourceSharePointType()})
                DefaultPanel.Enabled = False
            ElseIf String.Equals(destinationName, Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.SourceTypeCombo.Items.AddRange(New String() {Strings2.MetadataFileType(), Strings2.SpecificValueType(), Strings2.SourceSharePointType()})
                DefaultPanel.Enabled = False
            ElseIf String.Equals(destinationName, Strings2.DocumentLocationColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.SourceTypeCombo.Items.AddRange(New String() {Strings2.MetadataFileType(), Strings2.SpecificValueType(), Strings2.SourceSharePointType()})
            Else
                Me.SourceTypeCombo.Items.AddRange(New String() {Strings2.DestinationDefaultType(), Strings2.MetadataFileType(), Strings2.SpecificValueType(), Strings2.SourceSharePointType()})
                DefaultPanel.Enabled = True
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource(), Strings2.LoadSourceTypesErrorMessage(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Form Closing"
    Private Sub EmptyHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region

#Region "CancelButtonClick"
    Private Sub Cancelclick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Cancel discards pending table changes before closing, which mirrors the AcceptChanges in
        ' AddValue.
        If (Not mappingTable Is Nothing) Then
            mappingTable.RejectChanges()
        End If


        Me.Close()

    End Sub

    Private Sub MetadataDefaultSettingsForm1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Restores the owner's cursor. The form must be shown with an owner, because Me.Owner is
        ' dereferenced here.
        Me.Owner.Cursor = Cursors.Default
    End Sub
#End Region

#Region "ShowMacroBuilderForm"
    'Opens the macro builder so the user can build the source value
    Private Sub ShowMacroBuilderForm()
        Dim macroSelectionForm As MacroBuilderForm = Nothing
        Dim ColumnvalueForFolder As Dictionary(Of String, String)
        ' The file name destination gets a folder-oriented builder with folder, form and file
        ' macro keys. Every other destination gets the value builder with only the file and form
        ' keys.
        If String.Equals(Me.DestinationTextBox.Text.Replace(Strings2.DestinationMarker(), ""), Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
            Try
                ColumnvalueForFolder = New Dictionary(Of String, String)
                ColumnvalueForFolder.Clear()
                ColumnvalueForFolder.Add(Strings2.FolderMacroKey(), Strings2.ContentTypeColumn())
                ColumnvalueForFolder.Add(Strings2.FormMacroKey(), Strings2.FormMacroValue())
                ColumnvalueForFolder.Add(Strings2.FileMacroKey(), Strings2.FileMacroValue())
                macroSelectionForm = New MacroBuilderForm(Strings2.FolderMacroTitle(), SourceTextBox.Text, ColumnvalueForFolder)
                macroSelectionForm.SelectfinalValue(True)
                macroSelectionForm.Text = Strings2.FolderMacroCaption()
                macroSelectionForm.ShowDefaultExpressionOnLoad(Strings2.MacroExpressionType(), Strings2.FolderMacroExpression())
                macroSelectionForm.SetParenthesis(MacroFieldParenthesis.RightSide)

                ' The text box changes only when the builder is closed with OK. In both branches
                ' the builder is disposed in Finally.
                If macroSelectionForm.ShowDialog() = DialogResult.OK Then
                    SourceTextBox.Text = macroSelectionForm.GetSelectedMacroValues()
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.MacroLogSource(), Strings2.MacroBuilderName(), ex.Message)
            Finally
                ColumnvalueForFolder = Nothing
                If Not macroSelectionForm Is Nothing Then
                    macroSelectionForm.Dispose()
                    macroSelectionForm = Nothing
                End If
            End Try

        Else
            Try
                ColumnvalueForFolder = New Dictionary(Of String, String)
                ColumnvalueForFolder.Add(Strings2.FileMacroKey(), Strings2.FileMacroValue())
                ColumnvalueForFolder.Add(Strings2.FormMacroKey(), Strings2.FormMacroValue())
                ' This branch passes trimmed text, unlike the file name branch.
                macroSelectionForm = New MacroBuilderForm(Strings2.ValueMacroTitle(), SourceTextBox.Text.Trim(), ColumnvalueForFolder)
                macroSelectionForm.SelectfinalValue(True)
                macroSelectionForm.Text = Strings2.ValueMacroCaption()
                macroSelectionForm.ShowDefaultExpressionOnLoad(Strings2.MacroExpressionType(), Strings2.ValueMacroExpression())
                macroSelectionForm.SetParenthesis(MacroFieldParenthesis.RightSide)

                If macroSelectionForm.ShowDialog() = DialogResult.OK Then
                    SourceTextBox.Text = macroSelectionForm.GetSelectedMacroValues()
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.FormName(), Strings2.MacroBuilderName(), ex.Message)
            Finally
                ColumnvalueForFolder = Nothing
                If Not macroSelectionForm Is Nothing Then
                    macroSelectionForm.Dispose()
                    macroSelectionForm = Nothing
                End If
            End Try
        End If

    End Sub
#End Region

#Region "DialogMacroBuilderButtonClick"
    'it wil open the macro form after form load and button click
    Private Sub MacroBuilderButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles MacroBuilderButton.Click
        ' The type is compared with SharePointColumnType. A match opens the column picker for
        ' SourceCombo, and any other type opens the macro builder.
        If (String.Equals(SourceTypeCombo.SelectedItem.ToString(), Strings2.SharePointColumnType(), StringComparison.InvariantCultureIgnoreCase)) Then

            ShowSharePointColumnList(SourceCombo)
        Else
            ShowMacroBuilderForm()
        End If

    End Sub

    Private Sub ShowSharePointColumnList(ByVal cboName As System.Windows.Forms.ComboBox)
        Dim colKeys As Dictionary(Of String, String) = Nothing
        Try
            Dim selectColumn As New LoginForm(False, String.Empty, String.Empty, True)
            ' The picker is modal to this form. Only an OK result with a non-Nothing
            ' CheckedLibraries dictionary changes the combo.
            If (selectColumn.ShowDialog(Me) = DialogResult.OK) Then
                colKeys = selectColumn.CheckedLibraries
                If ((Not colKeys Is Nothing)) Then
                    For Each iKey As String In colKeys.Keys

                        ' Each checked key is added once and then selected, so the key enumerated
                        ' last ends up selected.
                        If Not cboName.Items.Contains(iKey) Then
                            cboName.Items.Add(iKey)
                        End If
                        cboName.SelectedIndex = cboName.Items.IndexOf(iKey)
                    Next

                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ColumnListLogSource(), Strings2.ColumnListErrorMessage(), ex.Message)
        End Try
    End Sub

#End Region

#Region "TextChange"
    Private Sub CboDestination_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationTextBox.TextChanged
        ' The raw text is compared, marker included. File and folder names can be set only when
        ' the page reports content approval as enabled, and any other destination is always
        ' settable.
        If String.Equals(DestinationTextBox.Text, Strings2.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
            SetValueButton.Enabled = columnPage.IsFileContentApprovalEnabled()
        ElseIf String.Equals(DestinationTextBox.Text, Strings2.FolderNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
            SetValueButton.Enabled = columnPage.IsFolderContentApprovalEnabled()
        Else
            SetValueButton.Enabled = True
        End If
        If SetValueButton.Enabled = False Then
            Me.HelpToolTip.Show(Strings2.ApprovalPendingMessage(), Me, SetValueButton.Location, 3000)
            Me.HelpToolTip.Show(Strings2.ApprovalPendingMessage(), Me, SetValueButton.Location, 3000)
        End If

        ' The status label is shown exactly while SetValueButton is disabled.
        StatusLabel.Visible = Not SetValueButton.Enabled
    End Sub
#End Region
#Region "DropDownClose"
    Private Sub DropdownClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MetadataSourceCombo.KeyDown
        ' Any key press closes the metadata drop-down, so typed text goes into the combo's edit
        ' area instead of the open list.
        MetadataSourceCombo.DroppedDown = False
    End Sub
#End Region


End Class
End Namespace
