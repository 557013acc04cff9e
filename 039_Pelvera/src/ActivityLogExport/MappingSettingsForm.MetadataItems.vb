' Maintains a comma-separated name-to-value mapping table and a list of folder and file metadata
' rows on the export mapping settings form. SaveEntry reads names and a mapped value from two text
' boxes, uses ContainsName to reject any name already present in any row, and then either merges
' the names into the row found for that value or adds a new row; every handler that changes the
' table sets IsModified and SettingsChanged. PopulateMetadataItems fills the metadata list from
' MetadataDefaults.MetadataSettings through the Add*SubItems helpers, each of which appends
' option, value and alternate subitems at positions 1 to 3. UpdateListItem and
' SaveSelectedItemSettings later read and write those same positions, so they depend on that
' column layout.
Imports System.Text
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting
Imports ExportWizard
Imports Logging

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState

#Region "Folder"
    ''' <summary>
    ''' Validates and stores one mapping entry. The names come from DetailTextBox as a comma list
    ''' and the mapped value comes from SearchTextBox. Every exit path, including the early Exit Sub
    ''' warnings, runs the Finally block, which clears the check marks and selections in both lists.
    ''' </summary>
    Private Sub SaveEntry(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim names As String = DetailTextBox.Text.Trim
            Dim mappedValue As String = SearchTextBox.Text.Trim
            Dim nameExists As Boolean = False
            Dim existingName As String = ""
            Dim nameList As List(Of String) = New List(Of String)
            ' Split keeps any spaces around each piece, so "Alpha, Beta" yields "Alpha" and "
            ' Beta". ContainsName trims before it compares, and the new-row path trims before it
            ' stores.
            Dim nameArray As String() = names.Split(","c)
            nameList.AddRange(nameArray)
            ' The duplicate scan runs before the empty checks. If the names box is blank, the user
            ' still sees the "enter names" warning first because of the order of the checks below.
            For Each entryName In nameList
                If ContainsName(entryName) Then
                    existingName = entryName
                    nameExists = True
                    Exit For
                End If
            Next
            If String.IsNullOrWhiteSpace(names) Then
                MessageBox.Show(Strings2.EnterNamesMessage, Strings2.WarningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrWhiteSpace(mappedValue) Then
                MessageBox.Show(Strings2.EnterMappedValueMessage, Strings2.WarningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' A single name that already appears in any row, compared trimmed and
            ' case-insensitively, blocks the whole entry. Nothing is partially added.
            If nameExists Then
                MessageBox.Show(Strings2.NameAlreadyMappedPrefix + existingName + Strings2.NameAlreadyMappedSuffix, Strings2.WarningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Rows.Find looks the row up by the table's primary key, using the mapped value. It
            ' returns Nothing when no row has that key, which sends control to the new-row branch.
            Dim row As DataRow = MappingTable.Rows.Find(mappedValue)
            If row IsNot Nothing Then
                ' Button2 (No) is the default, so pressing Enter declines the merge.
                Dim answer As DialogResult = MessageBox.Show(Strings2.EntryExistsPrefix + mappedValue + Strings2.EntryExistsSuffix, Strings2.ConfirmCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If answer = DialogResult.Yes Then
                    ' Column 0 holds the comma-separated names for the row, in the same format
                    ' this method writes.
                    Dim existingNames As String = row(0).ToString
                    Dim existingArray As String() = existingNames.Split(","c)
                    Dim existingList As List(Of String) = New List(Of String)
                    existingList.AddRange(existingArray)
                    Dim newNames As StringBuilder = New StringBuilder
                    For Each newName In nameList
                        ' A name is skipped if the row already holds it exactly, or holds it with
                        ' Strings2.NamePrefix in front. Both checks use List.Contains, which is
                        ' exact and case-sensitive.
                        If Not existingList.Contains(newName.Trim) Then
                            If Not existingList.Contains(Strings2.NamePrefix & newName.Trim) Then
                                ' The name is appended as it came from Split, untrimmed, followed
                                ' by the list separator.
                                newNames.Append(newName)
                                newNames.Append(Strings2.ListSeparator)
                            End If
                        End If
                    Next
                    ' A builder length of 0 means no name survived the filter, so the row is left
                    ' unchanged.
                    If newNames.Length > 1 Then
                        ' After trimming, the trailing commas are removed and the new names are
                        ' combined with the old column 0 text through MergeFormat. For example,
                        ' old "Alpha" plus new "Beta, " becomes MergeFormat applied to "Alpha" and
                        ' "Beta".
                        row(0) = String.Format(Strings2.MergeFormat, row(0), newNames.ToString.Trim.TrimEnd(","c))
                    End If
                End If
            Else
                ' New row: each name is trimmed and joined into column 0, and the mapped value
                ' goes into column 1. Find has already shown that no row exists for this value.
                row = MappingTable.NewRow()
                Dim allNames As StringBuilder = New StringBuilder
                For Each nameItem In nameList
                    allNames.Append(nameItem.Trim)
                    allNames.Append(Strings2.ListSeparator)
                Next
                row(0) = allNames.ToString.Trim.TrimEnd(","c)
                row(1) = mappedValue
                MappingTable.Rows.Add(row)
            End If
            ' This point is also reached when the user answers No to the merge. The boxes are
            ' still cleared and both modified flags are still set.
            DetailTextBox.Text = ""
            SearchTextBox.Text = ""
            IsModified = True
            SettingsChanged = True
        Catch ex As Exception
            ' Failures are only logged here. No message box is shown, and the selection clearing
            ' in Finally still runs.
            LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource, Strings2.SaveEntryLogContext, ex.Message)
        Finally
            ClearListViewSelection(ItemsListView)
            ClearListSelection(SelectionListView)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens the comma lists in column 0 of every row into one list. It returns True on the
    ''' first entry that equals nameToFind after both are trimmed, using an invariant,
    ''' case-insensitive comparison. For example, with a row "Alpha, Beta", the input " beta "
    ''' matches. An empty table returns False.
    ''' </summary>
    Private Function ContainsName(ByVal nameToFind As String) As Boolean
        Dim allNames As List(Of String) = New List(Of String)
        For Each row As DataRow In MappingTable.Rows
            Dim rowNames As String = row(0).ToString
            Dim rowNameArray As String() = rowNames.Split(","c)
            allNames.AddRange(rowNameArray)
        Next
        For Each existingName In allNames
            If String.Equals(existingName.Trim, nameToFind.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes every check mark and then every selection from the given ListView, leaving the items
    ''' themselves in place.
    ''' </summary>
    Private Sub ClearListViewSelection(ByVal targetList As ListView)
        For Each checkedEntry In targetList.CheckedItems
            Dim checkedItem As ListViewItem = CType(checkedEntry, ListViewItem)
            checkedItem.Checked = False
        Next
        For Each selectedEntry In targetList.SelectedItems
            Dim selectedItem As ListViewItem = CType(selectedEntry, ListViewItem)
            selectedItem.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' The reset and reload buttons both call the same ReloadLists routine.
    ''' </summary>
    Private Sub HandleResetClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReloadLists()
    End Sub

    Private Sub HandleReloadClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReloadLists()
    End Sub

    ''' <summary>
    ''' Removes the grid row at the index of the first selected row. Then AcceptChanges on
    ''' MappingTable commits the table's pending row states, and the form is flagged as modified.
    ''' </summary>
    Private Sub RemoveSelectedRow2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RecordsGrid.SelectedCells.Count > 0 Then
            Dim rowIndex As Integer = RecordsGrid.SelectedRows(0).Index
            RecordsGrid.Rows.RemoveAt(rowIndex)
            MappingTable.AcceptChanges()
            IsModified = True
            SettingsChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the whole mapping table and commits the change with AcceptChanges, so no deleted-row
    ''' state remains. The form is then flagged as modified.
    ''' </summary>
    Private Sub ClearAllRows3(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MappingTable.Rows.Clear()
        MappingTable.AcceptChanges()
        IsModified = True
        SettingsChanged = True
    End Sub

    ''' <summary>
    ''' Edits the selected metadata row when isEdit is True, or appends a new custom row to the
    ''' third group otherwise. Subitem 1 holds the option label, subitem 2 the value, and subitem 3
    ''' the alternate value, which is the layout the Add*SubItems helpers build.
    ''' </summary>
    Private Sub UpdateListItem(ByVal itemName As String, ByVal optionText As String, ByVal valueText As String, ByVal isEdit As Boolean, ByVal alternateValue As String)
        Try
            If isEdit Then
                ' Edit mode needs a selected entry. With none, Item(0) throws and the Catch logs
                ' the error and shows it to the user.
                Dim selectedItem As ListViewItem = MetadataListView.SelectedItems.Item(0)
                selectedItem.SubItems(1).Text = optionText
                selectedItem.SubItems(2).Text = valueText
                ' Standard rows, up to LastStandardItemIndex, and any row whose option is the
                ' suffix label keep an alternate value. Subitem 3 is created if the row has only
                ' three columns.
                If selectedItem.Index <= LastStandardItemIndex OrElse String.Equals(optionText, Strings2.SuffixWithLabel, StringComparison.InvariantCultureIgnoreCase) Then
                    If selectedItem.SubItems.Count > 3 Then
                        selectedItem.SubItems(3).Text = alternateValue
                    Else
                        selectedItem.SubItems.Add(alternateValue)
                    End If
                    ' The Tag on subitem 3 records whether a real alternate exists. It is 1 for
                    ' any text other than the not-applicable label, and 0 for that label.
                    If Not String.Equals(alternateValue, Strings2.NotApplicableText, StringComparison.InvariantCultureIgnoreCase) Then
                        selectedItem.SubItems(3).Tag = 1
                    Else
                        selectedItem.SubItems(3).Tag = 0
                    End If
                Else
                    ' In this branch the row is past the standard range and its option is not the
                    ' suffix label. Its alternate column is blanked, or added as empty, so subitem
                    ' 3 always exists after an edit.
                    If selectedItem.Index > LastStandardItemIndex Then
                        If selectedItem.SubItems.Count > 3 Then
                            selectedItem.SubItems(3).Text = ""
                        Else
                            selectedItem.SubItems.Add("")
                        End If
                    End If
                End If
            Else
                ' The row's key is the raw itemName and its text is the proper-cased form, so "due
                ' date" is shown as "Due Date". An image index of -1 means the row shows no image.
                Dim newItem As ListViewItem = MetadataListView.Items.Add(StrConv(itemName, VbStrConv.ProperCase), itemName, -1)
                newItem.SubItems.Add(optionText)
                newItem.SubItems.Add(valueText)
                ' Only suffix-option rows get an alternate subitem when they are added. Other new
                ' rows have three columns until they are edited.
                If String.Equals(optionText, Strings2.SuffixWithLabel, StringComparison.InvariantCultureIgnoreCase) Then
                    newItem.SubItems.Add(alternateValue)
                End If
                ' Groups(2) holds the custom rows, while Groups(0) and Groups(1) hold the folder
                ' and file rows built by PopulateMetadataItems. Selecting the new row makes it the
                ' target of the next edit.
                MetadataListView.Groups(2).Items.Add(newItem)
                newItem.Selected = True
            End If
        Catch ex As Exception
            ' Unlike the sub-item builders, this method both logs the failure and shows the
            ' exception message to the user.
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, "UpdateListItem", ex.Message)
            MessageBox.Show(ex.Message, Strings2.WarningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the metadata list from scratch: 6 folder rows using image 0 and 8 file rows using
    ''' image 1. Each row then gets its three subitems from MetadataDefaults.MetadataSettings
    ''' through the helper that matches its field type.
    ''' </summary>
    Public Sub PopulateMetadataItems()
        MetadataListView.Items.Clear()
        MetadataListView.SmallImageList = MetadataImageList
        Dim folderNameItem As ListViewItem = New ListViewItem(Strings2.NameLabel, 0)
        Dim fileNameItem As ListViewItem = New ListViewItem(Strings2.NameLabel, 1)
        Dim folderCreatedDateItem As ListViewItem = New ListViewItem(Strings2.CreatedDateLabel, 0)
        Dim fileCreatedDateItem As ListViewItem = New ListViewItem(Strings2.CreatedDateLabel, 1)
        Dim folderModifiedDateItem As ListViewItem = New ListViewItem(Strings2.ModifiedDateLabel, 0)
        Dim fileModifiedDateItem As ListViewItem = New ListViewItem(Strings2.ModifiedDateLabel, 1)
        Dim folderCreatedByItem As ListViewItem = New ListViewItem(Strings2.CreatedByLabel, 0)
        Dim fileCreatedByItem As ListViewItem = New ListViewItem(Strings2.CreatedByLabel, 1)
        Dim folderModifiedByItem As ListViewItem = New ListViewItem(Strings2.ModifiedByLabel, 0)
        Dim fileModifiedByItem As ListViewItem = New ListViewItem(Strings2.ModifiedByLabel, 1)
        Dim folderContentTypeItem As ListViewItem = New ListViewItem(Strings2.ContentTypeLabel, 0)
        Dim fileContentTypeItem As ListViewItem = New ListViewItem(Strings2.ContentTypeLabel, 1)
        Dim checkInCommentItem As ListViewItem = New ListViewItem(Strings2.CheckInCommentLabel, 1)
        Dim discussionDateItem As ListViewItem = New ListViewItem(Strings2.LastUpdatedDateLabel, 1)
        ' The list view's first two groups must already exist. Groups(0) receives the folder rows
        ' and Groups(1) the file rows.
        Dim folderGroup As ListViewGroup = MetadataListView.Groups(0)
        Dim fileGroup As ListViewGroup = MetadataListView.Groups(1)
        folderGroup.Items.Add(folderNameItem)
        folderGroup.Items.Add(folderCreatedDateItem)
        folderGroup.Items.Add(folderModifiedDateItem)
        folderGroup.Items.Add(folderCreatedByItem)
        folderGroup.Items.Add(folderModifiedByItem)
        folderGroup.Items.Add(folderContentTypeItem)
        fileGroup.Items.Add(fileNameItem)
        fileGroup.Items.Add(fileCreatedDateItem)
        fileGroup.Items.Add(fileModifiedDateItem)
        fileGroup.Items.Add(fileCreatedByItem)
        fileGroup.Items.Add(fileModifiedByItem)
        fileGroup.Items.Add(fileContentTypeItem)
        fileGroup.Items.Add(checkInCommentItem)
        fileGroup.Items.Add(discussionDateItem)
        ' The order of these Add calls fixes the row indexes: the folder rows come first at 0 to
        ' 5, then the file rows at 6 to 13. UpdateListItem compares these indexes with
        ' LastStandardItemIndex.
        MetadataListView.Items.Add(folderNameItem)
        AddNameSubItems(folderNameItem, MetadataDefaults.MetadataSettings.FolderNameOption, MetadataDefaults.MetadataSettings.FolderName, MetadataDefaults.MetadataSettings.AlternateFolderName)
        MetadataListView.Items.Add(folderCreatedDateItem)
        AddDateSubItems(folderCreatedDateItem, MetadataDefaults.MetadataSettings.FolderCreatedDateOptions, MetadataDefaults.MetadataSettings.FolderCreatedDate, MetadataDefaults.MetadataSettings.AlternateFolderCreatedDate)
        MetadataListView.Items.Add(folderModifiedDateItem)
        AddDateSubItems(folderModifiedDateItem, MetadataDefaults.MetadataSettings.FolderModifiedDateOptions, MetadataDefaults.MetadataSettings.FolderModifiedDate, MetadataDefaults.MetadataSettings.AlternateFolderModifiedDate)
        MetadataListView.Items.Add(folderCreatedByItem)
        AddUserSubItems(folderCreatedByItem, MetadataDefaults.MetadataSettings.FolderCreatedByOptions, MetadataDefaults.MetadataSettings.FolderCreatedBy, MetadataDefaults.MetadataSettings.AlternateFolderCreatedBy, MetadataDefaults.MetadataSettings.AlternateFolderCreatedByType)
        MetadataListView.Items.Add(folderModifiedByItem)
        AddUserSubItems(folderModifiedByItem, MetadataDefaults.MetadataSettings.FolderModifiedByOptions, MetadataDefaults.MetadataSettings.FolderModifiedBy, MetadataDefaults.MetadataSettings.AlternateFolderModifiedBy, MetadataDefaults.MetadataSettings.AlternateFolderModifiedByType)
        MetadataListView.Items.Add(folderContentTypeItem)
        AddContentTypeSubItems(folderContentTypeItem, MetadataDefaults.MetadataSettings.FolderContentTypeOption, MetadataDefaults.MetadataSettings.FolderContentType, MetadataDefaults.MetadataSettings.AlternateFolderContentType)
        MetadataListView.Items.Add(fileNameItem)
        AddNameSubItems(fileNameItem, MetadataDefaults.MetadataSettings.FileNameOption, MetadataDefaults.MetadataSettings.FileName, MetadataDefaults.MetadataSettings.AlternateFileName)
        MetadataListView.Items.Add(fileCreatedDateItem)
        AddDateSubItems(fileCreatedDateItem, MetadataDefaults.MetadataSettings.FileCreatedDateOptions, MetadataDefaults.MetadataSettings.FileCreatedDate, MetadataDefaults.MetadataSettings.AlternateFileCreatedDate)
        MetadataListView.Items.Add(fileModifiedDateItem)
        AddDateSubItems(fileModifiedDateItem, MetadataDefaults.MetadataSettings.FileModifiedDateOptions, MetadataDefaults.MetadataSettings.FileModifiedDate, MetadataDefaults.MetadataSettings.AlternateFileModifiedDate)
        MetadataListView.Items.Add(fileCreatedByItem)
        AddUserSubItems(fileCreatedByItem, MetadataDefaults.MetadataSettings.FileCreatedByOptions, MetadataDefaults.MetadataSettings.FileCreatedBy, MetadataDefaults.MetadataSettings.AlternateFileCreatedBy, MetadataDefaults.MetadataSettings.AlternateFileCreatedByType)
        MetadataListView.Items.Add(fileModifiedByItem)
        AddUserSubItems(fileModifiedByItem, MetadataDefaults.MetadataSettings.FileModifiedByOptions, MetadataDefaults.MetadataSettings.FileModifiedBy, MetadataDefaults.MetadataSettings.AlternateFileModifiedBy, MetadataDefaults.MetadataSettings.AlternateFileModifiedByType)
        MetadataListView.Items.Add(fileContentTypeItem)
        AddContentTypeSubItems(fileContentTypeItem, MetadataDefaults.MetadataSettings.FileContentTypeOption, MetadataDefaults.MetadataSettings.FileContentType, MetadataDefaults.MetadataSettings.AlternateFileContentType)
        MetadataListView.Items.Add(checkInCommentItem)
        AddCheckInCommentSubItems(checkInCommentItem, MetadataDefaults.MetadataSettings.CheckInCommentOption, MetadataDefaults.MetadataSettings.CheckInComments, MetadataDefaults.MetadataSettings.AlternateCheckInComments)
        MetadataListView.Items.Add(discussionDateItem)
        AddDiscussionDateSubItems(discussionDateItem, MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDateOptions, MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDate, MetadataDefaults.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
        ' Selecting the folder name row leaves the list with a current row after every rebuild.
        folderNameItem.Selected = True


    End Sub

    ''' <summary>
    ''' Maps the stored name option to the three display subitems. ReplaceFilename is shown with the
    ''' suffix label, the name label and not-applicable, which is the reverse of the mapping used by
    ''' SaveSelectedItemSettings. Any other option value adds nothing, so the row keeps only its
    ''' text.
    ''' </summary>
    Private Sub AddNameSubItems(ByVal item As ListViewItem, ByVal nameOption As NameOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case nameOption
                Case NameOptions.ReplaceFilename
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(Strings2.NameLabel)
                    item.SubItems.Add(Strings2.NotApplicableText)
                Case NameOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case NameOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddNameSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the four date options. The system-date option is shown with the suffix label. The
    ''' item Tag is set to DateItemTag even when no case matched.
    ''' </summary>
    Private Sub AddDateSubItems(ByVal item As ListViewItem, ByVal dateOption As SystemDateUpdateOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case dateOption
                Case SystemDateUpdateOptions.NotApply
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.DateNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
                Case SystemDateUpdateOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case SystemDateUpdateOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case SystemDateUpdateOptions.SystemDate
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
            End Select
            item.Tag = Strings2.DateItemTag
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddDateSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Besides the three subitems, this marks the row with UserItemTag. Subitem 3's Tag is set to 1
    ''' only for a user-information-list alternate, and to 0 otherwise. If no option case matched,
    ''' subitem 3 does not exist, so that indexing throws and the Catch logs it.
    ''' </summary>
    Private Sub AddUserSubItems(ByVal item As ListViewItem, ByVal userOption As SystemUserUpdateOptions, ByVal value As String, ByVal alternateValue As String, ByVal alternateValueType As AlternatevlaueType)
        Try
            Select Case userOption
                Case SystemUserUpdateOptions.NotApply
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.UserNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
                Case SystemUserUpdateOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case SystemUserUpdateOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case SystemUserUpdateOptions.SystemUser
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
            End Select
            item.Tag = Strings2.UserItemTag
            If alternateValueType = AlternatevlaueType.LookupListValue Then
                item.SubItems(3).Tag = 0
            ElseIf alternateValueType = AlternatevlaueType.UserInformationList Then
                item.SubItems(3).Tag = 1
            Else
                item.SubItems(3).Tag = 0
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddUserSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the four content-type options. Unlike the date and user builders, it sets no Tag.
    ''' </summary>
    Private Sub AddContentTypeSubItems(ByVal item As ListViewItem, ByVal contentTypeOption As ContentTypeOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case contentTypeOption
                Case ContentTypeOptions.NotApply
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.ContentTypeNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
                Case ContentTypeOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case ContentTypeOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case ContentTypeOptions.Suffixwith
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddContentTypeSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prefix and suffix map directly to their labels. Every other status is shown as Change to,
    ''' with the enum's own name as the value. The one name equal to ApprovalStatusOptionName is
    ''' shown with ApprovalStatusDisplayText instead.
    ''' </summary>
    Private Sub AddApprovalStatusSubItems(ByVal item As ListViewItem, ByVal statusOption As ContentApprovalStatusOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case statusOption
                Case ContentApprovalStatusOptions.NotApply
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.ApprovalStatusNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
                Case ContentApprovalStatusOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case ContentApprovalStatusOptions.Suffixwith
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case Else
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    If String.Equals(statusOption.ToString(), Strings2.ApprovalStatusOptionName, StringComparison.InvariantCultureIgnoreCase) Then
                        item.SubItems.Add(Strings2.ApprovalStatusDisplayText)
                    Else
                        item.SubItems.Add(statusOption.ToString())
                    End If
                    item.SubItems.Add(alternateValue)
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddApprovalStatusSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any option that is not change, prefix or suffix falls to Case Else and is shown as not
    ''' applied. This method shares its log context with the check-in comment builder.
    ''' </summary>
    Private Sub AddApproverCommentSubItems(ByVal item As ListViewItem, ByVal commentOption As ApproverCommentOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case commentOption
                Case ApproverCommentOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case ApproverCommentOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case ApproverCommentOptions.Suffixwith
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case Else
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.CommentNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddCommentSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Check-in comment rows follow the same layout: change, prefix and suffix show the stored
    ''' value and alternate, and every other option is shown as not applied.
    ''' </summary>
    Private Sub AddCheckInCommentSubItems(ByVal item As ListViewItem, ByVal commentOption As CheckInCommentOptions, ByVal value As String, ByVal alternateValue As String)
        Try
            Select Case commentOption
                Case CheckInCommentOptions.Changeto
                    item.SubItems.Add(Strings2.ChangeToLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case CheckInCommentOptions.Prefixwith
                    item.SubItems.Add(Strings2.PrefixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case CheckInCommentOptions.Suffixwith
                    item.SubItems.Add(Strings2.SuffixWithLabel)
                    item.SubItems.Add(value)
                    item.SubItems.Add(alternateValue)
                Case Else
                    item.SubItems.Add(Strings2.NotApplicableText)
                    item.SubItems.Add(Strings2.CommentNotAppliedText)
                    item.SubItems.Add(Strings2.NotApplicableText)
            End Select
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MetadataLogSource, Strings2.AddCommentSubItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try block here, so any exception reaches the caller of PopulateMetadataItems.
    ''' Also unlike AddDateSubItems, this method sets no item Tag.
    ''' </summary>
    Private Sub AddDiscussionDateSubItems(ByVal item As ListViewItem, ByVal dateOption As SystemDateUpdateOptions, ByVal value As String, ByVal alternateValue As String)
        Select Case dateOption
            Case SystemDateUpdateOptions.NotApply
                item.SubItems.Add(Strings2.NotApplicableText)
                item.SubItems.Add(Strings2.DiscussionDateNotAppliedText)
                item.SubItems.Add(Strings2.NotApplicableText)
            Case SystemDateUpdateOptions.SystemDate
                item.SubItems.Add(Strings2.SuffixWithLabel)
                item.SubItems.Add(value)
                item.SubItems.Add(alternateValue)
            Case SystemDateUpdateOptions.Prefixwith
                item.SubItems.Add(Strings2.PrefixWithLabel)
                item.SubItems.Add(value)
                item.SubItems.Add(alternateValue)
            Case SystemDateUpdateOptions.Changeto
                item.SubItems.Add(Strings2.ChangeToLabel)
                item.SubItems.Add(value)
                item.SubItems.Add(alternateValue)
        End Select
    End Sub

    ''' <summary>
    ''' Writes the row at SelectedItemIndex back into the file-name settings, whichever row that
    ''' index points to. An index outside the list throws, and the Catch logs it.
    ''' </summary>
    Private Sub SaveSelectedItemSettings()
        Try
            Dim selectedItem As ListViewItem = MetadataListView.Items.Item(SelectedItemIndex)
            Dim optionText As String = selectedItem.SubItems(1).Text
            Dim valueText As String = selectedItem.SubItems(2).Text
            Dim alternateValue As String = selectedItem.SubItems(3).Text
            ' Select Case compares the option text exactly with each label. The suffix label is
            ' stored as ReplaceFilename, matching how AddNameSubItems displays that option. Text
            ' matching none of the labels leaves the option and value unchanged.
            Select Case optionText
                Case Strings2.ChangeToLabel
                    MetadataDefaults.MetadataSettings.FileNameOption = NameOptions.Changeto
                    MetadataDefaults.MetadataSettings.FileName = valueText
                Case Strings2.PrefixWithLabel
                    MetadataDefaults.MetadataSettings.FileNameOption = NameOptions.Prefixwith
                    MetadataDefaults.MetadataSettings.FileName = valueText
                Case Strings2.SuffixWithLabel
                    MetadataDefaults.MetadataSettings.FileNameOption = NameOptions.ReplaceFilename
                    MetadataDefaults.MetadataSettings.FileName = valueText
            End Select
            ' The alternate value is written even when no option case matched.
            MetadataDefaults.MetadataSettings.AlternateFileName = alternateValue
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.MappingLogSource, Strings2.SaveItemSettingsLogContext, ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
