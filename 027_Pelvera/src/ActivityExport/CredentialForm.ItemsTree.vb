' Builds and edits a catalogue of named items that is shown twice: as grouped entries in
' ItemGroupsList and as child nodes under GroupTreeView's top-level nodes. The index of a
' top-level node is the group number throughout, and add, delete, rename and save choose their
' storage by that index. PopulateItems reads the data directories into both views. The other
' handlers act on the selected node and share form fields such as currentItemKey, canSave, the
' dirty flags, metadataOptions, permissionsSettings and itemRegistry. RenameSelectedItem's groups
' 1–6 path renames whichever permissionsSettings was loaded last, for instance by OnFormLoad or
' DeleteSelectedItem.
Imports System.IO
Imports App.Wizard
Imports ApplicationHost
Imports Pelvera.DocKIT.Controls

Namespace ActivityExport
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class CredentialForm
    Inherits Form
    Implements IDataEntryForm, IGroupedListForm, IItemsPane, IEditableForm
    ''' <summary>
    ''' This method list the different mapping rules under different Mapping rule nodes.
    ''' </summary>
    Private Sub PopulateItems(ByVal blnUndo As Boolean, ByVal listFolderNodes As TreeNode, ByVal listFileNodes As TreeNode, ByVal lstAssetNodes As TreeNode, ByVal lstSlideNodes As TreeNode,
                             ByVal lstNavigationNodes As TreeNode)
        ' The registry is rebuilt on every call, so group 4 lists only what a fresh
        ' MappingRegistry reports. A Remove elsewhere lasts only if Save ran after it.
        itemRegistry = New MappingRegistry()
        Dim settingsdirectories As String() = Nothing
        Dim SlideDirectories As String() = Nothing
        Dim listItem As ListViewItem
        Dim groupId As Integer
        Dim assetfilesdirectories As String() = Nothing
        Dim navigations As String() = Nothing
        ' The three file groups are scanned only when this outer directory exists, while the
        ' settings folders (group 0) are checked on their own below. Each path is the data
        ' directory joined directly to a Strings2 suffix, so any separator must come from the
        ' suffix.
        If Directory.Exists(AppDirectories.DocKIT_DataDirectory() & Strings2.gcr()) Then
            If Directory.Exists(AppDirectories.DocKIT_DataDirectory() & Strings2.gcs()) Then
                navigations = Directory.GetFiles(AppDirectories.DocKIT_DataDirectory() & Strings2.gcs())
                ' AddRange appends, so group2Files, group1Files, group3Files and settingsFolders
                ' gain every call's results; nothing in this method clears them.
                group2Files.AddRange(navigations)
            End If
            If Directory.Exists(AppDirectories.DocKIT_DataDirectory() & Strings2.gct()) Then
                SlideDirectories = Directory.GetFiles(AppDirectories.DocKIT_DataDirectory() & Strings2.gct())
                group1Files.AddRange(SlideDirectories)
            End If
            If Directory.Exists(AppDirectories.DocKIT_DataDirectory() & Strings2.gcu()) Then
                assetfilesdirectories = Directory.GetFiles(AppDirectories.DocKIT_DataDirectory() & Strings2.gcu())
                group3Files.AddRange(assetfilesdirectories)
            End If
        End If
        If Directory.Exists(AppDirectories.DocKIT_DataDirectory() & Strings2.gcv()) Then
            ' Group 0 entries are subdirectories (GetDirectories), while groups 1–3 are files
            ' (GetFiles).
            settingsdirectories = Directory.GetDirectories(AppDirectories.DocKIT_DataDirectory() & Strings2.gcv())
            settingsFolders.AddRange(settingsdirectories)
        End If
        ' Clearing the list's Items removes all entries before the two fixed group 0 entries are
        ' re-added. The folder loop skips folders with those two names so they do not appear
        ' twice.
        ItemGroupsList.Items.Clear()
        ' Groups.Item(n).Items.Add(key, text, imageIndex) creates the item inside group n. The
        ' following Items.Add puts it into the list view itself, and each group loop below repeats
        ' this pattern.
        listItem = ItemGroupsList.Groups.Item(0).Items.Add(Strings2.cid(), Strings2.cid(), 0)
        ItemGroupsList.Items.Add(listItem)
        listItem = ItemGroupsList.Groups.Item(0).Items.Add(Strings2.cie(), Strings2.cie(), 0)
        ItemGroupsList.Items.Add(listItem)
        ' totalCount is assigned, not added, only when navigation files were found; otherwise it
        ' starts from whatever value it held before. Example: 3 navigation files, 2 slide files, 4
        ' asset files, 5 settings folders and 6 registry names give totalCount = 20.
        counter = 0
        If Not navigations Is Nothing Then
            totalCount = navigations.Length
        End If
        If Not SlideDirectories Is Nothing Then
            totalCount += SlideDirectories.Length
        End If
        If Not assetfilesdirectories Is Nothing Then
            totalCount += assetfilesdirectories.Length
        End If
        If Not settingsdirectories Is Nothing Then
            totalCount += settingsdirectories.Length
        End If
        If Not itemRegistry Is Nothing Then
            ' GetNames is called here for the count and again for the loop, so both must return
            ' the same names for progress to end at 100.
            totalCount += itemRegistry.GetNames().Count
        End If
        Dim folderInfo As DirectoryInfo
        Dim folderpath As String
        Dim folderNode As TreeNode
        Dim slideInfo As FileInfo
        Dim slidePath As String
        Dim slideNode As TreeNode
        Dim slideFileName As String
        Dim navigationInfo As FileInfo
        Dim mappingtarget As String
        Dim navigationNode As TreeNode
        Dim navigationFileName As String
        Dim assetInfo As FileInfo
        Dim assetPath As String
        Dim assetNode As TreeNode
        Dim assetFileName As String
        Dim registryName As String
        Dim registryNode As TreeNode
        Dim entryName As String
        Try
            ItemGroupsList.BeginUpdate()
            If Not settingsdirectories Is Nothing Then
                ' The counter restarts at 0 for the folder loop, and it then keeps running through
                ' the later groups, so progress climbs across all five groups together.
                counter = 0
                groupId = 0
                For Each folderpath In settingsdirectories
                    folderInfo = New DirectoryInfo(folderpath)
                    folderNode = New TreeNode(folderInfo.Name)
                    folderNode.ImageIndex = groupId
                    folderNode.SelectedImageIndex = 0
                    counter += 1
                    ' The comparison ignores case, so a folder whose name matches either fixed
                    ' entry gets neither a list item, a tree node nor a progress report, though
                    ' the counter still advances for it.
                    If Not (String.Equals(folderInfo.Name, Strings2.cid(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(folderInfo.Name, Strings2.cie(), StringComparison.InvariantCultureIgnoreCase)) Then
                        listItem = ItemGroupsList.Groups.Item(groupId).Items.Add(folderInfo.Name, folderInfo.Name, groupId)
                        ' In undo mode only the list is rebuilt and the tree is left as it is.
                        ' Otherwise the node is also added to the caller's parent node.
                        If blnUndo Then
                            ItemGroupsList.Items.Add(listItem)
                        Else
                            ItemGroupsList.Items.Add(listItem)
                            ' Invoke with AddNodeDelegate runs Nodes.Add on the thread that owns
                            ' GroupTreeView, so the tree is changed on its own thread whatever
                            ' thread runs this method.
                            GroupTreeView.Invoke(New AddNodeDelegate(AddressOf listFolderNodes.Nodes.Add), New Object() {folderNode})
                        End If
                        ' Progress is a percentage of all items across groups. With totalCount =
                        ' 20, the 10th item reports CInt(10 / 20 * 100) = 50.
                        ProgressHelper.setProgress(Strings2.gcw(), CInt(counter / totalCount * 100))
                    End If
                Next
            End If

            ' Slide files become group 1 items with image 1, and their tree nodes go under
            ' listFileNodes.
            If Not SlideDirectories Is Nothing Then
                For Each slidePath In SlideDirectories
                    slideInfo = New FileInfo(slidePath)
                    ' The item name is the file name without its extension, so "Intro.xml" is
                    ' listed as "Intro". Rename and save rebuild the path by appending
                    ' Strings2.ªж() to the name.
                    slideFileName = System.IO.Path.GetFileNameWithoutExtension(slideInfo.Name)
                    slideNode = New TreeNode(slideFileName)
                    slideNode.ImageIndex = 1
                    slideNode.SelectedImageIndex = 1
                    groupId = 1
                    counter += 1
                    listItem = ItemGroupsList.Groups.Item(groupId).Items.Add(slideFileName, slideFileName, groupId)
                    If blnUndo Then
                        ItemGroupsList.Items.Add(listItem)
                    Else
                        ItemGroupsList.Items.Add(listItem)
                        GroupTreeView.Invoke(New AddNodeDelegate(AddressOf listFileNodes.Nodes.Add), New Object() {slideNode})
                    End If
                    ProgressHelper.setProgress(Strings2.gcx(), CInt(counter / totalCount * 100))
                Next
            End If

            If Not navigations Is Nothing Then
                ' group2Names is cleared and refilled only when the navigation directory was
                ' found; otherwise it keeps the names from an earlier call.
                group2Names.Clear()
                For Each mappingtarget In navigations
                    navigationInfo = New FileInfo(mappingtarget)
                    navigationFileName = System.IO.Path.GetFileNameWithoutExtension(navigationInfo.Name)
                    navigationNode = New TreeNode(navigationFileName)
                    navigationNode.ImageIndex = 2
                    navigationNode.SelectedImageIndex = 2
                    groupId = 2
                    counter += 1
                    listItem = ItemGroupsList.Groups.Item(groupId).Items.Add(navigationFileName, navigationFileName, groupId)
                    group2Names.Add(navigationFileName)
                    If blnUndo Then
                        ItemGroupsList.Items.Add(listItem)
                    Else
                        ItemGroupsList.Items.Add(listItem)
                        ' Navigation files form group 2 with image 2, but their tree nodes are
                        ' added under lstAssetNodes.
                        GroupTreeView.Invoke(New AddNodeDelegate(AddressOf lstAssetNodes.Nodes.Add), New Object() {navigationNode})
                    End If
                    ProgressHelper.setProgress(Strings2.gcx(), CInt(counter / totalCount * 100))
                Next
            End If

            If Not assetfilesdirectories Is Nothing Then
                For Each assetPath In assetfilesdirectories
                    assetInfo = New FileInfo(assetPath)
                    assetFileName = System.IO.Path.GetFileNameWithoutExtension(assetInfo.Name)
                    assetNode = New TreeNode(assetFileName)
                    assetNode.ImageIndex = 3
                    assetNode.SelectedImageIndex = 3
                    groupId = 3
                    counter += 1
                    listItem = ItemGroupsList.Groups.Item(groupId).Items.Add(assetFileName, assetFileName, groupId)
                    If blnUndo Then
                        ItemGroupsList.Items.Add(listItem)
                    Else
                        ItemGroupsList.Items.Add(listItem)
                        ' Asset files form group 3 with image 3, and their tree nodes go under
                        ' lstSlideNodes.
                        GroupTreeView.Invoke(New AddNodeDelegate(AddressOf lstSlideNodes.Nodes.Add), New Object() {assetNode})
                    End If
                    ProgressHelper.setProgress(Strings2.gcy(), CInt(counter / totalCount * 100))
                Next
            End If

            If Not itemRegistry Is Nothing Then
                For Each registryName In itemRegistry.GetNames()
                    entryName = registryName
                    registryNode = New TreeNode(entryName)
                    registryNode.ImageIndex = 4
                    registryNode.SelectedImageIndex = 4
                    groupId = 4
                    counter += 1
                    listItem = ItemGroupsList.Groups.Item(groupId).Items.Add(entryName, entryName, groupId)
                    If blnUndo Then
                        ItemGroupsList.Items.Add(listItem)
                    Else
                        ItemGroupsList.Items.Add(listItem)
                        ' Registry names form group 4 with image 4, and their tree nodes go under
                        ' lstNavigationNodes.
                        GroupTreeView.Invoke(New AddNodeDelegate(AddressOf lstNavigationNodes.Nodes.Add), New Object() {registryNode})
                    End If
                    ProgressHelper.setProgress(Strings2.gcz(), CInt(counter / totalCount * 100))
                Next
            End If
        Catch ex As Exception
            ' Any exception stops the remaining groups and is shown with the form's title. Items
            ' already added stay in place.
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Finally
            ' EndUpdate is in Finally so the list resumes drawing after BeginUpdate even when a
            ' group fails.
            ItemGroupsList.EndUpdate()
        End Try
    End Sub

    Private Sub AddNewItem(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Dialogs.NewItemDialog
        Dim node0, node1, node2, node3, node4, node5, node6 As TreeNode
        Try
            ' isAdding stays True while the dialog is open and while the save runs. Finally resets
            ' it and raises the status event even when the dialog is cancelled or something
            ' throws, and the Catch swallows all errors.
            isAdding = True
            dialog = New Dialogs.NewItemDialog()
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                ' Each dialog type maps to one top-level node by index 0–6. That node gets the new
                ' child and is expanded, the group's editor fields are reset, SaveItem(name,
                ' index, False) runs, and only then is the new node selected.
                Select Case dialog.ItemType
                    Case Strings2.cif()
                        node0 = New TreeNode(dialog.ItemName, 0, 0)
                        GroupTreeView.Nodes(0).Nodes.Add(node0)
                        GroupTreeView.Nodes(0).ExpandAll()
                        ' For group 0 the metadata settings are reloaded with an empty key and the
                        ' metadata items are refreshed before saving.
                        metadataOptions = MappingSettings.Load("")
                        LoadMetadataItems()
                        SaveItem(dialog.ItemName, 0, False)
                        GroupTreeView.SelectedNode = node0
                    Case Strings2.cig()
                        node1 = New TreeNode(dialog.ItemName, 1, 1)
                        GroupTreeView.Nodes(1).Nodes.Add(node1)
                        GroupTreeView.Nodes(1).ExpandAll()
                        group1NameText.Text = ""
                        group1ValueText.Text = ""
                        group1Values.Clear()
                        SaveItem(dialog.ItemName, 1, False)
                        GroupTreeView.SelectedNode = node1
                    Case Strings2.cih()
                        node2 = New TreeNode(dialog.ItemName, 2, 2)
                        GroupTreeView.Nodes(2).Nodes.Add(node2)
                        GroupTreeView.Nodes(2).ExpandAll()
                        group2NameText.Text = ""
                        group2ValueText.Text = ""
                        group2Values.Clear()
                        SaveItem(dialog.ItemName, 2, False)
                        GroupTreeView.SelectedNode = node2
                    Case Strings2.ª()
                        node3 = New TreeNode(dialog.ItemName, 3, 3)
                        GroupTreeView.Nodes(3).Nodes.Add(node3)
                        GroupTreeView.Nodes(3).ExpandAll()
                        group3NameText.Text = ""
                        group3ValueText.Text = ""
                        group3Values.Clear()
                        SaveItem(dialog.ItemName, 3, False)
                        GroupTreeView.SelectedNode = node3
                    Case Strings2.cij()
                        node4 = New TreeNode(dialog.ItemName, 4, 4)
                        GroupTreeView.Nodes(4).Nodes.Add(node4)
                        GroupTreeView.Nodes(4).ExpandAll()
                        registryEditor.Clear()
                        SaveItem(dialog.ItemName, 4, False)
                        GroupTreeView.SelectedNode = node4
                    Case Strings2.cik()
                        ' Groups 5 and 6 use image index -1 and have no editor fields to reset.
                        node5 = New TreeNode(dialog.ItemName, -1, -1)
                        GroupTreeView.Nodes(5).Nodes.Add(node5)
                        GroupTreeView.Nodes(5).ExpandAll()
                        SaveItem(dialog.ItemName, 5, False)
                        GroupTreeView.SelectedNode = node5
                    Case Strings2.cil()
                        node6 = New TreeNode(dialog.ItemName, -1, -1)
                        GroupTreeView.Nodes(6).Nodes.Add(node6)
                        GroupTreeView.Nodes(6).ExpandAll()
                        SaveItem(dialog.ItemName, 6, False)
                        GroupTreeView.SelectedNode = node6
                End Select
            End If
        Catch ex As Exception
        Finally
            isAdding = False
            RaiseStatusChanged()
        End Try
    End Sub

    Private Sub ReloadSelectedNode(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Top-level group nodes have no parent and are skipped. A missing selection throws
            ' inside the Try and is swallowed.
            If GroupTreeView.SelectedNode.Parent IsNot Nothing Then
                ' canSave is False before SaveItem runs and is set to False again in Finally, so
                ' it ends False whatever happens.
                canSave = False
                SaveItem(GroupTreeView.SelectedNode.Text.Trim(), GroupTreeView.SelectedNode.Parent.Index, False)
            End If
        Catch ex As Exception
        Finally
            canSave = False
        End Try
    End Sub

    Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As EventArgs)
        DeleteSelectedItem()
    End Sub

    Private Sub DeleteSelectedItem()
        If GroupTreeView.SelectedNode.Parent IsNot Nothing Then
            Try
                Dim groupIndex As Integer
                Dim itemName As String = GroupTreeView.SelectedNode.Text
                groupIndex = GroupTreeView.SelectedNode.Parent.Index
                ' VB's And binds tighter than Or, so this reads (non-empty And (used in group Or
                ' used)) Or reserved. A reserved name is always blocked, and a used name is
                ' blocked only when it is non-empty. And/Or do not short-circuit, so all three
                ' NameValidator calls run.
                If Not String.IsNullOrEmpty(itemName) And (NameValidator.IsUsedInGroup(itemName, groupIndex) Or NameValidator.IsUsed(itemName)) Or NameValidator.IsReserved(itemName) Then
                    MessageBox.Show(Strings2.gcl() & itemName & Strings2.gcm(), Strings2.gcn(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                ' Button2 makes No the default answer.
                Dim answer As DialogResult = MessageBox.Show(Strings2.gco() & itemName & Strings2.gcp(), Strings2.gcq(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If answer = DialogResult.Yes Then
                    ' The storage removed depends on the group. Group 0 loads the mapping settings
                    ' by name, removes their files and deletes them. Groups 1–3 load and delete
                    ' permission settings with the same flag pair for each: (False, True), (True,
                    ' False) and (False, False). Group 4 saves the registry only when Remove
                    ' returns True. Groups 5 and 6 change no storage.
                    Select Case GroupTreeView.SelectedNode.Parent.Index
                        Case 0
                            metadataOptions = MappingSettings.Load(itemName)
                            metadataOptions.RemoveFiles(itemName)
                            metadataOptions.Delete(itemName)
                        Case 1
                            permissionsSettings = PermissionsMappingSettings.Load(itemName, False, True)
                            permissionsSettings.Delete(GroupTreeView.SelectedNode.Text, False, True)
                        Case 2
                            permissionsSettings = PermissionsMappingSettings.Load(itemName, True, False)
                            permissionsSettings.Delete(GroupTreeView.SelectedNode.Text, True, False)
                        Case 3
                            permissionsSettings = PermissionsMappingSettings.Load(itemName, False, False)
                            permissionsSettings.Delete(GroupTreeView.SelectedNode.Text, False, False)
                        Case 4
                            If itemRegistry.Remove(itemName) Then
                                itemRegistry.Save()
                            End If
                    End Select
                    ' The node is removed only after Yes and only if the storage step did not
                    ' throw; a thrown exception skips this line and is swallowed.
                    GroupTreeView.SelectedNode.Remove()
                End If
            Catch ex As Exception
            Finally
                RaiseStatusChanged()
            End Try
        End If
    End Sub

    Private Sub RenameSelectedItem(ByVal sender As Object, ByVal e As EventArgs)
        ' This needs a selected node that has a parent, because Parent.Index is read here, before
        ' the Try.
        Dim dialog As New Dialogs.RenameDialog(GroupTreeView.SelectedNode.Text, False, GroupTreeView.SelectedNode.Parent.Index)
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            Dim targetFile, targetFolder As String
            Dim newNode As TreeNode
            Dim sourceFile, sourceFolder, filePath As String
            Dim fileInfo, sourceInfo As FileInfo
            Try
                sourceFile = String.Empty
                sourceFolder = String.Empty
                targetFile = String.Empty
                targetFolder = String.Empty
                If GroupTreeView.SelectedNode.Parent.Index = 0 Then
                    ' Group 0 renames by copying the folder's files into a new folder. The source
                    ' folder is not deleted here.
                    sourceFolder = AppDirectories.DocKIT_DataDirectory() & Strings2.gce() & GroupTreeView.SelectedNode.Text.Trim()
                    targetFolder = AppDirectories.DocKIT_DataDirectory() & Strings2.gce() & dialog.ItemName
                    ' The settings are loaded by currentItemKey rather than by the node text, so
                    ' the selected node is expected to be the current item. They are loaded again
                    ' after the copy before Rename and Save.
                    metadataOptions = MappingSettings.Load(currentItemKey)
                    If Directory.Exists(sourceFolder) Then
                        If Not Directory.Exists(targetFolder) Then
                            Directory.CreateDirectory(targetFolder)
                        End If
                        For Each filePath In Directory.GetFiles(sourceFolder)
                            fileInfo = New FileInfo(filePath)
                            ' The file named Strings2.gcf() is copied under the fixed name
                            ' Strings2.gcg(). Every other file goes to one target name built from
                            ' currentItemKey with overwrite on, so with several such files the
                            ' last one copied remains.
                            If String.Equals(fileInfo.Name, Strings2.gcf(), StringComparison.InvariantCultureIgnoreCase) Then
                                File.Copy(fileInfo.FullName, targetFolder & Strings2.gcg(), True)
                            Else
                                File.Copy(fileInfo.FullName, targetFolder & Strings2.cqn() & currentItemKey & Strings2.fty(), True)
                            End If
                            fileInfo = Nothing
                        Next
                        metadataOptions = MappingSettings.Load(currentItemKey)
                        metadataOptions.Rename(dialog.ItemName)
                        metadataOptions.Save()
                    Else
                        ' Exit Sub inside Try still runs Finally, so the status event fires even
                        ' when the source folder is missing.
                        Exit Sub
                    End If
                ElseIf GroupTreeView.SelectedNode.Parent.Index = 1 Then
                    ' Group 1 files live under the gch() directory. All other groups except 0 use
                    ' gci(), with the item name plus Strings2.ªж() as the file name.
                    sourceFile = AppDirectories.DocKIT_DataDirectory() & Strings2.gch() & GroupTreeView.SelectedNode.Text.Trim() & Strings2.ªж()
                    targetFile = AppDirectories.DocKIT_DataDirectory() & Strings2.gch() & dialog.ItemName & Strings2.ªж()
                Else
                    sourceFile = AppDirectories.DocKIT_DataDirectory() & Strings2.gci() & GroupTreeView.SelectedNode.Text.Trim() & Strings2.ªж()
                    targetFile = AppDirectories.DocKIT_DataDirectory() & Strings2.gci() & dialog.ItemName & Strings2.ªж()
                End If
                ' For groups 1–6 the file is copied only if it exists, but Rename and Save run
                ' either way.
                If GroupTreeView.SelectedNode.Parent.Index > 0 Then
                    If File.Exists(sourceFile) Then
                        Try
                            sourceInfo = New FileInfo(sourceFile)
                            ' A failed copy goes to the outer handler, so no rename or save runs.
                            File.Copy(sourceInfo.FullName, targetFile, True)
                        Catch ex As Exception
                            Throw
                        Finally
                            sourceInfo = Nothing
                        End Try
                    End If
                    ' Save gets (index = 2, index = 1), which gives the same flag pairs that Load
                    ' and Delete use for groups 1–3. IIf evaluates both branches and returns
                    ' Object, hence the CBool.
                    permissionsSettings.Rename(dialog.ItemName)
                    permissionsSettings.Save(CBool(IIf(GroupTreeView.SelectedNode.Parent.Index = 2, True, False)), CBool(IIf(GroupTreeView.SelectedNode.Parent.Index = 1, True, False)))
                End If
                ' The new node takes the old node's image for both states and is added under the
                ' same group root and selected. The old node is left in place by this method.
                newNode = New TreeNode(dialog.ItemName, GroupTreeView.SelectedNode.ImageIndex, GroupTreeView.SelectedNode.ImageIndex)
                GroupTreeView.Nodes(GroupTreeView.SelectedNode.Parent.Index).Nodes.Add(newNode)
                GroupTreeView.SelectedNode = newNode
            Catch ex As Exception
                ' Failures are only logged, not shown, and the tree is left as it was when the
                ' exception happened.
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.gbx(), Strings2.gcj(), New Object() {Strings2.gck(), ex.Message})
            Finally
                RaiseStatusChanged()
            End Try
        End If
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        columnNames.Clear()
        ' The column name list is rebuilt from nine Strings2 values on every load, so repeated
        ' loads do not duplicate it.
        columnNames.AddRange(New String() {Strings2.dad(), Strings2.djt(), Strings2.daj(), Strings2.djx(), Strings2.djy(), Strings2.dxr(), Strings2.djj(), Strings2.djp(), Strings2.djr()})
        reservedNames = NameValidator.GetReservedNames()
        ' Loading permission settings here with an empty name and (False, False) gives
        ' RenameSelectedItem an instance to rename before any delete has loaded one.
        permissionsSettings = PermissionsMappingSettings.Load("", False, False)
    End Sub

    Private Sub RefreshNodeStates(ByVal sender As Object, ByVal e As EventArgs)
        Dim node0 As TreeNode = GroupTreeView.Nodes(0)
        Dim node1 As TreeNode = GroupTreeView.Nodes(1)
        Dim node5, node3, node6, node4 As TreeNode
        Dim node2 As TreeNode = GroupTreeView.Nodes(2)
        node3 = GroupTreeView.Nodes(3)
        node4 = GroupTreeView.Nodes(4)
        node5 = GroupTreeView.Nodes(5)
        node6 = GroupTreeView.Nodes(6)
        ' The argument array holds False followed by the seven top-level nodes in index order, so
        ' the tree must have at least seven root nodes.
        ProgressTracker.Start(Me, Strings2.ªв(), New Object() {False, node0, node1, node2, node3, node4, node5, node6})
    End Sub

    ''' <summary>
    ''' Each dirty group is saved under currentItemKey with its group index, but only when canSave
    ''' is True. A flag is cleared only when its save ran, so with canSave False the flags stay set.
    ''' </summary>
    Private Sub SaveChangesOnClose(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If isDirty And canSave Then
            SaveItem(currentItemKey, 0, True)
            isDirty = False
        End If
        If isGroup1Dirty And canSave Then
            SaveItem(currentItemKey, 1, True)
            isGroup1Dirty = False
        End If
        If isGroup2Dirty And canSave Then
            SaveItem(currentItemKey, 2, True)
            isGroup2Dirty = False
        End If
        If isGroup3Dirty And canSave Then
            SaveItem(currentItemKey, 3, True)
            isGroup3Dirty = False
        End If
        ' Group 4's dirty state is read from the registry editor at closing time rather than kept
        ' as a flag, and the editor's modified mark is cleared after saving.
        isGroup4Dirty = registryEditor.IsModified()
        If isGroup4Dirty And canSave Then
            SaveItem(currentItemKey, 4, True)
            registryEditor.SetModified(False)
        End If
    End Sub

    Private Sub SelectTreeNodeForItem(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim groupIndex As Integer
        Dim selectedItem As ListViewItem
        Dim node As TreeNode
        If ItemGroupsList.SelectedItems.Count > 0 Then
            selectedItem = ItemGroupsList.SelectedItems(0)
            ' A group name matching none of the seven values leaves groupIndex at 0, so the search
            ' then runs in group 0.
            Select Case selectedItem.Group.Name
                Case Strings2.Б()
                    groupIndex = 0
                Case Strings2.В()
                    groupIndex = 1
                Case Strings2.Г()
                    groupIndex = 2
                Case Strings2.Д()
                    groupIndex = 3
                Case Strings2.Е()
                    groupIndex = 4
                Case Strings2.gcd()
                    groupIndex = 5
                Case Strings2.З()
                    groupIndex = 6
            End Select
            ' The first child whose text equals the list item's text is selected. Names in that
            ' group are expected to be unique for this lookup.
            For Each node In GroupTreeView.Nodes(groupIndex).Nodes
                If node.Text = selectedItem.Text Then
                    GroupTreeView.SelectedNode = node
                    Return
                End If
            Next
        End If
    End Sub
End Class
End Namespace
