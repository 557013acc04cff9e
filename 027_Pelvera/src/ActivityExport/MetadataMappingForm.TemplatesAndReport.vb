' Manages mapping templates in a tree whose top-level nodes are groups addressed by index: 0
' folder, 1 domain, 2 user, 3 permission, 4 character, 5 command and 6 permissions groups. It also
' builds the HTML report shown in MappingBrowser. The report helpers fill the shared htmlbuilder
' between TryCreateReportBuilder and FinishReport. AppendMappingLink writes a node name plus its
' group number into each link, and OnBrowserNavigating decodes that path to select the matching
' tree node or to open AddTemplateNode. CopyTemplateNode and AddTemplateNode create nodes and
' settings under the mappings folder, while handlers such as OnAddItemsClick set the loaded flags
' that SaveOnClose reads to persist each group when the form closes.
Imports System.IO
Imports System.Text
Imports System.Web

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports TaskWizard
Imports AppEnvironmentHost

Namespace ActivityExport
Partial Public Class MetadataMappingForm
    Inherits System.Windows.Forms.Form
    Implements IDesignerHost, IDesignerState, IMappingHost, IFormComponents

    ''' <summary>
    ''' Copies the selected template under a name taken from RenameDocumentForm, choosing what to
    ''' copy by the index of the selected node's parent group. The selection must be a node that has
    ''' a parent, because both are read before the Try. Once the dialog returns OK, the Finally runs
    ''' StartBackgroundProcess on every path, including the early Exit Sub branches. Any exception
    ''' is logged rather than shown or raised, so a failure before the node is added leaves the tree
    ''' unchanged.
    ''' </summary>
    Private Sub CopyTemplateNode(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mappingDeletionForm As SharePointConnection.RenameDocumentForm = New SharePointConnection.RenameDocumentForm(TemplateTreeView.SelectedNode.Text, False, TemplateTreeView.SelectedNode.Parent.Index)
        If mappingDeletionForm.ShowDialog(Me) = DialogResult.OK Then
            Try
                Dim sourcePath As String = String.Empty
                Dim destinationPath As String = String.Empty
                Dim targetPath As String = String.Empty
                Dim actualDestinationPath As String = String.Empty
                ' Group 0 copies a whole folder: destinationPath here is the existing folder being
                ' read, and actualDestinationPath is the new folder named after DestinationName.
                If TemplateTreeView.SelectedNode.Parent.Index = 0 Then

                    'Copy a folder
                    destinationPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.TemplateFolderPrefix(), TemplateTreeView.SelectedNode.Text.Trim())
                    actualDestinationPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.TemplateFolderPrefix(), mappingDeletionForm.DestinationName)
                    folderSettingsCollection = MappingSettings.GetMappingSettings(TemplateName)
                    ' If the source folder is missing, nothing is copied and no tree node is
                    ' added.
                    If Directory.Exists(destinationPath) Then
                        ' An existing target folder is refused with an error message rather than
                        ' merged, so files of a template that already exists are not overwritten.
                        If Not Directory.Exists(actualDestinationPath) Then
                            Directory.CreateDirectory(actualDestinationPath)
                        Else
                            MessageBox.Show(UiText.DestinationExistsMessage(), UiText.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        ' Copy all the files of the folder to the new folder
                        For Each filepath As String In Directory.GetFiles(destinationPath)
                            Dim filename As FileInfo = New FileInfo(filepath)
                            ' The default settings file is matched by name, ignoring case, and
                            ' saved as the new folder path plus DefaultSettingsFileSuffix. Every
                            ' other file is written, with overwrite enabled, to a name built from
                            ' TemplateFilePrefix, the current TemplateName and
                            ' TemplateFileExtension.
                            If String.Equals(filename.Name, UiText.DefaultSettingsFileName(), StringComparison.InvariantCultureIgnoreCase) Then
                                File.Copy(filename.FullName, String.Concat(actualDestinationPath, UiText.DefaultSettingsFileSuffix()), True)
                            Else
                                File.Copy(filename.FullName, String.Concat(actualDestinationPath, UiText.TemplateFilePrefix(), TemplateName, UiText.TemplateFileExtension()), True)
                            End If
                            filename = Nothing
                        Next

                        ' Settings are reloaded for TemplateName after the copy, and only then is
                        ' the new name registered and written, so the settings entry appears only
                        ' once the files are in place.
                        folderSettingsCollection = MappingSettings.GetMappingSettings(TemplateName)
                        folderSettingsCollection.SetMappingSetting(mappingDeletionForm.DestinationName)
                        folderSettingsCollection.WriteMappingSettings()
                    Else
                        Exit Sub
                    End If
                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 1 Then

                    'Copy a Domain
                    sourcePath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.DomainMappingPrefix(), TemplateTreeView.SelectedNode.Text.Trim(), UiText.MappingFileExtension())
                    ' Groups 1 to 3 only build the two file paths inside this If chain; the copy
                    ' and the settings write for them happen together after the chain.
                    targetPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.DomainMappingPrefix(), mappingDeletionForm.DestinationName, UiText.MappingFileExtension())


                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 2 Then

                    'Copy a user
                    sourcePath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.UserMappingSourcePrefix(), TemplateTreeView.SelectedNode.Text.Trim(), UiText.MappingFileExtension())
                    ' User templates are read with UserMappingSourcePrefix but written with
                    ' UserMappingDestinationPrefix, while the domain and permission cases use the
                    ' same prefix on both sides.
                    targetPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.UserMappingDestinationPrefix(), mappingDeletionForm.DestinationName, UiText.MappingFileExtension())

                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 3 Then

                    'Copy a permission
                    sourcePath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.PermissionMappingPrefix(), TemplateTreeView.SelectedNode.Text.Trim(), UiText.MappingFileExtension())
                    targetPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.PermissionMappingPrefix(), mappingDeletionForm.DestinationName, UiText.MappingFileExtension())

                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 4 Then

                    'Copy Characters
                    If (Not characterSettings Is Nothing) AndAlso characterSettings.GetCharcterGroups().Count > 0 Then
                        ' Character groups are held in characterSettings rather than in files. The
                        ' group matching the selected node is found, and a destination name that
                        ' already exists is refused. Every character and replacement row of the
                        ' source group is then added under the new name before the settings are
                        ' written.
                        For Each groupName As String In characterSettings.GetCharcterGroups()
                            If String.Equals(TemplateTreeView.SelectedNode.Text.Trim(), groupName) Then
                                If characterSettings.GetCharcterGroups().Contains(mappingDeletionForm.DestinationName) Then
                                    MessageBox.Show(UiText.DestinationExistsMessage(), UiText.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If
                                characterSettings.Add(mappingDeletionForm.DestinationName)
                                Dim charcters As DataRow() = characterSettings.GetCharacters(TemplateTreeView.SelectedNode.Text.Trim())
                                For Each character As DataRow In charcters
                                    characterSettings.Add(mappingDeletionForm.DestinationName, CStr(character(UiText.CharacterColumnName())), CStr(character(UiText.ReplacementColumnName())))
                                Next
                                characterSettings.WriteMappingSettings()
                                ' The loop stops as soon as the matching group is copied, so the
                                ' group list, which Add has just changed, is not enumerated
                                ' further.
                                Exit For
                            End If
                        Next

                    End If
                    sourcePath = String.Concat(CredentialLookup.GetMappingsFolder(), TemplateTreeView.SelectedNode.Text.Trim(), UiText.MappingFileExtension())
                    targetPath = String.Concat(CredentialLookup.GetMappingsFolder(), UiText.PermissionMappingPrefix(), mappingDeletionForm.DestinationName, UiText.MappingFileExtension())

                End If

                ' Only groups 1 to 3 take part in the file copy; group 0 and group 4 were fully
                ' handled above.
                If TemplateTreeView.SelectedNode.Parent.Index > 0 AndAlso TemplateTreeView.SelectedNode.Parent.Index < 4 Then
                    ' A missing source file is not treated as an error: the copy is skipped, but
                    ' the new name is still registered in permissionSettings below.
                    If File.Exists(sourcePath) Then
                        Dim fileOrg As FileInfo
                        Try

                            fileOrg = New FileInfo(sourcePath)
                            ' Copy failures are passed to the outer handler, so no settings entry
                            ' is written.
                            File.Copy(fileOrg.FullName, targetPath, True)
                        Catch ex As Exception
                            Throw
                        Finally
                            fileOrg = Nothing
                        End Try
                    End If

                    permissionSettings.SetMappingSetting(mappingDeletionForm.DestinationName)

                    If (TemplateTreeView.SelectedNode.Parent.Index = 1) Then
                        permissionSettings.WriteMappingSettings(False, True)
                    ElseIf (TemplateTreeView.SelectedNode.Parent.Index = 2) Then
                        permissionSettings.WriteMappingSettings(True, False)
                    Else
                        permissionSettings.WriteMappingSettings(False, False)
                    End If



                End If
                ' The new node reuses the source node's image and is added to the same group,
                ' addressed through Nodes by that group's index. Selecting it makes the copy the
                ' current template.
                Dim actNode As TreeNode = New TreeNode(mappingDeletionForm.DestinationName, TemplateTreeView.SelectedNode.ImageIndex, TemplateTreeView.SelectedNode.ImageIndex)
                TemplateTreeView.Nodes(TemplateTreeView.SelectedNode.Parent.Index).Nodes.Add(actNode)
                TemplateTreeView.SelectedNode = actNode

            Catch ex As Exception
                ' Only the exception message is logged, so the user gets no dialog when a copy
                ' fails.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.MappingFormLogName(), UiText.CopyNodeLogMethod(), UiText.CopyNodeLogDetail(), ex.Message)
            Finally
                StartBackgroundProcess()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Resets the protected item list to its nine fixed names, takes the ModeMapping instance, and
    ''' loads permissionSettings with an empty name and both flags False. CopyTemplateNode later
    ''' writes new names through this same permissionSettings object.
    ''' </summary>
    Private Sub LoadDefaults(ByVal sender As System.Object, ByVal e As System.EventArgs)
        itemsTOReadChangesListBox.Clear()
        itemsTOReadChangesListBox.AddRange(New String() {UiText.ProtectedItemName1(), UiText.ProtectedItemName2(), UiText.ProtectedItemName3(), UiText.ProtectedItemName4(), UiText.ProtectedItemName5(), UiText.ProtectedItemName6(), UiText.ProtectedItemName7(), UiText.ProtectedItemName8(), UiText.ProtectedItemName9()})
        modeMapper = ModeMapping.Instance()
        permissionSettings = PermissionsMappingSettings.GetMappingSettings("", False, False)

    End Sub

    ''' <summary>
    ''' Hands the first seven top-level group nodes, in index order 0 to 6, to processStatusUpdater
    ''' with False. The tree must hold at least seven root nodes, or the Nodes lookup throws.
    ''' </summary>
    Private Sub StartStatusProcess(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim actDomain_Node As TreeNode = TemplateTreeView.Nodes(0)
        Dim actUser_Node As TreeNode = TemplateTreeView.Nodes(1)
        Dim actPermission_Node As TreeNode = TemplateTreeView.Nodes(2)
        Dim actCharacter_Node As TreeNode = TemplateTreeView.Nodes(3)
        Dim actCommand_Node As TreeNode = TemplateTreeView.Nodes(4)
        Dim actCharUser_Node As TreeNode = TemplateTreeView.Nodes(5)
        Dim actPermissionsGroupsNode As TreeNode = TemplateTreeView.Nodes(6)
        processStatusUpdater.StartProcess(Me, UiText.StatusProcessName(), False, actDomain_Node, actUser_Node, actPermission_Node, actCharacter_Node, actCommand_Node, actCharUser_Node, actPermissionsGroupsNode)
    End Sub
    ''' <summary>
    ''' Persists each group whose loaded flag is set, in order 0 to 4, and only while LevelEnabled
    ''' is set. Each flag is cleared after its save, so the same changes are not saved twice. For
    ''' group 4 the flag is first recomputed from CharacterMappingControl1.AnyChangeExists, and
    ''' LoadChanges(False) runs after the save.
    ''' </summary>
    Private Sub SaveOnClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If folderSettingsLoaded And LevelEnabled Then
            SaveNodeMappings(TemplateName, 0, True)
            folderSettingsLoaded = False
        End If

        If domainLoaded And LevelEnabled Then
            SaveNodeMappings(TemplateName, 1, True)

            domainLoaded = False
        End If

        If userLoaded And LevelEnabled Then
            SaveNodeMappings(TemplateName, 2, True)
            userLoaded = False
        End If

        If permissionLoaded And LevelEnabled Then
            SaveNodeMappings(TemplateName, 3, True)
            permissionLoaded = False
        End If
        PermissionsGroupsAvailable = CharacterMappingControl1.AnyChangeExists()
        If PermissionsGroupsAvailable And LevelEnabled Then
            SaveNodeMappings(TemplateName, 4, True)
            CharacterMappingControl1.LoadChanges(False)
        End If


    End Sub
    ''' <summary>
    ''' Selects the tree node that matches the clicked list item. The list group's name gives the
    ''' top-level index, and the first child with the same text is selected. For example, an item
    ''' named Finance in the user group selects the first node named Finance under Nodes(2). A group
    ''' name matching none of the seven leaves selectedgroup at 0, so the folder group is searched.
    ''' </summary>
    Private Sub OnListItemMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TemplateListView.SelectedItems.Count > 0 Then
            Dim selectItem As ListViewItem = TemplateListView.SelectedItems(0)
            Dim group As String = selectItem.Group.Name
            Dim selectedgroup As Integer
            If group = UiText.FolderGroupName() Then
                selectedgroup = 0
            ElseIf group = UiText.DomainGroupName() Then
                selectedgroup = 1
            ElseIf group = UiText.UserGroupName() Then
                selectedgroup = 2
            ElseIf group = UiText.PermissionGroupName() Then
                selectedgroup = 3
            ElseIf group = UiText.CharacterGroupName() Then
                selectedgroup = 4
            ElseIf group = UiText.CommandGroupName() Then
                selectedgroup = 5
            ElseIf group = UiText.PermissionsGroupsGroupName() Then
                selectedgroup = 6
            End If
            For Each node As TreeNode In TemplateTreeView.Nodes(selectedgroup).Nodes
                If node.Text = selectItem.Text Then
                    TemplateTreeView.SelectedNode = node
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs the same lookup as OnListItemMouseDown when Enter is pressed, so keyboard and mouse
    ''' reach the same tree node; the two name-to-index mappings must stay in step.
    ''' </summary>
    Private Sub OnListItemKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter AndAlso TemplateListView.SelectedItems.Count > 0 Then
            Dim selectItem As ListViewItem = TemplateListView.SelectedItems(0)
            Dim group As String = selectItem.Group.Name
            Dim selectedgroup As Integer
            If group = UiText.FolderGroupName() Then
                selectedgroup = 0
            ElseIf group = UiText.DomainGroupName() Then
                selectedgroup = 1
            ElseIf group = UiText.UserGroupName() Then
                selectedgroup = 2
            ElseIf group = UiText.PermissionGroupName() Then
                selectedgroup = 3
            ElseIf group = UiText.CharacterGroupName() Then
                selectedgroup = 4
            ElseIf group = UiText.CommandGroupName() Then
                selectedgroup = 5
            ElseIf group = UiText.PermissionsGroupsGroupName() Then
                selectedgroup = 6
            End If
            For Each node As TreeNode In TemplateTreeView.Nodes(selectedgroup).Nodes
                If node.Text = selectItem.Text Then
                    TemplateTreeView.SelectedNode = node
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns clicks on report links into tree actions. Navigation is cancelled only when the click
    ''' was handled, so any other URL loads normally.
    ''' </summary>
    Private Sub OnBrowserNavigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)

        Dim urlPath As NodeFilter = New NodeFilter

        ' The path is URL-decoded before parsing, so names encoded by AppendMappingLink compare as
        ' plain text; trimming keeps surrounding spaces off the group digit.
        Dim splitPath As String = HttpUtility.UrlDecode(e.Url.AbsolutePath)
        splitPath = splitPath.Trim()
        Dim groupIndex As Integer
        ' A decoded path that is a single digit opens AddTemplateNode for that group; for example,
        ' a path of 3 calls AddTemplateNode(3).
        If Integer.TryParse(splitPath, groupIndex) = True AndAlso splitPath.Length = 1 Then

            AddTemplateNode(groupIndex)
            e.Cancel = True
        ElseIf Integer.TryParse(splitPath.Last().ToString(), groupIndex) = True Then
            urlPath.sourcePath = splitPath.Remove(splitPath.Length - 1)

            ' NodeFilter.MatchesNodeText decides which children of that group match, using the
            ' filter built from the name part; only the first match is selected.
            Dim result As IEnumerable(Of TreeNode) = From treeN As TreeNode In TemplateTreeView.Nodes(groupIndex).Nodes Where urlPath.MatchesNodeText(treeN) Select treeN
            If result.Count > 0 Then
                TemplateTreeView.SelectedNode = result.First()
                e.Cancel = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks DestinationNameForm for a group and a name, then adds a child node under that group. It
    ''' clears that group's editors, saves the mapping under the new name and selects the node. The
    ''' group used is GroupId from the dialog, not the groupIndex passed in, and trackHandle is set
    ''' True while this runs.
    ''' </summary>
    Private Sub AddTemplateNode(ByVal groupIndex As Integer)
        trackHandle = True
        Dim groupWindow As SharePointConnection.DestinationNameForm = New SharePointConnection.DestinationNameForm(groupIndex)
        If groupWindow.ShowDialog(Me) = DialogResult.OK Then
            Select Case groupWindow.GroupId
                Case 0
                    ' The image indexes passed to the constructor are replaced by 15 straight
                    ' away, so every added node shows image 15 whatever its group.
                    Dim folderNode As TreeNode = New TreeNode(groupWindow.DestinationName, 0, 15)
                    folderNode.ImageIndex = 15
                    folderNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(0).Nodes.Add(folderNode)
                    TemplateTreeView.Nodes(0).ExpandAll()
                    ' The settings object is replaced with one loaded for an empty name, and
                    ' LoadDefaultMappings runs before SaveNodeMappings stores the new folder.
                    folderSettingsCollection = MappingSettings.GetMappingSettings("")

                    LoadDefaultMappings()
                    SaveNodeMappings(groupWindow.DestinationName, 0, False)
                    TemplateTreeView.SelectedNode = folderNode

                Case 1
                    Dim userNode As TreeNode = New TreeNode(groupWindow.DestinationName, 1, 15)
                    userNode.ImageIndex = 15
                    userNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(1).Nodes.Add(userNode)
                    TemplateTreeView.Nodes(1).ExpandAll()
                    txtDestinationDomain.Text = ""
                    txtSourceDomain.Text = ""
                    accountssMapper.Clear()
                    SaveNodeMappings(groupWindow.DestinationName, 1, False)
                    TemplateTreeView.SelectedNode = userNode
                Case 2
                    Dim permissionNode As TreeNode = New TreeNode(groupWindow.DestinationName, 2, 15)
                    permissionNode.ImageIndex = 15
                    permissionNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(2).Nodes.Add(permissionNode)
                    TemplateTreeView.Nodes(2).ExpandAll()
                    txtDestinationUser.Text = ""
                    txtsourceUser.Text = ""

                    usersRolesMapper.Clear()
                    SaveNodeMappings(groupWindow.DestinationName, 2, False)
                    TemplateTreeView.SelectedNode = permissionNode
                Case 3
                    Dim characterNode As TreeNode = New TreeNode(groupWindow.DestinationName, 3, 15)
                    characterNode.ImageIndex = 15
                    characterNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(3).Nodes.Add(characterNode)
                    TemplateTreeView.Nodes(3).ExpandAll()
                    txtDestinationPermission.Text = ""
                    txtSourcePermission.Text = ""
                    permissionsMapper.Clear()
                    SaveNodeMappings(groupWindow.DestinationName, 3, False)
                    TemplateTreeView.SelectedNode = characterNode
                Case 4
                    Dim commandNode As TreeNode = New TreeNode(groupWindow.DestinationName, 4, 15)
                    commandNode.ImageIndex = 15
                    commandNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(4).Nodes.Add(commandNode)
                    TemplateTreeView.Nodes(4).ExpandAll()
                    CharacterMappingControl1.ClearCharacterdata()
                    SaveNodeMappings(groupWindow.DestinationName, 4, False)
                    TemplateTreeView.SelectedNode = commandNode
            End Select

            ' Whenever the dialog was accepted, the status process restarts with True and no group
            ' nodes, unlike StartStatusProcess, which passes all seven.
            processStatusUpdater.StartProcess(Me, UiText.StatusProcessName(), True, Nothing, Nothing, Nothing, Nothing)
        Else
            If Not MappingBrowser.Url.Equals(UiText.BlankPageUrl()) Then
                MappingBrowser.Refresh()
            End If
        End If
        trackHandle = False
    End Sub
    ''' <summary>
    ''' Opens ColumnMappingForm2 modally with this form as its host; failures while creating or
    ''' showing it are logged, not raised.
    ''' </summary>
    Private Sub OnOpenSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim spBrowser As ColumnMappingForm2 = New ColumnMappingForm2(Me)

            spBrowser.ShowDialog(Me)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.MappingFormLogSource(), UiText.OpenSettingsLogMethod(), ex.Message)
        End Try
    End Sub

    Private Sub OnEditClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditSelectedMapping()
    End Sub



    Private Sub OnRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            LoadBlankMappings()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.MappingFormLogSource(), UiText.RefreshLogMethod(), ex.Message)
        Finally
            ' The flag is set in the Finally, so even a failed reload marks the folder group for
            ' saving by SaveOnClose.
            folderSettingsLoaded = True
        End Try
    End Sub

    Private Sub OnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveSelectedMapping()
    End Sub

    Private Sub OnItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ItemsToMapListView.SelectedItems.Count > 0 Then
            Try
                Dim selectedItem As ListViewItem = ItemsToMapListView.SelectedItems(0)


                ' Delete stays disabled for items whose text is in the protected list filled by
                ' LoadDefaults or ResetProtectedItems, so those items cannot be removed through
                ' the button.
                DeleteButton.Enabled = Not itemsTOReadChangesListBox.Contains(ItemsToMapListView.SelectedItems(0).Text)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.MappingFormLogSource(), UiText.SelectionLogMethod(), ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Restores the same nine protected names that LoadDefaults sets, dropping any other entries
    ''' from the list.
    ''' </summary>
    Private Sub ResetProtectedItems(ByVal sender As System.Object, ByVal e As System.EventArgs)
        itemsTOReadChangesListBox.Clear()
        itemsTOReadChangesListBox.AddRange(New String() {UiText.ProtectedItemName1(), UiText.ProtectedItemName2(), UiText.ProtectedItemName3(), UiText.ProtectedItemName4(), UiText.ProtectedItemName5(), UiText.ProtectedItemName6(), UiText.ProtectedItemName7(), UiText.ProtectedItemName8(), UiText.ProtectedItemName9()})

    End Sub
    ''' <summary>
    ''' Adds the properties chosen in DuplicateOptionsForm to the items list, keyed by property
    ''' name. An existing key is replaced only when AllowOverwrite is set; otherwise the existing
    ''' item is kept. Each new or replaced item gets no image (-1), the type text, the name again
    ''' and the status text, and goes into list group 2.
    ''' </summary>
    Private Sub OnAddItemsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim addProperty As DuplicateOptionsForm = New DuplicateOptionsForm()

        Try
            If addProperty.ShowDialog(Me) = DialogResult.OK Then
                For Each propertyName As String In addProperty.SelectedProperties
                    If ItemsToMapListView.Items.ContainsKey(propertyName) Then
                        If addProperty.AllowOverwrite = True Then
                            ItemsToMapListView.Items.Item(propertyName).Remove()
                            Dim objlistviewitem As ListViewItem = ItemsToMapListView.Items.Add(propertyName, propertyName, -1)
                            objlistviewitem.SubItems.Add(UiText.NewItemTypeText())
                            objlistviewitem.SubItems.Add(propertyName)
                            objlistviewitem.SubItems.Add(UiText.NewItemStatusText())
                            ItemsToMapListView.Groups(2).Items.Add(objlistviewitem)
                        End If
                    Else
                        Dim objlistviewitem As ListViewItem = ItemsToMapListView.Items.Add(propertyName, propertyName, -1)
                        objlistviewitem.SubItems.Add(UiText.NewItemTypeText())
                        objlistviewitem.SubItems.Add(propertyName)
                        objlistviewitem.SubItems.Add(UiText.NewItemStatusText())
                        ItemsToMapListView.Groups(2).Items.Add(objlistviewitem)
                    End If
                Next

                ' Any accepted dialog, even one that added nothing, marks the folder group as
                ' loaded, so SaveOnClose stores it.
                folderSettingsLoaded = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.MappingFormLogSource(), UiText.AddItemsLogMethod(), ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Enter (key code 13) edits and Backspace (key code 8) removes the selected mapping, the same
    ''' actions as OnEditClick and OnCancelClick.
    ''' </summary>
    Private Sub OnKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            EditSelectedMapping()
        ElseIf e.KeyChar = Convert.ToChar(Keys.Back) Then
            RemoveSelectedMapping()

        End If
    End Sub

    Private Sub OnMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        EditSelectedMapping()
    End Sub


    ''' <summary>
    ''' Starts a report by giving htmlbuilder a new, empty StringBuilder. It returns False only when
    ''' that creation throws, after logging.
    ''' </summary>
    Private Function TryCreateReportBuilder() As Boolean
        Dim htmlCreatedFlag As Boolean = False
        Try
            htmlbuilder = New StringBuilder()
            htmlCreatedFlag = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ReportLogSource(), UiText.CreateReportLogMethod(), ex.Message)
        End Try
        Return htmlCreatedFlag

    End Function
    ''' <summary>
    ''' Like the other Append helpers, this writes straight into htmlbuilder, so it only works
    ''' between TryCreateReportBuilder and FinishReport; lines appear in the report in call order.
    ''' </summary>
    Private Sub AppendHeaderLines()

        htmlbuilder.AppendLine(UiText.HeaderLine1())
        htmlbuilder.AppendLine(UiText.HeaderLine2())
        htmlbuilder.AppendLine(UiText.HeaderLine3())
        htmlbuilder.AppendLine(UiText.HeaderLine4())
        htmlbuilder.AppendLine(UiText.HeaderLine5())
        htmlbuilder.AppendLine(UiText.HeaderLine6())
        htmlbuilder.AppendLine(UiText.HeaderLine7())
        htmlbuilder.AppendLine(UiText.HeaderLine8())
        htmlbuilder.AppendLine(UiText.HeaderLine9())
        htmlbuilder.AppendLine(UiText.HeaderLine10())
        htmlbuilder.AppendLine(UiText.HeaderLine11())
        htmlbuilder.AppendLine(UiText.HeaderLine12())
        htmlbuilder.AppendLine(UiText.HeaderLine13())
        htmlbuilder.AppendLine(UiText.HeaderLine14())
        htmlbuilder.AppendLine(UiText.HeaderLine15())
    End Sub
    Private Sub AppendIntroLine()
        htmlbuilder.AppendLine(UiText.IntroLine())
    End Sub
    Private Sub AppendSummaryLines()
        htmlbuilder.AppendLine(UiText.SummaryLine())
        htmlbuilder.AppendLine(UiText.DocumentEndLine())
    End Sub
    ''' <summary>
    ''' The detail text is placed between DetailTextPrefix and DetailTextSuffix as given, with no
    ''' encoding, between its own start and end lines.
    ''' </summary>
    Private Sub AppendDetailLine(ByVal detail As String)

        htmlbuilder.AppendLine(UiText.DetailStartLine())
        htmlbuilder.AppendLine(String.Concat(UiText.DetailTextPrefix(), detail, UiText.DetailTextSuffix()))
        htmlbuilder.AppendLine(UiText.DetailEndLine())
    End Sub
    Private Sub AppendSeparatorLine()
        htmlbuilder.AppendLine(UiText.SeparatorLine())
    End Sub
    Private Sub AppendNotesLine()
        htmlbuilder.AppendLine(UiText.NotesLine())
    End Sub
    ''' <summary>
    ''' Unlike the other Append helpers, this one catches and logs any failure, including
    ''' htmlbuilder being Nothing, instead of passing it to the caller.
    ''' </summary>
    Private Sub AppendSourceLines()
        Try
            htmlbuilder.AppendLine(UiText.SourceSectionStart())
            htmlbuilder.AppendLine(UiText.SourceSectionEnd())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ReportLogSource(), UiText.SourceSectionLogMethod(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the report and hands the finished text to MappingBrowser.DocumentText, then empties
    ''' and drops htmlbuilder. A new report therefore needs TryCreateReportBuilder again before any
    ''' append.
    ''' </summary>
    Private Sub FinishReport()
        htmlbuilder.AppendLine(UiText.DocumentEndLine())
        MappingBrowser.DocumentText = htmlbuilder.ToString()
        htmlbuilder.Remove(0, htmlbuilder.Length)
        htmlbuilder = Nothing
    End Sub
    ''' <summary>
    ''' Appends one link row in one of three forms. A complete link targets the URL-encoded name
    ''' followed by the group's integer value: for example, Sales Team with a group value of 2 gives
    ''' Sales+Team2, which OnBrowserNavigating decodes back to Sales Team and group 2. The visible
    ''' text is the unencoded name. An incomplete row shows the name in the deferred markup when
    ''' DeferLoad is set; otherwise it writes only the group number, and a path made of that single
    ''' digit is what OnBrowserNavigating passes to AddTemplateNode.
    ''' </summary>
    Private Sub AppendMappingLink(ByVal name As String, ByVal mappingGroup As GroupId, Optional ByVal DeferLoad As Boolean = False, Optional ByVal isComplete As Boolean = True)
        htmlbuilder.AppendLine(UiText.LinkRowStart())
        If isComplete Then
            Dim objData As Object = HttpUtility.UrlEncode(name)
            Dim completeLink As String = CStr(objData & CInt(mappingGroup).ToString())
            htmlbuilder.AppendLine(UiText.LinkHrefPrefix() & completeLink & UiText.LinkTextPrefix() & name & UiText.LinkSuffix())
        Else
            If DeferLoad Then
                htmlbuilder.AppendLine(UiText.DeferredLinkPrefix() & name & UiText.DeferredLinkSuffix())

            Else
                htmlbuilder.AppendLine(UiText.PendingLinkPrefix() & CStr(CInt(mappingGroup)) & UiText.PendingLinkSuffix())
            End If
        End If
        htmlbuilder.AppendLine(UiText.LinkRowEnd())
        htmlbuilder.AppendLine("")
    End Sub
End Class
End Namespace
