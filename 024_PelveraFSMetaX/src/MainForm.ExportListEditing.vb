' Moves chosen rows from the details list into the export list and manages custom property rows
' and the editing of export entries. Each moved row has its text copied into ExportListView and
' its ListViewItem stored in one of the FileTypeItems arrays, chosen by its ImageIndex. The row is
' then removed from DetailsListView, and a header whose group has no rows left is dropped from
' _allFiles. Rows added by AddCustomProperty carry ImageIndex 47; they are never moved, and only
' they let the remove button stay enabled. Label edits go through a fixed order: a double-click
' stores the original text in _editingItemText, and the after-edit handler uses it to find and
' extend the matching property in _favorites.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Partial Public Class MainForm
    Inherits Form

    'to hold the items moved to the export list, one array per file type

    'This whole procedure copies the items from details list view to export list view
    Private Sub MoveSelectedItemsToExport(ByVal selectedItemsCollection As ListView.SelectedListViewItemCollection)
        ' Works in two passes over the selection. The first pass copies and records every row
        ' whose ImageIndex is not 47. The second pass removes those same rows from
        ' DetailsListView. Copying is finished before any removal starts, so the removals cannot
        ' shift positions in a collection that is still being read. Any exception ends the method
        ' and is written to the error log, so a failure part way can leave some rows copied but
        ' not removed.
        Try
            'We cannot delete the listviewitems in the collection one by one , because that adversely affects the SelectedIndices collection indexes.
            'So here, first we will take the total no.of selectedItems
            'Copy the items to Export ListView.
            'Also check if the selectedGroup is empty, then remove the group .
            Dim i As Integer
            ' Holds the group header of the row being removed, read before Remove so the group can
            ' still be checked once the row is gone.
            Dim groupHeader As String

            Dim groupImageIndex As Integer
            ' Position within the live SelectedItems collection during removal; it advances only
            ' past rows that are kept.
            Dim j As Integer

            ' One iteration per selected row, in selection order; each match adds one entry to
            ' ExportListView and one element to exactly one FileTypeItems array.
            For i = 0 To selectedItemsCollection.Count - 1
                ' ImageIndex 47 is the index AddCustomProperty gives to custom property rows, so
                ' those rows are never copied to the export list.
                If selectedItemsCollection(i).ImageIndex <> 47 Then
                    ' Each image index from 0 to 46 maps to its own FileTypeItems array, and the
                    ' array number does not follow the index. For example, index 0 goes to
                    ' FileTypeItems03, index 7 to FileTypeItems02 and index 46 to FileTypeItems01.
                    ' Changing an icon position in the image list therefore means changing the
                    ' matching branch here.
                    If selectedItemsCollection(i).ImageIndex = 0 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        ' Each append grows the array by exactly one and writes into the new last
                        ' slot. The array must already exist, for example with zero length,
                        ' because reading Length on Nothing throws and sends control to the Catch
                        ' below.
                        Array.Resize(Me.FileTypeItems03, Me.FileTypeItems03.Length + 1)
                        Me.FileTypeItems03(Me.FileTypeItems03.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 1 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems13, Me.FileTypeItems13.Length + 1)
                        Me.FileTypeItems13(Me.FileTypeItems13.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 2 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems16, Me.FileTypeItems16.Length + 1)
                        Me.FileTypeItems16(Me.FileTypeItems16.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 3 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems04, Me.FileTypeItems04.Length + 1)
                        Me.FileTypeItems04(Me.FileTypeItems04.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 4 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems15, Me.FileTypeItems15.Length + 1)
                        Me.FileTypeItems15(Me.FileTypeItems15.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 5 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems17, Me.FileTypeItems17.Length + 1)
                        Me.FileTypeItems17(Me.FileTypeItems17.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 6 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems32, Me.FileTypeItems32.Length + 1)
                        Me.FileTypeItems32(Me.FileTypeItems32.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 7 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems02, Me.FileTypeItems02.Length + 1)
                        Me.FileTypeItems02(Me.FileTypeItems02.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 8 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems25, Me.FileTypeItems25.Length + 1)
                        Me.FileTypeItems25(Me.FileTypeItems25.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 9 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems27, Me.FileTypeItems27.Length + 1)
                        Me.FileTypeItems27(Me.FileTypeItems27.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 10 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems26, Me.FileTypeItems26.Length + 1)
                        Me.FileTypeItems26(Me.FileTypeItems26.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 11 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems28, Me.FileTypeItems28.Length + 1)
                        Me.FileTypeItems28(Me.FileTypeItems28.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 12 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems29, Me.FileTypeItems29.Length + 1)
                        Me.FileTypeItems29(Me.FileTypeItems29.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 13 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems20, Me.FileTypeItems20.Length + 1)
                        Me.FileTypeItems20(Me.FileTypeItems20.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 14 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems21, Me.FileTypeItems21.Length + 1)
                        Me.FileTypeItems21(Me.FileTypeItems21.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 15 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems22, Me.FileTypeItems22.Length + 1)
                        Me.FileTypeItems22(Me.FileTypeItems22.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 16 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems30, Me.FileTypeItems30.Length + 1)
                        Me.FileTypeItems30(Me.FileTypeItems30.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 17 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems23, Me.FileTypeItems23.Length + 1)
                        Me.FileTypeItems23(Me.FileTypeItems23.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 18 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems24, Me.FileTypeItems24.Length + 1)
                        Me.FileTypeItems24(Me.FileTypeItems24.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 19 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems31, Me.FileTypeItems31.Length + 1)
                        Me.FileTypeItems31(Me.FileTypeItems31.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 20 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems33, Me.FileTypeItems33.Length + 1)
                        Me.FileTypeItems33(Me.FileTypeItems33.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 21 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems34, Me.FileTypeItems34.Length + 1)
                        Me.FileTypeItems34(Me.FileTypeItems34.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 22 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems35, Me.FileTypeItems35.Length + 1)
                        Me.FileTypeItems35(Me.FileTypeItems35.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 23 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems36, Me.FileTypeItems36.Length + 1)
                        Me.FileTypeItems36(Me.FileTypeItems36.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 24 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems18, Me.FileTypeItems18.Length + 1)
                        Me.FileTypeItems18(Me.FileTypeItems18.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 25 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems09, Me.FileTypeItems09.Length + 1)
                        Me.FileTypeItems09(Me.FileTypeItems09.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 26 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems11, Me.FileTypeItems11.Length + 1)
                        Me.FileTypeItems11(Me.FileTypeItems11.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 27 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems14, Me.FileTypeItems14.Length + 1)
                        Me.FileTypeItems14(Me.FileTypeItems14.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 28 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems19, Me.FileTypeItems19.Length + 1)
                        Me.FileTypeItems19(Me.FileTypeItems19.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 29 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems10, Me.FileTypeItems10.Length + 1)
                        Me.FileTypeItems10(Me.FileTypeItems10.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 30 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems06, Me.FileTypeItems06.Length + 1)
                        Me.FileTypeItems06(Me.FileTypeItems06.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 31 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems05, Me.FileTypeItems05.Length + 1)
                        Me.FileTypeItems05(Me.FileTypeItems05.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 32 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems08, Me.FileTypeItems08.Length + 1)
                        Me.FileTypeItems08(Me.FileTypeItems08.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 33 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems07, Me.FileTypeItems07.Length + 1)
                        Me.FileTypeItems07(Me.FileTypeItems07.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 34 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems37, Me.FileTypeItems37.Length + 1)
                        Me.FileTypeItems37(Me.FileTypeItems37.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 35 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems12, Me.FileTypeItems12.Length + 1)
                        Me.FileTypeItems12(Me.FileTypeItems12.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 36 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems38, Me.FileTypeItems38.Length + 1)
                        Me.FileTypeItems38(Me.FileTypeItems38.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 37 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems39, Me.FileTypeItems39.Length + 1)
                        Me.FileTypeItems39(Me.FileTypeItems39.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 38 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems40, Me.FileTypeItems40.Length + 1)
                        Me.FileTypeItems40(Me.FileTypeItems40.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 39 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems41, Me.FileTypeItems41.Length + 1)
                        Me.FileTypeItems41(Me.FileTypeItems41.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 40 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems42, Me.FileTypeItems42.Length + 1)
                        Me.FileTypeItems42(Me.FileTypeItems42.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 41 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems43, Me.FileTypeItems43.Length + 1)
                        Me.FileTypeItems43(Me.FileTypeItems43.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 42 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems44, Me.FileTypeItems44.Length + 1)
                        Me.FileTypeItems44(Me.FileTypeItems44.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 43 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems45, Me.FileTypeItems45.Length + 1)
                        Me.FileTypeItems45(Me.FileTypeItems45.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 44 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems46, Me.FileTypeItems46.Length + 1)
                        Me.FileTypeItems46(Me.FileTypeItems46.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 45 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems47, Me.FileTypeItems47.Length + 1)
                        Me.FileTypeItems47(Me.FileTypeItems47.Length - 1) = selectedItemsCollection(i)
                    ElseIf selectedItemsCollection(i).ImageIndex = 46 Then
                        ExportListView.Items.Add(selectedItemsCollection(i).Text)
                        Array.Resize(Me.FileTypeItems01, Me.FileTypeItems01.Length + 1)
                        Me.FileTypeItems01(Me.FileTypeItems01.Length - 1) = selectedItemsCollection(i)
                    End If
                End If
            Next i
            ' The upper bound of the For loop is read once, so the loop runs once per row that was
            ' selected at the start, even as rows are removed.
            j = 0
            groupImageIndex = 0
            For i = 0 To DetailsListView.SelectedIndices.Count - 1
                ' Removing a row takes it out of SelectedItems, so the next row slides into
                ' position j and j stays put. For a selection A(image 5), B(image 47), C(image 3):
                ' A is removed at j=0, B at j=0 is kept and j becomes 1, then C at j=1 is removed.
                If DetailsListView.SelectedItems(j).ImageIndex <> 47 Then
                    groupImageIndex = DetailsListView.SelectedItems(j).ImageIndex
                    groupHeader = DetailsListView.SelectedItems(j).Group.Header
                    DetailsListView.SelectedItems(j).Remove()

                    ' After the removal, a header that no longer appears on any remaining row in
                    ' DetailsListView has its entry taken out of _allFiles.
                    If GroupExists(groupHeader) = False Then
                        _allFiles.Remove(groupHeader)
                    End If
                Else
                    j = j + 1
                End If
            Next
        Catch ex As Exception
            ' The string table supplies the log arguments; only the exception message comes from
            ' the failure itself.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.acs(), App.StringTable.act(), ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Scans every row in DetailsListView and returns True on the first one whose group header
    ''' equals the given text. The cost grows with the number of rows, and the scan runs once per
    ''' removed row in MoveSelectedItemsToExport.
    ''' </summary>
    Private Function GroupExists(ByVal groupNameTobeChecked As String) As Boolean
        Try
            Dim i As Integer

            For i = 0 To DetailsListView.Items.Count - 1
                If DetailsListView.Items(i).Group.Header = groupNameTobeChecked Then
                    Return True
                End If
            Next i

            ' No row matched, including when the list is empty.
            Return False
        Catch ex As Exception
            ' After an exception is logged, the function reaches its end without a Return and
            ' yields False, the Boolean default. The caller then removes the header from
            ' _allFiles.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.acq(), App.StringTable.acr(), ex.Message)
        End Try
    End Function


    Private Sub OnAboutClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shows the about dialog owned by this form, passing a general resource and False.
        Common.EvalChecker.ShowAboutDialog(Me, My.Resources.Resources.General, False)
    End Sub
    ''' <summary>
    ''' Closing the form here follows the same path as the Close button handler at the end of this
    ''' class.
    ''' </summary>
    Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks the name typed in CustomPropertyNameTextBox in three ways and adds it as a new row
    ''' only if all of them pass. It must not be blank, must not match any existing row text
    ''' ignoring case, and must be accepted by MetadataHandler.IsValidCustomProperty. Each failure
    ''' shows an information message and leaves the text in place for the user to fix.
    ''' </summary>
    Private Sub AddCustomProperty()
        Try

            Dim dupFlag As Boolean = False
            Dim i As Integer
            Dim customPropertyNameListViewItem As ListViewItem

            ' The name is trimmed before the blank check and the later checks, so a name made only
            ' of spaces counts as blank.
            If Trim(CustomPropertyNameTextBox.Text) = "" Then
                MessageBox.Show(App.StringTable.Ө(), App.StringTable.μ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                ' The duplicate check covers every row in DetailsListView, whatever its group. For
                ' example, an existing "Author" row rejects the input "  author ".
                For i = 0 To DetailsListView.Items.Count - 1
                    If LCase(DetailsListView.Items(i).Text) = LCase(Trim(CustomPropertyNameTextBox.Text)) Then
                        dupFlag = True
                        Exit For
                    End If
                Next
                ' Clearing SelectionLength leaves the rejected text unselected in the box for
                ' editing.
                If dupFlag = True Then
                    dupFlag = False
                    MessageBox.Show(App.StringTable.Ә(), App.StringTable.μ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CustomPropertyNameTextBox.SelectionLength = 0
                ElseIf MetadataHandler.IsValidCustomProperty(Trim(CustomPropertyNameTextBox.Text)) = False Then
                    MessageBox.Show(App.StringTable.ә(), App.StringTable.μ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CustomPropertyNameTextBox.SelectionLength = 0
                Else
                    ' Sets the shared verified flag on MetadataHandler before the row is added.
                    MetadataHandler._isCustomPropertyVerified = True
                    ' The new row gets ImageIndex 47, which MoveSelectedItemsToExport skips and
                    ' UpdateButtonStates treats as removable. It is placed in the group found by
                    ' the string table key.
                    customPropertyNameListViewItem = New ListViewItem(Trim(CustomPropertyNameTextBox.Text), 47, DetailsListView.Groups(App.StringTable.acp()))

                    DetailsListView.Items.AddRange(New ListViewItem() {customPropertyNameListViewItem})

                    ' Clearing the box after a successful add lets the next name be typed right
                    ' away.
                    CustomPropertyNameTextBox.Text = ""
                End If
            End If
            ' Runs on every path that does not throw, so the text box keeps focus after both a
            ' rejection and a successful add.
            CustomPropertyNameTextBox.Focus()
        Catch ex As Exception
            ' Exceptions here are shown to the user as a message box rather than written to the
            ' error log.
            MessageBox.Show(ex.Message, App.StringTable.μ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Re-orders ExportListView by its first column. Each item is wrapped in a SortWrapper, the
    ''' wrappers are sorted, and the same ListViewItem objects are put back in the new order.
    ''' </summary>
    Private Sub SortExportList()
        Dim sortColumn As ColumnHeader = Me.ExportListView.Columns(0)
        Dim count As Integer
        ' The count is taken before the list is cleared; the re-add loop needs it because
        ' Items.Count is zero after Clear.
        count = Me.ExportListView.Items.Count
        ' BeginUpdate and EndUpdate hold off repainting while every item is removed and added
        ' back.
        Me.ExportListView.BeginUpdate()

        Dim sortItems As New ArrayList
        Dim j As Integer
        For j = 0 To count - 1
            ' The 0 passed with each item is the column position, so every wrapper compares on the
            ' item's main text column.
            sortItems.Add(New SortWrapper(Me.ExportListView.Items(j), 0))
        Next
        sortItems.Sort(0, sortItems.Count, New SortWrapper.SortComparer(True))
        ' A ListViewItem cannot be added to a ListView while it is still in one, so the list must
        ' be cleared before the sorted items are added back.
        Me.ExportListView.Items.Clear()
        For j = 0 To count - 1
            Me.ExportListView.Items.Add(CType(sortItems(j), SortWrapper).ListItem)
        Next j
        Me.ExportListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Makes the check state of every row in the third group of DetailsListView (position 2) follow
    ''' docCheckBox. There is no Try here, so DetailsListView must have at least three groups when
    ''' the box changes.
    ''' </summary>
    Private Sub OnDocCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles docCheckBox.CheckedChanged
        Dim k As Int32
        Dim l As Int32
        If docCheckBox.Checked = True Then
            ' An empty group simply leaves the loop with nothing to do.
            With DetailsListView.Groups.Item(2).Items
                For k = 0 To .Count - 1
                    .Item(k).Checked = True
                Next
            End With
        Else
            With DetailsListView.Groups.Item(2).Items
                For l = 0 To .Count - 1
                    .Item(l).Checked = False
                Next
            End With
        End If
    End Sub

    Private Sub OnScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

    End Sub
    ''' <summary>
    ''' Starts folder processing only when the clicked content is in column 2 of
    ''' FoldersDataGridView; clicks in other columns are ignored.
    ''' </summary>
    Private Sub OnFoldersCellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FoldersDataGridView.CellContentClick

        If e.ColumnIndex = 2 Then
            ' The shared cancel flag is reset before each start, so a cancel from an earlier run
            ' does not carry over into this one.
            _cancelRequested = False

            Dim cellIdentity As DataGridViewCell = Me.FoldersDataGridView.Rows(Me.FoldersDataGridView.Rows(e.RowIndex).Index).Cells(Me.FoldersDataGridView.Columns(e.ColumnIndex).Index)

            StartFolderProcessing()
        End If
    End Sub

    ''' <summary>
    ''' Runs after a label edit in ExportListView. It depends on OnExportItemEditStart having stored
    ''' the row's original text in _editingItemText first. Inside the favorites entry whose
    ''' FileExtension equals the text of FileTypeComboBox, every property equal to that original
    ''' text gets a separator from the string table and the new label appended.
    ''' </summary>
    Private Sub OnFileExtensionLabelEdited(ByVal sender As Object, ByVal e As LabelEditEventArgs) Handles ExportListView.AfterLabelEdit

        Dim i As Integer
        Dim x As Integer

        ' More than one extension entry can match the combo text, and every match is updated.
        For i = 0 To _favorites.Extensions.Count - 1

            If _favorites.Extensions.Item(i).FileExtension = FileTypeComboBox.Text Then
                For x = 0 To _favorites.Extensions.Item(i).FileExtensionProperties.Count - 1
                    ' e.Label is Nothing when the user cancels the edit, and the IsNullOrEmpty
                    ' check leaves the stored property unchanged in that case and when the label
                    ' is empty.
                    If _favorites.Extensions.Item(i).FileExtensionProperties.Item(x) = _editingItemText AndAlso Not String.IsNullOrEmpty(e.Label) Then

                        ' The old value is kept and extended rather than replaced. For example, a
                        ' property "Title" edited to "Heading" becomes "Title", then the
                        ' separator, then "Heading".
                        _favorites.Extensions.Item(i).FileExtensionProperties.Item(x) = _favorites.Extensions.Item(i).FileExtensionProperties.Item(x) & App.StringTable.aco() & e.Label

                        Dim k As String
                        k = CType(_favorites.Extensions.Item(i).FileExtensionProperties.Item(x), String)

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares an in-place edit of the first selected export row. At least one row must be
    ''' selected; otherwise SelectedItems(0) throws, because this handler has no Try.
    ''' </summary>
    Private Sub OnExportItemEditStart(ByVal sender As Object, ByVal e As EventArgs) Handles ExportListView.DoubleClick
        ' Label editing is switched on only here, just before BeginEdit, which requires LabelEdit
        ' to be True.
        Me.ExportListView.LabelEdit = True
        ' The text is saved before editing starts, because the after-edit handler needs the old
        ' value to find the matching favorites property.
        _editingItemText = Me.ExportListView.SelectedItems.Item(0).Text
        Me.ExportListView.SelectedItems(0).BeginEdit()

    End Sub

    ''' <summary>
    ''' Left empty; the double-click editing for export rows is done in OnExportItemEditStart.
    ''' </summary>
    Private Sub OnExportMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExportListView.MouseDoubleClick
    End Sub

    Private Sub OnExportItemActivated(ByVal sender As Object, ByVal e As EventArgs) Handles ExportListView.MouseEnter
    End Sub

    Private Sub OnDetailsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ExportListView.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reads and writes _maxRecordLimit directly, with no range check on the value set.
    ''' </summary>
    Public Property MaxValidationProcessCount() As Integer
        Get
            Return _maxRecordLimit
        End Get
        Set(ByVal value As Integer)
            _maxRecordLimit = value
        End Set
    End Property

    ''' <summary>
    ''' Updates the detail buttons whenever the selection in DetailsListView changes.
    ''' </summary>
    Private Sub UpdateButtonStates(ByVal sender As Object, ByVal e As EventArgs) Handles DetailsListView.SelectedIndexChanged
        ' Removal starts enabled and is then turned off if any selected row is not a custom
        ' property row.
        If Me.DetailsListView.SelectedItems.Count > 0 Then
            Me.RemoveCustomPropertyButton.Enabled = True

            ' Only rows with ImageIndex 47 (those added by AddCustomProperty) keep removal
            ' enabled. A mixed selection disables removal at its first other row.
            For Each customPropList As ListViewItem In Me.DetailsListView.SelectedItems
                If customPropList.ImageIndex = 47 Then
                Else
                    Me.RemoveCustomPropertyButton.Enabled = False
                    Exit For
                End If

            Next

            ' Moving up or down works on a single row, so both buttons are enabled only when
            ' exactly one row is selected.
            If Me.DetailsListView.SelectedItems.Count = 1 Then
                Me.MoveUpButton.Enabled = True
                Me.MoveDownButton.Enabled = True
            Else
                Me.MoveUpButton.Enabled = False
                Me.MoveDownButton.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same effect as the Exit menu item; both only call Close on this form.
    ''' </summary>
    Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
End Class
