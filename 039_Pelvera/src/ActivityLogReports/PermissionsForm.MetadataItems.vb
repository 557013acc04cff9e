' Manages two parts of the permissions form: a mapping in mappingTable from a typed key to a
' comma-separated list of names, and the metadata list view lv_FileDetails, which mirrors
' settingsMapping.MetadataSettings. SaveEntryClick checks the two text boxes and uses IsValueUsed
' to reject any name already stored in any row. It then either merges the names into the row found
' by key or adds a new row, and raises listDirty and hasChanges. PopulateMetadataItems rebuilds
' the list view, and the Add...SubItems helpers give each row an option label at sub-item 1, a
' value at 2 and an alternate value at 3. AddOrUpdateListItem and SaveSelectedItemSettings read
' and write those same indices, so the column layout must stay in step across all of them.
Imports System.Text
Imports Pelvera.XPlica
Imports ExportTemplateWizard
Imports Logging

Namespace ActivityLogReports
Partial Public Class PermissionsForm
    Inherits System.Windows.Forms.Form
    Implements Contracts.IDesignerSupport, Contracts.IEntryView, Contracts.IDestinationView
    ''' <summary>
    ''' Adds the comma-separated names typed in summaryBox under the key typed in checkedNameBox.
    ''' The checks run in a fixed order: empty names, then empty key, then any name already stored
    ''' anywhere in mappingTable. Each failure warns and exits. Exit Sub inside Try still runs
    ''' Finally, so the selections in checkedListView and checkedSourceList are cleared on every
    ''' path, including errors.
    ''' </summary>
    Private Sub SaveEntryClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim fileName As String = summaryBox.Text
            Dim checkInComment As String = checkedNameBox.Text
            ' commentNeglected records that one of the entered names is already stored, and
            ' invalidName keeps that name for the warning.
            Dim commentNeglected As Boolean = False
            Dim invalidName As String = ""
            Dim listOfInvalidFile As String()
            Dim listOfFileName As List(Of String)
            ' Split keeps surrounding spaces, so "a, b" gives "a" and " b". IsValueUsed and the
            ' new-row loop trim each part themselves.
            listOfInvalidFile = fileName.Split(",")
            listOfFileName = New List(Of String)
            listOfFileName.AddRange(listOfInvalidFile)
            ' The used-name scan runs before the empty-input checks, but its result is only acted
            ' on after them. The first used name found stops the scan and is the one shown in the
            ' warning.
            For Each eachFile As String In listOfFileName
                If IsValueUsed(eachFile) Then
                    invalidName = eachFile
                    commentNeglected = True
                    Exit For
                End If

            Next
            If String.IsNullOrWhiteSpace(fileName) Then
                MessageBox.Show(ReportStrings.MissingObjectNamesMessage(), ReportStrings.EntryDialogTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            ElseIf String.IsNullOrWhiteSpace(checkInComment) Then
                MessageBox.Show(ReportStrings.MissingValueMessage(), ReportStrings.EntryDialogTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            ElseIf commentNeglected = True Then
                MessageBox.Show(ReportStrings.ObjectAlreadyUsedPrefix() & invalidName & ReportStrings.ObjectAlreadyUsedSuffix(), ReportStrings.EntryDialogTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Rows.Find looks the key up through mappingTable's primary key, so the table must
            ' have one defined or Find throws, and the Catch only logs that.
            Dim drupdatefile As DataRow = mappingTable.Rows.Find(New Object() {checkInComment})
            Dim result As DialogResult
            If Not drupdatefile Is Nothing Then
                ' An existing key needs confirmation. Button2 makes No the default, and a No
                ' answer leaves the row unchanged while the text boxes are still cleared and the
                ' flags still set below.
                result = MessageBox.Show(ReportStrings.EntryExistsPrefix() & checkInComment & ReportStrings.EntryExistsSuffix(), ReportStrings.EntryExistsTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If result = DialogResult.Yes Then
                    ' Column 0 of the found row holds its comma-separated name list.
                    Dim allowedFileTypes As String = drupdatefile.Item(0).ToString
                    Dim allowedList As String() = allowedFileTypes.Split(",")
                    Dim commentFileList As New List(Of String)
                    commentFileList.AddRange(allowedList)
                    Dim duplicateCount As New StringBuilder
                    For Each eachFile As String In listOfFileName
                        ' A name counts as already present if the stored list holds it trimmed,
                        ' either bare or with ObjectNamePrefix in front. Only names matching
                        ' neither form are collected for appending.
                        If Not commentFileList.Contains(eachFile.Trim()) AndAlso Not commentFileList.Contains(ReportStrings.ObjectNamePrefix() & eachFile.Trim()) Then
                            ' The name is appended as typed, untrimmed, unlike in the new-row
                            ' branch.
                            duplicateCount.Append(eachFile)
                            duplicateCount.Append(ReportStrings.ListSeparator())
                        End If
                    Next
                    ' A length above 1 means at least one name was collected.
                    ' AppendedObjectsFormat combines the old column 0 text with the new names,
                    ' after trailing whitespace and commas are stripped from the collected names
                    ' so the list does not end in a delimiter.
                    If duplicateCount.Length > 1 Then
                        drupdatefile.Item(0) = String.Format(ReportStrings.AppendedObjectsFormat(), drupdatefile.Item(0), duplicateCount.ToString.Trim.TrimEnd(","))
                    End If
                End If
            Else
                ' When no row exists for the key, column 0 gets the trimmed names joined by
                ' ListSeparator and column 1 gets the key.
                drupdatefile = mappingTable.NewRow
                Dim objectNames As New StringBuilder
                For Each eachFile As String In listOfFileName
                    objectNames.Append(eachFile.Trim())
                    objectNames.Append(ReportStrings.ListSeparator())
                Next
                ' Trim and then TrimEnd(",") remove the separator left after the last name when it
                ' is a comma, with or without trailing spaces.
                drupdatefile.Item(0) = objectNames.ToString.Trim.TrimEnd(",")
                drupdatefile.Item(1) = checkInComment
                mappingTable.Rows.Add(drupdatefile)
            End If
            ' Reached both on success and after a declined overwrite. Clearing the boxes and
            ' raising listDirty and hasChanges marks the mapping as changed.
            Me.summaryBox.Text = ""
            Me.checkedNameBox.Text = ""
            listDirty = True
            hasChanges = True
        Catch ex As Exception
            ' Errors here are only logged, with no message to the user, unlike in
            ' AddOrUpdateListItem.
            LogService.GetInstance().WriteToLog(ReportStrings.ClientLogSource(), ReportStrings.SaveEntryErrorContext(), ex.Message)
        Finally
            ClearListViewSelection(checkedListView)
            ClearSourceListSelection(checkedSourceList)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when childDetail matches any comma-separated name in column 0 of any
    ''' mappingTable row, comparing after trimming and ignoring case. All rows are first flattened
    ''' into one list, so the cost grows with the total number of stored names. For example, rows
    ''' holding "Alpha, beta" and "Gamma" give "Alpha", " beta" and "Gamma", and an input of " BETA
    ''' " matches " beta". An empty table returns False.
    ''' </summary>
    Private Function IsValueUsed(ByVal childDetail As String) As Boolean
        Dim filteredDetails As New List(Of String)
        Dim dr As System.Data.DataRow
        Dim details As String
        Dim listDetail As String()
        For Each dr In mappingTable.Rows
            details = dr(0).ToString
            listDetail = details.Split(",")
            filteredDetails.AddRange(listDetail)
        Next
        For Each eachDetail As String In filteredDetails
            If String.Equals(eachDetail.Trim, childDetail.Trim, StringComparison.InvariantCultureIgnoreCase) Then

                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Unchecks every checked item, then deselects every selected item of the given list view. An
    ''' empty list view leaves nothing to change.
    ''' </summary>
    Private Sub ClearListViewSelection(ByVal markList As ListView)
        Dim listItem As ListViewItem
        For Each listItem In markList.CheckedItems
            listItem.Checked = False
        Next

        For Each listItem In markList.SelectedItems
            listItem.Selected = False
        Next
    End Sub
    ''' <summary>
    ''' Refresh and reset do the same thing: both reload the entries through LoadEntries.
    ''' </summary>
    Private Sub RefreshViewClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadEntries()
    End Sub
    Private Sub ResetViewClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadEntries()
    End Sub
    Private Sub RemoveSelectedRow(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Removes the first selected grid row. AcceptChanges then commits mappingTable's pending
        ' row states, and the change flags are raised.
        If entriesGrid.SelectedCells.Count > 0 Then
            Dim rowIndex As Integer = entriesGrid.SelectedRows(0).Index
            entriesGrid.Rows.RemoveAt(rowIndex)
            mappingTable.AcceptChanges()
            listDirty = True
            hasChanges = True
        End If
    End Sub
    ''' <summary>
    ''' Empties mappingTable and commits, so no rows are left in a pending state. The flags mark the
    ''' list as changed even if it was already empty.
    ''' </summary>
    Private Sub ClearAllRows2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mappingTable.Rows.Clear()
        mappingTable.AcceptChanges()
        listDirty = True
        hasChanges = True
    End Sub
    ''' <summary>
    ''' With updatePrevious set, this edits the selected row in place. Otherwise it appends a new
    ''' row to group 2. Any exception, such as no selected item, is logged and shown to the user.
    ''' </summary>
    Private Sub AddOrUpdateListItem(ByVal itemName As String, ByVal alternative As String, ByVal value As String, ByVal updatePrevious As Boolean, ByVal alternateValue As String)
        Try
            If updatePrevious = True Then
                Dim li_Detail As ListViewItem = lv_FileDetails.SelectedItems(0)
                li_Detail.SubItems(1).Text = alternative
                li_Detail.SubItems(2).Text = value
                ' Only rows up to lastEditableIndex get the alternate value in sub-item 3. For
                ' later rows, sub-items 1 and 2 change while sub-item 3 keeps its old text and
                ' Tag.
                If li_Detail.Index <= lastEditableIndex Then
                    li_Detail.SubItems(3).Text = alternateValue
                    ' Tag 1 marks sub-item 3 as holding a real alternate value, and 0 marks it as
                    ' the blank placeholder. The comparison ignores case.
                    If Not String.Equals(alternateValue, ReportStrings.BlankValueText(), StringComparison.InvariantCultureIgnoreCase) Then
                        li_Detail.SubItems(3).Tag = 1
                    Else
                        li_Detail.SubItems(3).Tag = 0
                    End If
                    Exit Sub
                End If
            Else
                ' This Add overload takes key, text and image index. The key is itemName in proper
                ' case, the text is itemName unchanged, and -1 gives no image; "approval status",
                ' for example, gets the key "Approval Status". Only sub-items 1 and 2 are added,
                ' so a new row has no sub-item 3.
                Dim newItem As ListViewItem = lv_FileDetails.Items.Add(StrConv(itemName, VbStrConv.ProperCase), itemName, -1)
                newItem.SubItems.Add(alternative)
                newItem.SubItems.Add(value)
                ' Groups(2) is the third group, so lv_FileDetails must define at least three
                ' groups. Selecting the new row makes it the current one.
                lv_FileDetails.Groups(2).Items.Add(newItem)
                newItem.Selected = True
            End If
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), "AddOrUpdateListItem", ex.Message)
            MessageBox.Show(ex.Message, ReportStrings.EntryDialogTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds lv_FileDetails from settingsMapping.MetadataSettings: six folder rows with image 0
    ''' go in group 0, and eight file rows with image 1 go in group 1. Each row is assigned its
    ''' group, then added to the list and filled with three sub-items by the helper for its kind.
    ''' Each helper therefore starts from a row holding only its text at index 0. The method ends by
    ''' selecting the folder name row.
    ''' </summary>
    Public Sub PopulateMetadataItems()
        ' Clearing first keeps a repeated call from leaving the previous rows beside the new ones.
        lv_FileDetails.Items.Clear()
        lv_FileDetails.SmallImageList = metadataImageList
        Dim FolderNameItem As New ListViewItem(ReportStrings.NameItemText(), 0)
        Dim FileNameItem As New ListViewItem(ReportStrings.NameItemText(), 1)
        Dim FolderCreatedItem As New ListViewItem(ReportStrings.CreatedDateItemText(), 0)
        Dim FileCreatedItem As New ListViewItem(ReportStrings.CreatedDateItemText(), 1)
        Dim FolderModifiedItem As New ListViewItem(ReportStrings.ModifiedDateItemText(), 0)
        Dim FileModifiedItem As New ListViewItem(ReportStrings.ModifiedDateItemText(), 1)
        Dim FolderCreatedByItem As New ListViewItem(ReportStrings.CreatedByItemText(), 0)
        Dim FileCreatedByItem As New ListViewItem(ReportStrings.CreatedByItemText(), 1)
        Dim FolderModifiedByItem As New ListViewItem(ReportStrings.ModifiedByItemText(), 0)
        Dim FileModifiedByItem As New ListViewItem(ReportStrings.ModifiedByItemText(), 1)
        Dim FolderContentTypeItem As New ListViewItem(ReportStrings.ContentTypeItemText(), 0)
        Dim FileContentTypeItem As New ListViewItem(ReportStrings.ContentTypeItemText(), 1)
        Dim CheckInCommentItem As New ListViewItem(ReportStrings.CheckInCommentItemText(), 1)
        Dim DiscussionBoardLastUpdatedItem As New ListViewItem(ReportStrings.LastUpdatedItemText(), 1)


        ' Groups 0 and 1 must already exist, because indexing a missing group throws and this
        ' method has no Catch.
        Dim group0 As ListViewGroup = lv_FileDetails.Groups(0)
        Dim group1 As ListViewGroup = lv_FileDetails.Groups(1)
        'Group 01 - Folder MetaData
        group0.Items.Add(FolderNameItem)
        group0.Items.Add(FolderCreatedItem)
        group0.Items.Add(FolderModifiedItem)
        group0.Items.Add(FolderCreatedByItem)
        group0.Items.Add(FolderModifiedByItem)
        group0.Items.Add(FolderContentTypeItem)
        'Group 02 - File MetaData
        group1.Items.Add(FileNameItem)
        group1.Items.Add(FileCreatedItem)
        group1.Items.Add(FileModifiedItem)
        group1.Items.Add(FileCreatedByItem)
        group1.Items.Add(FileModifiedByItem)
        group1.Items.Add(FileContentTypeItem)
        group1.Items.Add(CheckInCommentItem)
        group1.Items.Add(DiscussionBoardLastUpdatedItem)
        'Group 01 - Folder MetaData
        lv_FileDetails.Items.Add(FolderNameItem)
        Me.AddNameSubItems(FolderNameItem, settingsMapping.MetadataSettings.FolderNameOption, settingsMapping.MetadataSettings.FolderName, settingsMapping.MetadataSettings.AlternateFolderName)
        lv_FileDetails.Items.Add(FolderCreatedItem)
        Me.AddDateSubItems(FolderCreatedItem, settingsMapping.MetadataSettings.FolderCreatedDateOptions, settingsMapping.MetadataSettings.FolderCreatedDate, settingsMapping.MetadataSettings.AlternateFolderCreatedDate)
        lv_FileDetails.Items.Add(FolderModifiedItem)
        Me.AddDateSubItems(FolderModifiedItem, settingsMapping.MetadataSettings.FolderModifiedDateOptions, settingsMapping.MetadataSettings.FolderModifiedDate, settingsMapping.MetadataSettings.AlternateFolderModifiedDate)
        lv_FileDetails.Items.Add(FolderCreatedByItem)
        Me.AddUserSubItems(FolderCreatedByItem, settingsMapping.MetadataSettings.FolderCreatedByOptions, settingsMapping.MetadataSettings.FolderCreatedBy, settingsMapping.MetadataSettings.AlternateFolderCreatedBy, settingsMapping.MetadataSettings.AlternateFolderCreatedByType)
        lv_FileDetails.Items.Add(FolderModifiedByItem)
        Me.AddUserSubItems(FolderModifiedByItem, settingsMapping.MetadataSettings.FolderModifiedByOptions, settingsMapping.MetadataSettings.FolderModifiedBy, settingsMapping.MetadataSettings.AlternateFolderModifiedBy, settingsMapping.MetadataSettings.AlternateFolderModifiedByType)
        lv_FileDetails.Items.Add(FolderContentTypeItem)
        AddContentTypeSubItems(FolderContentTypeItem, settingsMapping.MetadataSettings.FolderContentTypeOption, settingsMapping.MetadataSettings.FolderContentType, settingsMapping.MetadataSettings.AlternateFolderContentType)


        'Group 02 - File MetaData
        lv_FileDetails.Items.Add(FileNameItem)
        Me.AddNameSubItems(FileNameItem, settingsMapping.MetadataSettings.FileNameOption, settingsMapping.MetadataSettings.FileName, settingsMapping.MetadataSettings.AlternateFileName)
        lv_FileDetails.Items.Add(FileCreatedItem)
        Me.AddDateSubItems(FileCreatedItem, settingsMapping.MetadataSettings.FileCreatedDateOptions, settingsMapping.MetadataSettings.FileCreatedDate, settingsMapping.MetadataSettings.AlternateFileCreatedDate)
        lv_FileDetails.Items.Add(FileModifiedItem)
        Me.AddDateSubItems(FileModifiedItem, settingsMapping.MetadataSettings.FileModifiedDateOptions, settingsMapping.MetadataSettings.FileModifiedDate, settingsMapping.MetadataSettings.AlternateFileModifiedDate)
        lv_FileDetails.Items.Add(FileCreatedByItem)
        Me.AddUserSubItems(FileCreatedByItem, settingsMapping.MetadataSettings.FileCreatedByOptions, settingsMapping.MetadataSettings.FileCreatedBy, settingsMapping.MetadataSettings.AlternateFileCreatedBy, settingsMapping.MetadataSettings.AlternateFileCreatedByType)
        lv_FileDetails.Items.Add(FileModifiedByItem)
        Me.AddUserSubItems(FileModifiedByItem, settingsMapping.MetadataSettings.FileModifiedByOptions, settingsMapping.MetadataSettings.FileModifiedBy, settingsMapping.MetadataSettings.AlternateFileModifiedBy, settingsMapping.MetadataSettings.AlternateFileModifiedByType)
        lv_FileDetails.Items.Add(FileContentTypeItem)
        Me.AddContentTypeSubItems(FileContentTypeItem, settingsMapping.MetadataSettings.FileContentTypeOption, settingsMapping.MetadataSettings.FileContentType, settingsMapping.MetadataSettings.AlternateFileContentType)
        lv_FileDetails.Items.Add(CheckInCommentItem)
        AddCheckInCommentSubItems(CheckInCommentItem, settingsMapping.MetadataSettings.CheckInCommentOption, settingsMapping.MetadataSettings.CheckInComments, settingsMapping.MetadataSettings.AlternateCheckInComments)
        lv_FileDetails.Items.Add(DiscussionBoardLastUpdatedItem)
        ' AddDiscussionDateSubItems has no Try of its own, so an exception there escapes this
        ' method to its caller.
        AddDiscussionDateSubItems(DiscussionBoardLastUpdatedItem, settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions, settingsMapping.MetadataSettings.DiscussionBoardLastUpdatedDate, settingsMapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
        FolderNameItem.Selected = True
    End Sub
    ''' <summary>
    ''' Fills sub-items 1 to 3 (label, value, alternate) for a name row. AsFile shows the
    ''' AlternateValueText label with the name caption and a blank alternate, ignoring the stored
    ''' values. The other two cases show the stored name and alternate. SaveSelectedItemSettings
    ''' maps these three labels back to the same options, and any other option adds nothing.
    ''' </summary>
    Private Sub AddNameSubItems(ByVal FolderNameItem As ListViewItem, ByVal FolderNameOption As Pelvera.XPlica.NameOptions, ByVal FolderName As String, ByVal AlternateFolderName As String)
        Try
            Select Case FolderNameOption
                Case NameOptions.AsFile
                    FolderNameItem.SubItems.Add(ReportStrings.AlternateValueText())
                    FolderNameItem.SubItems.Add(ReportStrings.NameItemText())
                    FolderNameItem.SubItems.Add(ReportStrings.BlankValueText())
                Case NameOptions.AsStaticText
                    FolderNameItem.SubItems.Add(ReportStrings.StaticTextOptionText())
                    FolderNameItem.SubItems.Add(FolderName)
                    FolderNameItem.SubItems.Add(AlternateFolderName)
                Case NameOptions.AsXtract
                    FolderNameItem.SubItems.Add(ReportStrings.SourceDataText())
                    FolderNameItem.SubItems.Add(FolderName)
                    FolderNameItem.SubItems.Add(AlternateFolderName)
            End Select
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.NameSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same three-sub-item layout for date rows. DoNotUpdate shows a fixed not-updated
    ''' caption between two blanks, and the other three options differ only in the label. The row's
    ''' Tag is set to the date tag even when no case matched.
    ''' </summary>
    Private Sub AddDateSubItems(ByVal item As ListViewItem, ByVal DateOption As Pelvera.XPlica.SystemDateUpdateOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Try
            Select Case DateOption
                Case SystemDateUpdateOptions.DoNotUpdate
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.DateNotUpdatedText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
                Case SystemDateUpdateOptions.AsStaticText
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case SystemDateUpdateOptions.AsOrigin
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case SystemDateUpdateOptions.AsSpecific
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
            End Select
            item.Tag = ReportStrings.SystemDateSettingsTag()
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.SystemDateSettingsErrorContext(), ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same layout for user rows, plus two tags: the row gets the user tag, and sub-item 3
    ''' gets 1 for DisplayName and 0 for LoginName or any other type. If no case matched, sub-item 3
    ''' does not exist, so setting its Tag throws and the error is only logged.
    ''' </summary>
    Private Sub AddUserSubItems(ByVal item As ListViewItem, ByVal DateOption As Pelvera.XPlica.SystemUserUpdateOptions, ByVal DateValue As String, ByVal AlternateDateValue As String, ByVal settings As Pelvera.XPlica.AlternatevlaueType)
        Try
            Select Case DateOption
                Case SystemUserUpdateOptions.DoNotUpdate
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.UserNotUpdatedText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
                Case SystemUserUpdateOptions.AsStaticText
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case SystemUserUpdateOptions.AsOrigin
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case SystemUserUpdateOptions.AsSpecificUser
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
            End Select
            item.Tag = ReportStrings.SystemUserSettingsTag()
            If settings = AlternatevlaueType.LoginName Then
                item.SubItems(3).Tag = 0
            ElseIf settings = AlternatevlaueType.DisplayName Then
                item.SubItems(3).Tag = 1
            Else
                item.SubItems(3).Tag = 0
            End If
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.SystemUserSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For content-type rows, AsReadOnly is shown with the source-data label and UseXTRACTDefault
    ''' with the alternate-value label. DoNotUpdate shows the current-content-type caption, and no
    ''' Tag is set.
    ''' </summary>
    Private Sub AddContentTypeSubItems(ByVal item As ListViewItem, ByVal ContentType As Pelvera.XPlica.ContentTypeOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Try
            Select Case ContentType
                Case ContentTypeOptions.DoNotUpdate
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.CurrentContentTypeText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
                Case ContentTypeOptions.AsStaticText
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case ContentTypeOptions.AsReadOnly
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case ContentTypeOptions.UseXTRACTDefault
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
            End Select
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.ContentTypeSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Here the listed options are the special ones, and every other status is shown as static
    ''' text. The value column shows the status name itself, except that the status whose name
    ''' equals ApprovalStatusKeyName, ignoring case, shows ApprovalStatusDisplayText instead.
    ''' DateValue is not read in that branch.
    ''' </summary>
    Private Sub AddApprovalStatusSubItems(ByVal item As ListViewItem, ByVal StatusOption As Pelvera.XPlica.ContentApprovalStatusOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Try
            Select Case StatusOption
                Case ContentApprovalStatusOptions.DoNotUpdate
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.ApprovalStatusNotUpdatedText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
                Case ContentApprovalStatusOptions.AsOrigin
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case ContentApprovalStatusOptions.AsSpecific
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case Else
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    If String.Equals(StatusOption.ToString(), ReportStrings.ApprovalStatusKeyName(), StringComparison.InvariantCultureIgnoreCase) Then
                        item.SubItems.Add(ReportStrings.ApprovalStatusDisplayText())
                    Else
                        item.SubItems.Add(StatusOption.ToString())
                    End If
                    item.SubItems.Add(AlternateDateValue)
            End Select
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.ApprovalStatusSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Any option outside the three listed ones is shown as not supported, between two blanks.
    ''' </summary>
    Private Sub AddApproverCommentSubItems(ByVal item As ListViewItem, ByVal DateOption As Pelvera.XPlica.ApproverCommentOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Try
            Select Case DateOption
                Case ApproverCommentOptions.AsStaticText
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case ApproverCommentOptions.AsXtract
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case ApproverCommentOptions.AsSpecific
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case Else
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.NotSupportedText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
            End Select
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.CommentSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same mapping as the approver-comment helper and logs under the same error context,
    ''' so log entries do not tell the two apart.
    ''' </summary>
    Private Sub AddCheckInCommentSubItems(ByVal item As ListViewItem, ByVal DateOption As Pelvera.XPlica.CheckInCommentOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Try
            Select Case DateOption
                Case CheckInCommentOptions.AsStaticText
                    item.SubItems.Add(ReportStrings.StaticTextOptionText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case CheckInCommentOptions.AsXtract
                    item.SubItems.Add(ReportStrings.SourceDataText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case CheckInCommentOptions.AsSpecific
                    item.SubItems.Add(ReportStrings.AlternateValueText())
                    item.SubItems.Add(DateValue)
                    item.SubItems.Add(AlternateDateValue)
                Case Else
                    item.SubItems.Add(ReportStrings.BlankValueText())
                    item.SubItems.Add(ReportStrings.NotSupportedText())
                    item.SubItems.Add(ReportStrings.BlankValueText())
            End Select
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MetadataLogSource(), ReportStrings.CommentSettingsErrorContext(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works like AddDateSubItems, except that DoNotUpdate shows the discussion not-supported
    ''' caption, no Tag is set and there is no Try, so errors reach the caller.
    ''' </summary>
    Private Sub AddDiscussionDateSubItems(ByVal item As ListViewItem, ByVal DateOption As Pelvera.XPlica.SystemDateUpdateOptions, ByVal DateValue As String, ByVal AlternateDateValue As String)
        Select Case DateOption
            Case SystemDateUpdateOptions.DoNotUpdate
                item.SubItems.Add(ReportStrings.BlankValueText())
                item.SubItems.Add(ReportStrings.DiscussionNotSupportedText())
                item.SubItems.Add(ReportStrings.BlankValueText())
            Case SystemDateUpdateOptions.AsSpecific
                item.SubItems.Add(ReportStrings.AlternateValueText())
                item.SubItems.Add(DateValue)
                item.SubItems.Add(AlternateDateValue)
            Case SystemDateUpdateOptions.AsOrigin
                item.SubItems.Add(ReportStrings.SourceDataText())
                item.SubItems.Add(DateValue)
                item.SubItems.Add(AlternateDateValue)
            Case SystemDateUpdateOptions.AsStaticText
                item.SubItems.Add(ReportStrings.StaticTextOptionText())
                item.SubItems.Add(DateValue)
                item.SubItems.Add(AlternateDateValue)
        End Select
    End Sub
    ''' <summary>
    ''' Reads the row at selectedRowIndex and writes it back into the file-name settings. The label
    ''' in sub-item 1 picks the NameOptions value, reversing AddNameSubItems, and sub-item 2 becomes
    ''' FileName. The label must equal one of the three ReportStrings texts to change the option. An
    ''' index outside the list, or a row without sub-item 3, throws, and the error is only logged.
    ''' </summary>
    Private Sub SaveSelectedItemSettings()
        Try
            Dim li_Detail As ListViewItem = Me.lv_FileDetails.Items(selectedRowIndex)
            Dim alternative As String = li_Detail.SubItems(1).Text

            Dim value As String = li_Detail.SubItems(2).Text
            Dim alternativeValue As String = li_Detail.SubItems(3).Text
            Select Case alternative
                Case ReportStrings.StaticTextOptionText()
                    settingsMapping.MetadataSettings.FileNameOption = NameOptions.AsStaticText
                    settingsMapping.MetadataSettings.FileName = value
                Case ReportStrings.SourceDataText()
                    settingsMapping.MetadataSettings.FileNameOption = NameOptions.AsXtract
                    settingsMapping.MetadataSettings.FileName = value
                Case ReportStrings.AlternateValueText()
                    settingsMapping.MetadataSettings.FileNameOption = NameOptions.AsFile
                    settingsMapping.MetadataSettings.FileName = value
            End Select
            ' AlternateFileName is written on every call, even when the label matched no case and
            ' the option and FileName were left as they were.
            settingsMapping.MetadataSettings.AlternateFileName = alternativeValue
        Catch ex As Exception

            LogService.GetInstance().WriteToLog(ReportStrings.ClientLogSource(), ReportStrings.FileNameSettingsErrorContext(), ex.Message)

        End Try

    End Sub
End Class
End Namespace
