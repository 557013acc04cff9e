' Copies the column-mapping choices on this wizard page into settings objects and checks them
' first. ControlPanel is read by position in groups of four controls. The first group (indices 0
' to 3) sets the default naming source. Each later complete group holds a GroupingCombobox at
' index i, a ComboBox at i+1 and a TextBox at i+2. SaveColumns writes this layout into
' m_TaskSettings, SaveColumnMappingTemplate writes it into a named MappingSettings template, and
' SaveContentTypes fills the content-type sources. MappingSave sets the mapping options before
' calling SaveColumns. IsColumnMappingValidate runs ValidateControls before the duplicate-target
' check.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Automation
Imports System.Xml.Serialization
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Client.Taxonomy
Imports Pelvera.Dockit.Importing.Compatibility
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.DMS.Auth
Imports Pelvera.Windows.Application.F1
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.UI.Dialogs
Imports Pelvera.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Wizard.Pages

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Public Class ColumnMappingPage
    Inherits Pelvera.Windows.Application.UI.FormView

#Region "Private variables"

#End Region
#Region "Private Method"
#Region "Column Template"
    ''' <summary>
    ''' Rebuilds m_TaskSettings.MappingMetadata.MappingColumns from the panel. Group 0 becomes one
    ''' entry with UIConstants.DEFAULT in the third argument, and each later row becomes an entry
    ''' whose third argument is the text of its i+1 combo box. Errors are logged, not rethrown, so a
    ''' failure partway through leaves the list partly rebuilt.
    ''' </summary>
    Private Sub SaveColumns()
        Try
            ' The list is cleared first so that saving the page twice does not add duplicate
            ' entries.
            m_TaskSettings.MappingMetadata.MappingColumns.Clear()
            ' Controls(0) is cast both to GroupingCombobox and to ComboBox in this method, so the
            ' first control of the panel must be a GroupingCombobox.
            Dim selectedColumnName = CType(CType(Me.ControlPanel.Controls(0), GroupingCombobox).SelectedItem, GroupingColumns)
            If selectedColumnName IsNot Nothing Then
                ' A selected item with an empty Group has no source group. It means no mapping
                ' when its Display is also empty; otherwise the combo text is saved as custom
                ' metadata.
                If selectedColumnName.Group = "" Then
                    If selectedColumnName.Display = "" Then
                        m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.NOMAPPING, "", UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                    Else
                        m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.CUSTOMMETADATA, (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text), UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                    End If
                ElseIf selectedColumnName.Group = UIConstants.DIGITALBRIEFCASECUSTOMS Then
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.DIGITALBRIEFCASECUSTOMS, selectedColumnName.Display, UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                ElseIf selectedColumnName.Group = UIConstants.FILEPROPERTIES Then
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.FILEPROPERTIES, selectedColumnName.Display, UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                ElseIf selectedColumnName.Group = UIConstants.BATCHSCAN Then
                    ' The BATCHSCAN group is stored under the BATCHSCANCUSTOMS key, which is the
                    ' key AssignColumnMappingValue maps to ColumnFrom.UseFunction. A Group
                    ' matching none of these branches adds no entry for the first row.
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.BATCHSCANCUSTOMS, selectedColumnName.Display, UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                ElseIf selectedColumnName.Group = UIConstants.CUSTOMMETADATA Then
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(
                        UIConstants.CUSTOMMETADATA, selectedColumnName.Display, UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                End If
            Else
                ' No item is selected, so the user either left the box empty or typed a name.
                ' Typed text is stored as custom metadata and offered to the favourites list.
                If String.IsNullOrEmpty((CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)) Then
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.NOMAPPING, "", UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                Else
                    m_TaskSettings.MappingMetadata.MappingColumns.Add(UIConstants.CUSTOMMETADATA, (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text), UIConstants.DEFAULT, (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text))
                    AddToFavouritesCollection((CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text))
                End If
            End If
            ' Walks the rows after the first group. The exit below processes only complete groups
            ' of four. For example, with 13 controls, rows start at 4 and 8, and index 12 stops
            ' the loop because 16 is greater than 13.
            For index As Integer = 4 To Me.ControlPanel.Controls.Count Step 4
                If (index + 4) > Me.ControlPanel.Controls.Count Then
                    Exit For
                End If
                ' Each row has its own Try, so a row whose controls have the wrong type is logged
                ' and skipped while the other rows are still saved.
                Try
                    Dim selectedItem = CType(CType(Me.ControlPanel.Controls(index), GroupingCombobox).SelectedItem, GroupingColumns)
                    Dim columnGroup As String = (String.Empty)
                    Dim columnName As String = (String.Empty)
                    If selectedItem IsNot Nothing Then
                        ' Unlike the first row, a selected item with an empty Group is saved as
                        ' NOMAPPING here, and its Display is still used as the column name.
                        If selectedItem.Group = "" Then
                            columnGroup = UIConstants.NOMAPPING
                        ElseIf selectedItem.Group = UIConstants.DIGITALBRIEFCASECUSTOMS Then
                            columnGroup = UIConstants.DIGITALBRIEFCASECUSTOMS
                        ElseIf selectedItem.Group = UIConstants.FILEPROPERTIES Then
                            columnGroup = UIConstants.FILEPROPERTIES
                        ElseIf selectedItem.Group = UIConstants.BATCHSCAN Then
                            columnGroup = UIConstants.BATCHSCANCUSTOMS
                            'Changes: To outline the addition of Custom properties to Mapping Page
                        ElseIf selectedItem.Group = UIConstants.CUSTOMMETADATA Then
                            columnGroup = UIConstants.CUSTOMMETADATA
                        End If
                        columnName = selectedItem.Display
                    Else
                        ' A typed name with no selected item is saved as custom metadata and added
                        ' to the favourites, just as for the first row.
                        If String.IsNullOrEmpty((CType(Me.ControlPanel.Controls(index), GroupingCombobox).Text)) Then
                            columnGroup = UIConstants.NOMAPPING
                        Else
                            columnGroup = UIConstants.CUSTOMMETADATA
                            columnName = (CType(Me.ControlPanel.Controls(index), GroupingCombobox).Text)
                            AddToFavouritesCollection((CType(Me.ControlPanel.Controls(index), GroupingCombobox).Text))
                        End If
                    End If
                    ' The i+1 combo box supplies the value passed as the third argument, and the
                    ' TextBox at i+2 supplies the alternate value.
                    Dim isMapped As String = (CType(Me.ControlPanel.Controls(index + 1), System.Windows.Forms.ComboBox).Text)
                    Dim alertrnate As String = (CType(Me.ControlPanel.Controls(index + 2), System.Windows.Forms.TextBox).Text)
                    ' A row is skipped when its Group matched no branch (columnGroup is still
                    ' empty) or when the i+1 combo box is blank. This is how rows with nothing
                    ' chosen drop out.
                    If String.IsNullOrEmpty(columnGroup) = False And String.IsNullOrEmpty(isMapped) = False Then
                        m_TaskSettings.MappingMetadata.MappingColumns.Add(columnGroup, columnName, isMapped, alertrnate)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE, UIConstants.COLUMNMAPPINGPAGE_SAVECOLUMNS, ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE, UIConstants.COLUMNMAPPINGPAGE_SAVECOLUMNS_CATEGORY3, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a typed column name to _favouriteColumns only when the name is non-empty and is not
    ''' already present in _favouriteColumns, in the manager's FilePropertyColumns, or in
    ''' _FileProperties. This keeps the favourites free of duplicates and of built-in file property
    ''' names.
    ''' </summary>
    Private Sub AddToFavouritesCollection(ByVal favcolumnName As String)
        ' Each query counts exact matches of the name in one list. For example, if "Client" is
        ' already a favourite, FavCollCount1 is 1 and nothing is added.
        Dim FavCollCount1 As Integer = (From favcolumn As String In _favouriteColumns
       Where Not String.IsNullOrEmpty(favcolumnName) And favcolumn = favcolumnName
       Select favcolumn).Count()
        Dim FavCollCount2 As Integer = (From Column1 As String In _columnmanager.ColumnManager.FilePropertyColumns
        Where Not String.IsNullOrEmpty(favcolumnName) And Column1 = favcolumnName
        Select Column1).Count()
        Dim FavCollCount3 As Integer = (From Column1 As String In _FileProperties
      Where Not String.IsNullOrEmpty(favcolumnName) And Column1 = favcolumnName
      Select Column1).Count()
        ' An empty name passes none of the Where filters, so all three counts are 0. The
        ' IsNullOrEmpty test here is what keeps an empty name out of the list.
        If (Not String.IsNullOrEmpty(favcolumnName) And FavCollCount1 = 0 And FavCollCount2 = 0 And FavCollCount3 = 0) Then
            _favouriteColumns.Add(favcolumnName)
        End If

    End Sub
    ''' <summary>
    ''' Writes the panel into a MappingSettings instance named templateName and calls Save. It reads
    ''' the same layout as SaveColumns, but the first group sets the folder and file naming options
    ''' instead of adding a list entry. Errors are logged and rethrown, so the caller learns that
    ''' the template was not saved.
    ''' </summary>
    Private Sub SaveColumnMappingTemplate(ByVal templateName As String)
        Try
            ' CreateInstance is called with the template name and False. The result replaces any
            ' settings held from an earlier save.
            _mappingSettings = MappingSettings.CreateInstance(templateName, False)
            ' The name is also set through the MappingBase cast so that the saved template carries
            ' it.
            CType(_mappingSettings, Pelvera.DocKIT.MappingBase).TemplateName = templateName
            _columnMappingList = _mappingSettings.ColumnMapping.Columns
            ' _columnMappingList refers to the template's Columns collection, so clearing it and
            ' adding to it below change the template that Save writes.
            _columnMappingList.Clear()
            ' The first group sets folder and file naming to the same option and value. No
            ' selection with empty text, or an item with empty Group and empty Display, gives
            ' MetadataNameOptions.FX with blank names.
            Dim selectedColumnName = CType((CType(Me.ControlPanel.Controls(0), GroupingCombobox).SelectedItem), GroupingColumns)
            If selectedColumnName IsNot Nothing Then
                If selectedColumnName.Group = "" Then
                    If selectedColumnName.Display = "" Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.FX
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.FX
                        _mappingSettings.MetadataSettings.FolderName = ""
                        _mappingSettings.MetadataSettings.FileName = ""
                    Else
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomMetadata
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.CustomMetadata
                        _mappingSettings.MetadataSettings.FolderName = (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)
                        _mappingSettings.MetadataSettings.FileName = (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)
                    End If
                ElseIf selectedColumnName.Group = UIConstants.DIGITALBRIEFCASECUSTOMS Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.DigitalbriefcaseCustoms
                    _mappingSettings.MetadataSettings.FolderName = selectedColumnName.Display
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.DigitalbriefcaseCustoms
                    _mappingSettings.MetadataSettings.FileName = selectedColumnName.Display
                ElseIf selectedColumnName.Group = UIConstants.FILEPROPERTIES Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.FileProperties
                    _mappingSettings.MetadataSettings.FolderName = selectedColumnName.Display
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.FileProperties
                    _mappingSettings.MetadataSettings.FileName = selectedColumnName.Display
                ElseIf selectedColumnName.Group = UIConstants.CUSTOMMETADATA Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomMetadata
                    _mappingSettings.MetadataSettings.FolderName = selectedColumnName.Display
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.CustomMetadata
                    _mappingSettings.MetadataSettings.FileName = selectedColumnName.Display
                ElseIf selectedColumnName.Group = UIConstants.BATCHSCAN Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.BatchScanCustoms
                    _mappingSettings.MetadataSettings.FolderName = selectedColumnName.Display
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.BatchScanCustoms
                    _mappingSettings.MetadataSettings.FileName = selectedColumnName.Display
                End If
            Else
                ' A typed name with no selected item becomes a CustomMetadata folder and file
                ' name. Unlike SaveColumns, this method does not add the name to the favourites.
                If String.IsNullOrEmpty((CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)) Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.FX
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.FX
                    _mappingSettings.MetadataSettings.FolderName = ""
                    _mappingSettings.MetadataSettings.FileName = ""
                Else
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomMetadata
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.CustomMetadata
                    _mappingSettings.MetadataSettings.FolderName = (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)
                    _mappingSettings.MetadataSettings.FileName = (CType(Me.ControlPanel.Controls(0), System.Windows.Forms.ComboBox).Text)
                End If
            End If

            ' The first group's TextBox at index 2 supplies both the alternate folder name and the
            ' alternate file name.
            _mappingSettings.MetadataSettings.AlternateFolderName = (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text)
            _mappingSettings.MetadataSettings.AlternateFileName = (CType(Me.ControlPanel.Controls(2), System.Windows.Forms.TextBox).Text)
            ' Same complete-groups-of-four walk as in SaveColumns.
            For index As Integer = 4 To Me.ControlPanel.Controls.Count Step 4
                If (index + 4) > Me.ControlPanel.Controls.Count Then
                    Exit For
                End If
                ' This cast sits outside the per-row Try. A non-GroupingCombobox at this position
                ' therefore reaches the outer Catch, skips Save and is rethrown.
                Dim selectedItem = CType(CType(Me.ControlPanel.Controls(index), GroupingCombobox).SelectedItem, GroupingColumns)
                Try
                    Dim columnGroup As String = (String.Empty)
                    Dim columnName As String = (String.Empty)
                    If selectedItem IsNot Nothing Then
                        If selectedItem.Group = "" Then
                            columnGroup = UIConstants.NOMAPPING
                        ElseIf selectedItem.Group = UIConstants.DIGITALBRIEFCASECUSTOMS Then
                            columnGroup = UIConstants.DIGITALBRIEFCASECUSTOMS
                        ElseIf selectedItem.Group = UIConstants.FILEPROPERTIES Then
                            columnGroup = UIConstants.FILEPROPERTIES
                        ElseIf selectedItem.Group = UIConstants.BATCHSCAN Then
                            columnGroup = UIConstants.BATCHSCANCUSTOMS
                        ElseIf selectedItem.Group = UIConstants.CUSTOMMETADATA Then
                            columnGroup = UIConstants.CUSTOMMETADATA
                        End If
                        columnName = IIf(selectedItem.Display = "", "", selectedItem.Display)
                    Else
                        If String.IsNullOrEmpty((CType(Me.ControlPanel.Controls(index), GroupingCombobox).Text)) Then
                            columnGroup = UIConstants.NOMAPPING
                        Else
                            columnGroup = UIConstants.CUSTOMMETADATA
                            columnName = (CType(Me.ControlPanel.Controls(index), GroupingCombobox).Text)
                        End If
                    End If
                    ' The values go to the MappingColumns constructor in the order (isMapped,
                    ' group, name, alternate). This differs from the order used by
                    ' MappingColumns.Add in SaveColumns, so take care if these calls are swapped.
                    Dim isMapped As String = (CType(Me.ControlPanel.Controls(index + 1), System.Windows.Forms.ComboBox).Text)
                    Dim alertrnate As String = (CType(Me.ControlPanel.Controls(index + 2), System.Windows.Forms.TextBox).Text)

                    ' Skips rows with an unmatched Group or a blank i+1 combo box, the same rule
                    ' as in SaveColumns.
                    If String.IsNullOrEmpty(columnGroup) = False And String.IsNullOrEmpty(isMapped) = False Then
                        _columnMappingList.Add(New MappingColumns(isMapped, columnGroup, columnName, alertrnate))
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE_SAVECOLUMNTEMPLATE, UIConstants.SAVECOLUMNTEMPLATE_CATEGORY2, ex.Message)
                End Try

            Next
            ' Save runs only after every row has been read, so an error in the outer block leaves
            ' the stored template unchanged.
            _mappingSettings.Save()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE_SAVECOLUMNTEMPLATE, UIConstants.SAVECOLUMNTEMPLATE_CATEGORY3, ex.Message)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Converts one mapping row into a ColumnInfo and appends it to _mappedColumnsList.
    ''' isDefaultColumn chooses SharePointDefaultColumns or UserDefinedColumns, and the type key
    ''' chooses where the value comes from. Errors are logged and the row is not added.
    ''' </summary>
    Private Sub AssignColumnMappingValue(ByVal name As String, ByVal value As String, ByVal alternate As String, ByVal type As String, ByVal isDefaultColumn As Boolean)
        Try
            Dim columnType As ColumnType = CType(IIf(isDefaultColumn, ColumnType.SharePointDefaultColumns, ColumnType.UserDefinedColumns), ColumnType)
            ' A type that matches no Case below keeps ColumnFrom.SPDefault, the same result as
            ' NOMAPPING.
            Dim columnFrom As ColumnFrom = ColumnFrom.SPDefault

            Select Case type
                Case UIConstants.NOMAPPING
                    columnFrom = ColumnFrom.SPDefault
                Case UIConstants.DIGITALBRIEFCASECUSTOMS
                    columnFrom = ColumnFrom.MetadataFile
                Case UIConstants.FILEPROPERTIES
                    columnFrom = ColumnFrom.FileProperties
                ' Rows saved with the BATCHSCAN group carry the BATCHSCANCUSTOMS key, and those
                ' rows resolve to ColumnFrom.UseFunction.
                Case UIConstants.BATCHSCANCUSTOMS
                    columnFrom = ColumnFrom.UseFunction
                Case UIConstants.CUSTOMMETADATA
                    columnFrom = ColumnFrom.CustomProperties
            End Select
            ' An alternate equal to the no-mapping display text, in any letter case, is stored as
            ' blank so it is not taken as a real alternate value.
            If String.Equals(alternate, UIConstants.NOMAPPING_TEXT, StringComparison.InvariantCultureIgnoreCase) Then
                alternate = ""
            End If
            ' The ColumnInfo constructor takes value before name.
            _mappedColumnsList.Add(New ColumnInfo(value, name, alternate, columnType, columnFrom))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE, UIConstants.ASSIGNCOLUMNMAPPINGVALUE_CATEGORY2, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when both checks pass. ValidateTargets runs only after ValidateControls
    ''' succeeds, so duplicate-target warnings are never shown on top of control errors.
    ''' </summary>
    Private Function IsColumnMappingValidate() As Boolean
        Dim isValidate As Boolean = True
        If ValidateControls() = False Then
            isValidate = False
        End If
        If isValidate = True Then
            If ValidateTargets() = False Then
                isValidate = False
            End If
        End If
        Return isValidate
    End Function
    ''' <summary>
    ''' Returns False when a combo box other than the one named controlName, at a position where
    ''' (index + 1) Mod 4 is 2 (indices 1, 5, 9 and so on), matches val after trimming and
    ''' lower-casing. The match is made on either its text or its SelectedItem.ToString(). On the
    ''' first match it shows a warning and moves focus to that combo box.
    ''' </summary>
    Private Function ValidateTargetColums(ByVal controlName As String, ByVal val As String) As Boolean
        Try
            Dim isCombExists As Boolean = False
            For Each control In (Me.ControlPanel.Controls)
                ' Example: the control at index 5 gives (5 + 1) Mod 4 = 2, so it is compared; the
                ' control at index 4 gives 1 and is ignored.
                Dim remainder As Integer = (Me.ControlPanel.Controls.IndexOf(control) + 1) Mod 4
                If remainder <> 0 And TypeOf control Is ComboBox Then
                    Dim combo = TryCast(control, ComboBox)

                    ' Combo boxes with no text and no selected item are skipped, so blank targets
                    ' never count as duplicates.
                    If String.IsNullOrEmpty(combo.Text) = False Or combo.SelectedItem IsNot Nothing Then
                        If remainder = 2 Then
                            ' The caller's own combo box is excluded by Name, so this check relies
                            ' on each combo box in the panel having a distinct Name.
                            If controlName <> combo.Name Then
                                If (combo.Text.Trim.ToLower.Equals(val.Trim.ToLower) Or (combo.SelectedItem IsNot Nothing AndAlso combo.SelectedItem.ToString.Trim.ToLower.Equals(val.Trim.ToLower))) Then
                                    MessageBox.Show(UIConstants.COLUMNMAPPING_VALIDATION_ERROR_MSG_1 + val + UIConstants.COLUMNMAPPING_VALIDATION_ERROR_MSG_2, UIConstants.COLUMNMAPPING_VALIDATION_ERROR_MSG_3, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    isCombExists = True
                                    combo.Focus()
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Return (IIf(isCombExists, False, True))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE_VALIDATETARGETCOLUMS, UIConstants.VALIDATETARGETCOLUMS_CATEGORY2, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Checks each enabled combo box at the (index + 1) Mod 4 = 2 positions against all the others
    ''' through ValidateTargetColums. It returns False at the first duplicate, so the user sees only
    ''' one warning at a time.
    ''' </summary>
    Private Function ValidateTargets() As Boolean
        Try
            For Each control In (Me.ControlPanel.Controls)
                Dim remainder As Integer = (Me.ControlPanel.Controls.IndexOf(control) + 1) Mod 4
                If remainder <> 0 And TypeOf control Is ComboBox Then
                    Dim combo As ComboBox = Nothing
                    combo = TryCast(control, ComboBox)
                    ' Disabled combo boxes are not checked themselves, but ValidateTargetColums
                    ' still compares other combo boxes against them.
                    If combo.Enabled Then
                        If remainder = 2 Then
                            If ValidateTargetColums(combo.Name, combo.Text.Trim()) = False Then
                                Return False
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE, UIConstants.VALIDATETARGETS_CATEGORY2, ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sets the mapping options to default column names taken from the metadata file, then rebuilds
    ''' the column list. IsDirty is set in Finally, so the page is marked changed even when an error
    ''' is logged.
    ''' </summary>
    Private Sub MappingSave()
        Try
            m_TaskSettings.MappingMetadata.ColumnMappingOptions = ColumnMappingOptions.DefaultColumnName
            m_TaskSettings.MappingMetadata.MetadataOption = MetadataOptions.MetadataFile

            SaveColumns()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIConstants.COLUMNMAPPINGPAGE_VALIDATETARGETCOLUMS, UIConstants.MAPPINGSAVE_CATEGORY2, ex.Message)
        Finally
            IsDirty = True
        End Try
    End Sub
#End Region
#Region "Document Content Type"
    ''' <summary>
    ''' Fills the document and folder content-type sources from their combo boxes. A grouped
    ''' selection stores its Display and Group, with BATCHSCAN stored as BATCHSCANCUSTOMS. Anything
    ''' else stores the combo text as NOMAPPING. There is no Try block, so a selected item that is
    ''' not a GroupingColumns makes the cast throw to the caller.
    ''' </summary>
    Private Sub SaveContentTypes()
        If CboDocumentContentType.SelectedItem IsNot Nothing Then
            Dim selectedDocContItem = CType(CboDocumentContentType.SelectedItem, GroupingColumns)
            If selectedDocContItem IsNot Nothing Then
                ' A document item needs both a Group and a Display to count as mapped. An item
                ' with a Group but an empty Display falls back to the typed text as NOMAPPING.
                If selectedDocContItem.Group <> "" Then
                    If selectedDocContItem.Display = "" Then
                        m_TaskSettings.DocumentContentType.Source = CboDocumentContentType.Text
                        m_TaskSettings.DocumentContentType.SourceType = UIConstants.NOMAPPING
                    Else
                        m_TaskSettings.DocumentContentType.Source = selectedDocContItem.Display
                        ' Example: selecting "Region" in the BATCHSCAN group stores Source
                        ' "Region" and SourceType BATCHSCANCUSTOMS. Any other group name is stored
                        ' unchanged.
                        m_TaskSettings.DocumentContentType.SourceType = IIf(selectedDocContItem.Group = UIConstants.BATCHSCAN, UIConstants.BATCHSCANCUSTOMS, selectedDocContItem.Group)
                    End If
                Else
                    m_TaskSettings.DocumentContentType.Source = CboDocumentContentType.Text
                    m_TaskSettings.DocumentContentType.SourceType = UIConstants.NOMAPPING
                End If
            Else
                m_TaskSettings.DocumentContentType.Source = CboDocumentContentType.Text
                m_TaskSettings.DocumentContentType.SourceType = UIConstants.NOMAPPING
            End If
        Else
            m_TaskSettings.DocumentContentType.Source = CboDocumentContentType.Text
            m_TaskSettings.DocumentContentType.SourceType = UIConstants.NOMAPPING
        End If

        ' Unlike the document branch above, a folder item with any non-empty Group is stored using
        ' its Display even when Display is empty.
        If cboFolderContentType.SelectedItem IsNot Nothing Then
            Dim selectedDocContItem = CType(cboFolderContentType.SelectedItem, GroupingColumns)
            If selectedDocContItem IsNot Nothing Then
                If selectedDocContItem.Group <> "" Then
                    m_TaskSettings.FolderContentType.Source = selectedDocContItem.Display
                    m_TaskSettings.FolderContentType.SourceType = IIf(selectedDocContItem.Group = UIConstants.BATCHSCAN, UIConstants.BATCHSCANCUSTOMS, selectedDocContItem.Group)
                Else
                    m_TaskSettings.FolderContentType.Source = cboFolderContentType.Text
                    m_TaskSettings.FolderContentType.SourceType = UIConstants.NOMAPPING
                End If
            Else
                m_TaskSettings.FolderContentType.Source = cboFolderContentType.Text
                m_TaskSettings.FolderContentType.SourceType = UIConstants.NOMAPPING
            End If
        Else
            m_TaskSettings.FolderContentType.Source = cboFolderContentType.Text
            m_TaskSettings.FolderContentType.SourceType = UIConstants.NOMAPPING
        End If
    End Sub

#End Region

#End Region
End Class
End Namespace
