' Shows and edits a grouped ListView of metadata rows that describes how folder and file
' properties are mapped. LoadMetadataItems and ResetMetadataItems clear the list and rebuild 17
' fixed rows. Eight folder rows go into group 0 and nine file rows into group 1, each filled with
' three columns by the Add…SubItems and Display… helpers from metadataOptions.MetadataSettings.
' User-added custom rows go into group 2. The key, double-click and button handlers send edits to
' MetadataFolderForm or MetadataFileForm through the shared settings object and currentItemKey.
' Removals are limited to rows after the fixed 17, and changes are flagged through isDirty and
' isDirtyAfterRemove.
Imports App.Wizard
Imports ApplicationHost
Imports LoggerProvider
Imports Pelvera.DocKIT.Controls
Namespace ActivityExport
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class CredentialForm
    Inherits System.Windows.Forms.Form
    Implements IDataEntryForm, IGroupedListForm, IItemsPane, IEditableForm
#Region "Local Events"


    ''' <summary>
    ''' Opens MetadataFolderForm modally for currentItemKey with settings as its model. Any
    ''' exception, including one raised while the dialog runs, is only logged, so the user sees no
    ''' error.
    ''' </summary>
    Private Sub OpenSettingsDialog(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The Using block disposes the dialog as soon as ShowDialog returns, whatever the
            ' dialog result.
            Using addmap As New MetadataFolderForm(Me, currentItemKey)
                addmap.Model = settings
                addmap.ShowDialog(Me)
            End Using
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapUI, Strings2.AddMenu, ex.Message)
        End Try
    End Sub
    Private Sub Mapview_EditMenu(ByVal sender As Object, ByVal e As System.EventArgs)
        EditSelectedItem()
    End Sub
    ''' <summary>
    ''' Applies the bulk-map folder selection to settings and then rebuilds the list. The rebuild
    ''' uses ResetMetadataItems, so every fixed row shows its default option rather than the options
    ''' stored in metadataOptions.
    ''' </summary>
    Private Sub OnApplyClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            settings.SelectSharePointFoldersFromBulkMap()
            ResetMetadataItems()
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapUI, Strings2.SelectFromTree, ex.Message)
        Finally
            ' This sits in Finally, so the form is marked dirty even when the bulk selection or
            ' the rebuild throws.
            isDirty = True
        End Try
    End Sub
    Private Sub OnRemoveItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveSelectedItem()
    End Sub

    ''' <summary>
    ''' Enables Edit only when the first selected row's caption is not in excludedNames. With an
    ''' empty selection the button keeps whatever state it already had.
    ''' </summary>
    Private Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If MetadataListView.SelectedItems.Count > 0 Then
            EditButton.Enabled = Not excludedNames.Contains(MetadataListView.SelectedItems(0).Text)
        End If
    End Sub

    ''' <summary>
    ''' Clears first so repeated calls do not duplicate entries. The nine names are the same
    ''' Strings2 captions used for the fixed rows, so selecting any fixed row disables the Edit
    ''' button.
    ''' </summary>
    Private Sub LoadDefaultExcludedNames(ByVal sender As Object, ByVal e As System.EventArgs)
        excludedNames.Clear()
        excludedNames.AddRange(New String() {Strings2.ItemName, Strings2.CreatedDate, Strings2.ModifiedDate, Strings2.CreatedBy, Strings2.ModifiedBy, Strings2.ContentType, Strings2.ContentApprovalStatus, Strings2.ApproverComments, Strings2.CheckInComments})
    End Sub

    ''' <summary>
    ''' Adds each name chosen in ExcludedNamesDialog as a custom row in group 2. The columns are set
    ''' to Custom, the name itself and None. Nothing happens unless the dialog returns OK.
    ''' </summary>
    Private Sub OnAddItemsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Using namesDialog As New ExcludedNamesDialog()
        Dim newItem As ListViewItem
        If namesDialog.ShowDialog(Me) = DialogResult.OK Then
            For Each itemName As String In namesDialog.SelectedNames
                ' ContainsKey looks at the item key, not the caption. The fixed rows are built
                ' without a key, so this only finds rows that were previously added with a key by
                ' this handler or by SetItemValues.
                If MetadataListView.Items.ContainsKey(itemName) Then
                    ' With OverwriteExisting off, a name that already has a row is skipped
                    ' silently. With it on, the old row is removed and a fresh one is appended at
                    ' the end, so any values the old row had are replaced by Custom, the name and
                    ' None.
                    If namesDialog.OverwriteExisting Then
                        MetadataListView.Items(itemName).Remove()
                        newItem = MetadataListView.Items.Add(itemName, itemName, -1)
                        newItem.SubItems.Add(Strings2.Custom)
                        newItem.SubItems.Add(itemName)
                        newItem.SubItems.Add(Strings2.None)
                        ' Assumes MetadataListView has at least three groups; index 2 is the
                        ' custom group used for every user-added row.
                        MetadataListView.Groups.Item(2).Items.Add(newItem)
                    End If
                Else
                    newItem = MetadataListView.Items.Add(itemName, itemName, -1)
                    newItem.SubItems.Add(Strings2.Custom)
                    newItem.SubItems.Add(itemName)
                    newItem.SubItems.Add(Strings2.None)
                    MetadataListView.Groups.Item(2).Items.Add(newItem)
                End If
            Next
            ' Set whenever the dialog returns OK, even if no names were selected or every name was
            ' skipped as a duplicate.
            isDirty = True
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Enter edits and Delete removes the first selected row; all other keys are ignored.
    ''' </summary>
    Private Sub OnListKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If (e.KeyCode = Keys.Enter) Then
            EditSelectedItem()
        ElseIf e.KeyCode = Keys.Delete Then
            RemoveSelectedItem()
        End If
    End Sub
    ''' <summary>
    ''' A double-click edits whatever row is selected at that moment. EditSelectedItem reads
    ''' SelectedItems(0), so a click that leaves nothing selected ends in a logged exception.
    ''' </summary>
    Private Sub OnListDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        EditSelectedItem()
    End Sub
    ''' <summary>
    ''' In edit mode the selected row's columns 1–3 are overwritten. Otherwise a new custom row is
    ''' appended and selected. Any exception, such as edit mode with no selection, is logged and
    ''' shown to the user.
    ''' </summary>
    Private Sub SetItemValues(ByVal folderName As String, ByVal folderNameAlt As String, ByVal fileName As String, ByVal fileNameAlt As String, ByVal bIsEditMode As Boolean)
        Try
            ' Edit mode never changes the row's caption or key, so folderName matters only when a
            ' new row is created.
            If (bIsEditMode = True) Then
                Dim lstItem As ListViewItem = MetadataListView.SelectedItems(0)
                lstItem.SubItems(1).Text = folderNameAlt
                lstItem.SubItems(2).Text = fileName
                lstItem.SubItems(3).Text = fileNameAlt
            Else
                ' The key is the proper-case form of folderName while the caption keeps the text
                ' as given. For example, "due date" gets key "Due Date" and caption "due date".
                ' This key is what OnAddItemsClick later checks with ContainsKey.
                Dim lstItem As ListViewItem = MetadataListView.Items.Add(StrConv(folderName, VbStrConv.ProperCase), folderName, -1)
                lstItem.SubItems.Add(folderNameAlt)
                lstItem.SubItems.Add(fileName)
                lstItem.SubItems.Add(fileNameAlt)
                ' New rows go to group 2, the same group OnAddItemsClick uses, and get the same
                ' four-column shape as the fixed rows.
                MetadataListView.Groups.Item(2).Items.Add(lstItem)
                lstItem.Selected = True
            End If
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapUI, "SetItemValues", ex.Message)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Opens MetadataFileForm for the first selected row, but only when currentItemKey is not
    ''' Strings2.None, compared case-insensitively. Otherwise it shows a hint instead. With no
    ''' selected row, SelectedItems(0) throws, the exception is logged and no dialog opens.
    ''' </summary>
    Private Sub EditSelectedItem()
        Try
            If Not String.Equals(currentItemKey, Strings2.None, StringComparison.InvariantCultureIgnoreCase) Then
                Dim lstItem As ListViewItem = MetadataListView.SelectedItems(0)
                Using editmap As New MetadataFileForm(Me, currentItemKey)
                editmap.MirrorProfile = settings
                ' selectedIndex is set to 0 and then overwritten with the row's index, and
                ' itemCount captures the row count before the dialog opens. Both are form fields,
                ' so they hold these values while the modal dialog runs.
                selectedIndex = 0
                itemCount = MetadataListView.Items.Count
                selectedIndex = lstItem.Index
                ' The form is switched into edit mode before ShowDialog blocks, so the layout
                ' change is already in place while MetadataFileForm is open.
                ChangeUIContentForEditMode()
                editmap.ShowDialog(Me)
                End Using
            Else
                ' The hint is placed at an offset of 55 and 85 from GroupTreeView's location, and
                ' 2000 is passed as its last argument.
                hintPopup.Show(Strings2.PleaseSelectAnMapInConsoleMode, Me, Me.GroupTreeView.Location.X + 55, Me.GroupTreeView.Location.Y + 85, 2000)
            End If
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapUI, Strings2.AddFolder, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected row from settings, using the row caption as the name, and then from the
    ''' list. After that it selects a neighbouring row so keyboard deletion can continue.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Dim selItemindex As Integer = -1
        Try
            ' Only rows with an index above 16 can be removed. The 17 fixed rows (8 folder plus 9
            ' file) are added first by LoadMetadataItems and ResetMetadataItems and occupy indices
            ' 0 to 16. AndAlso stops SelectedItems(0) from being read when nothing is selected.
            If MetadataListView.SelectedItems.Count > 0 AndAlso MetadataListView.SelectedItems(0).Index > 16 Then
                selItemindex = MetadataListView.SelectedItems(0).Index
                ' When settings is Nothing, only the list row is removed.
                If settings IsNot Nothing Then
                    settings.RemoveItem(MetadataListView.SelectedItems(0).Text)
                End If
                MetadataListView.Items.Remove(MetadataListView.SelectedItems(0))

                ' This keeps the selection at the same position. For example, removing index 17
                ' from 20 rows leaves 19 rows and selects the new index 17. Removing index 19 from
                ' 20 rows selects 18. Since the removed index is at least 17, index minus one
                ' always exists.
                If selItemindex < MetadataListView.Items.Count Then
                    MetadataListView.Items.Item(selItemindex).Selected = True
                Else
                    MetadataListView.Items.Item(selItemindex - 1).Selected = True
                End If

            End If
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapUI, Strings2.DeleteAction, ex.Message)
        Finally
            ' Set on every call, including when nothing was selected, a fixed row was chosen, or
            ' the removal threw.
            isDirtyAfterRemove = True
        End Try
    End Sub
#Region "Map view"
    ''' <summary>
    ''' Rebuilds the list from the options stored in metadataOptions.MetadataSettings. Every option
    ''' and value comes from there, unlike ResetMetadataItems, which forces default options.
    ''' </summary>
    Public Sub LoadMetadataItems()
        Try

            MetadataListView.Items.Clear()
            MetadataListView.SmallImageList = smallImageList
            ' Image index 0 marks folder rows and 1 marks file rows. Each caption is created
            ' twice, once for each group.
            Dim foldername As New ListViewItem(Strings2.ItemName, 0)
            Dim foldername2 As New ListViewItem(Strings2.ItemName, 1)

            Dim foldercreateddate As New ListViewItem(Strings2.CreatedDate, 0)
            Dim foldercreateddate2 As New ListViewItem(Strings2.CreatedDate, 1)

            Dim foldermodifieddate As New ListViewItem(Strings2.ModifiedDate, 0)
            Dim foldermodifieddate2 As New ListViewItem(Strings2.ModifiedDate, 1)

            Dim foldercreatedby As New ListViewItem(Strings2.CreatedBy, 0)
            Dim foldercreatedby2 As New ListViewItem(Strings2.CreatedBy, 1)

            Dim foldermodifiedby As New ListViewItem(Strings2.ModifiedBy, 0)
            Dim foldermodifiedby2 As New ListViewItem(Strings2.ModifiedBy, 1)

            Dim foldercontenttype As New ListViewItem(Strings2.ContentType, 0)
            Dim foldercontenttype2 As New ListViewItem(Strings2.ContentType, 1)

            Dim foldercontentsattus As New ListViewItem(Strings2.ContentApprovalStatus, 0)
            Dim foldercontentsattus2 As New ListViewItem(Strings2.ContentApprovalStatus, 1)

            Dim folderapprovercomments As New ListViewItem(Strings2.ApproverComments, 0)
            Dim folderapprovercomments2 As New ListViewItem(Strings2.ApproverComments, 1)

            ' Check-in comments exist only as a file row, which is why group 1 has nine rows and
            ' group 0 has eight.
            Dim checkinComments2 As New ListViewItem(Strings2.CheckInComments, 1)

            ' Groups 0 and 1 must already exist on MetadataListView; items are assigned to them
            ' before they are added to the view.
            Dim lygroup As ListViewGroup = MetadataListView.Groups.Item(0)
            Dim lygroup1 As ListViewGroup = MetadataListView.Groups.Item(1)

            lygroup.Items.Add(foldername)
            lygroup.Items.Add(foldercreateddate)
            lygroup.Items.Add(foldermodifieddate)
            lygroup.Items.Add(foldercreatedby)
            lygroup.Items.Add(foldermodifiedby)
            lygroup.Items.Add(foldercontenttype)
            lygroup.Items.Add(foldercontentsattus)
            lygroup.Items.Add(folderapprovercomments)

            lygroup1.Items.Add(foldername2)
            lygroup1.Items.Add(foldercreateddate2)
            lygroup1.Items.Add(foldermodifieddate2)
            lygroup1.Items.Add(foldercreatedby2)
            lygroup1.Items.Add(foldermodifiedby2)
            lygroup1.Items.Add(foldercontenttype2)
            lygroup1.Items.Add(foldercontentsattus2)
            lygroup1.Items.Add(folderapprovercomments2)
            lygroup1.Items.Add(checkinComments2)

            ' Rows are added in a fixed order, folder rows first, so they get indices 0 to 7 and
            ' the file rows 8 to 16. RemoveSelectedItem's index check depends on this order. Each
            ' row gets its three value columns right after it is added.
            MetadataListView.Items.Add(foldername)
            AddNameSubItems(foldername, metadataOptions.MetadataSettings.FolderNameOption, metadataOptions.MetadataSettings.FolderName, metadataOptions.MetadataSettings.AlternateFolderName)
            MetadataListView.Items.Add(foldercreateddate)
            AddDateSubItems(foldercreateddate, metadataOptions.MetadataSettings.FolderCreatedDateOptions, metadataOptions.MetadataSettings.FolderCreatedDate, metadataOptions.MetadataSettings.AlternateFolderCreatedDate)
            MetadataListView.Items.Add(foldermodifieddate)
            AddDateSubItems(foldermodifieddate, metadataOptions.MetadataSettings.FolderModifiedDateOptions, metadataOptions.MetadataSettings.FolderModifiedDate, metadataOptions.MetadataSettings.AlternateFolderModifiedDate)
            MetadataListView.Items.Add(foldercreatedby)
            AddUserSubItems(foldercreatedby, metadataOptions.MetadataSettings.FolderCreatedByOptions, metadataOptions.MetadataSettings.FolderCreatedBy, metadataOptions.MetadataSettings.AlternateFolderCreatedBy, metadataOptions.MetadataSettings.AlternateFolderCreatedByType)
            MetadataListView.Items.Add(foldermodifiedby)
            AddUserSubItems(foldermodifiedby, metadataOptions.MetadataSettings.FolderModifiedByOptions, metadataOptions.MetadataSettings.FolderModifiedBy, metadataOptions.MetadataSettings.AlternateFolderModifiedBy, metadataOptions.MetadataSettings.AlternateFolderModifiedByType)
            MetadataListView.Items.Add(foldercontenttype)
            DisplayContentTypeOption(foldercontenttype, metadataOptions.MetadataSettings.FolderContentTypeOption, metadataOptions.MetadataSettings.FolderContentType, metadataOptions.MetadataSettings.AlternateFolderContentType)
            MetadataListView.Items.Add(foldercontentsattus)
            ' For approval status, the stored status option is passed as the option argument and
            ' the column name as the value argument.
            DisplayApprovalStatusOption(foldercontentsattus, metadataOptions.MetadataSettings.FolderContentApprovalStatus, metadataOptions.MetadataSettings.FolderContentApprovalStatusColumnName, metadataOptions.MetadataSettings.AlternateFolderContentApprovalStatus)
            MetadataListView.Items.Add(folderapprovercomments)
            DisplayApproverComments(folderapprovercomments, metadataOptions.MetadataSettings.FolderApproverCommentsOption, metadataOptions.MetadataSettings.FolderContentApprovalStatusComment, metadataOptions.MetadataSettings.AlternateFolderContentApprovalStatusComment)


            MetadataListView.Items.Add(foldername2)
            AddNameSubItems(foldername2, metadataOptions.MetadataSettings.FileNameOption, metadataOptions.MetadataSettings.FileName, metadataOptions.MetadataSettings.AlternateFileName)
            MetadataListView.Items.Add(foldercreateddate2)
            AddDateSubItems(foldercreateddate2, metadataOptions.MetadataSettings.FileCreatedDateOptions, metadataOptions.MetadataSettings.FileCreatedDate, metadataOptions.MetadataSettings.AlternateFileCreatedDate)
            MetadataListView.Items.Add(foldermodifieddate2)
            AddDateSubItems(foldermodifieddate2, metadataOptions.MetadataSettings.FileModifiedDateOptions, metadataOptions.MetadataSettings.FileModifiedDate, metadataOptions.MetadataSettings.AlternateFileModifiedDate)
            MetadataListView.Items.Add(foldercreatedby2)
            AddUserSubItems(foldercreatedby2, metadataOptions.MetadataSettings.FileCreatedByOptions, metadataOptions.MetadataSettings.FileCreatedBy, metadataOptions.MetadataSettings.AlternateFileCreatedBy, metadataOptions.MetadataSettings.AlternateFileCreatedByType)
            MetadataListView.Items.Add(foldermodifiedby2)
            AddUserSubItems(foldermodifiedby2, metadataOptions.MetadataSettings.FileModifiedByOptions, metadataOptions.MetadataSettings.FileModifiedBy, metadataOptions.MetadataSettings.AlternateFileModifiedBy, metadataOptions.MetadataSettings.AlternateFileModifiedByType)
            MetadataListView.Items.Add(foldercontenttype2)
            DisplayContentTypeOption(foldercontenttype2, metadataOptions.MetadataSettings.FileContentTypeOption, metadataOptions.MetadataSettings.FileContentType, metadataOptions.MetadataSettings.AlternateFileContentType)
            MetadataListView.Items.Add(foldercontentsattus2)
            DisplayApprovalStatusOption(foldercontentsattus2, metadataOptions.MetadataSettings.FileContentApprovalStatus, metadataOptions.MetadataSettings.FileContentApprovalStatusColumnName, metadataOptions.MetadataSettings.AlternateFileContentApprovalStatus)
            MetadataListView.Items.Add(folderapprovercomments2)
            DisplayApproverComments(folderapprovercomments2, metadataOptions.MetadataSettings.FileApproverCommentsOption, metadataOptions.MetadataSettings.FileContentApprovalStatusComment, metadataOptions.MetadataSettings.AlternateFileContentApprovalStatusComment)
            MetadataListView.Items.Add(checkinComments2)
            DisplayCheckInCommentOption(checkinComments2, metadataOptions.MetadataSettings.CheckInCommentOption, metadataOptions.MetadataSettings.CheckInComments, metadataOptions.MetadataSettings.AlternateCheckInComments)
            ' Selecting the first folder row gives the key and edit handlers a selection to work
            ' on after a rebuild.
            foldername.Selected = True

        Catch ex As Exception
            ' A failure part-way through is only logged, so the list can be left with some rows
            ' missing or some rows without columns.
            LogManager.GetInstance().WriteToLog(Strings2.MapView, Strings2.DisplayMap, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same row layout, grouping and order as LoadMetadataItems, but every option is forced to its
    ''' default: KeepOriginal for names and None for everything else. The stored values are still
    ''' passed, but the name, date and user helpers ignore them under these defaults.
    ''' </summary>
    Public Sub ResetMetadataItems()
        Try

            MetadataListView.Items.Clear()
            MetadataListView.SmallImageList = smallImageList
            Dim foldername As New ListViewItem(Strings2.ItemName, 0)
            Dim foldername2 As New ListViewItem(Strings2.ItemName, 1)

            Dim foldercreateddate As New ListViewItem(Strings2.CreatedDate, 0)
            Dim foldercreateddate2 As New ListViewItem(Strings2.CreatedDate, 1)

            Dim foldermodifieddate As New ListViewItem(Strings2.ModifiedDate, 0)
            Dim foldermodifieddate2 As New ListViewItem(Strings2.ModifiedDate, 1)

            Dim foldercreatedby As New ListViewItem(Strings2.CreatedBy, 0)
            Dim foldercreatedby2 As New ListViewItem(Strings2.CreatedBy, 1)

            Dim foldermodifiedby As New ListViewItem(Strings2.ModifiedBy, 0)
            Dim foldermodifiedby2 As New ListViewItem(Strings2.ModifiedBy, 1)

            Dim foldercontenttype As New ListViewItem(Strings2.ContentType, 0)
            Dim foldercontenttype2 As New ListViewItem(Strings2.ContentType, 1)

            Dim foldercontentsattus As New ListViewItem(Strings2.ContentApprovalStatus, 0)
            Dim foldercontentsattus2 As New ListViewItem(Strings2.ContentApprovalStatus, 1)

            Dim folderapprovercomments As New ListViewItem(Strings2.ApproverComments, 0)
            Dim folderapprovercomments2 As New ListViewItem(Strings2.ApproverComments, 1)

            Dim checkinComments2 As New ListViewItem(Strings2.CheckInComments, 1)

            Dim lygroup As ListViewGroup = MetadataListView.Groups.Item(0)
            Dim lygroup1 As ListViewGroup = MetadataListView.Groups.Item(1)

            lygroup.Items.Add(foldername)
            lygroup.Items.Add(foldercreateddate)
            lygroup.Items.Add(foldermodifieddate)
            lygroup.Items.Add(foldercreatedby)
            lygroup.Items.Add(foldermodifiedby)
            lygroup.Items.Add(foldercontenttype)
            lygroup.Items.Add(foldercontentsattus)
            lygroup.Items.Add(folderapprovercomments)


            lygroup1.Items.Add(foldername2)
            lygroup1.Items.Add(foldercreateddate2)
            lygroup1.Items.Add(foldermodifieddate2)
            lygroup1.Items.Add(foldercreatedby2)
            lygroup1.Items.Add(foldermodifiedby2)
            lygroup1.Items.Add(foldercontenttype2)
            lygroup1.Items.Add(foldercontentsattus2)
            lygroup1.Items.Add(folderapprovercomments2)
            lygroup1.Items.Add(checkinComments2)

            MetadataListView.Items.Add(foldername)
            ' KeepOriginal makes AddNameSubItems show the keep-original text and Strings2.None,
            ' whatever names are stored.
            AddNameSubItems(foldername, NameOptions.KeepOriginal, metadataOptions.MetadataSettings.FolderName, metadataOptions.MetadataSettings.AlternateFolderName)

            MetadataListView.Items.Add(foldercreateddate)
            AddDateSubItems(foldercreateddate, SystemDateUpdateOptions.None, metadataOptions.MetadataSettings.FolderCreatedDate, metadataOptions.MetadataSettings.AlternateFolderCreatedDate)

            MetadataListView.Items.Add(foldermodifieddate)
            AddDateSubItems(foldermodifieddate, SystemDateUpdateOptions.None, metadataOptions.MetadataSettings.FolderModifiedDate, metadataOptions.MetadataSettings.AlternateFolderModifiedDate)


            MetadataListView.Items.Add(foldercreatedby)
            AddUserSubItems(foldercreatedby, SystemUserUpdateOptions.None, metadataOptions.MetadataSettings.FolderCreatedBy, metadataOptions.MetadataSettings.AlternateFolderCreatedBy, metadataOptions.MetadataSettings.AlternateFolderCreatedByType)


            MetadataListView.Items.Add(foldermodifiedby)
            AddUserSubItems(foldermodifiedby, SystemUserUpdateOptions.None, metadataOptions.MetadataSettings.FolderModifiedBy, metadataOptions.MetadataSettings.AlternateFolderModifiedBy, metadataOptions.MetadataSettings.AlternateFolderModifiedByType)

            MetadataListView.Items.Add(foldercontenttype)
            DisplayContentTypeOption(foldercontenttype, ContentTypeOptions.None, metadataOptions.MetadataSettings.FolderContentType, metadataOptions.MetadataSettings.AlternateFolderContentType)

            MetadataListView.Items.Add(foldercontentsattus)
            DisplayApprovalStatusOption(foldercontentsattus, ContentApprovalStatusOptions.None, metadataOptions.MetadataSettings.FolderContentApprovalStatusColumnName, metadataOptions.MetadataSettings.AlternateFolderContentApprovalStatus)

            MetadataListView.Items.Add(folderapprovercomments)
            DisplayApproverComments(folderapprovercomments, ApproverCommentOptions.None, metadataOptions.MetadataSettings.FolderContentApprovalStatusComment, metadataOptions.MetadataSettings.AlternateFolderContentApprovalStatusComment)


            MetadataListView.Items.Add(foldername2)
            AddNameSubItems(foldername2, NameOptions.KeepOriginal, metadataOptions.MetadataSettings.FileName, metadataOptions.MetadataSettings.AlternateFileName)

            MetadataListView.Items.Add(foldercreateddate2)
            AddDateSubItems(foldercreateddate2, SystemDateUpdateOptions.None, metadataOptions.MetadataSettings.FileCreatedDate, metadataOptions.MetadataSettings.AlternateFileCreatedDate)

            MetadataListView.Items.Add(foldermodifieddate2)
            AddDateSubItems(foldermodifieddate2, SystemDateUpdateOptions.None, metadataOptions.MetadataSettings.FileModifiedDate, metadataOptions.MetadataSettings.AlternateFileModifiedDate)

            MetadataListView.Items.Add(foldercreatedby2)
            AddUserSubItems(foldercreatedby2, SystemUserUpdateOptions.None, metadataOptions.MetadataSettings.FileCreatedBy, metadataOptions.MetadataSettings.AlternateFileCreatedBy, metadataOptions.MetadataSettings.AlternateFileCreatedByType)

            MetadataListView.Items.Add(foldermodifiedby2)
            AddUserSubItems(foldermodifiedby2, SystemUserUpdateOptions.None, metadataOptions.MetadataSettings.FileModifiedBy, metadataOptions.MetadataSettings.AlternateFileModifiedBy, metadataOptions.MetadataSettings.AlternateFileModifiedByType)

            MetadataListView.Items.Add(foldercontenttype2)
            DisplayContentTypeOption(foldercontenttype2, ContentTypeOptions.None, metadataOptions.MetadataSettings.FileContentType, metadataOptions.MetadataSettings.AlternateFileContentType)

            MetadataListView.Items.Add(foldercontentsattus2)
            DisplayApprovalStatusOption(foldercontentsattus2, ContentApprovalStatusOptions.None, metadataOptions.MetadataSettings.FileContentApprovalStatusColumnName, metadataOptions.MetadataSettings.AlternateFileContentApprovalStatus)

            MetadataListView.Items.Add(folderapprovercomments2)
            DisplayApproverComments(folderapprovercomments2, ApproverCommentOptions.None, metadataOptions.MetadataSettings.FileContentApprovalStatusComment, metadataOptions.MetadataSettings.AlternateFileContentApprovalStatusComment)

            MetadataListView.Items.Add(checkinComments2)
            ' The check-in comment row is reset like the others and is added last, at index 16.
            DisplayCheckInCommentOption(checkinComments2, CheckInCommentOptions.None, metadataOptions.MetadataSettings.CheckInComments, metadataOptions.MetadataSettings.AlternateCheckInComments)

            foldername.Selected = True

        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.MapView, Strings2.DisplayMap, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Appends the option label, the value and the alternate value as columns 1 to 3. Under
    ''' KeepOriginal the supplied names are replaced by fixed texts. An option value not listed here
    ''' adds no columns, leaving the row with its caption only.
    ''' </summary>
    Private Sub AddNameSubItems(ByVal listItem As ListViewItem, ByVal foldernameOption As NameOptions, ByVal FolderName As String, ByVal AlternateFolderName As String)
        Try
            Select Case foldernameOption
                Case NameOptions.KeepOriginal
                    listItem.SubItems.Add(Strings2.None)
                    listItem.SubItems.Add(Strings2.KeepOriginalText)
                    listItem.SubItems.Add(Strings2.None)
                Case NameOptions.Hardcode
                    listItem.SubItems.Add(Strings2.HardCode)
                    listItem.SubItems.Add(FolderName)
                    listItem.SubItems.Add(AlternateFolderName)
                Case NameOptions.FromColumn
                    listItem.SubItems.Add(Strings2.FromColumn)
                    listItem.SubItems.Add(FolderName)
                    listItem.SubItems.Add(AlternateFolderName)
                Case NameOptions.FromFilePath
                    listItem.SubItems.Add(Strings2.FromFilePath)
                    listItem.SubItems.Add(FolderName)
                    listItem.SubItems.Add(AlternateFolderName)
            End Select
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.Map, Strings2.DisplayName, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Appends three date columns according to the option. For FromFilePath, Strings2.Path is
    ''' appended to the value. For KeepModified, the keep-original labels are shown but the
    ''' alternate date is still kept.
    ''' </summary>
    Private Sub AddDateSubItems(ByVal listItem As ListViewItem, ByVal folderdateoption As SystemDateUpdateOptions, ByVal folderdate As String, ByVal alternatedate As String)
        Try
            Select Case folderdateoption
                Case SystemDateUpdateOptions.None
                    listItem.SubItems.Add(Strings2.None)
                    listItem.SubItems.Add(Strings2.NotChanged)
                    listItem.SubItems.Add(Strings2.None)
                Case SystemDateUpdateOptions.FromColumn
                    listItem.SubItems.Add(Strings2.FromColumn)
                    listItem.SubItems.Add(folderdate)
                    listItem.SubItems.Add(alternatedate)
                Case SystemDateUpdateOptions.FromFilePath
                    listItem.SubItems.Add(Strings2.FromPath)
                    listItem.SubItems.Add(folderdate + Strings2.Path)
                    listItem.SubItems.Add(alternatedate)
                Case SystemDateUpdateOptions.FromFileProperties
                    listItem.SubItems.Add(Strings2.FromFileProperties)
                    listItem.SubItems.Add(folderdate)
                    listItem.SubItems.Add(alternatedate)
                Case SystemDateUpdateOptions.Hardcode
                    listItem.SubItems.Add(Strings2.HardCode)
                    listItem.SubItems.Add(folderdate)
                    listItem.SubItems.Add(alternatedate)
                Case SystemDateUpdateOptions.KeepModified

                    listItem.SubItems.Add(Strings2.KeepOriginal)
                    listItem.SubItems.Add(Strings2.KeepOriginalText)
                    listItem.SubItems.Add(alternatedate)
            End Select
            ' Every row that passes through here is tagged Strings2.FolderDate, including file
            ' rows and rows whose option matched no case.
            listItem.Tag = Strings2.FolderDate
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.Map, Strings2.FileAndFolderDateCreation, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Works like AddDateSubItems for the created-by and modified-by user rows. In addition, column
    ''' 3 gets a numeric tag for the type of its alternate value.
    ''' </summary>
    Private Sub AddUserSubItems(ByVal listItem As ListViewItem, ByVal systemuserOption As SystemUserUpdateOptions, ByVal systemuser As String, ByVal altername As String, ByVal alternatevaluetype As AlternatevlaueType)
        Try
            Select Case systemuserOption
                Case SystemUserUpdateOptions.None
                    listItem.SubItems.Add(Strings2.None)
                    listItem.SubItems.Add(Strings2.UserNotChanged)
                    listItem.SubItems.Add(Strings2.None)
                Case SystemUserUpdateOptions.FromColumn
                    listItem.SubItems.Add(Strings2.FromColumn)
                    listItem.SubItems.Add(systemuser)
                    listItem.SubItems.Add(altername)

                Case SystemUserUpdateOptions.Hardcode
                    listItem.SubItems.Add(Strings2.HardCode)
                    listItem.SubItems.Add(systemuser)
                    listItem.SubItems.Add(altername)
                Case SystemUserUpdateOptions.FromFilePath
                    listItem.SubItems.Add(Strings2.FromPath)
                    listItem.SubItems.Add(systemuser + Strings2.Path)
                    listItem.SubItems.Add(altername)
                Case SystemUserUpdateOptions.FromFileProperties
                    listItem.SubItems.Add(Strings2.FromFileProperties)
                    listItem.SubItems.Add(systemuser)
                    listItem.SubItems.Add(altername)
                Case SystemUserUpdateOptions.KeepModified
                    listItem.SubItems.Add(Strings2.KeepOriginal)
                    listItem.SubItems.Add(Strings2.KeepOriginalText)
                    listItem.SubItems.Add(altername)
            End Select
            ' Every user row, folder or file, is tagged Strings2.FolderBy before the
            ' alternate-type tag is applied.
            listItem.Tag = Strings2.FolderBy
            ' The column-3 tag is 0 for Column, 1 for SystemAdmin and 2 for site, and any other
            ' type falls back to 0. If the option matched no case, column 3 does not exist, so
            ' this step throws and is logged after the row tag has already been set.
            If (alternatevaluetype = AlternatevlaueType.Column) Then
                listItem.SubItems.Item(3).Tag = 0
            ElseIf (alternatevaluetype = AlternatevlaueType.SystemAdmin) Then
                listItem.SubItems.Item(3).Tag = 1
            ElseIf (alternatevaluetype = AlternatevlaueType.site) Then
                listItem.SubItems.Item(3).Tag = 2
            Else
                listItem.SubItems.Item(3).Tag = 0
            End If
        Catch ex As Exception
            LogManager.GetInstance().WriteToLog(Strings2.Map, Strings2.FileAndFolderUserCreation, ex.Message)
        End Try
    End Sub
#End Region

#End Region
    ''' <summary>
    ''' On Enter in ItemGroupsList, selects the GroupTreeView node whose text equals the selected
    ''' row's caption. The search runs under the root node chosen by the row's group: Folder is 0,
    ''' File is 1 and Metadata is 2.
    ''' </summary>
    Private Sub SelectTreeNodeForGroupItem(ByVal V As [Object], ByVal e As KeyEventArgs)
        Dim selFldIndex As Integer
        Dim textValue As String
        If e.KeyCode = Keys.Enter Then
            If ItemGroupsList.SelectedItems.Count > 0 Then
                Dim selItem As ListViewItem = ItemGroupsList.SelectedItems(0)
                ' The selected row must belong to a group, because its group name decides which
                ' root node is searched.
                textValue = selItem.Group.Name
                If (textValue = Strings2.Folder) Then
                    selFldIndex = 0
                ElseIf (textValue = Strings2.File) Then
                    selFldIndex = 1
                ElseIf (textValue = Strings2.Metadata) Then
                    selFldIndex = 2
                End If
                ' If the group name matches none of the three, selFldIndex keeps its default of 0
                ' and the folder node is searched. GroupTreeView needs at least selFldIndex + 1
                ' root nodes. When no child matches, the tree selection is left unchanged.
                For Each treeView1Child As TreeNode In Me.GroupTreeView.Nodes(selFldIndex).Nodes
                    If treeView1Child.Text = selItem.Text Then
                        Me.GroupTreeView.SelectedNode = treeView1Child
                        Exit For
                    End If
                Next treeView1Child
            End If
        End If
    End Sub

End Class
End Namespace
