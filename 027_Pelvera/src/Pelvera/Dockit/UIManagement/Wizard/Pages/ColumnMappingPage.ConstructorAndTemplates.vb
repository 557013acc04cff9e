' Sets up a wizard page that maps source columns onto target columns and keeps named mapping
' templates, each stored as a folder on disk. The constructor fills the list of file-property
' captions and attaches shared handlers to the two content type combos. The template dropdown is
' re-synchronised with the template folders on every mouse click or key press. Choosing or
' restoring a template passes the selected entry to processStatusUpdater.StartProcess while
' _isTemplatSelection is held True. Saving runs IsColumnMappingValidate, the Save As dialog and
' ValidateControls, in that order, before writing. ColumnInfo holds one source-to-target mapping,
' and GroupingColumns is the item type whose Group decides whether a mapping combo counts as
' filled.
Imports System.Collections.ObjectModel
Imports System.IO

Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Dockit.Importing.Importers.SharePointImporting

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

''' <summary>
''' Represents a Control Page to carry out the Mapping for the Columns
''' of the source and the SharePoint Object.
''' </summary>
Partial Public Class ColumnMappingPage
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Declared WithEvents so that its events can be handled through Handles clauses; both template
    ''' selection and restore send their work through its StartProcess.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' In VB, field initializers run right after MyBase.New, so _FileProperties already exists as
    ''' an empty list when AddRange appends to it below.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        Me.m_TaskSettings = settings
        InitializeComponent()

        'File Properties
        _FileProperties.AddRange(New List(Of String)({CaptionResources.ColConvertedTitle, CaptionResources.ColTitle, CaptionResources.ColFileExtension, CaptionResources.ColDateCreated,
                                                      CaptionResources.ColDateLastModified, CaptionResources.ColDateLastAccessed, CaptionResources.ColAttributes,
                                                      CaptionResources.ColFileAttributes, CaptionResources.ColCreationTime, CaptionResources.ColImportReadOnly, CaptionResources.ColImportDeleteitems, CaptionResources.ColImportPreserveAttribute,
                                                      CaptionResources.ColFilePath, CaptionResources.ColFileFullPath, CaptionResources.ColFileBaseName, CaptionResources.ColFileURLbase64, CaptionResources.ClampMinimum,
                                                      CaptionResources.lbl_TriggerImageDimensions, CaptionResources.Grid_ContextMenu_lbl_GridItemMetadata_Id, CaptionResources.Grid_Relative_Path, CaptionResources.Folder_Path, CaptionResources.Directory_Path,
                                                      CaptionResources.Importing_MetaColumn_Full_Path, CaptionResources.Importing_MetaColumn_Merged_PDF, CaptionResources.Importing_MetaColumn_Converted_PDF, CaptionResources.Importing_MetaColumn_Alternate_PDF,
                                                      CaptionResources.Importing_MetaColumn_Alternate_XPS, CaptionResources.Importing_MetaColumn_Thumbnail_Small, CaptionResources.Importing_MetaColumn_Thumbnail_Medium, CaptionResources.Importing_MetaColumn_Thumbnail_Large,
                                                      CaptionResources.Importing_MetaColumn_Watermark_Full, CaptionResources.Importing_Metadata_Insights, CaptionResources.Importing_Virtual_Pdf, CaptionResources.Importing_Metadata_Search_String}))

        ' Both content type combos share the same three handlers, which receive the raising combo
        ' as sender; OnSelecttonCommited casts that sender to GroupingCombobox, so both combos
        ' must be of that type.
        AddHandler CboDocumentContentType.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
        AddHandler cboFolderContentType.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
        AddHandler CboDocumentContentType.SelectionChangeCommitted, AddressOf OnSelecttonCommited
        AddHandler cboFolderContentType.SelectionChangeCommitted, AddressOf OnSelecttonCommited
        AddHandler CboDocumentContentType.TextChanged, AddressOf OnPropertyChanged
        AddHandler cboFolderContentType.TextChanged, AddressOf OnPropertyChanged
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Collects the templates saved in the application.
    ''' </summary>
    Private Sub CollectTemplates()
        ' And evaluates both sides, so Directory.Exists runs even when _OffWindowUpdate is False.
        ' The listing below reads ConfigFolderPath joined with DefaultColumns, so if that folder
        ' is missing GetDirectories throws and the Catch logs it.
        If _OffWindowUpdate And Directory.Exists(TaskManager.ColumnMappingFolderPath) Then
            Try
                'Collecting the folders and populating them to the Combo.
                Dim folderEntries As String() = Directory.GetDirectories(TaskManager.ConfigFolderPath & CaptionResources.DefaultColumns)

                ' When there are no subfolders, nothing is added or removed, so every name already
                ' in the combo stays.
                If folderEntries.Length > 0 Then
                    ' Folder names that are not yet combo entries; the folder name itself is the
                    ' template name.
                    Dim foldertemplateData As String() = (From item In folderEntries
                                                          Where Not columnMappingCombo.Items.Contains(New System.IO.FileInfo(item).Name)
                                                          Select New System.IO.FileInfo(item).Name).ToArray()

                    'Column mapping screen the separator used in combo and the separator available in the file path is same
                    Dim comboMap = From values As String In columnMappingCombo.Items
                                   Let collection = (From item In folderEntries
                                                     Where columnMappingCombo.Items.Contains(New System.IO.FileInfo(item).Name)
                                                     Select New System.IO.FileInfo(item).Name).ToArray()
                                   Where Not collection.Contains(values)
                                   Select values

                    'Checking whether the file is already existing in the TemplateFiles Folder.
                    If foldertemplateData.Count > 0 Then
                        ' Example: folders A and B exist and the combo holds the create-new entry,
                        ' A and C. B is appended here, then the loop below removes C and keeps the
                        ' create-new entry and A.
                        columnMappingCombo.Items.AddRange(foldertemplateData)
                    End If
                    If comboMap IsNot Nothing Then
                        ' comboMap is a deferred query over the combo's own Items, so it first
                        ' runs here, after the AddRange. ToArray takes a snapshot so the Remove
                        ' calls do not change the collection being enumerated. The newly added
                        ' names are folder names, so they are never selected for removal.
                        For Each templatevalue As String In comboMap.ToArray()
                            ' The create-new entry has no folder but must stay in the list.
                            If Not templatevalue = CaptionResources.CreateNewItem() Then
                                columnMappingCombo.Items.Remove(templatevalue)
                            End If
                            ' Repaints once per name that has no folder, including the create-new
                            ' entry that is kept.
                            columnMappingCombo.Refresh()
                            Me.Refresh()
                        Next
                    End If
                End If

            Catch ex As Exception
                ' A failure is only logged, and the combo keeps whatever additions or removals
                ' were made before it.
                Call ErrorLog.ActiveErrorLogWriter.WriteToLog(CaptionResources.BtnSaveAs, CaptionResources.MsgErrorGettingColumnMappKeys, ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Validate the Mapping Controls in the Control Panel
    ''' </summary>
    ''' <returns>true if it is validated successfully else false</returns>
    Private Function ValidateControls() As Boolean
        ' Stays True unless a rule fails; False is set only just before leaving the loop.
        Dim retValue As Boolean = True
        Dim index As Integer
        Dim cmbo As ComboBox
        Dim mode As Integer
        Try

            ' ControlPanel holds mapping rows of four controls each. The check depends on that
            ' order and finds neighbours by index offset.
            For Each ctlr In ControlPanel.Controls
                index = ControlPanel.Controls.IndexOf(ctlr)

                ' Position within a row: index 0 gives mode 1, 1 gives 2, 2 gives 3 and 3 gives 0.
                ' For the row starting at index 4, controls 4 and 5 are checked as combos and 6
                ' and 7 are skipped.
                mode = (index + 1) Mod 4

                If mode <> 0 And mode <> 3 Then
                    ' A control in slot 1 or 2 that is not a ComboBox makes DirectCast throw, and
                    ' the Catch handles it.
                    cmbo = DirectCast(ctlr, ComboBox)

                    ' Only enabled combos with no text are examined; disabled ones pass.
                    If cmbo.Enabled = True And String.IsNullOrEmpty(cmbo.Text) = True Then
                        ' A selected GroupingColumns with an empty Group counts the same as no
                        ' selection. Or evaluates both sides, but DirectCast of Nothing gives
                        ' Nothing, so AndAlso stops before Group is read. A selected item of any
                        ' other type makes DirectCast throw.
                        If ((cmbo.SelectedItem Is Nothing) Or ((DirectCast(cmbo.SelectedItem, GroupingColumns) IsNot Nothing) AndAlso String.IsNullOrEmpty((DirectCast(cmbo.SelectedItem, GroupingColumns).Group)))) Then
                            If mode = 2 Then

                                ' index + 2 from the row's second combo is the row's fourth
                                ' control, read as a Button. If its ImageIndex is not 0, a value
                                ' is demanded. If it is 0, the loop ends at once and True is
                                ' returned without checking later rows.
                                If Not DirectCast(ControlPanel.Controls(index + 2), Button).ImageIndex = 0 Then
                                    MessageBox.Show(CaptionResources.MsgAlterNative, CaptionResources.dlg_error_caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    cmbo.Focus()
                                    retValue = False
                                    Exit For
                                Else
                                    Exit For
                                End If
                            ElseIf mode = 1 Then
                                'mode 1 is SharePoint Column so we can declare the STRING AS SPTitle
                                Dim LstSPNonEMptycolumns As ComboBox = DirectCast(ControlPanel.Controls(index + 1), ComboBox)
                                'Column mapping screen the separator used in combo and the separator available in the file path is same
                                'StringComparer.InvariantCultureIgnoreCase- Compares two Strings without sensetivity.
                                If _nonEmptyColumns.Contains(LstSPNonEMptycolumns.Text, StringComparer.InvariantCultureIgnoreCase) Then
                                    ' The second combo of the same row (index + 1) is compared
                                    ' case-insensitively with _nonEmptyColumns; on a match, the
                                    ' empty first combo is rejected. The message lists every
                                    ' required name joined with msgComma, with surrounding spaces
                                    ' and trailing commas trimmed.
                                    MessageBox.Show(CaptionResources.MsgProvideValue & Environment.NewLine + String.Format(CaptionResources.MsgFollowingField, String.Join(CaptionResources.msgComma, _nonEmptyColumns)).Trim().TrimEnd(","c), CaptionResources.dlg_error_caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    cmbo.Focus()
                                    retValue = False
                                    Exit For
                                End If
                            End If
                        End If

                    End If
                End If
            Next ctlr
        Catch ex As Exception
            ' The value returned after an exception is still True, because False is assigned only
            ' just before Exit For.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CaptionResources.dlg_Column_Mapping_Caption, CaptionResources.MsgErrorValidatingColumnMapping, ex.Message)
        End Try

        Return retValue
    End Function

#End Region

#Region " Controls - Mapping Template Dropdown /Save As  /  EventHandling "

    Dim _columnMappingList As New List(Of Pelvera.DocKIT.Controls.MappingColumns)
    Dim _mappedColumnsList As New List(Of ColumnInfo)

    ''' <summary>
    ''' True only while StartProcess runs for a template selection or restore.
    ''' </summary>
    Dim _isTemplatSelection As Boolean = False
    'Change in Navigation Button Caption and Template cycle
    Dim _isColumnMappingTemplateEdited As Boolean = False
    Dim _isTemplateEditedAndDropDownSelected As Boolean = False
    Dim _focused As Boolean = False
    'Column mapping grid messed up after applying template
    Dim _isnew As Boolean = False
    Dim _isAddingColumnMappings As Boolean = False
    ''' <summary>
    ''' Starts True. When False, CollectTemplates does nothing and template selection changes are
    ''' ignored.
    ''' </summary>
    Dim _OffWindowUpdate As Boolean = True
    'this boolean flag is used when cancel button is clicked by the user in Saveas dialog bo- refer bugid 3972
    Dim btnPerformed As Boolean = False
    ''' <summary>
    ''' Starts True. It must be True together with _OffWindowUpdate for a dropdown selection to
    ''' apply a template.
    ''' </summary>
    Dim _isUpdateColumnMappingTemplateControl As Boolean = True
    ''' <summary>
    ''' Filled once by the constructor with file-property captions.
    ''' </summary>
    Dim _FileProperties As New List(Of String)
    Dim _MetadataColumns As New List(Of String)
    Dim _favouriteColumns As New List(Of String)
    Dim _spColumns As New List(Of String)

    ''' <summary>
    ''' Saves the Column Mapping Template by the given name.
    ''' </summary>
    Private Sub btnSaveNewColumnTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveNewColumnTemplate.Click
        ' A failed check, a cancelled dialog or a failed ValidateControls each stop the save
        ' before anything is written.
        Try
            If IsColumnMappingValidate() Then
                Dim isSavedAs = False
                Dim destinationName As String = String.Empty
                Dim ExTemplateList As List(Of String) = New List(Of String)
                ' Every current entry, including the create-new entry, is passed to the dialog as
                ' an existing template name.
                For Each item In columnMappingCombo.Items
                    ExTemplateList.Add(item.ToString())
                Next
                Dim savedastempleteobj As Dialogs.SaveAsNewTemplete = New Dialogs.SaveAsNewTemplete("", ExTemplateList, True)

                If savedastempleteobj.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    isSavedAs = True
                    destinationName = savedastempleteobj.DestinationName
                Else
                    isSavedAs = False
                End If

                If isSavedAs Then

                    ' Return still runs Finally, so IsDirty is set even though nothing was saved.
                    If Not ValidateControls() Then
                        Return
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                    'Saving the Template file.
                    SaveColumnMappingTemplate(destinationName)
                    ' Saving under a name already listed does not add a second entry.
                    If Not columnMappingCombo.Items.Contains(destinationName) Then
                        columnMappingCombo.Items.Add(destinationName)
                    End If
                    MessageBox.Show(CaptionResources.MsColumnMappingSuccess & destinationName & CaptionResources.msgApplystategy, CaptionResources.lbl_information_caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The cursor is reset only after the message box closes; on an exception the
                    ' Catch resets it instead.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CaptionResources.lnk_Save_As_Caption, CaptionResources.MsgErrorColumnMapping, ex.Message)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MessageBox.Show(CaptionResources.MsgErrorColumnMapping, CaptionResources.dlg_error_caption, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Runs on every path, including a cancelled dialog and a logged error.
            Me.IsDirty = True
        End Try
    End Sub

    Private Sub columnMappingCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
        Try
            'Column mapping grid messed up after applying template

            If _isUpdateColumnMappingTemplateControl = True And _OffWindowUpdate Then

                _isTemplatSelection = True
                ' Runs only when both gating flags are True; otherwise neither the template nor
                ' IsDirty is touched. _isTemplatSelection is held True only for the duration of
                ' this call.
                processStatusUpdater.StartProcess(Me, CaptionResources.BtnSpProcess, columnMappingCombo.SelectedItem)
                Me.IsDirty = True
                _isTemplatSelection = False
            End If

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CaptionResources.dlg_Column_Mapping_Caption, CaptionResources.MsgErrorWhileloadingcolkeys, ex.Message)
        End Try
    End Sub

    'Change in Navigation Button Caption and Template cycle
    Private Sub btnRestoreMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestoreMapping.Click
        Try
            _isTemplatSelection = True
            'If changes are done in current template but user clicks  restore button
            processStatusUpdater.StartProcess(Me, CaptionResources.BtnSpProcess, columnMappingCombo.SelectedItem)
            _isTemplatSelection = False

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CaptionResources.dlg_Restore_Mapping_Caption, CaptionResources.MsgErrorRestoringMapping, ex.Message)

        End Try
        ' Placed outside the Try, so IsDirty is set even when the restore fails.
        Me.IsDirty = True
    End Sub

    'This method handles the dropdown template 
    'Column mapping population issue while applying temaplate
    Private Sub columnMappingCombo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles columnMappingCombo.MouseClick
        ' Rescans the template folders on every click, so template folders added or removed on
        ' disk since the last scan show up in the list.
        CollectTemplates()
    End Sub

    Private Sub columnMappingCombo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles columnMappingCombo.KeyDown
        ' Key presses trigger the same rescan, covering keyboard use of the dropdown.
        CollectTemplates()
    End Sub
    'Simplify column mapping screen to increase visibility
    'Attach event Selection change committed  for all  Mapping Comboboxs
    Private Sub OnSelecttonCommited(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Throws for any sender that is not a GroupingCombobox; the constructor attaches this
        ' handler to the two content type combos. The committed index is copied into
        ' HighlightIndex.
        Dim cmbo As GroupingCombobox = DirectCast(sender, GroupingCombobox)
        cmbo.HighlightIndex = cmbo.SelectedIndex


    End Sub
#End Region
#Region "Grouping and Splitcombo changes"

#Region "Combo selection handling"

#Region "Needed components and variables"


    Dim _columnCollection As New ObservableCollection(Of Pelvera.Dockit.UIManagement.Wizard.Pages.GroupingColumns)
    'This list is used to find out whether the combobox is enabled  for mapfields for SP created fields
    Dim _PreLoadColumns As New List(Of String)({CaptionResources.SourceAuthor, CaptionResources.SourceLanguage, CaptionResources.SourceTitle,
                                                      CaptionResources.SourcePageCount, CaptionResources.SourceComments, CaptionResources.SourceContentStatus, CaptionResources.Appsetting_Logs_Level})

#End Region
#End Region
#End Region
#Region "Validation check for the combo box when it is empty  "

    ''' <summary>
    ''' ValidateControls checks these case-insensitively against the second combo of a row, and
    ''' lists all of them in its error message.
    ''' </summary>
    Dim _nonEmptyColumns As New List(Of String)({CaptionResources.ColTitle, CaptionResources.SourceAuthor, CaptionResources.SourceLanguage, CaptionResources.SourceTitle,
                                                      CaptionResources.SourcePageCount, CaptionResources.SourceComments})

#End Region
#Region "Column mapping collection name comparision "
    Dim counter As Integer = 0
#End Region

End Class
''' <summary>
''' Defines each Column to be imported from the source to 
''' a SharePoint Object
''' </summary>
Public Class ColumnInfo

    Public SourceName As String
    Public TargetName As String
    Public AlternateValue As String
    ''' <summary>
    ''' The only constructor overwrites these defaults, so every instance carries the type and
    ''' origin it was given.
    ''' </summary>
    Public Type As ColumnType = ColumnType.SharePointDefaultColumns
    Public From As ColumnFrom = ColumnFrom.SPDefault

    ''' <summary>
    ''' Stores each argument unchanged, with no null or empty checks.
    ''' </summary>
    Public Sub New(ByVal sourceName As String, ByVal targetName As String,
                   ByVal alternate As String, ByVal fieldType As ColumnType,
                   ByVal fieldFrom As ColumnFrom)

        Me.SourceName = sourceName
        Me.TargetName = targetName
        Me.AlternateValue = alternate
        Me.Type = fieldType
        Me.From = fieldFrom

    End Sub

End Class
''' <summary>
''' This class is used to represent the mapping column
''' and is used for data binding.
''' </summary>
Public Class GroupingColumns
    ''' <summary>
    ''' Backing fields start as empty strings and 0, so a new item has an empty Group, which
    ''' ValidateControls treats as no selection.
    ''' </summary>
    Private _group As String = String.Empty
    Private _value As Integer = 0
    Private _display As String = String.Empty
    Public Property Display As String
        Get
            Return _display
        End Get
        Set(value As String)
            _display = value
        End Set
    End Property
    Public Property Group As String
        Get
            Return _group
        End Get
        Set(value As String)
            _group = value
        End Set
    End Property

    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            _value = value
        End Set
    End Property
End Class
End Namespace
