' What the metadata column-mapping page (Wizard/Pages/ColumnMappingPage, created by the blank / metadata-file /
' metadata-update navigators) calls and no file of the first commit holds, written from its callers:
' - its string tables mappedcolumns, UIConstants and CaptionResources: placeholders, their own names. Where the page
'   reads under one table's name a value that it writes under another's, the member returns that other member: the
'   source groups (the combos' groups are mappedcolumns.grp_*, the saved types UIConstants.*), the process names (the
'   page starts mappedcolumns.loadcolumnmapping / loadtask and CaptionResources.BtnSpProcess and handles
'   LoadingColumnMappingProcess / ClearingColumnMappingProcess), the task's mapping rows (010's MetadataMappingColumns)
'   and the templates' folder (Pelvera.DMS.TaskManager);
' - the page's constants and the members its files call but none declares (LoadMappedColumns and the row it builds,
'   LoadContentTypeComboBox, OnPropertyChanged), after its sibling of the list updater (022 UpdateViews/ColumnMapping);
' - Dialogs.Resources' ComboIndex / Button / ErrMsg entries (placeholders; ComboIndex's Display, Value and Group are
'   the names of GroupingColumns' members the combos bind to);
' - Dialogs.SaveAsNewTemplete, the template-name dialog: this version's SaveTemplateDialog (the same question; 022's
'   SaveAsNewTemplete, in 022 above this project, is the list updater's);
' - the navigator's library columns (FieldsList): the navigators of this version keep none of the page's ColumnInfo.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Friend NotInheritable Class mappedcolumns
        Private Sub New()
        End Sub
        Public Const use_previous As String = NameOf(use_previous)
        Public Const grp_Mappedcolumns As String = NameOf(grp_Mappedcolumns)
        Public Const grp_FileProperties As String = NameOf(grp_FileProperties)
        Public Const grp_FunctionalColumns As String = NameOf(grp_FunctionalColumns)
        Public Const GroupCustomProperty As String = NameOf(GroupCustomProperty)
        Public Const offwindow As String = NameOf(offwindow)
        Public Const metadatadest As String = MetadataMappingColumns.DestinationColumn
        Public Const mappedsource As String = MetadataMappingColumns.SourceColumn
        Public Const metadatadefaultvalue As String = MetadataMappingColumns.DefaultValueColumn
        Public Const mometadatasource As String = MetadataMappingColumns.SourceTypeColumn
        Public Const filename As String = NameOf(filename)
        Public Const title As String = NameOf(title)
        Public Const path As String = NameOf(path)
        Public Const ext As String = NameOf(ext)
        Public Const fullpath As String = NameOf(fullpath)
        Public Const foldername As String = NameOf(foldername)
        Public Const foldercount As String = NameOf(foldercount)
        Public Const checkoutstatus As String = NameOf(checkoutstatus)
        Public Const filepath As String = NameOf(filepath)
        Public Const documentcontenttype As String = NameOf(documentcontenttype)
        Public Const foldercontenttype As String = NameOf(foldercontenttype)
        Public Const defaultMapping As String = NameOf(defaultMapping)
        Public Const blankMapping As String = NameOf(blankMapping)
        Public Const clear As String = NameOf(clear)
        Public Const ImportFolderAction As String = NameOf(ImportFolderAction)
        Public Const ImportFoldertoDMS As String = NameOf(ImportFoldertoDMS)
        Public Const loadcolumnmapping As String = NameOf(loadcolumnmapping)
        Public Const loadtask As String = NameOf(loadtask)
        Public Const ColumMappingLogName As String = NameOf(ColumMappingLogName)
        Public Const ColumnLoadingLogName As String = NameOf(ColumnLoadingLogName)
        Public Const GetDefaultValues As String = NameOf(GetDefaultValues)
        Public Const LoadingColumnFromTemplate As String = NameOf(LoadingColumnFromTemplate)
        Public Const column_mapping_Template As String = NameOf(column_mapping_Template)
        Public Const ClearColumnMappingControls As String = NameOf(ClearColumnMappingControls)
        Public Const PopulateSelectedColumns As String = NameOf(PopulateSelectedColumns)
        Public Const LoadColumns As String = NameOf(LoadColumns)
    End Class

    Friend NotInheritable Class UIConstants
        Private Sub New()
        End Sub
        Public Const NOMAPPING As String = mappedcolumns.use_previous
        Public Const DIGITALBRIEFCASECUSTOMS As String = mappedcolumns.grp_Mappedcolumns
        Public Const FILEPROPERTIES As String = mappedcolumns.grp_FileProperties
        Public Const BATCHSCAN As String = mappedcolumns.grp_FunctionalColumns
        Public Const BATCHSCANCUSTOMS As String = mappedcolumns.offwindow
        Public Const CUSTOMMETADATA As String = mappedcolumns.GroupCustomProperty
        Public Const [DEFAULT] As String = NameOf([DEFAULT])
        Public Const NOMAPPING_TEXT As String = NameOf(NOMAPPING_TEXT)
        Public Const COLUMNMAPPING_VALIDATION_ERROR_MSG_1 As String = NameOf(COLUMNMAPPING_VALIDATION_ERROR_MSG_1)
        Public Const COLUMNMAPPING_VALIDATION_ERROR_MSG_2 As String = NameOf(COLUMNMAPPING_VALIDATION_ERROR_MSG_2)
        Public Const COLUMNMAPPING_VALIDATION_ERROR_MSG_3 As String = NameOf(COLUMNMAPPING_VALIDATION_ERROR_MSG_3)
        Public Const COLUMNMAPPINGPAGE As String = NameOf(COLUMNMAPPINGPAGE)
        Public Const COLUMNMAPPINGPAGE_SAVECOLUMNS As String = NameOf(COLUMNMAPPINGPAGE_SAVECOLUMNS)
        Public Const COLUMNMAPPINGPAGE_SAVECOLUMNS_CATEGORY3 As String = NameOf(COLUMNMAPPINGPAGE_SAVECOLUMNS_CATEGORY3)
        Public Const COLUMNMAPPINGPAGE_SAVECOLUMNTEMPLATE As String = NameOf(COLUMNMAPPINGPAGE_SAVECOLUMNTEMPLATE)
        Public Const COLUMNMAPPINGPAGE_VALIDATETARGETCOLUMS As String = NameOf(COLUMNMAPPINGPAGE_VALIDATETARGETCOLUMS)
        Public Const ASSIGNCOLUMNMAPPINGVALUE_CATEGORY2 As String = NameOf(ASSIGNCOLUMNMAPPINGVALUE_CATEGORY2)
        Public Const MAPPINGSAVE_CATEGORY2 As String = NameOf(MAPPINGSAVE_CATEGORY2)
        Public Const SAVECOLUMNTEMPLATE_CATEGORY2 As String = NameOf(SAVECOLUMNTEMPLATE_CATEGORY2)
        Public Const SAVECOLUMNTEMPLATE_CATEGORY3 As String = NameOf(SAVECOLUMNTEMPLATE_CATEGORY3)
        Public Const VALIDATETARGETCOLUMS_CATEGORY2 As String = NameOf(VALIDATETARGETCOLUMS_CATEGORY2)
        Public Const VALIDATETARGETS_CATEGORY2 As String = NameOf(VALIDATETARGETS_CATEGORY2)
    End Class

    Friend NotInheritable Class CaptionResources
        Private Sub New()
        End Sub
        Public Shared Function CreateNewItem() As String
            Return NameOf(CreateNewItem)
        End Function
        Public Const BtnSpProcess As String = mappedcolumns.loadtask
        Public Const DefaultColumns As String = Pelvera.DMS.TaskManager.COLUMN_MAPPING_TEMPLATE_FOLDER_NAME
        Public Const Appsetting_Logs_Level As String = NameOf(Appsetting_Logs_Level)
        Public Const BtnSaveAs As String = NameOf(BtnSaveAs)
        Public Const ClampMinimum As String = NameOf(ClampMinimum)
        Public Const ColAttributes As String = NameOf(ColAttributes)
        Public Const ColConvertedTitle As String = NameOf(ColConvertedTitle)
        Public Const ColCreationTime As String = NameOf(ColCreationTime)
        Public Const ColDateCreated As String = NameOf(ColDateCreated)
        Public Const ColDateLastAccessed As String = NameOf(ColDateLastAccessed)
        Public Const ColDateLastModified As String = NameOf(ColDateLastModified)
        Public Const ColFileAttributes As String = NameOf(ColFileAttributes)
        Public Const ColFileBaseName As String = NameOf(ColFileBaseName)
        Public Const ColFileExtension As String = NameOf(ColFileExtension)
        Public Const ColFileFullPath As String = NameOf(ColFileFullPath)
        Public Const ColFilePath As String = NameOf(ColFilePath)
        Public Const ColFileURLbase64 As String = NameOf(ColFileURLbase64)
        Public Const ColImportDeleteitems As String = NameOf(ColImportDeleteitems)
        Public Const ColImportPreserveAttribute As String = NameOf(ColImportPreserveAttribute)
        Public Const ColImportReadOnly As String = NameOf(ColImportReadOnly)
        Public Const ColTitle As String = NameOf(ColTitle)
        Public Const Directory_Path As String = NameOf(Directory_Path)
        Public Const Folder_Path As String = NameOf(Folder_Path)
        Public Const Grid_ContextMenu_lbl_GridItemMetadata_Id As String = NameOf(Grid_ContextMenu_lbl_GridItemMetadata_Id)
        Public Const Grid_Relative_Path As String = NameOf(Grid_Relative_Path)
        Public Const Importing_MetaColumn_Alternate_PDF As String = NameOf(Importing_MetaColumn_Alternate_PDF)
        Public Const Importing_MetaColumn_Alternate_XPS As String = NameOf(Importing_MetaColumn_Alternate_XPS)
        Public Const Importing_MetaColumn_Converted_PDF As String = NameOf(Importing_MetaColumn_Converted_PDF)
        Public Const Importing_MetaColumn_Full_Path As String = NameOf(Importing_MetaColumn_Full_Path)
        Public Const Importing_MetaColumn_Merged_PDF As String = NameOf(Importing_MetaColumn_Merged_PDF)
        Public Const Importing_MetaColumn_Thumbnail_Large As String = NameOf(Importing_MetaColumn_Thumbnail_Large)
        Public Const Importing_MetaColumn_Thumbnail_Medium As String = NameOf(Importing_MetaColumn_Thumbnail_Medium)
        Public Const Importing_MetaColumn_Thumbnail_Small As String = NameOf(Importing_MetaColumn_Thumbnail_Small)
        Public Const Importing_MetaColumn_Watermark_Full As String = NameOf(Importing_MetaColumn_Watermark_Full)
        Public Const Importing_Metadata_Insights As String = NameOf(Importing_Metadata_Insights)
        Public Const Importing_Metadata_Search_String As String = NameOf(Importing_Metadata_Search_String)
        Public Const Importing_Virtual_Pdf As String = NameOf(Importing_Virtual_Pdf)
        Public Const MsColumnMappingSuccess As String = NameOf(MsColumnMappingSuccess)
        Public Const MsgAlterNative As String = NameOf(MsgAlterNative)
        Public Const MsgErrorColumnMapping As String = NameOf(MsgErrorColumnMapping)
        Public Const MsgErrorGettingColumnMappKeys As String = NameOf(MsgErrorGettingColumnMappKeys)
        Public Const MsgErrorRestoringMapping As String = NameOf(MsgErrorRestoringMapping)
        Public Const MsgErrorValidatingColumnMapping As String = NameOf(MsgErrorValidatingColumnMapping)
        Public Const MsgErrorWhileloadingcolkeys As String = NameOf(MsgErrorWhileloadingcolkeys)
        Public Const MsgFollowingField As String = NameOf(MsgFollowingField)
        Public Const MsgProvideValue As String = NameOf(MsgProvideValue)
        Public Const SourceAuthor As String = NameOf(SourceAuthor)
        Public Const SourceComments As String = NameOf(SourceComments)
        Public Const SourceContentStatus As String = NameOf(SourceContentStatus)
        Public Const SourceLanguage As String = NameOf(SourceLanguage)
        Public Const SourcePageCount As String = NameOf(SourcePageCount)
        Public Const SourceTitle As String = NameOf(SourceTitle)
        Public Const dlg_Column_Mapping_Caption As String = NameOf(dlg_Column_Mapping_Caption)
        Public Const dlg_Restore_Mapping_Caption As String = NameOf(dlg_Restore_Mapping_Caption)
        Public Const dlg_error_caption As String = NameOf(dlg_error_caption)
        Public Const lbl_TriggerImageDimensions As String = NameOf(lbl_TriggerImageDimensions)
        Public Const lbl_information_caption As String = NameOf(lbl_information_caption)
        Public Const lnk_Save_As_Caption As String = NameOf(lnk_Save_As_Caption)
        Public Const msgApplystategy As String = NameOf(msgApplystategy)
        Public Const msgComma As String = NameOf(msgComma)
    End Class

    ''' <summary>The library columns of a navigator's lists, as the page's LoadColumns reads them.</summary>
    Public Class ColumnsInfoCollection
        Inherits List(Of ColumnInfo)
    End Class

    Partial Public Class ColumnInfo
        Public IsReserved As Boolean
        Public IsReadOnly As Boolean
        ''' <summary>The library column (its ParentList.Web.Version is read).</summary>
        Public Column As Object
    End Class

    Friend Module ColumnMappingNavigatorExtensions
        ''' <summary>The library columns the navigator collected for the page: no navigator of this version keeps them.</summary>
        <Extension()>
        Friend Function FieldsList(ByVal navigator As IFilesystemImporttoLibrary) As Dictionary(Of String, ColumnsInfoCollection)
            Return Nothing
        End Function
    End Module

    Partial Public Class ColumnMappingPage

        ' The members of GroupingColumns the grouping combos bind to.
        Private Const ColumnFieldProperties As String = NameOf(GroupingColumns.Value)
        Private Const ColumnNameProperties As String = NameOf(GroupingColumns.Display)
        Private Const ColumnGroupProperties As String = NameOf(GroupingColumns.Group)

        Private Const LoadingColumnMappingProcess As String = mappedcolumns.loadcolumnmapping
        Private Const ClearingColumnMappingProcess As String = mappedcolumns.loadtask
        Private Const ConfigFolderName As String = Pelvera.DMS.TaskManager.COLUMN_MAPPING_TEMPLATE_FOLDER_NAME
        Private ReadOnly NewTemplateStr As String = CaptionResources.CreateNewItem()

        ' The source groups a content type's saved source type names.
        Private Const StaticValueType As String = UIConstants.NOMAPPING
        Private Const PropertiesType As String = mappedcolumns.grp_FileProperties
        Private Const MetadataFileType As String = UIConstants.DIGITALBRIEFCASECUSTOMS
        Private Const MetadataType As String = mappedcolumns.grp_Mappedcolumns
        Private Const FavouriteType As String = mappedcolumns.GroupCustomProperty
        Private Const SharePointType As String = NameOf(SharePointType)

        ' The basic template's columns.
        Private Const BasicTemplate As String = NameOf(BasicTemplate)
        Private Const FileLeafRef As String = NameOf(FileLeafRef)
        Private Const NameField As String = NameOf(NameField)
        Private Const NameInternalField As String = NameOf(NameInternalField)
        Private Const TitleField As String = NameOf(TitleField)
        Private Const TitleInternalField As String = NameOf(TitleInternalField)

        ' Texts and log categories (placeholders).
        Private Const ColumnMappingCaption As String = NameOf(ColumnMappingCaption)
        Private Const ErrorCode As String = NameOf(ErrorCode)
        Private Const SaveErrorCode As String = NameOf(SaveErrorCode)
        Private Const MainUIErrorCode As String = NameOf(MainUIErrorCode)
        Private Const LoadColumnMappingErrorCode As String = NameOf(LoadColumnMappingErrorCode)
        Private Const LoadContentTypesErrorCode As String = NameOf(LoadContentTypesErrorCode)
        Private Const LoadTemplateNamesErrorCode As String = NameOf(LoadTemplateNamesErrorCode)
        Private Const SaveColumnsMappingsErrorCode As String = NameOf(SaveColumnsMappingsErrorCode)

        ''' <summary>
        ''' Builds one row of the mapping panel per mapped column (source, target, alternate value, button), then a blank
        ''' last row whose button adds the next. The first row is the file name's: its target and button stay fixed.
        ''' </summary>
        Private Sub LoadMappedColumns()
            Try
                _isAddingColumnMappings = True
                For Each information As ColumnInfo In _mappedColumnsList
                    AddRow()
                    cboTargetColumns.Text = information.TargetName
                    txtAlternateValue.Text = information.AlternateValue
                    Dim group As String = ""
                    Select Case information.From
                        Case ColumnFrom.MetadataFile
                            group = mappedcolumns.grp_Mappedcolumns
                        Case ColumnFrom.FileProperties
                            group = mappedcolumns.grp_FileProperties
                        Case ColumnFrom.CustomProperties
                            group = mappedcolumns.GroupCustomProperty
                        Case ColumnFrom.UseFunction
                            group = mappedcolumns.grp_FunctionalColumns
                    End Select
                    Dim source As GroupingColumns = FindColumn(group, information.SourceName)
                    If source Is Nothing Then
                        AddColumnCollectionAndUpdate(information, -1)
                        source = FindColumn(group, information.SourceName)
                    End If
                    If source IsNot Nothing Then
                        cboSourceColumns.SelectedItem = source
                        cboSourceColumns.HighlightIndex = cboSourceColumns.Items.IndexOf(source)
                    Else
                        cboSourceColumns.SelectedItem = Nothing
                        cboSourceColumns.Text = information.SourceName
                    End If
                    btnUpdater.ImageIndex = 1
                Next
                AddRow()
                If ControlPanel.Controls.Count > 4 Then
                    ControlPanel.Controls(1).Enabled = False
                    ControlPanel.Controls(3).Enabled = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, NameOf(LoadMappedColumns), ex.Message)
            Finally
                _isAddingColumnMappings = False
            End Try
        End Sub

        Private Function FindColumn(ByVal group As String, ByVal display As String) As GroupingColumns
            Return (From column In _columnCollection Where column.Group = group And column.Display = display Select column).FirstOrDefault()
        End Function

        ''' <summary>Adds a row of four controls in the order the save and validation loops read: source, target, alternate, button.</summary>
        Private Sub AddRow()
            cboSourceColumns = New Pelvera.DocKIT.Controls.GroupingCombobox With {.Name = "cbosource" & CStr(counter), .Width = 200, .DropDownStyle = ComboBoxStyle.DropDown}
            cboTargetColumns = New ComboBox With {.Name = "cbotarget" & CStr(counter), .Width = 190, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.ListItems}
            txtAlternateValue = New TextBox With {.Name = "txtalternate" & CStr(counter), .Width = 150}
            btnUpdater = New Button With {.Name = "btnupdater" & CStr(counter), .Width = 23, .ImageList = ilButtonImages, .ImageIndex = 0}
            counter += 1
            cboSourceColumns.ValueMember = ColumnFieldProperties
            cboSourceColumns.DisplayMember = ColumnNameProperties
            cboSourceColumns.GroupMember = ColumnGroupProperties
            cboSourceColumns.DataSource = New BindingSource(_columnCollection, String.Empty)
            cboTargetColumns.Items.AddRange(_MetadataColumns.ToArray())
            AddHandler cboSourceColumns.SelectedIndexChanged, AddressOf OnSelectionChanged
            AddHandler cboSourceColumns.SelectionChangeCommitted, AddressOf OnSelecttonCommited
            AddHandler cboSourceColumns.TextChanged, AddressOf OnPropertyChanged
            AddHandler cboTargetColumns.TextChanged, AddressOf OnRowChanged
            AddHandler txtAlternateValue.TextChanged, AddressOf OnRowChanged
            AddHandler btnUpdater.Click, AddressOf OnRowButtonClick
            ControlPanel.Controls.AddRange(New Control() {cboSourceColumns, cboTargetColumns, txtAlternateValue, btnUpdater})
        End Sub

        ''' <summary>The add button (image 0, the last row) turns into its row's remove button and adds a row; a remove button drops its row.</summary>
        Private Sub OnRowButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim button As Button = DirectCast(sender, Button)
            If button.ImageIndex = 0 Then
                button.ImageIndex = 1
                AddRow()
            Else
                Dim index As Integer = ControlPanel.Controls.IndexOf(button)
                If index >= 7 Then
                    For position As Integer = index To index - 3 Step -1
                        ControlPanel.Controls.RemoveAt(position)
                    Next
                End If
            End If
            OnRowChanged(sender, e)
        End Sub

        Private Sub OnRowChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _OffWindowUpdate Then
                _isColumnMappingTemplateEdited = True
                If Not _isTemplatSelection Then _isTemplateEditedAndDropDownSelected = True
                IsDirty = True
            End If
        End Sub

        ''' <summary>A source's text changed: the mapping is edited.</summary>
        Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _OffWindowUpdate Then
                DirectCast(sender, Pelvera.DocKIT.Controls.GroupingCombobox).HighlightIndex = 0
                OnRowChanged(sender, e)
            End If
        End Sub

        ''' <summary>
        ''' Binds a content-type combo to the source list again; with restore set, its selection (or typed text) is put
        ''' back without raising its selection handler.
        ''' </summary>
        Private Sub LoadContentTypeComboBox(ByVal combo As Pelvera.DocKIT.Controls.GroupingCombobox, ByVal restore As Boolean)
            Dim selected As Object = combo.SelectedItem
            Dim text As String = combo.Text
            RemoveHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
            Try
                combo.ValueMember = ColumnFieldProperties
                combo.DisplayMember = ColumnNameProperties
                combo.GroupMember = ColumnGroupProperties
                combo.DataSource = New BindingSource(_columnCollection, String.Empty)
                If restore Then
                    combo.SelectedItem = selected
                    combo.HighlightIndex = combo.Items.IndexOf(selected)
                    If combo.SelectedItem Is Nothing Then combo.Text = text
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(mappedcolumns.ColumMappingLogName, NameOf(LoadContentTypeComboBox), ex.Message)
            Finally
                AddHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
            End Try
        End Sub
    End Class

End Namespace

Namespace Pelvera.Dockit.UIManagement.Dialogs

    Partial Friend NotInheritable Class Resources
        Friend NotInheritable Class ComboIndex
            Public Const Constant As String = NameOf(Constant)
            Public Const FormulaItem As String = NameOf(FormulaItem)
            Public Const Display As String = NameOf(Display)
            Public Const Value As String = NameOf(Value)
            Public Const Group As String = NameOf(Group)
        End Class
        Friend NotInheritable Class Button
            Public Const Wizard As String = NameOf(Wizard)
        End Class
        Friend NotInheritable Class ErrMsg
            Public Const ComboSelectionChangeEventGroupingColumnMappingPage As String = NameOf(ComboSelectionChangeEventGroupingColumnMappingPage)
            Public Const SelectionChangeEventGroupingColumnMappingPage As String = NameOf(SelectionChangeEventGroupingColumnMappingPage)
            Public Const LoadComboColumnsGroupingColumnMappingPage As String = NameOf(LoadComboColumnsGroupingColumnMappingPage)
        End Class
    End Class

    ''' <summary>
    ''' The column-mapping page's template-name dialog: this version's SaveTemplateDialog (which refuses a saved name
    ''' itself); the page opens it on an empty name.
    ''' </summary>
    Public Class SaveAsNewTemplete
        Inherits SaveTemplateDialog

        Public Sub New(ByVal templateName As String, ByVal mappingTemplates As List(Of String), ByVal existsCheck As Boolean)
            MyBase.New()
        End Sub
    End Class

End Namespace
