' Fills list views on a form from picker dialogs, then turns the user's picks into source and
' target text that is saved as rows in two mapping tables. Each Show or Load routine opens a modal
' dialog. On OK it rebuilds one list view from the dialog's name collections, putting each
' collection into a fixed group index, and then shows either the list or its hint label depending
' on whether the dialog returned any names. Selection and check events copy list text into text
' boxes, and the save handlers validate those boxes, insert or overwrite a row keyed by the source
' text, and raise change flags, of which settingsChanged is shared by both tables.
Namespace ActivityExport
    Partial Public Class CredentialForm
        Inherits System.Windows.Forms.Form
        Implements ApplicationHost.IDataEntryForm, ApplicationHost.IGroupedListForm, ApplicationHost.IItemsPane, ApplicationHost.IEditableForm

#Region "SharePoint Implementation of Metadata and Permission Related Validations"

        ''' <summary>
        ''' Rebuilds TargetListView as a checkable two-group list: folder names go to group 0 and
        ''' file names to group 1, each with no image (-1) and with its own text as key, so the view
        ''' needs at least two groups. Items are cleared only when the dialog returns OK, so Cancel
        ''' keeps the previous items. Distinct drops only exact, case-sensitive duplicates within
        ''' one collection, so "Docs" and "docs" both appear, and a name present in both collections
        ''' shows once in each group.
        ''' </summary>
        Private Sub ShowTwoGroupDialog()
            Dim dialog As New Dialogs.SharePointConnectForm(False, True)
            Dim folderItem As ListViewItem
            Dim fileItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                TargetListView.ShowGroups = True
                TargetListView.Enabled = True
                TargetListView.CheckBoxes = True
                TargetListView.Items.Clear()
                For Each folderName As String In dialog.SiteFolderNames.Distinct()
                    ' The prompt entry is compared ignoring case, so a folder name matching the
                    ' prompt in any casing is left out; file names in group 1 get no such filter.
                    If Not String.Equals(folderName, App.Wizard.Strings2.SelectItemPrompt(), StringComparison.InvariantCultureIgnoreCase) Then
                        folderItem = TargetListView.Items.Add(folderName, folderName, -1)
                        TargetListView.Groups(0).Items.Add(folderItem)
                    End If
                Next
                For Each fileName As String In dialog.SiteFileNames.Distinct()
                    fileItem = TargetListView.Items.Add(fileName, fileName, -1)
                    TargetListView.Groups(1).Items.Add(fileItem)
                Next
            End If
            ' Visibility is computed after the If, so it follows the dialog's collections whether
            ' or not OK was pressed; with both empty the hint label shows instead. Or evaluates
            ' both Count calls.
            TargetListView.Visible = dialog.SiteFolderNames.Count > 0 Or dialog.SiteFileNames.Count > 0
            TargetHintLabel.Visible = Not TargetListView.Visible
            ' The dialog is disposed only after its collections have been read for the visibility
            ' test above.
            dialog.Dispose()
        End Sub

        ''' <summary>
        ''' Same flow as ShowTwoGroupDialog, but it reads FolderNames and FileNames from a
        ''' FilterDialog created with only its fourth flag set; the prompt filter again applies to
        ''' group 0 only.
        ''' </summary>
        Private Sub ShowFilterGroupsDialog()
            Dim dialog As New Dialogs.FilterDialog(False, False, False, True)
            Dim folderItem As ListViewItem
            Dim fileItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                TargetListView.ShowGroups = True
                TargetListView.Enabled = True
                TargetListView.CheckBoxes = True
                TargetListView.Items.Clear()
                For Each folderName As String In dialog.FolderNames.Distinct()
                    If Not String.Equals(folderName, App.Wizard.Strings2.SelectItemPrompt(), StringComparison.InvariantCultureIgnoreCase) Then
                        folderItem = TargetListView.Items.Add(folderName, folderName, -1)
                        TargetListView.Groups(0).Items.Add(folderItem)
                    End If
                Next
                For Each fileName As String In dialog.FileNames.Distinct()
                    fileItem = TargetListView.Items.Add(fileName, fileName, -1)
                    TargetListView.Groups(1).Items.Add(fileItem)
                Next
            End If
            ' As above, the list shows if either collection has names, and the hint label takes
            ' its place otherwise.
            TargetListView.Visible = dialog.FolderNames.Count > 0 Or dialog.FileNames.Count > 0
            TargetHintLabel.Visible = Not TargetListView.Visible
        End Sub

        ''' <summary>
        ''' Fills TargetListView with extra users in group 0 and extra groups in group 1 from a
        ''' PermissionsForm built on the form's siteContext field, so it uses whatever context the
        ''' form holds at the time of the click. Only the user loop skips the prompt entry.
        ''' </summary>
        Private Sub ShowExtendedGroupsDialog()
            Dim dialog As New Dialogs.PermissionsForm(siteContext, False, False, False, True)
            Dim userItem As ListViewItem
            Dim groupItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                TargetListView.ShowGroups = True
                TargetListView.Enabled = True
                TargetListView.CheckBoxes = True
                TargetListView.Items.Clear()
                For Each userName As String In dialog.ExtraUsers.Distinct()
                    If Not String.Equals(userName, App.Wizard.Strings2.SelectItemPrompt(), StringComparison.InvariantCultureIgnoreCase) Then
                        userItem = TargetListView.Items.Add(userName, userName, -1)
                        TargetListView.Groups(0).Items.Add(userItem)
                    End If
                Next
                For Each groupName As String In dialog.ExtraGroups.Distinct()
                    groupItem = TargetListView.Items.Add(groupName, groupName, -1)
                    TargetListView.Groups(1).Items.Add(groupItem)
                Next
            End If
            TargetListView.Visible = dialog.ExtraUsers.Count > 0 Or dialog.ExtraGroups.Count > 0
            TargetHintLabel.Visible = Not TargetListView.Visible
            dialog.Dispose()
        End Sub

        ''' <summary>
        ''' Selection change, click, mouse-down and key-up all route to the same copy, so
        ''' SourceTextBox follows the selection whether it moves by mouse or by keyboard.
        ''' </summary>
        Private Sub HandleSelectedItemChanged(ByVal sender As Object, ByVal e As EventArgs)
            CopySelectedItemText()
        End Sub

        Private Sub HandleListMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            CopySelectedItemText()
        End Sub

        Private Sub HandleListMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            CopySelectedItemText()
        End Sub

        Private Sub HandleListKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            CopySelectedItemText()
        End Sub

        ''' <summary>
        ''' Copies the text of the first selected SourceListView item into SourceTextBox. When
        ''' nothing is selected the box keeps its previous text and is not cleared. With several
        ''' items selected, SelectedItems(0) is the first in list order, not necessarily the last
        ''' one clicked.
        ''' </summary>
        Private Sub CopySelectedItemText()
            Dim selectedItem As ListViewItem
            If SourceListView.SelectedItems.Count > 0 Then
                selectedItem = SourceListView.SelectedItems(0)
                SourceTextBox.Text = selectedItem.Text
            End If

        End Sub

        ''' <summary>
        ''' Joins the text of every checked TargetListView item into TargetTextBox. Each item is
        ''' appended through ListItemFormat, with its text as argument 0 and ListSeparator as
        ''' argument 1, so the format string decides the layout. With no checked items the box is
        ''' set to an empty string.
        ''' </summary>
        Private Sub CommitCheckedItemsToText()
            Dim builder As Text.StringBuilder
            builder = New Text.StringBuilder
            Dim checkedItem As ListViewItem
            For Each checkedItem In TargetListView.CheckedItems
                builder.AppendFormat(App.Wizard.Strings2.ListItemFormat(), checkedItem.Text, App.Wizard.Strings2.ListSeparator())
            Next
            ' Trim removes outer whitespace first, and then TrimEnd strips only trailing commas.
            ' For example, if each item came out as "A, ", two items give "A, B, ", Trim gives "A,
            ' B," and TrimEnd gives "A, B".
            TargetTextBox.Text = builder.ToString.Trim.TrimEnd(","c)
        End Sub

        ''' <summary>
        ''' Each dialog has a link-label handler and a button handler that call the same routine, so
        ''' both controls give the same result.
        ''' </summary>
        Private Sub HandlePrimaryLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowPrimaryItemsDialog()
        End Sub

        Private Sub HandlePrimaryClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowPrimaryItemsDialog()
        End Sub

        Private Sub HandleSecondaryLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowSecondaryItemsDialog()
        End Sub

        Private Sub HandleSecondaryClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowSecondaryItemsDialog()
        End Sub

        Private Sub HandleTertiaryLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowTertiaryItemsDialog()
        End Sub

        Private Sub HandleTertiaryClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowTertiaryItemsDialog()
        End Sub

        ''' <summary>
        ''' Rebuilds SourceListView from the dialog's Permissions in group 0, then appends the three
        ''' predefined entries to group 1, all with image index 2. Names are trimmed after Distinct,
        ''' so " A" and "A" count as different inputs and both appear as "A". The predefined entries
        ''' are added without checking the dialog's names, so a matching name appears in both
        ''' groups.
        ''' </summary>
        Private Sub ShowPrimaryItemsDialog()
            Dim dialog As New Dialogs.ShareSelectionForm(False, True)
            Dim firstItem As ListViewItem
            Dim secondItem As ListViewItem
            Dim thirdItem As ListViewItem
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                SourceListView.Items.Clear()
                For Each entry As String In dialog.Permissions.Distinct()
                    entryItem = SourceListView.Items.Add(entry.Trim(), entry.Trim(), ImageIndex:=2)
                    SourceListView.Groups(0).Items.Add(entryItem)
                Next
                firstItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryOne(), App.Wizard.Strings2.PredefinedEntryOne(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(firstItem)
                secondItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryTwo(), App.Wizard.Strings2.PredefinedEntryTwo(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(secondItem)
                thirdItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryThree(), App.Wizard.Strings2.PredefinedEntryThree(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(thirdItem)
            End If
            ' Unlike the target routines, this visibility does not depend on the dialog's counts.
            ' The list shows even after Cancel, in which case it still holds its earlier items or
            ' none.
            SourceListView.Visible = True
            SourceHintLabel.Visible = Not SourceListView.Visible
        End Sub

        ''' <summary>
        ''' Same layout as ShowPrimaryItemsDialog, using GroupNames from a FilterDialog with only
        ''' its third flag set. Names are not trimmed here.
        ''' </summary>
        Private Sub ShowSecondaryItemsDialog()
            Dim dialog As New Dialogs.FilterDialog(False, False, True, False)
            Dim firstItem As ListViewItem
            Dim secondItem As ListViewItem
            Dim thirdItem As ListViewItem
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                SourceListView.Items.Clear()
                For Each entry As String In dialog.GroupNames.Distinct()
                    entryItem = SourceListView.Items.Add(entry, entry, ImageIndex:=2)
                    SourceListView.Groups(0).Items.Add(entryItem)
                Next
                firstItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryOne(), App.Wizard.Strings2.PredefinedEntryOne(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(firstItem)
                secondItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryTwo(), App.Wizard.Strings2.PredefinedEntryTwo(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(secondItem)
                thirdItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryThree(), App.Wizard.Strings2.PredefinedEntryThree(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(thirdItem)
            End If
            SourceListView.Visible = True
            SourceHintLabel.Visible = Not SourceListView.Visible
        End Sub

        ''' <summary>
        ''' Same layout again, with Roles from a PermissionsForm on siteContext with only its fourth
        ''' flag set. Names are untrimmed.
        ''' </summary>
        Private Sub ShowTertiaryItemsDialog()
            Dim dialog As New Dialogs.PermissionsForm(siteContext, False, False, True, False)
            Dim firstItem As ListViewItem
            Dim secondItem As ListViewItem
            Dim thirdItem As ListViewItem
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                SourceListView.Items.Clear()
                For Each entry As String In dialog.Roles.Distinct()
                    entryItem = SourceListView.Items.Add(entry, entry, ImageIndex:=2)
                    SourceListView.Groups(0).Items.Add(entryItem)
                Next
                firstItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryOne(), App.Wizard.Strings2.PredefinedEntryOne(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(firstItem)
                secondItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryTwo(), App.Wizard.Strings2.PredefinedEntryTwo(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(secondItem)
                thirdItem = SourceListView.Items.Add(App.Wizard.Strings2.PredefinedEntryThree(), App.Wizard.Strings2.PredefinedEntryThree(), ImageIndex:=2)
                SourceListView.Groups(1).Items.Add(thirdItem)
            End If
            SourceListView.Visible = True
            SourceHintLabel.Visible = Not SourceListView.Visible
        End Sub

        ''' <summary>
        ''' Clears SourceListView and, when asked, lists every name that FileSystemRights defines:
        ''' names found in standardRights go to group 1 and the rest to group 2. Enum.GetNames
        ''' returns one entry per named member, so members that share a numeric value each get their
        ''' own item. With both flags False the list is left empty, and group 0 is never filled
        ''' here.
        ''' </summary>
        Private Sub LoadFileSystemRightsItems(ByVal includeStandardRights As Boolean, ByVal includeCustomRights As Boolean)
            Dim names As New List(Of String)()
            SourceListView.Items.Clear()
            Dim standardItem As ListViewItem
            Dim otherItem As ListViewItem
            Dim customItem As ListViewItem
            If includeStandardRights Then
                For Each rightName As String In [Enum].GetNames(GetType(System.Security.AccessControl.FileSystemRights))
                    If standardRights.Contains(rightName) Then
                        standardItem = SourceListView.Items.Add(rightName, rightName, -1)
                        SourceListView.Groups(1).Items.Add(standardItem)
                    Else
                        otherItem = SourceListView.Items.Add(rightName, rightName, -1)
                        SourceListView.Groups(2).Items.Add(otherItem)
                    End If
                Next
            End If
            If includeCustomRights Then
                For Each customRight As String In customRights
                    ' Custom rights go to group 3 with the suffix appended to the key but not to
                    ' the shown text, so a custom right spelled like a built-in name still gets a
                    ' different key. The item is created through the group's collection and then
                    ' added to the list's own Items.
                    customItem = SourceListView.Groups(3).Items.Add(customRight & App.Wizard.Strings2.CustomRightSuffix(), customRight, -1)
                    SourceListView.Items.Add(customItem)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Click, mouse-click, mouse-down and key-up on the copy control all rebuild TargetTextBox
        ''' from the current checks. Repeating the call is harmless because the text is rebuilt from
        ''' scratch each time.
        ''' </summary>
        Private Sub HandleCopyClicked(ByVal sender As Object, ByVal e As EventArgs)
            CommitCheckedItemsToText()
        End Sub

        Private Sub HandleCopyMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            CommitCheckedItemsToText()
        End Sub

        Private Sub HandleCopyMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            CommitCheckedItemsToText()
        End Sub

        Private Sub HandleCopyKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            CommitCheckedItemsToText()
        End Sub

        ''' <summary>
        ''' Removes the grid row of the first selected cell, so when cells from several rows are
        ''' selected only that one row goes. AcceptChanges then commits MappingTable so its rows
        ''' carry no pending state. With no cell selected nothing happens and no flag is set.
        ''' </summary>
        Private Sub HandleRemoveRowClicked(ByVal sender As Object, ByVal e As EventArgs)
            If MappingGrid.SelectedCells.Count > 0 Then
                Dim rowIndex As Integer = MappingGrid.SelectedCells(0).RowIndex
                MappingGrid.Rows.RemoveAt(rowIndex)
                MappingTable.AcceptChanges()
                settingsChanged = True
                mappingChanged = True
            End If
        End Sub

        ''' <summary>
        ''' Empties MappingTable and commits it. Both flags are set even if the table was already
        ''' empty.
        ''' </summary>
        Private Sub HandleClearRowsClicked(ByVal sender As Object, ByVal e As EventArgs)
            MappingTable.Rows.Clear()
            MappingTable.AcceptChanges()
            mappingChanged = True
            settingsChanged = True
        End Sub

        ''' <summary>
        ''' Saves the SourceTextBox and TargetTextBox pair as a MappingTable row keyed by source.
        ''' Validation stops at the first failure: empty source, then empty target, then a target
        ''' that equals the select prompt after trimming and ignoring case. Because each Return sits
        ''' inside Try, the Finally block still runs ClearListViewChecks on both list views after
        ''' every failed check.
        ''' </summary>
        Private Sub HandleSaveEntryClicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim target As String
                Dim source As String = SourceTextBox.Text
                target = TargetTextBox.Text

                ' IsNullOrEmpty lets whitespace-only text through. Only the target is trimmed, and
                ' only for the prompt comparison; the stored values keep their spaces.
                If String.IsNullOrEmpty(source) Then
                    MessageBox.Show(App.Wizard.Strings2.SourceRequiredMessage(), App.Wizard.Strings2.ValidationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If String.IsNullOrEmpty(target) Then
                    MessageBox.Show(App.Wizard.Strings2.TargetRequiredMessage(), App.Wizard.Strings2.ValidationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If String.Equals(target.Trim(), App.Wizard.Strings2.SelectItemPrompt(), StringComparison.InvariantCultureIgnoreCase) Then
                    MessageBox.Show(App.Wizard.Strings2.InvalidTargetMessage(), App.Wizard.Strings2.ValidationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                ' Rows.Find looks up by MappingTable's primary key, so the table must have one
                ' whose key column takes the source text. If Find or any later step throws, the
                ' Catch ends the save without a message, the boxes and flags stay as they were,
                ' and Finally still runs.
                Dim row As DataRow = MappingTable.Rows.Find(source)
                If row IsNot Nothing Then
                    ' An existing key asks before overwriting, and Button2 makes No the default.
                    ' Column 1 is replaced only on Yes. On No the row is unchanged, but the inputs
                    ' below are still cleared and both flags still set.
                    Dim answer As Windows.Forms.DialogResult = MessageBox.Show(App.Wizard.Strings2.ReplaceTargetPrefix() & target & App.Wizard.Strings2.ReplaceConfirmSuffix(), App.Wizard.Strings2.ReplaceConfirmTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If answer = Windows.Forms.DialogResult.Yes Then
                        row.Item(1) = target
                    End If
                Else
                    ' A new row takes source in column 0 and target in column 1. Rows.Add would
                    ' reject a duplicate key, but Find has just ruled that case out.
                    row = MappingTable.NewRow()
                    row.Item(0) = source
                    row.Item(1) = target
                    MappingTable.Rows.Add(row)
                End If

                SourceTextBox.Text = ""
                TargetTextBox.Text = ""
                mappingChanged = True
                settingsChanged = True
            Catch ex As Exception
            Finally
                ClearListViewChecks(SourceListView)
                ClearListViewChecks(TargetListView)
            End Try
        End Sub

        ''' <summary>
        ''' Any click on a cell's content counts as a mapping change, so the flags are set whether
        ''' or not a value actually changed.
        ''' </summary>
        Private Sub HandleCellContentClicked(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            mappingChanged = True
            settingsChanged = True
        End Sub

        Private Sub HandleTwoGroupLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowTwoGroupDialog()
        End Sub

        Private Sub HandleTwoGroupClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowTwoGroupDialog()
        End Sub

        Private Sub HandleSourceGroupsLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowFilterGroupsDialog()
        End Sub

        Private Sub HandleSourceGroupsClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowFilterGroupsDialog()
        End Sub

        Private Sub HandleExtendedGroupsLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ShowExtendedGroupsDialog()
        End Sub

        Private Sub HandleExtendedGroupsClicked(ByVal sender As Object, ByVal e As EventArgs)
            ShowExtendedGroupsDialog()
        End Sub

        Private Sub HandlePlaceholderClick(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub HandleLoadEntriesLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadSingleListFromDialog()
        End Sub

        Private Sub HandleLoadEntriesClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadSingleListFromDialog()
        End Sub

        Private Sub HandleLoadExtendedLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadExtendedListFromDialog()
        End Sub

        Private Sub HandleLoadExtendedClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadExtendedListFromDialog()
        End Sub

        Private Sub HandleLoadTwoListsLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadTwoListsFromDialog()
        End Sub

        ''' <summary>
        ''' Loads AccountListView with UserNames from a FilterDialog with only its first flag set,
        ''' all in group 0 with image index 2. The list is cleared before the dialog opens, so
        ''' Cancel leaves it empty; the target-side routines above instead keep their items on
        ''' Cancel.
        ''' </summary>
        Private Sub LoadSingleListFromDialog()
            AccountListView.Items.Clear()
            Dim dialog As New Dialogs.FilterDialog(True, False, False, False)
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each entry As String In dialog.UserNames.Distinct()
                    entryItem = AccountListView.Items.Add(entry, entry, ImageIndex:=2)
                    AccountListView.Groups(0).Items.Add(entryItem)
                Next
            End If
            ' The list is shown only when UserNames has entries; otherwise the hint label takes
            ' its place.
            AccountListView.Visible = dialog.UserNames.Count > 0
            AccountHintLabel.Visible = Not AccountListView.Visible
        End Sub

        ''' <summary>
        ''' Same as LoadSingleListFromDialog, but the names come from the Accounts collection of an
        ''' AccountPickerForm.
        ''' </summary>
        Private Sub LoadPlainListFromDialog()
            AccountListView.Items.Clear()
            Dim dialog As New Dialogs.AccountPickerForm
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each entry As String In dialog.Accounts.Distinct()
                    entryItem = AccountListView.Items.Add(entry, entry, ImageIndex:=2)
                    AccountListView.Groups(0).Items.Add(entryItem)
                Next
            End If
            AccountListView.Visible = dialog.Accounts.Count > 0
            AccountHintLabel.Visible = Not AccountListView.Visible
        End Sub

        ''' <summary>
        ''' Same picker as LoadPlainListFromDialog, but it fills AccountTargetListView and its hint
        ''' label, so both account lists can be filled from the same kind of dialog.
        ''' </summary>
        Private Sub LoadPlainListIntoSecondaryView()
            AccountTargetListView.Items.Clear()
            Dim dialog As New Dialogs.AccountPickerForm
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each entry As String In dialog.Accounts.Distinct()
                    entryItem = AccountTargetListView.Items.Add(entry, entry, ImageIndex:=2)
                    AccountTargetListView.Groups(0).Items.Add(entryItem)
                Next
            End If
            AccountTargetListView.Visible = dialog.Accounts.Count > 0
            AccountTargetHintLabel.Visible = Not AccountTargetListView.Visible
        End Sub

        ''' <summary>
        ''' Fills AccountListView with Users from a PermissionsForm on siteContext with only its
        ''' first flag set, cleared first and de-duplicated.
        ''' </summary>
        Private Sub LoadExtendedListFromDialog()
            AccountListView.Items.Clear()
            Dim dialog As New Dialogs.PermissionsForm(siteContext, True, False, False, False)
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each entry As String In dialog.Users.Distinct()
                    entryItem = AccountListView.Items.Add(entry, entry, ImageIndex:=2)
                    AccountListView.Groups(0).Items.Add(entryItem)
                Next
            End If
            AccountListView.Visible = dialog.Users.Count > 0
            AccountHintLabel.Visible = Not AccountListView.Visible
        End Sub

        ''' <summary>
        ''' Fills AccountListView with Owners in group 0 and Shares in group 1, each de-duplicated
        ''' separately. The view stays visible if either collection has names.
        ''' </summary>
        Private Sub LoadTwoListsFromDialog()
            AccountListView.Items.Clear()
            Dim dialog As New Dialogs.ShareSelectionForm(True, False)
            Dim ownerItem As ListViewItem
            Dim shareItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each owner As String In dialog.Owners.Distinct()
                    ownerItem = AccountListView.Items.Add(owner, owner, ImageIndex:=2)
                    AccountListView.Groups(0).Items.Add(ownerItem)
                Next

                For Each share As String In dialog.Shares.Distinct()
                    shareItem = AccountListView.Items.Add(share, share, ImageIndex:=2)
                    AccountListView.Groups(1).Items.Add(shareItem)
                Next
            End If
            AccountListView.Visible = dialog.Owners.Count > 0 Or dialog.Shares.Count > 0
            AccountHintLabel.Visible = Not AccountListView.Visible
        End Sub

        Private Sub HandleNoOpClick(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub HandleLoadItemsLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadSingleSecondaryListFromDialog()
        End Sub

        Private Sub HandleLoadItemsClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadSingleSecondaryListFromDialog()
        End Sub

        Private Sub HandleLoadTwoListsClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadTwoListsFromDialog()
        End Sub

        ''' <summary>
        ''' Fills AccountTargetListView from four PermissionsForm collections into groups 0 to 3, so
        ''' the view needs at least four groups. These loops take the collections as given, without
        ''' Distinct, so repeated names appear repeatedly. Image indexes alternate 3, none, 4, none
        ''' across the four groups.
        ''' </summary>
        Private Sub LoadFourListsAltFromDialog()
            AccountTargetListView.Items.Clear()
            Dim dialog As New Dialogs.PermissionsForm(siteContext, False, True, False, False)
            Dim directUserItem As ListViewItem
            Dim readerItem As ListViewItem
            Dim contributorItem As ListViewItem
            Dim ownerItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each directUser As String In dialog.DirectUsers
                    directUserItem = AccountTargetListView.Items.Add(directUser, directUser, ImageIndex:=3)
                    AccountTargetListView.Groups(0).Items.Add(directUserItem)
                Next
                For Each reader As String In dialog.Readers
                    readerItem = AccountTargetListView.Items.Add(reader, reader, -1)
                    AccountTargetListView.Groups(1).Items.Add(readerItem)
                Next
                For Each contributor As String In dialog.Contributors
                    contributorItem = AccountTargetListView.Items.Add(contributor, contributor, ImageIndex:=4)
                    AccountTargetListView.Groups(2).Items.Add(contributorItem)
                Next
                For Each owner As String In dialog.Owners
                    ownerItem = AccountTargetListView.Items.Add(owner, owner, -1)
                    AccountTargetListView.Groups(3).Items.Add(ownerItem)
                Next
            End If
            ' Visible if any of the four collections has names; all four Count calls are
            ' evaluated.
            AccountTargetListView.Visible = dialog.DirectUsers.Count > 0 Or dialog.Readers.Count > 0 Or dialog.Contributors.Count > 0 Or dialog.Owners.Count > 0
            AccountTargetHintLabel.Visible = Not AccountTargetListView.Visible
        End Sub

        ''' <summary>
        ''' Fills AccountTargetListView with RoleNames in group 0 from a FilterDialog with only its
        ''' second flag set. Unlike the other single-list loaders, the names are not de-duplicated.
        ''' </summary>
        Private Sub LoadSingleSecondaryListFromDialog()
            AccountTargetListView.Items.Clear()
            Dim dialog As New Dialogs.FilterDialog(False, True, False, False)
            Dim entryItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each entry As String In dialog.RoleNames
                    entryItem = AccountTargetListView.Items.Add(entry, entry, ImageIndex:=2)
                    AccountTargetListView.Groups(0).Items.Add(entryItem)
                Next
            End If
            AccountTargetListView.Visible = dialog.RoleNames.Count > 0
            AccountTargetHintLabel.Visible = Not AccountTargetListView.Visible
        End Sub

        ''' <summary>
        ''' Same four-group layout as LoadFourListsAltFromDialog, fed by folder, file, list and
        ''' other names from a SharePointConnectForm. It is opened with its first flag set, whereas
        ''' ShowTwoGroupDialog sets the second. No Distinct is applied here either.
        ''' </summary>
        Private Sub LoadFourListsFromDialog()
            AccountTargetListView.Items.Clear()
            Dim dialog As New Dialogs.SharePointConnectForm(True, False)
            Dim folderItem As ListViewItem
            Dim fileItem As ListViewItem
            Dim listItem As ListViewItem
            Dim otherItem As ListViewItem
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each folderName As String In dialog.FolderNames
                    folderItem = AccountTargetListView.Items.Add(folderName, folderName, ImageIndex:=3)
                    AccountTargetListView.Groups(0).Items.Add(folderItem)
                Next
                For Each fileName As String In dialog.FileNames
                    fileItem = AccountTargetListView.Items.Add(fileName, fileName, -1)
                    AccountTargetListView.Groups(1).Items.Add(fileItem)
                Next
                For Each listName As String In dialog.ListNames
                    listItem = AccountTargetListView.Items.Add(listName, listName, ImageIndex:=4)
                    AccountTargetListView.Groups(2).Items.Add(listItem)
                Next
                For Each otherName As String In dialog.OtherNames
                    otherItem = AccountTargetListView.Items.Add(otherName, otherName, -1)
                    AccountTargetListView.Groups(3).Items.Add(otherItem)
                Next
            End If
            AccountTargetListView.Visible = dialog.FolderNames.Count > 0 Or dialog.FileNames.Count > 0 Or dialog.ListNames.Count > 0 Or dialog.OtherNames.Count > 0
            AccountTargetHintLabel.Visible = Not AccountTargetListView.Visible
        End Sub

        Private Sub HandleLoadFourListsLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadFourListsFromDialog()
        End Sub

        Private Sub HandleLoadFourListsClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadFourListsFromDialog()
        End Sub

        Private Sub HandleLoadFourListsAltLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadFourListsAltFromDialog()
        End Sub

        Private Sub HandleLoadFourListsAltClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadFourListsAltFromDialog()
        End Sub

        Private Sub HandlePlainListLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadPlainListFromDialog()
        End Sub

        Private Sub HandleSecondaryListLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            LoadPlainListIntoSecondaryView()
        End Sub

        Private Sub HandlePlainListClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadPlainListFromDialog()
        End Sub

        Private Sub HandleSecondaryListClicked(ByVal sender As Object, ByVal e As EventArgs)
            LoadPlainListIntoSecondaryView()
        End Sub

        ''' <summary>
        ''' Counterpart of HandleSaveEntryClicked for AccountMappingTable, fed by AccountTextBox and
        ''' AccountTargetTextBox. Validation covers only an empty source and an empty target. On
        ''' every exit, including the early Returns, Finally calls ClearListViewSelection, not
        ''' ClearListViewChecks, on both account lists.
        ''' </summary>
        Private Sub HandleSaveSecondaryEntryClicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim target As String
                Dim source As String = AccountTextBox.Text
                target = AccountTargetTextBox.Text

                If String.IsNullOrEmpty(source) Then
                    MessageBox.Show(App.Wizard.Strings2.AccountSourceRequiredMessage(), App.Wizard.Strings2.AccountValidationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If String.IsNullOrEmpty(target) Then
                    MessageBox.Show(App.Wizard.Strings2.AccountTargetRequiredMessage(), App.Wizard.Strings2.AccountValidationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                ' Same primary-key lookup as the other save. On a match, the target is overwritten
                ' only on Yes, with No as the default button.
                Dim row As DataRow = AccountMappingTable.Rows.Find(source)
                If row IsNot Nothing Then
                    Dim answer As Windows.Forms.DialogResult = MessageBox.Show(App.Wizard.Strings2.ReplaceAccountPrefix() & target & App.Wizard.Strings2.ReplaceConfirmSuffix(), App.Wizard.Strings2.ReplaceConfirmTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If answer = Windows.Forms.DialogResult.Yes Then
                        row.Item(1) = target
                    End If
                Else
                    row = AccountMappingTable.NewRow()
                    row.Item(0) = source
                    row.Item(1) = target
                    AccountMappingTable.Rows.Add(row)
                End If

                AccountTextBox.Text = ""
                AccountTargetTextBox.Text = ""
                ' Sets accountMappingChanged rather than mappingChanged, which keeps the two
                ' tables' change flags apart; settingsChanged is shared by both.
                accountMappingChanged = True
                settingsChanged = True
            Catch ex As Exception
            Finally
                ClearListViewSelection(AccountListView)
                ClearListViewSelection(AccountTargetListView)
            End Try
        End Sub

        Private Sub HandleSecondaryCellContentClicked(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            accountMappingChanged = True
            settingsChanged = True
        End Sub

        ''' <summary>
        ''' Same single-row removal as HandleRemoveRowClicked, applied to AccountMappingGrid and
        ''' committed on AccountMappingTable; nothing happens when no cell is selected.
        ''' </summary>
        Private Sub HandleRemoveSecondaryRowClicked(ByVal sender As Object, ByVal e As EventArgs)
            If AccountMappingGrid.SelectedCells.Count > 0 Then
                Dim rowIndex As Integer = AccountMappingGrid.SelectedCells(0).RowIndex
                AccountMappingGrid.Rows.RemoveAt(rowIndex)
                AccountMappingTable.AcceptChanges()
                accountMappingChanged = True
                settingsChanged = True
            End If
        End Sub

        ''' <summary>
        ''' Empties AccountMappingTable and commits it, setting the flags even if the table was
        ''' already empty.
        ''' </summary>
        Private Sub HandleClearSecondaryRowsClicked(ByVal sender As Object, ByVal e As EventArgs)
            AccountMappingTable.Rows.Clear()
            AccountMappingTable.AcceptChanges()
            accountMappingChanged = True
            settingsChanged = True
        End Sub

        ''' <summary>
        ''' These handlers read the selection directly instead of going through
        ''' CopySelectedItemText. With nothing selected, the box keeps its text.
        ''' </summary>
        Private Sub CopyPrimarySelectionToInput(ByVal sender As Object, ByVal e As EventArgs)
            If AccountListView.SelectedItems.Count > 0 Then
                AccountTextBox.Text = AccountListView.SelectedItems(0).Text
            End If
        End Sub

        Private Sub CopySecondarySelectionToInput(ByVal sender As Object, ByVal e As EventArgs)
            If AccountTargetListView.SelectedItems.Count > 0 Then
                AccountTargetTextBox.Text = AccountTargetListView.SelectedItems(0).Text
            End If
        End Sub

        ''' <summary>
        ''' Value edits in the account grid set accountGridEdited, a flag separate from
        ''' accountMappingChanged, which content clicks, saves and removals set.
        ''' </summary>
        Private Sub HandleSecondaryCellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            accountGridEdited = True
            settingsChanged = True
        End Sub

#End Region

    End Class
End Namespace
