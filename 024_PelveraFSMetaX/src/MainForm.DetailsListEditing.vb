' Builds and edits the main form's details list. It creates the list's groups, sorts items into
' per-icon arrays, removes custom properties and swaps neighbouring entries. It also checks typed
' folder names and picks a metadata folder through a dialog. Most handlers work on DetailsListView
' and key off each item's Group.Name or ImageIndex. RemoveSelectedProperties also rebuilds
' MetadataHandler._inputProperties from the list's current order, so that array follows the
' on-screen order after each removal. Failures are shown in message boxes or written to the active
' error log rather than passed to callers.
Imports System.IO
Imports Pelvera.FSMetaX.Resources
Imports Pelvera.Windows.Application.Logging
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits Form

#Region "Methods"


    ''' <summary>
    ''' Adds the full fixed set of groups to DetailsListView in one AddRange call, so the groups are
    ''' listed in the order they appear in the array. Each group gets the same string table value as
    ''' its key and its header. Group.Name therefore equals the header text, and that is the value
    ''' the Group.Name comparisons in the other methods of this file read.
    ''' </summary>
    Private Sub PopulateListViewGroups()
        Try
            ' AddRange takes all the groups at once. If building the array throws partway through,
            ' for example while reading a string table entry, no group from this call is added,
            ' and the Catch below only logs the failure.
            DetailsListView.Groups.AddRange(New ListViewGroup() {New ListViewGroup(App.StringTable.kc(), App.StringTable.kc()), _
                                                                 New ListViewGroup(App.StringTable.acp(), App.StringTable.acp()), _
                                                                 New ListViewGroup(App.StringTable.acx(), App.StringTable.acx()), _
                                                                 New ListViewGroup(App.StringTable.acy(), App.StringTable.acy()), _
                                                                 New ListViewGroup(App.StringTable.acz(), App.StringTable.acz()), _
                                                                 New ListViewGroup(App.StringTable.ada(), App.StringTable.ada()), _
                                                                 New ListViewGroup(App.StringTable.adb(), App.StringTable.adb()), _
                                                                 New ListViewGroup(App.StringTable.adc(), App.StringTable.adc()), _
                                                                 New ListViewGroup(App.StringTable.ade(), App.StringTable.ade()), _
                                                                 New ListViewGroup(App.StringTable.adf(), App.StringTable.adf()), _
                                                                 New ListViewGroup(App.StringTable.adg(), App.StringTable.adg()), _
                                                                 New ListViewGroup(App.StringTable.adh(), App.StringTable.adh()), _
                                                                 New ListViewGroup(App.StringTable.adi(), App.StringTable.adi()), _
                                                                 New ListViewGroup(App.StringTable.adj(), App.StringTable.adj()), _
                                                                 New ListViewGroup(App.StringTable.adk(), App.StringTable.adk()), _
                                                                 New ListViewGroup(App.StringTable.adl(), App.StringTable.adl()), _
                                                                 New ListViewGroup(App.StringTable.adm(), App.StringTable.adm()), _
                                                                 New ListViewGroup(App.StringTable.adn(), App.StringTable.adn()), _
                                                                 New ListViewGroup(App.StringTable.ado(), App.StringTable.ado()), _
                                                                 New ListViewGroup(App.StringTable.adp(), App.StringTable.adp()), _
                                                                 New ListViewGroup(App.StringTable.adq(), App.StringTable.adq()), _
                                                                 New ListViewGroup(App.StringTable.adr(), App.StringTable.adr()), _
                                                                 New ListViewGroup(App.StringTable.ads(), App.StringTable.ads()), _
                                                                 New ListViewGroup(App.StringTable.adt(), App.StringTable.adt()), _
                                                                 New ListViewGroup(App.StringTable.adu(), App.StringTable.adu()), _
                                                                 New ListViewGroup(App.StringTable.adv(), App.StringTable.adv()), _
                                                                 New ListViewGroup(App.StringTable.adw(), App.StringTable.adw()), _
                                                                 New ListViewGroup(App.StringTable.adx(), App.StringTable.adx()), _
                                                                 New ListViewGroup(App.StringTable.ady(), App.StringTable.ady()), _
                                                                 New ListViewGroup(App.StringTable.adz(), App.StringTable.adz()), _
                                                                 New ListViewGroup(App.StringTable.aea(), App.StringTable.aea()), _
                                                                 New ListViewGroup(App.StringTable.aeb(), App.StringTable.aeb()), _
                                                                 New ListViewGroup(App.StringTable.aec(), App.StringTable.aec()), _
                                                                 New ListViewGroup(App.StringTable.aed(), App.StringTable.aed()), _
                                                                 New ListViewGroup(App.StringTable.aee(), App.StringTable.aee()), _
                                                                 New ListViewGroup(App.StringTable.aef(), App.StringTable.aef()), _
                                                                 New ListViewGroup(App.StringTable.aeg(), App.StringTable.aeg()), _
                                                                 New ListViewGroup(App.StringTable.aeh(), App.StringTable.aeh()), _
                                                                 New ListViewGroup(App.StringTable.aei(), App.StringTable.aei()), _
                                                                 New ListViewGroup(App.StringTable.aej(), App.StringTable.aej()), _
                                                                 New ListViewGroup(App.StringTable.aek(), App.StringTable.aek()), _
                                                                 New ListViewGroup(App.StringTable.ael(), App.StringTable.ael()), _
                                                                 New ListViewGroup(App.StringTable.aem(), App.StringTable.aem()), _
                                                                 New ListViewGroup(App.StringTable.aen(), App.StringTable.aen()), _
                                                                 New ListViewGroup(App.StringTable.aeo(), App.StringTable.aeo()), _
                                                                 New ListViewGroup(App.StringTable.aep(), App.StringTable.aep())})


        Catch ex As Exception
            ' The exception is logged instead of rethrown, so the form keeps loading even when the
            ' list ends up with no groups.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.aeq(), New Object() {App.StringTable.aer(), ex.Message})
        End Try

    End Sub

    ''' <summary>
    ''' Walks the given collection once and copies each item into one of the FileTypeItemsNN arrays,
    ''' chosen by its ImageIndex from 0 to 46. The array numbers do not follow the image index
    ''' order; for example, index 0 goes to FileTypeItems03 and index 46 to FileTypeItems01. An item
    ''' whose ImageIndex is outside 0 to 46, including -1 when no image is set, matches no branch
    ''' and is not copied anywhere.
    ''' </summary>
    Private Sub BucketItemsByImageIndex(ByVal item As ListView.ListViewItemCollection)
        Try
            Dim start As Integer
            Dim itm As ListViewItem
            ' An empty collection skips the loop entirely, so every array keeps whatever it held
            ' before this call.
            If item.Count > 0 Then
                For start = 0 To item.Count - 1
                    itm = item.Item(start)
                    ' Only one branch runs per item, so each item lands in at most one array.
                    If (item.Item(start).ImageIndex = 0) Then
                        ' The target array is resized to one more than the item's position in the
                        ' whole collection, and the item is stored at that same position.
                        ' Array.Resize keeps the existing elements. For example, the fifth item
                        ' (start = 4) with ImageIndex 2 makes FileTypeItems16 length 5 and is
                        ' stored at FileTypeItems16(4).
                        Array.Resize(FileTypeItems03, start + 1)
                        FileTypeItems03(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 1) Then
                        Array.Resize(FileTypeItems13, start + 1)
                        FileTypeItems13(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 2) Then
                        Array.Resize(FileTypeItems16, start + 1)
                        FileTypeItems16(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 3) Then
                        Array.Resize(FileTypeItems04, start + 1)
                        FileTypeItems04(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 4) Then
                        Array.Resize(FileTypeItems15, start + 1)
                        FileTypeItems15(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 5) Then
                        Array.Resize(FileTypeItems17, start + 1)
                        FileTypeItems17(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 6) Then
                        Array.Resize(FileTypeItems32, start + 1)
                        FileTypeItems32(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 7) Then
                        Array.Resize(FileTypeItems02, start + 1)
                        FileTypeItems02(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 8) Then
                        Array.Resize(FileTypeItems25, start + 1)
                        FileTypeItems25(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 9) Then
                        Array.Resize(FileTypeItems27, start + 1)
                        FileTypeItems27(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 10) Then
                        Array.Resize(FileTypeItems26, start + 1)
                        FileTypeItems26(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 11) Then
                        Array.Resize(FileTypeItems28, start + 1)
                        FileTypeItems28(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 12) Then
                        Array.Resize(FileTypeItems29, start + 1)
                        FileTypeItems29(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 13) Then
                        Array.Resize(FileTypeItems20, start + 1)
                        FileTypeItems20(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 14) Then
                        Array.Resize(FileTypeItems21, start + 1)
                        FileTypeItems21(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 15) Then
                        Array.Resize(FileTypeItems22, start + 1)
                        FileTypeItems22(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 16) Then
                        Array.Resize(FileTypeItems30, start + 1)
                        FileTypeItems30(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 17) Then
                        Array.Resize(FileTypeItems23, start + 1)
                        FileTypeItems23(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 18) Then
                        Array.Resize(FileTypeItems24, start + 1)
                        FileTypeItems24(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 19) Then
                        Array.Resize(FileTypeItems31, start + 1)
                        FileTypeItems31(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 20) Then
                        Array.Resize(FileTypeItems33, start + 1)
                        FileTypeItems33(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 21) Then
                        Array.Resize(FileTypeItems34, start + 1)
                        FileTypeItems34(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 22) Then
                        Array.Resize(FileTypeItems35, start + 1)
                        FileTypeItems35(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 23) Then
                        Array.Resize(FileTypeItems36, start + 1)
                        FileTypeItems36(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 24) Then
                        Array.Resize(FileTypeItems18, start + 1)
                        FileTypeItems18(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 25) Then
                        Array.Resize(FileTypeItems09, start + 1)
                        FileTypeItems09(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 26) Then
                        Array.Resize(FileTypeItems11, start + 1)
                        FileTypeItems11(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 27) Then
                        Array.Resize(FileTypeItems14, start + 1)
                        FileTypeItems14(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 28) Then
                        Array.Resize(FileTypeItems19, start + 1)
                        FileTypeItems19(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 29) Then
                        Array.Resize(FileTypeItems10, start + 1)
                        FileTypeItems10(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 30) Then
                        Array.Resize(FileTypeItems06, start + 1)
                        FileTypeItems06(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 31) Then
                        Array.Resize(FileTypeItems05, start + 1)
                        FileTypeItems05(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 32) Then
                        Array.Resize(FileTypeItems08, start + 1)
                        FileTypeItems08(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 33) Then
                        Array.Resize(FileTypeItems07, start + 1)
                        FileTypeItems07(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 34) Then
                        Array.Resize(FileTypeItems37, start + 1)
                        FileTypeItems37(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 35) Then
                        Array.Resize(FileTypeItems12, start + 1)
                        FileTypeItems12(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 36) Then
                        Array.Resize(FileTypeItems38, start + 1)
                        FileTypeItems38(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 37) Then
                        Array.Resize(FileTypeItems39, start + 1)
                        FileTypeItems39(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 38) Then
                        Array.Resize(FileTypeItems40, start + 1)
                        FileTypeItems40(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 39) Then
                        Array.Resize(FileTypeItems41, start + 1)
                        FileTypeItems41(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 40) Then
                        Array.Resize(FileTypeItems42, start + 1)
                        FileTypeItems42(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 41) Then
                        Array.Resize(FileTypeItems43, start + 1)
                        FileTypeItems43(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 42) Then
                        Array.Resize(FileTypeItems44, start + 1)
                        FileTypeItems44(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 43) Then
                        Array.Resize(FileTypeItems45, start + 1)
                        FileTypeItems45(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 44) Then
                        Array.Resize(FileTypeItems46, start + 1)
                        FileTypeItems46(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 45) Then
                        Array.Resize(FileTypeItems47, start + 1)
                        FileTypeItems47(start) = item(start)
                    ElseIf (item.Item(start).ImageIndex = 46) Then
                        ' ImageIndex 46 is the last case handled, and it fills FileTypeItems01.
                        Array.Resize(FileTypeItems01, start + 1)
                        FileTypeItems01(start) = item(start)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception during bucketing is logged, and the arrays keep whatever entries were
            ' written before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.acv(), New Object() {App.StringTable.acw(), ex.Message})
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on the Enter key and ignores every other key. An empty box shows an information
    ''' message and puts focus back in the box. Otherwise the raw text is checked with
    ''' IsValidPropertyName, and only text that passes is handed to AddFolder.
    ''' </summary>
    Private Sub OnFolderNameKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderNameTextBox.KeyDown
        Try
            Dim s As String = Nothing
            s = FolderNameTextBox.Text
            If (e.KeyCode = Keys.Enter) Then
                ' In Visual Basic, comparing a Nothing string to "" gives True, so a null Text is
                ' treated as empty. Text made only of spaces is not empty here and goes on to the
                ' validity check.
                If (s = "") Then
                    MessageBox.Show(App.StringTable.acu(), Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    FolderNameTextBox.Focus()
                Else
                    ' Validation runs on the untrimmed text s, while AddFolder below receives the
                    ' trimmed text. Leading and trailing spaces therefore affect the check but not
                    ' the stored name.
                    If IsValidPropertyName(s) Then
                        AddFolder(Trim(FolderNameTextBox.Text))
                    Else
                        MessageBox.Show(App.StringTable.Ϋ(), Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        FolderNameTextBox.Focus()
                    End If

                End If
            End If
        Catch ex As Exception
            ' Any exception from validation or AddFolder is shown to the user as an information
            ' message and is not logged.
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder. The chosen path is written to MetadataFolderPathTextBox only if
    ''' listing that folder's files succeeds. The Using block disposes the dialog however the method
    ''' exits.
    ''' </summary>
    Private Sub BrowseMetadataFolder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Using objfolderbrowserdialog As New FolderBrowserDialog()
        Dim fileNames() As String
        If objfolderbrowserdialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' Directory.GetFiles acts as a readability check. It throws when the folder cannot
                ' be listed, for example on access denied, and then the text box assignment on the
                ' next line is skipped.
                fileNames = IO.Directory.GetFiles(objfolderbrowserdialog.SelectedPath)
                MetadataFolderPathTextBox.Text = objfolderbrowserdialog.SelectedPath
            Catch ex As Exception
                ' On failure, the box keeps its previous path and gets focus with no text
                ' selected.
                MessageBox.Show(App.StringTable.ΰ(), Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                MetadataFolderPathTextBox.Focus()
                MetadataFolderPathTextBox.SelectionLength = 0
            End Try
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes the selected items whose group is the custom group, then selects a neighbouring item
    ''' and updates the enabled state of the Remove button. Last, it rebuilds
    ''' MetadataHandler._inputProperties from the texts of all remaining items, in list order.
    ''' </summary>
    Private Sub RemoveSelectedProperties(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveCustomPropertyButton.Click
        Try
            ' The query is deferred, so it filters SelectedItems again each time it is read: by
            ' Count, by First and by the For Each loop.
            Dim selectedProperty = From itm As ListViewItem In DetailsListView.SelectedItems
                                 Where itm.Group.Name = ApplicationTexts.ApplicationCore_Custom
                                 Select itm
            If selectedProperty.Count > 0 Then
                ' f holds the list index of the first selected custom item, taken before anything
                ' is removed. Selection afterwards is restored from that position.
                Dim selectedFirstItem As ListViewItem = selectedProperty.First()
                Dim f As Integer = selectedFirstItem.Index
                For Each item As ListViewItem In selectedProperty
                    item.Remove()
                Next
                ' Nothing is selected when the list is now empty.
                If DetailsListView.Items.Count > 0 Then
                    ' When f equals the new count, the removed item was at the end, so the item
                    ' before it is selected instead. For example, with 5 items, removing index 4
                    ' leaves a count of 4, f is 4, and item 3 is selected. Removing index 2
                    ' selects the item that has moved up into index 2.
                    If (f = DetailsListView.Items.Count) Then
                        DetailsListView.Items(f - 1).Selected = True
                    Else
                        DetailsListView.Items(f).Selected = True
                    End If
                End If
            End If
            ' Remove stays enabled only while at least one custom-group item remains in the whole
            ' list, selected or not.
            Dim items = From itm As ListViewItem In DetailsListView.Items
                        Where itm.Group.Name = ApplicationTexts.ApplicationCore_Custom
                        Select itm
            If items.Count > 0 Then
                RemoveCustomPropertyButton.Enabled = True
            Else
                RemoveCustomPropertyButton.Enabled = False
            End If

            ' Moves focus back to the list so the selection made above shows at once.
            DetailsListView.Select()
            ' The array is reset first so it never keeps entries for removed items. If the list is
            ' now empty, the loop does not run and the array stays Nothing.
            MetadataHandler._inputProperties = Nothing
            Try
                Dim i As Integer
                For i = 0 To DetailsListView.Items.Count - 1
                    ' ReDim Preserve makes the array one element longer on each pass while keeping
                    ' the earlier texts. After the loop it holds exactly Items.Count names, in
                    ' display order.
                    ReDim Preserve MetadataHandler._inputProperties(i)
                    MetadataHandler._inputProperties(i) = DetailsListView.Items(i).Text
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, App.StringTable.kh(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the first selected item with the item just above it, but only when both items have the
    ''' same group name. Only Text and ImageIndex are swapped, and the selection then follows the
    ''' moved entry. At the top of the list, or at a group boundary, the method just refocuses the
    ''' list.
    ''' </summary>
    Private Sub MoveItemUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Dim index As Integer
        Dim itemName, currentGr As String
        Dim imageIndex As Integer
        Dim imageIndexPrevious As Integer
        Dim currentGrPrevious As String
        Dim itemNamePrevious As String
        If DetailsListView.SelectedItems.Count > 0 Then
            index = DetailsListView.SelectedItems(0).Index
            itemName = DetailsListView.SelectedItems(0).Text
            imageIndex = DetailsListView.SelectedItems(0).ImageIndex
            currentGr = DetailsListView.SelectedItems(0).Group.Name
            ' Index 0 has no item above it, so no swap is tried.
            If index > 0 Then
                imageIndexPrevious = DetailsListView.Items(index - 1).ImageIndex
                currentGrPrevious = DetailsListView.Items(index - 1).Group.Name
                itemNamePrevious = DetailsListView.Items(index - 1).Text
                ' Comparing group names keeps items from moving across groups. An item never
                ' leaves its group through this button.
                If currentGr = currentGrPrevious Then
                    DetailsListView.Items(index).Text = itemNamePrevious
                    DetailsListView.Items(index).ImageIndex = imageIndexPrevious
                    DetailsListView.Items(index).Group.Name = currentGrPrevious
                    DetailsListView.Items(index - 1).Text = itemName
                    DetailsListView.Items(index - 1).ImageIndex = imageIndex
                    DetailsListView.Items(index - 1).Group.Name = currentGr
                    DetailsListView.Focus()
                    ' Selecting the upper row and clearing the lower one keeps the highlight on
                    ' the entry that moved. Pressing the button again therefore keeps moving the
                    ' same entry upward.
                    DetailsListView.Items(index - 1).Selected = True
                    DetailsListView.Items(index).Selected = False
                    DetailsListView.Items(index - 1).EnsureVisible()
                Else
                    ' The move is refused at a group boundary, and the list only gets focus back.
                    DetailsListView.Select()
                End If
            Else
                DetailsListView.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors MoveItemUp in the other direction. It swaps the first selected item's Text and
    ''' ImageIndex with the item just below it when both have the same group name, then moves the
    ''' selection down with the entry.
    ''' </summary>
    Private Sub MoveItemDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Dim index As Integer
        Dim itemName, currentGr As String
        Dim imageIndex As Integer
        Dim imageIndexFirst As Integer
        Dim currentGrFirst As String
        Dim itemNameFirst As String
        If DetailsListView.SelectedItems.Count > 0 Then
            index = DetailsListView.SelectedItems(0).Index
            itemName = DetailsListView.SelectedItems(0).Text
            imageIndex = DetailsListView.SelectedItems(0).ImageIndex
            currentGr = DetailsListView.SelectedItems(0).Group.Name
            ' The upper bound excludes the last item, which has nothing below it. For example,
            ' with 6 items, index 5 fails the check and only refocuses the list.
            If index >= 0 And index < (DetailsListView.Items.Count - 1) Then
                imageIndexFirst = DetailsListView.Items(index + 1).ImageIndex
                currentGrFirst = DetailsListView.Items(index + 1).Group.Name
                itemNameFirst = DetailsListView.Items(index + 1).Text
                ' Keeps an item from moving into a different group. The swap is skipped when the
                ' group names differ.
                If currentGr = currentGrFirst Then
                    DetailsListView.Items(index).Text = itemNameFirst
                    DetailsListView.Items(index).ImageIndex = imageIndexFirst
                    DetailsListView.Items(index).Group.Name = currentGrFirst
                    DetailsListView.Items(index + 1).Text = itemName
                    DetailsListView.Items(index + 1).ImageIndex = imageIndex
                    DetailsListView.Items(index + 1).Group.Name = currentGr
                    DetailsListView.Focus()
                    ' Selection moves to the lower row so repeated clicks keep pushing the same
                    ' entry down.
                    DetailsListView.Items(index + 1).Selected = True
                    DetailsListView.Items(index).Selected = False
                    DetailsListView.Items(index + 1).EnsureVisible()
                Else
                    DetailsListView.Select()
                End If
            Else
                DetailsListView.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables Add only when the folder name has at least one character that is not a space. An
    ''' empty box or one holding only spaces leaves Add disabled.
    ''' </summary>
    Private Sub UpdateAddButtonState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderNameTextBox.TextChanged
        If Len(Trim(FolderNameTextBox.Text)) <> 0 Then
            AddButton.Enabled = True
        Else
            AddButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless some items are selected. Otherwise it passes the selection to
    ''' MoveSelectedItemsToExport, steps the file type combo box down one and back up, and re-sorts
    ''' with SortExportList.
    ''' </summary>
    Private Sub RefreshFileTypeForSelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveLeftButton.Click
        Dim lv As ListView.SelectedListViewItemCollection = DetailsListView.SelectedItems
        If lv.Count > 0 Then
            ' The move runs before the combo box is stepped, so the code that reacts to the combo
            ' change sees the list after the move.
            MoveSelectedItemsToExport(lv)
            ' Setting SelectedIndex one lower and then one higher leaves it where it was. Each
            ' assignment that changes the index raises the combo box's selection-change handling,
            ' so that handling runs again for the current file type.
            FileTypeComboBox.SelectedIndex = FileTypeComboBox.SelectedIndex - 1
            FileTypeComboBox.SelectedIndex = FileTypeComboBox.SelectedIndex + 1
            ' Sorting comes last, after the move and the combo box refresh.
            SortExportList()
        End If
    End Sub

#End Region
End Class
