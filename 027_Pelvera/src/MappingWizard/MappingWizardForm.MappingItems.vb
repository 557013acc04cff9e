' Shows metadata field mappings as rows of ItemsToMapListView and writes the edited rows back into
' DocumentMetadata. Each row holds the field in column 0, the option's display label in column 1,
' the option value in column 2 and the alternate value in column 3, and column 3's Tag records the
' alternate kind. The Add*SubItems helpers turn a stored option enum into those three columns. The
' Apply*Settings methods find a row by key and map its column-1 label back to an enum, so the
' Common label strings must match in both directions. Most failures are caught and logged, and a
' few are dropped without logging.
#Region "Imports"

Imports Pelvera.Windows.Application.Attributes
Imports Pelvera.Windows.Application
Imports Pelvera.DocKIT.Controls
Imports System.Globalization
Imports Pelvera.Windows.Application.Controls
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.Logging
#End Region

Namespace MappingWizard
Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form

#Region "Metadata"

    ''' <summary>
    ''' Updates the first selected row when bEdit is True, and otherwise appends a new row. In edit
    ''' mode SelectedItems(0) throws when nothing is selected; that exception, like any other here,
    ''' is caught and discarded without logging, so the list is left unchanged.
    ''' </summary>
    Private Sub AddOrUpdateMappingItem(ByVal text As String, ByVal destField As String, ByVal origSource As String, ByVal altSource As String, ByVal bEdit As Boolean)
        Dim li As ListViewItem
        Try

            If bEdit = True Then

                li = ItemsToMapListView.SelectedItems(0)
                li.SubItems(1).Text = destField
                li.SubItems(2).Text = origSource
                li.SubItems(3).Text = altSource
                ' Column 3's Tag marks the alternate kind: 0 for an empty alternate and 1 for a
                ' supplied value. AddUserUpdateSubItems uses the same codes and adds 2.
                If String.IsNullOrEmpty(altSource) Then
                    li.SubItems(3).Tag = 0
                Else
                    li.SubItems(3).Tag = 1
                End If

            Else
                ' Uses the Add(key, text, imageIndex) overload. The key is the proper-cased text
                ' and the shown text is the raw text, so "file owner" gets the key "File Owner"
                ' and image 1. IndexOfKey lookups match this key, not the shown text.
                li = ItemsToMapListView.Items.Add(StrConv(text, VbStrConv.ProperCase, CultureInfo.CurrentCulture.LCID), text, 1)
                li.SubItems.Add(destField)
                li.SubItems.Add(origSource)
                li.SubItems.Add(altSource)
                ' Puts the row in the first group. If the view has no groups, Groups(0) throws and
                ' the row stays added but ungrouped, and its column-3 Tag is not set.
                ItemsToMapListView.Groups(0).Items.Add(li)

                If String.IsNullOrEmpty(altSource) Then
                    li.SubItems(3).Tag = 0
                Else
                    li.SubItems(3).Tag = 1
                End If

                ' Selects the new row, so a later edit or remove call acts on it.
                li.Selected = True

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prepares form state for editing the selected row and then opens SetValueForm modally with
    ''' this form as owner. Rows of one template name are never editable here.
    ''' </summary>
    Private Sub EditSelectedMapping()
        Dim dgSelectClmn As SetValueForm, dr As DialogResult, selItem As ListViewItem
        Try

            ' A Nothing TemplateName throws here; the exception is caught and logged, and no
            ' dialog opens.
            If TemplateName.Equals("DocumentTemplate3.dot") Then
                Exit Sub
            End If

            ' Requires a selection. With none, SelectedItems(0) throws and the failure is only
            ' logged.
            selItem = ItemsToMapListView.SelectedItems(0)
            dgSelectClmn = New SetValueForm(Me)
            ' These form fields are assigned before LoadSelectedItem runs and before the dialog
            ' opens, so anything reading them while loading sees edit mode, the row count as the
            ' limit and the selected row's index.
            IsAutoloadSourceTextbox = 0
            MaxDGColumnsCount = ItemsToMapListView.Items.Count
            dgIsEditOption = True
            IsAutoOnLoad = selItem.Index
            LoadSelectedItem()
            dr = dgSelectClmn.ShowDialog(Me)
            ' Only Cancel is handled here. Any other result leaves the dialog's effects to code
            ' outside this method.
            If dr = Windows.Forms.DialogResult.Cancel Then

                dgSelectClmn.Close()
                IsCancel = True

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EditColumn", "ExceptionLocation1", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the column mapping has a creation-date entry and a modified-by entry, adding one
    ''' built from the Common titles when none is present. Any exception is swallowed.
    ''' </summary>
    Private Sub EnsureDefaultColumns()
        Dim requireSystemDateColumns As IEnumerable(Of MappingColumns), requireSystemUserColumns As IEnumerable(Of MappingColumns)
        Try

            ' Matches DestinationField against a fixed literal, ignoring case. The surrounding
            ' From…In clause only passes the Where results through, and Count enumerates them. A
            ' second call adds nothing only if the column built below has a DestinationField equal
            ' to this literal.
            requireSystemDateColumns = From clmns As MappingColumns In DocumentMetadata.ColumnMapping.Columns.Where(Function(requireCheck) requireCheck.DestinationField.Equals("File creation date", StringComparison.InvariantCultureIgnoreCase))
            If requireSystemDateColumns.Count = 0 Then

                DocumentMetadata.ColumnMapping.Columns.Add(New MappingColumns(Common.SystemDateListTitle, Common.SystemDateListTitle, Common.SystemDateTypeListTitle, ""))

            End If

            ' Same check as above for the user column, against a different literal. Each check
            ' stands alone, so either column can be added without the other.
            requireSystemUserColumns = From clmns As MappingColumns In DocumentMetadata.ColumnMapping.Columns.Where(Function(requireCheck) requireCheck.DestinationField.Equals("File modified by", StringComparison.InvariantCultureIgnoreCase))
            If requireSystemUserColumns.Count = 0 Then

                DocumentMetadata.ColumnMapping.Columns.Add(New MappingColumns(Common.SystemUserListTitle, Common.SystemUserListTitle, Common.SystemUserTypeListTitle, ""))

            End If

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected row and moves the selection to a neighbor. Row 0 is never removed;
    ''' AddFileNameItem and AddDefaultFileNameItem put the file-name row there.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Dim selectedItem As ListViewItem, indexOf As Integer
        Try

            If ItemsToMapListView.SelectedItems.Count > 0 Then

                selectedItem = ItemsToMapListView.SelectedItems(0)
                If selectedItem.Index > 0 Then

                    ' The index is captured before removal, because after Remove the item no
                    ' longer has a valid Index.
                    indexOf = selectedItem.Index
                    ItemsToMapListView.Items.Remove(ItemsToMapListView.SelectedItems(0))
                    ' Selects the row that moved into the removed slot, or the new last row if the
                    ' removed row was last. With 5 rows, removing index 2 selects the new index 2
                    ' (formerly 3), and removing index 4 makes the count 4, so index 3 is
                    ' selected. Since the removed index was at least 1, indexOf - 1 never goes
                    ' below 0.
                    If indexOf < ItemsToMapListView.Items.Count Then

                        ItemsToMapListView.Items(indexOf).Selected = True

                    Else

                        ItemsToMapListView.Items(indexOf - 1).Selected = True

                    End If

                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SortColumns_Click", "RemoveMapping", ex.Message)
        Finally
            ' Runs in Finally, so the flag is set even when nothing was selected, row 0 was chosen
            ' or removal threw.
            isMappingDeleted = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list as a single file-name row whose columns come from the saved
    ''' FileNameOption, FileName and AlternateFileName.
    ''' </summary>
    Public Sub AddFileNameItem()
        Try

            ' Clearing first ensures the file-name row lands at index 0.
            ItemsToMapListView.Items.Clear()
            ItemsToMapListView.SmallImageList = PropertyImageList
            Dim mappedValueListItem As ListViewItem, grp As ListViewGroup

            mappedValueListItem = New ListViewItem(Common.FileNameField, 1)
            ' Name is the key that ApplyFileNameSettings looks up with IndexOfKey. Without it the
            ' settings would never be written back.
            mappedValueListItem.Name = Common.FileNameField

            grp = ItemsToMapListView.Groups(0)
            grp.Items.Add(mappedValueListItem)
            ItemsToMapListView.Items.Add(mappedValueListItem)
            ' Columns 1–3 are only appended after the row is in the list. If the option matches no
            ' case, the row keeps only column 0.
            AddNameOptionSubItems(mappedValueListItem, DocumentMetadata.MetadataSettings.FileNameOption, DocumentMetadata.MetadataSettings.FileName, DocumentMetadata.MetadataSettings.AlternateFileName)
            mappedValueListItem.Selected = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("FillDocumentTypeMatadata", "SortColumns_Click", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same as AddFileNameItem but always shows the UseOriginal state: the ImportEmpty label, a
    ''' blank value and the saved alternate, whatever FileNameOption currently holds.
    ''' </summary>
    Public Sub AddDefaultFileNameItem()
        Try

            ItemsToMapListView.Items.Clear()
            ItemsToMapListView.SmallImageList = PropertyImageList
            Dim fileLeafRefItem As ListViewItem, defaultGroup As ListViewGroup

            fileLeafRefItem = New ListViewItem(Common.FileNameField, 1)
            fileLeafRefItem.Name = Common.FileNameField
            defaultGroup = ItemsToMapListView.Groups(0)
            defaultGroup.Items.Add(fileLeafRefItem)
            ItemsToMapListView.Items.Add(fileLeafRefItem)

            AddNameOptionSubItems(fileLeafRefItem, MetadataNameOptions.UseOriginal, DocumentMetadata.MetadataSettings.FileName, DocumentMetadata.MetadataSettings.AlternateFileName)
            fileLeafRefItem.Selected = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SortColumns_Click", "FillDefaultItemsToMapping", ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Appends the label, value and alternate columns for a file-name option, in that order, so
    ''' they become columns 1, 2 and 3. The label must be one that ApplyFileNameSettings recognizes
    ''' for the option to round-trip. For example, UseFolderName with osv "Dept" shows
    ''' UseFolderNameDisplayName and "Dept", which Apply maps back to UseFolderName and "Dept".
    ''' </summary>
    Private Sub AddNameOptionSubItems(ByVal li As ListViewItem, ByVal otn As MetadataNameOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                ' UseOriginal always shows a blank value, discarding osv. Its ImportEmpty label
                ' reaches Case Else on the way back, which also gives UseOriginal and a blank
                ' name.
                Case MetadataNameOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataNameOptions.UseDatabaseValue

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataNameOptions.UseCharacterValue

                    li.SubItems.Add(Common.CharacterOptionDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataNameOptions.UseFolderCorrespondingMetadataValue

                    li.SubItems.Add(Common.UseFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataNameOptions.UseFileName

                    li.SubItems.Add(Common.UseFileNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataNameOptions.UseFolderName

                    li.SubItems.Add(Common.UseFolderNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for a date-update option and then tags the row with the date list
    ''' title. The labels match those that ApplyFileCreatedDateSettings maps back.
    ''' </summary>
    Private Sub AddDateUpdateSubItems(ByVal li As ListViewItem, ByVal otn As MetadataSystemDateUpdateOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                Case MetadataSystemDateUpdateOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemDateUpdateOptions.UseDatabaseValue

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemDateUpdateOptions.UseFileCreatedDate

                    li.SubItems.Add(Common.UseFileCreatedDateDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemDateUpdateOptions.UseFileModifiedDate

                    li.SubItems.Add(Common.UseFileModifiedDateDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                ' SetToToday shows ImportTodayDate but still keeps osv in column 2, and Apply
                ' copies it back unchanged.
                Case MetadataSystemDateUpdateOptions.SetToToday

                    li.SubItems.Add(Common.ImportTodayDate)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemDateUpdateOptions.UseFolderCorresponding

                    li.SubItems.Add(Common.ImportFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

            End Select
            ' Sets Tag, not Name. ApplyFileCreatedDateSettings finds the row by key (Name), so the
            ' caller must set the key for the row to be found.
            li.Tag = Common.SystemDateListTitle
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for a user-update option, tags the row with the user list title
    ''' and encodes the alternate kind in column 3's Tag.
    ''' </summary>
    Private Sub AddUserUpdateSubItems(ByVal li As ListViewItem, ByVal otn As MetadataSystemUserUpdateOptions, ByVal osv As String, ByVal asv As String, ByVal alternateValueType As AlternatevlaueType)
        Try

            Select Case otn

                Case MetadataSystemUserUpdateOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemUserUpdateOptions.UseDatabaseValue

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemUserUpdateOptions.SetToCurrentUser

                    li.SubItems.Add(Common.CurrentUser)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataSystemUserUpdateOptions.UseFolderCorresponding

                    li.SubItems.Add(Common.ImportFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

            End Select

            ' Runs after the Select whichever case matched, including none.
            li.Tag = Common.SystemUserListTitle

            ' Maps the alternate kind to 0, 1 or 2, and any other kind to 0. If no case above
            ' matched, SubItems(3) does not exist, so the assignment throws and is logged.
            If alternateValueType = AlternatevlaueType.Default Then

                li.SubItems(3).Tag = 0

            ElseIf alternateValueType = AlternatevlaueType.Value Then

                li.SubItems(3).Tag = 1

            ElseIf alternateValueType = AlternatevlaueType.System Then

                li.SubItems(3).Tag = 2

            Else

                li.SubItems(3).Tag = 0

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for a content-type option, using the same labels and value rules
    ''' as AddNameOptionSubItems.
    ''' </summary>
    Private Sub AddContentTypeSubItems(ByVal li As ListViewItem, ByVal otn As MetadataContentTypeOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                Case MetadataContentTypeOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentTypeOptions.UseDatabaseValue

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentTypeOptions.UseCharacterValue

                    li.SubItems.Add(Common.CharacterOptionDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentTypeOptions.UseFolderCorrespondingMetadataValue

                    li.SubItems.Add(Common.UseFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentTypeOptions.UseFileName

                    li.SubItems.Add(Common.UseFileNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentTypeOptions.UseFolderName

                    li.SubItems.Add(Common.UseFolderNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for an approval-status option. The listed cases follow the usual
    ''' label, value and alternate pattern, and every other status is shown as a direct value.
    ''' </summary>
    Private Sub AddApprovalStatusSubItems(ByVal li As ListViewItem, ByVal otn As MetadataContentApprovalStatusOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                Case MetadataContentApprovalStatusOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentApprovalStatusOptions.UseFolderCorrespondingMetadataValue

                    li.SubItems.Add(Common.UseFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentApprovalStatusOptions.UseFileName

                    li.SubItems.Add(Common.UseFileNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataContentApprovalStatusOptions.UseFolderName

                    li.SubItems.Add(Common.UseFolderNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                ' For unlisted statuses, column 2 holds the enum member's name rather than osv, so
                ' osv is ignored here. An undefined numeric value shows its number.
                Case Else

                    li.SubItems.Add(Common.ImportField)
                    ' A member whose name equals Common.Checkin, ignoring case, is shown with its
                    ' display name instead of the raw member name.
                    If String.Equals(otn.ToString(), Common.Checkin, StringComparison.InvariantCultureIgnoreCase) Then

                        li.SubItems.Add(Common.CheckInDisplayName)

                    Else

                        li.SubItems.Add(otn.ToString())

                    End If

                    li.SubItems.Add(asv)
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for an approver-comment option. Any option not listed falls to
    ''' ImportField with osv as the value.
    ''' </summary>
    Private Sub AddApproverCommentSubItems(ByVal li As ListViewItem, ByVal otn As MetadataApproverCommentOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                Case MetadataApproverCommentOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataApproverCommentOptions.UseFolderCorrespondingMetadataValue

                    li.SubItems.Add(Common.UseFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataApproverCommentOptions.UseFileName

                    li.SubItems.Add(Common.UseFileNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataApproverCommentOptions.UseFolderName

                    li.SubItems.Add(Common.UseFolderNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case Else

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the three columns for a check-in comment option. Any option not listed shows
    ''' ImportField with osv.
    ''' </summary>
    Private Sub AddCheckInCommentSubItems(ByVal li As ListViewItem, ByVal otn As MetadataCheckInCommentOptions, ByVal osv As String, ByVal asv As String)
        Try

            Select Case otn

                Case MetadataCheckInCommentOptions.UseOriginal

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add("")
                    li.SubItems.Add(asv)

                    Exit Select

                ' UseCharacterValue shares the ImportEmpty label with UseOriginal, so the two rows
                ' differ only in column 2: osv here versus blank there.
                Case MetadataCheckInCommentOptions.UseCharacterValue

                    li.SubItems.Add(Common.ImportEmpty)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataCheckInCommentOptions.UseFolderCorrespondingMetadataValue

                    li.SubItems.Add(Common.UseFolderCorrespondingMetadataValue)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataCheckInCommentOptions.UseFileName

                    li.SubItems.Add(Common.UseFileNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case MetadataCheckInCommentOptions.UseFolderName

                    li.SubItems.Add(Common.UseFolderNameDisplayName)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

                    Exit Select

                Case Else

                    li.SubItems.Add(Common.ImportField)
                    li.SubItems.Add(osv)
                    li.SubItems.Add(asv)

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SetMappingValue", "SortColumns_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the file-name row back into MetadataSettings. If no row has the FileNameField key, the
    ''' settings are left untouched.
    ''' </summary>
    Private Sub ApplyFileNameSettings()
        Dim fileNameMappedItemIndex As Integer, selMappedItem As ListViewItem, optionName As String, optionValue As String, alternateValue As String,
            ex1 As Exception, ex2 As Exception
        Try

            fileNameMappedItemIndex = ItemsToMapListView.Items.IndexOfKey(Common.FileNameField)
            ' The inner handler catches failures while reading columns and assigning settings, so
            ' the outer handler is reached only by failures in the key lookup.
            Try

                If fileNameMappedItemIndex <> -1 Then

                    selMappedItem = ItemsToMapListView.Items(fileNameMappedItemIndex)
                    ' Assumes the row has columns 1–3. A row built from an unmatched option has
                    ' only column 0, so this throws and is logged under Catch(1).
                    optionName = selMappedItem.SubItems(1).Text
                    optionValue = selMappedItem.SubItems(2).Text
                    alternateValue = selMappedItem.SubItems(3).Text

                    ' The label decides the option. Any label not listed, including ImportEmpty
                    ' and labels from other option sets, resets to UseOriginal with a blank name.
                    Select Case optionName

                        Case Common.UseFileNameDisplayName

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseFileName
                            DocumentMetadata.MetadataSettings.FileName = optionValue

                        Case Common.UseFolderNameDisplayName

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseFolderName
                            DocumentMetadata.MetadataSettings.FileName = optionValue

                        Case Common.ImportField

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseDatabaseValue
                            DocumentMetadata.MetadataSettings.FileName = optionValue

                        Case Common.UseFolderCorrespondingMetadataValue

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseFolderCorrespondingMetadataValue
                            DocumentMetadata.MetadataSettings.FileName = optionValue

                        Case Common.CharacterOptionDisplayName

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseCharacterValue
                            DocumentMetadata.MetadataSettings.FileName = optionValue

                        Case Else

                            DocumentMetadata.MetadataSettings.FileNameOption = MetadataNameOptions.UseOriginal
                            DocumentMetadata.MetadataSettings.FileName = ""

                    End Select

                    ' The alternate is copied for every option, including UseOriginal.
                    DocumentMetadata.MetadataSettings.AlternateFileName = alternateValue

                End If
            Catch ex As Exception
                ex1 = ex
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFileNameSetting()", "Catch(1)", ex.Message)
            End Try
        Catch ex As Exception
            ex2 = ex
            ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFileNameSetting()", "Catch(2)", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the row keyed by the date list title back into the creation-date settings. If that row
    ''' is absent, nothing changes.
    ''' </summary>
    Private Sub ApplyFileCreatedDateSettings()
        Dim fileNameMappedItemIndex As Integer, selMappedItem As ListViewItem, optionName As String, optionValue As String, alternateValue As String,
            ex1 As Exception, ex2 As Exception
        Try

            fileNameMappedItemIndex = ItemsToMapListView.Items.IndexOfKey(Common.SystemDateListTitle)
            Try

                If fileNameMappedItemIndex <> -1 Then

                    selMappedItem = ItemsToMapListView.Items(fileNameMappedItemIndex)
                    optionName = selMappedItem.SubItems(1).Text
                    optionValue = selMappedItem.SubItems(2).Text
                    alternateValue = selMappedItem.SubItems(3).Text
                    ' The flag is set before the Select so every recognized label leaves it True.
                    ' Only Case Else clears it.
                    DocumentMetadata.MetadataSettings.ImportFileCreatedDate = True
                    Select Case optionName

                        Case Common.UseFileCreatedDateDisplayName

                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseFileCreatedDate
                            DocumentMetadata.MetadataSettings.FileCreatedDate = optionValue

                        Case Common.UseFileModifiedDateDisplayName

                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseFileModifiedDate
                            DocumentMetadata.MetadataSettings.FileCreatedDate = optionValue

                        Case Common.ImportTodayDate

                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.SetToToday
                            DocumentMetadata.MetadataSettings.FileCreatedDate = optionValue

                        Case Common.ImportFolderCorrespondingMetadataValue

                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseFolderCorresponding
                            DocumentMetadata.MetadataSettings.FileCreatedDate = optionValue

                        Case Common.ImportField

                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseDatabaseValue
                            DocumentMetadata.MetadataSettings.FileCreatedDate = optionValue


                        ' An unrecognized label, such as the ImportEmpty shown for UseOriginal,
                        ' turns the import off, resets the option and blanks the date. For
                        ' example, a row built from SetToToday shows ImportTodayDate and comes
                        ' back as SetToToday with the flag True.
                        Case Else

                            DocumentMetadata.MetadataSettings.ImportFileCreatedDate = False
                            DocumentMetadata.MetadataSettings.FileCreatedDateOptions = MetadataSystemDateUpdateOptions.UseOriginal
                            DocumentMetadata.MetadataSettings.FileCreatedDate = ""

                    End Select

                    ' Copied even when the import flag was just cleared, so the alternate survives
                    ' a reset.
                    DocumentMetadata.MetadataSettings.AlternateFileCreatedDate = alternateValue

                End If
            Catch ex As Exception
                ex1 = ex
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFileCreatedDateSetting()", "Catch(1)", ex.Message)
            End Try
        Catch ex As Exception
            ex2 = ex
            ErrorLog.ActiveErrorLogWriter.WriteToLog("GetFileCreatedDateSetting()", "Catch(2)", ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
