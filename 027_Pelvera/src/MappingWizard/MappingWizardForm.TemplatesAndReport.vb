' Handles the mapping wizard's template tree: duplicating, creating and selecting mappings, and
' building an HTML page shown in `MappingBrowser`. The tree's root nodes are addressed by index 0
' to 5, and list view group names and browser link paths are translated back into those indices.
' Links produced by `AppendEntryHtml` are read by `HandleBrowserNavigation`, which selects an
' existing node or opens `AddTreeNodeForGroup`. The report helpers share `LogDetailHtml`:
' `TryCreateReportBuilder` must run first, the Append methods add fragments in call order, and
' `RenderReportToBrowser` pushes the text to the browser and drops the builder.
Imports System.IO
Imports System.Text
Imports System.Web
Imports TaskWizard
Imports Pelvera.Windows.Application.Logging

Namespace MappingWizard

Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form
    Implements MetadataMappingContracts.IMappingGrids, MetadataMappingContracts.IPermissionMapping, MetadataMappingContracts.IApprovalMappingView, MetadataMappingContracts.IColumnMappingHost

#Region "event handler"

    ''' <summary>
    ''' Duplicates the selected mapping under the name typed into the dialog, and the selected
    ''' node's parent index decides where the copy is stored. A child node must be selected, because
    ''' `Parent.Index` is read on the first line, outside the `Try`.
    ''' </summary>
    Private Sub DuplicateSelectedNode(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nameDialog As New ActivityDialogs.MappingNameDialog(TemplateTreeView.SelectedNode.Text, False, TemplateTreeView.SelectedNode.Parent.Index)
        If nameDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim destinationFile As String
            Dim destinationFolder As String
            Dim newNode As TreeNode
            Dim sourceFile As String
            Dim sourceFolder As String
            Dim fileInfo As FileInfo
            Dim rows As DataRow()
            Dim sourceInfo As FileInfo
            Try
                sourceFile = String.Empty
                sourceFolder = String.Empty
                destinationFile = String.Empty
                destinationFolder = String.Empty
                ' Index 0 copies a whole folder of files, while indices 1 to 3 copy a single
                ' mapping file. Index 4 copies rows inside `characterMappingSettings` instead of
                ' copying files.
                If TemplateTreeView.SelectedNode.Parent.Index = 0 Then
                    sourceFolder = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.MappingsFolderName() & TemplateTreeView.SelectedNode.Text.Trim()
                    destinationFolder = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.MappingsFolderName() & nameDialog.DestinationName
                    ' The settings are loaded by `TemplateName` before the folder check and loaded
                    ' again after the files are copied. The later reload is the object that gets
                    ' renamed and saved.
                    generalMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(TemplateName)
                    If Directory.Exists(sourceFolder) Then
                        ' An existing destination folder aborts the duplicate with a message and
                        ' no new node is added. The `Return` still passes through `Finally`, so
                        ' `StartStatusProcess` runs anyway.
                        If Not Directory.Exists(destinationFolder) Then
                            Directory.CreateDirectory(destinationFolder)
                        Else
                            MessageBox.Show(ResourceStrings.MappingAlreadyExistsMessage(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Return
                        End If
                        ' The settings file keeps its own relative path. Every other file is
                        ' copied to the single name formed from `TemplateName` plus the XML
                        ' extension, with overwrite on. So if the folder holds several such files,
                        ' the last one copied wins.
                        For Each filePath As String In Directory.GetFiles(sourceFolder)
                            fileInfo = New FileInfo(filePath)
                            If String.Equals(fileInfo.Name, ResourceStrings.MappingSettingsFileName(), StringComparison.InvariantCultureIgnoreCase) Then
                                File.Copy(fileInfo.FullName, destinationFolder & ResourceStrings.MappingSettingsFilePath(), True)
                            Else
                                File.Copy(fileInfo.FullName, destinationFolder & ResourceStrings.PathSeparator() & TemplateName & ResourceStrings.XmlFileExtension(), True)
                            End If
                            fileInfo = Nothing
                        Next
                        generalMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(TemplateName)
                        ' The default template gets its default columns before the rename, so the
                        ' saved copy carries them.
                        If String.Equals(TemplateName.Trim(), ResourceStrings.DefaultTemplateName(), StringComparison.InvariantCultureIgnoreCase) Then
                            EnsureDefaultColumns()
                        End If
                        CType(generalMappingSettings, Pelvera.DocKIT.MappingBase).SetTemplateName(nameDialog.DestinationName)
                        generalMappingSettings.Save()
                    Else
                        ' When the source folder is missing, nothing is copied and no destination
                        ' folder is created. The settings are still loaded, renamed to the new
                        ' name and saved.
                        generalMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(TemplateName)
                        If String.Equals(TemplateName.Trim(), ResourceStrings.DefaultTemplateName(), StringComparison.InvariantCultureIgnoreCase) Then
                            EnsureDefaultColumns()
                        End If
                        CType(generalMappingSettings, Pelvera.DocKIT.MappingBase).SetTemplateName(nameDialog.DestinationName)
                        generalMappingSettings.Save()
                    End If
                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 1 Then
                    ' Domain mappings are read from and written to the same folder, and only the
                    ' file name changes.
                    sourceFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.DomainMappingsFolder() & TemplateTreeView.SelectedNode.Text.Trim() & ResourceStrings.MappingFileExtension()
                    destinationFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.DomainMappingsFolder() & nameDialog.DestinationName & ResourceStrings.MappingFileExtension()
                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 2 Then
                    ' User mappings read from the source user folder and write into a different
                    ' destination user folder.
                    sourceFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.SourceUserMappingsFolder() & TemplateTreeView.SelectedNode.Text.Trim() & ResourceStrings.MappingFileExtension()
                    destinationFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.DestinationUserMappingsFolder() & nameDialog.DestinationName & ResourceStrings.MappingFileExtension()
                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 3 Then
                    sourceFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.PermissionMappingsFolder() & TemplateTreeView.SelectedNode.Text.Trim() & ResourceStrings.MappingFileExtension()
                    destinationFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.PermissionMappingsFolder() & nameDialog.DestinationName & ResourceStrings.MappingFileExtension()
                ElseIf TemplateTreeView.SelectedNode.Parent.Index = 4 Then
                    ' Looks for the character mapping whose name equals the selected node text,
                    ' using a case-sensitive comparison. If the new name already exists, the loop
                    ' ends without changes, but a tree node for it is still added below.
                    If characterMappingSettings IsNot Nothing AndAlso characterMappingSettings.GetMappingNames().Count > 0 Then
                        For Each mappingName As String In characterMappingSettings.GetMappingNames()
                            If String.Equals(TemplateTreeView.SelectedNode.Text.Trim(), mappingName) Then
                                If characterMappingSettings.GetMappingNames().Contains(nameDialog.DestinationName) Then
                                    Exit For
                                End If
                                characterMappingSettings.AddMapping(nameDialog.DestinationName)
                                ' Every source/destination character row of the original mapping
                                ' is re-added under the new name before a single `Save`.
                                rows = characterMappingSettings.GetMappingRows(TemplateTreeView.SelectedNode.Text.Trim())
                                For Each row As DataRow In rows
                                    characterMappingSettings.AddMapping(nameDialog.DestinationName, CStr(row(ResourceStrings.SourceCharacterColumn())), CStr(row(ResourceStrings.DestinationCharacterColumn())))
                                Next
                                characterMappingSettings.Save()
                                Exit For
                            End If
                        Next
                    End If
                    sourceFile = Global.Contracts.AppPaths.GetMappingsFolder() & TemplateTreeView.SelectedNode.Text.Trim() & ResourceStrings.MappingFileExtension()
                    destinationFile = Global.Contracts.AppPaths.GetMappingsFolder() & ResourceStrings.PermissionMappingsFolder() & nameDialog.DestinationName & ResourceStrings.MappingFileExtension()
                End If
                ' Only indices 1 to 3 take this path. Index 0 and 4 have already done their work
                ' above.
                If TemplateTreeView.SelectedNode.Parent.Index > 0 AndAlso TemplateTreeView.SelectedNode.Parent.Index < 4 Then
                    ' A missing source file is skipped without a message. A failed copy is
                    ' swallowed by the empty `Catch`, and the rename and save below still run.
                    If File.Exists(sourceFile) Then
                        Try
                            sourceInfo = New FileInfo(sourceFile)
                            File.Copy(sourceInfo.FullName, destinationFile, True)
                        Catch copyException As Exception
                        Finally
                            sourceInfo = Nothing
                        End Try
                    End If
                    CType(permissionMappingSettings, Pelvera.DocKIT.MappingBase).SetTemplateName(nameDialog.DestinationName)
                    ' The two `Save` flags differ per group: (`False`, `True`) for index 1,
                    ' (`True`, `False`) for index 2, and (`False`, `False`) for index 3.
                    If TemplateTreeView.SelectedNode.Parent.Index = 1 Then
                        permissionMappingSettings.Save(False, True)
                    ElseIf TemplateTreeView.SelectedNode.Parent.Index = 2 Then
                        permissionMappingSettings.Save(True, False)
                    Else
                        permissionMappingSettings.Save(False, False)
                    End If
                End If
                ' The new node reuses the original's image index for both the normal and the
                ' selected image. It is added under the same root as the original and then
                ' selected.
                newNode = New TreeNode(nameDialog.DestinationName, TemplateTreeView.SelectedNode.ImageIndex, TemplateTreeView.SelectedNode.ImageIndex)
                TemplateTreeView.Nodes(TemplateTreeView.SelectedNode.Parent.Index).Nodes.Add(newNode)
                TemplateTreeView.SelectedNode = newNode
            Catch ex As Exception
                ' Any failure in the steps above is logged with the duplicate-error source name
                ' instead of being shown to the user.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ErrorLogComponentName(), ResourceStrings.ErrorLogMessageFormat(), New Object() {ResourceStrings.DuplicateMappingErrorSource(), ex.Message})
            Finally
                StartStatusProcess()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Resets the default property list to its single file-name entry. It then rebuilds the default
    ''' mapping settings and loads permission settings with an empty name and both flags `False`.
    ''' </summary>
    Private Sub LoadMappingDefaults(ByVal sender As System.Object, ByVal e As System.EventArgs)
        defaultProperties.Clear()
        defaultProperties.AddRange(New String() {ResourceStrings.DefaultFileNameProperty()})
        defaultMappingSettings = mappingDefaultsProvider.CreateDefaults()
        permissionMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load("", False, False)
    End Sub

    ''' <summary>
    ''' Passes the six root nodes, in index order 0 to 5, to `processStatusUpdater`, with `False` as
    ''' the first argument. If the tree has fewer than six roots, the indexer throws, and the error
    ''' is logged instead of starting the process.
    ''' </summary>
    Private Sub StartStatusProcess(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim generalNode As TreeNode
        Dim domainNode As TreeNode
        Dim permissionNode As TreeNode
        Dim otherNode As TreeNode
        Dim characterNode As TreeNode
        Dim userNode As TreeNode
        Try
            generalNode = TemplateTreeView.Nodes(0)
            domainNode = TemplateTreeView.Nodes(1)
            userNode = TemplateTreeView.Nodes(2)
            permissionNode = TemplateTreeView.Nodes(3)
            characterNode = TemplateTreeView.Nodes(4)
            otherNode = TemplateTreeView.Nodes(5)
            processStatusUpdater.StartProcess(Me, ResourceStrings.OpenNewMappingProcess(), New Object() {False, generalNode, domainNode, userNode, permissionNode, characterNode, otherNode})
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ComponentName(), ResourceStrings.StartStatusProcessError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On form closing, each changed mapping kind whose flag is set is saved through
    ''' `OpenMappingEditor` with its group index and `True`, provided `saveOnClose` is set. Each
    ''' flag is then cleared.
    ''' </summary>
    Private Sub SavePendingChanges(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If generalMappingChanged And saveOnClose Then
            OpenMappingEditor(TemplateName, 0, True)
            generalMappingChanged = False
        End If
        If domainMappingChanged And saveOnClose Then
            OpenMappingEditor(TemplateName, 1, True)
            domainMappingChanged = False
        End If
        If userMappingChanged And saveOnClose Then
            OpenMappingEditor(TemplateName, 2, True)
            userMappingChanged = False
        End If
        If permissionMappingChanged And saveOnClose Then
            OpenMappingEditor(TemplateName, 3, True)
            permissionMappingChanged = False
        End If
        ' The character flag is not tracked by this form. It is read from the control at close
        ' time and reset on the control itself.
        characterMappingChanged = CharacterMappingControl1.IsModified()
        If characterMappingChanged And saveOnClose Then
            OpenMappingEditor(TemplateName, 4, True)
            CharacterMappingControl1.SetModified(False)
        End If
    End Sub

    ''' <summary>
    ''' Translates the clicked list item's group name into a root index, then selects the first tree
    ''' node under that root whose text equals the item text.
    ''' </summary>
    Private Sub SelectTreeNodeForListItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim groupIndex As Integer
        Dim selectedItem As ListViewItem
        If TemplateListView.SelectedItems.Count > 0 Then
            selectedItem = TemplateListView.SelectedItems(0)
            ' A group name matching no case leaves `groupIndex` at 0, so the search then runs over
            ' the first root's children.
            Select Case selectedItem.Group.Name
                Case ResourceStrings.GeneralMappingsGroupName()
                    groupIndex = 0
                Case ResourceStrings.DomainMappingsGroupName()
                    groupIndex = 1
                Case ResourceStrings.UserMappingsGroupName()
                    groupIndex = 2
                Case ResourceStrings.PermissionMappingsGroupName()
                    groupIndex = 3
                Case ResourceStrings.CharacterMappingsGroupName()
                    groupIndex = 4
                Case ResourceStrings.OtherMappingsGroupName()
                    groupIndex = 5
            End Select
            For Each node As TreeNode In TemplateTreeView.Nodes(groupIndex).Nodes
                If node.Text = selectedItem.Text Then
                    TemplateTreeView.SelectedNode = node
                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the same group-name-to-index lookup as the mouse handler, but only when Return is
    ''' pressed with an item selected.
    ''' </summary>
    Private Sub SelectTreeNodeOnReturnKey(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim groupIndex As Integer
        Dim selectedItem As ListViewItem
        If e.KeyCode = Keys.Return AndAlso TemplateListView.SelectedItems.Count > 0 Then
            selectedItem = TemplateListView.SelectedItems(0)
            Select Case selectedItem.Group.Name
                Case ResourceStrings.GeneralMappingsGroupName()
                    groupIndex = 0
                Case ResourceStrings.DomainMappingsGroupName()
                    groupIndex = 1
                Case ResourceStrings.UserMappingsGroupName()
                    groupIndex = 2
                Case ResourceStrings.PermissionMappingsGroupName()
                    groupIndex = 3
                Case ResourceStrings.CharacterMappingsGroupName()
                    groupIndex = 4
                Case ResourceStrings.OtherMappingsGroupName()
                    groupIndex = 5
            End Select
            For Each node As TreeNode In TemplateTreeView.Nodes(groupIndex).Nodes
                If node.Text = selectedItem.Text Then
                    TemplateTreeView.SelectedNode = node
                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Intercepts clicks on links in the generated page, whose paths come from `AppendEntryHtml`.
    ''' After decoding and trimming, a path that is exactly one digit opens the new-mapping dialog
    ''' for that group. A longer path ending in a digit is treated as node text followed by a group
    ''' index.
    ''' </summary>
    Private Sub HandleBrowserNavigation(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim path As String
        Dim groupIndex As Integer
        Dim matchingNodes As IEnumerable(Of TreeNode)
        Try
            Dim nodeText As String
            path = HttpUtility.UrlDecode(e.Url.AbsolutePath)
            path = path.Trim()
            ' The length check separates the two link forms. For example, "3" creates a new
            ' mapping in group 3, while "12" fails here and is then read as node text "1" in group
            ' 2.
            If Integer.TryParse(path, groupIndex) AndAlso Object.Equals(path.Length, 1) Then
                AddTreeNodeForGroup(groupIndex)
                e.Cancel = True
                Return
            End If
            ' An empty path makes `Last()` throw, and a digit above the last root index makes the
            ' `Nodes` indexer throw. Both cases end in the log entry below.
            If Integer.TryParse(path.Last().ToString(), groupIndex) Then
                nodeText = path.Remove(path.Length - 1)
                matchingNodes = From node As TreeNode In TemplateTreeView.Nodes(groupIndex).Nodes Where node.Text = nodeText Select node
                ' Navigation is cancelled only when a matching node is found. Any other link is
                ' left for the browser to follow.
                If matchingNodes.Count() > 0 Then
                    TemplateTreeView.SelectedNode = matchingNodes.First()
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ComponentName(), ResourceStrings.BrowserNavigationError(), ex.Message)
        End Try
    End Sub

#Region "New Mapping"
    ''' <summary>
    ''' Shows the group dialog starting at the clicked group, but the dialog's returned `GroupId`
    ''' decides where the new mapping goes. `chkTreeviewEvent` stays `True` while the tree is
    ''' changed here and is cleared at the end.
    ''' </summary>
    Private Sub AddTreeNodeForGroup(ByVal groupIndex As Integer)

        chkTreeviewEvent = True
        Dim frmNewMapping As New ActivityDialogs.GroupSelectionDialog(groupIndex)

        If frmNewMapping.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim groupNode As TreeNode
            Select Case frmNewMapping.GroupId
                Case 0
                    ' The constructor's image arguments are overwritten straight away, so every
                    ' new node shows image 15 whether selected or not.
                    groupNode = New TreeNode(frmNewMapping.DestinationName, 0, 15)
                    groupNode.ImageIndex = 15
                    groupNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(0).Nodes.Add(groupNode)
                    TemplateTreeView.Nodes(0).ExpandAll()
                    ' Starts from empty general settings, then adds the file-name item before the
                    ' editor opens.
                    generalMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(String.Empty)
                    AddFileNameItem()

                    OpenMappingEditor(frmNewMapping.DestinationName, 0, False)
                    TemplateTreeView.SelectedNode = groupNode
                Case 1
                    groupNode = New TreeNode(frmNewMapping.DestinationName, 1, 15)
                    groupNode.ImageIndex = 15
                    groupNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(1).Nodes.Add(groupNode)
                    TemplateTreeView.Nodes(1).ExpandAll()
                    ' Clears the domain inputs and the domain list so the editor opens empty for
                    ' the new name.
                    txtDestinationDomain.Text = ""
                    txtSourceDomain.Text = ""
                    _oThreadLst.Clear()
                    OpenMappingEditor(frmNewMapping.DestinationName, 1, False)
                    TemplateTreeView.SelectedNode = groupNode

                Case 2
                    groupNode = New TreeNode(frmNewMapping.DestinationName, 2, 15)
                    groupNode.ImageIndex = 15
                    groupNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(2).Nodes.Add(groupNode)
                    TemplateTreeView.Nodes(2).ExpandAll()
                    ' Clears the user inputs and the user property dictionary before opening the
                    ' editor.
                    txtDestinationUser.Text = ""
                    txtsourceUser.Text = ""
                    AdUsersToPropertyDictionary.Clear()
                    OpenMappingEditor(frmNewMapping.DestinationName, 2, False)
                    TemplateTreeView.SelectedNode = groupNode

                Case 3

                    groupNode = New TreeNode(frmNewMapping.DestinationName, 3, 15)
                    groupNode.ImageIndex = 15
                    groupNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(3).Nodes.Add(groupNode)
                    TemplateTreeView.Nodes(3).ExpandAll()
                    ' Clears the permission inputs and the permission list before opening the
                    ' editor.
                    txtDestinationPermission.Text = ""
                    txtSourcePermission.Text = ""
                    permissions.Clear()
                    OpenMappingEditor(frmNewMapping.DestinationName, 3, False)
                    TemplateTreeView.SelectedNode = groupNode
                Case 4
                    groupNode = New TreeNode(frmNewMapping.DestinationName, 4, 15)
                    groupNode.ImageIndex = 15
                    groupNode.SelectedImageIndex = 15
                    TemplateTreeView.Nodes(4).Nodes.Add(groupNode)
                    TemplateTreeView.Nodes(4).ExpandAll()
                    ' Reloads the character mapping control before the editor is opened for group
                    ' 4.
                    CharacterMappingControl1.LoadCharacterMapping()
                    OpenMappingEditor(frmNewMapping.DestinationName, 4, False)
                    TemplateTreeView.SelectedNode = groupNode
            End Select
            ' Runs after any accepted dialog, including a `GroupId` that matches no case and so
            ' adds no node. The first argument is `True` here, compared with `False` in
            ' `StartStatusProcess`.
            processStatusUpdater.StartProcess(Me, ResourceStrings.OpenNewMappingProcess(), New Object() {True, Nothing, Nothing, Nothing, Nothing})
        Else
            ' On cancel, the current page is reloaded unless the browser is showing the blank
            ' page.
            If Not MappingBrowser.Url.Equals(ResourceStrings.BlankPageUrl()) Then
                MappingBrowser.Refresh()
            End If
        End If

        chkTreeviewEvent = False
    End Sub

#End Region

#Region "Set contentpane view"
    ''' <summary>
    ''' Opens the settings dialog modally with this form as its owner. A failure is logged instead
    ''' of being shown to the user.
    ''' </summary>
    Private Sub OpenSettingsDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim contentViewsettings As SettingsDialog = New SettingsDialog(Me)
            contentViewsettings.ShowDialog(Me)
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingFormComponentName(), ResourceStrings.OpenSettingsDialogError(), ex.Message)
        End Try
    End Sub

#End Region

    Private Sub EditMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditSelectedMapping()
    End Sub

    ''' <summary>
    ''' Re-adds the default file-name item. The `Finally` marks the general mapping as changed even
    ''' if that step failed, so `SavePendingChanges` saves it at close.
    ''' </summary>
    Private Sub ReloadMappingData(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            AddDefaultFileNameItem()
        Catch fileAttachmentException As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingFormComponentName(), ResourceStrings.ReloadMappingDataError(), fileAttachmentException.Message)
        Finally
            generalMappingChanged = True
        End Try

    End Sub

    Private Sub RunPrimaryAction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveSelectedItem()
    End Sub

    ''' <summary>
    ''' With nothing selected, the button keeps its current state. The Delete button is disabled
    ''' only for an item whose text is a default property and that sits in the first group.
    ''' </summary>
    Private Sub UpdateDeleteButtonState(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ItemsToMapListView.SelectedItems.Count > 0 Then
            Try
                Dim selectedItem As ListViewItem = ItemsToMapListView.SelectedItems(0)
                ' For example, the default file-name property in group 0 gives `False` `Or`
                ' `False`, so Delete is disabled. The same text in any other group enables it.
                DeleteButton.Enabled = Not defaultProperties.Contains(ItemsToMapListView.SelectedItems(0).Text) Or (selectedItem.Group IsNot Nothing AndAlso Not selectedItem.Group.Equals(ItemsToMapListView.Groups(0)))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingFormComponentName(), ResourceStrings.SelectionChangedError(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Restores the default property list to just the file-name property, matching
    ''' `LoadMappingDefaults`.
    ''' </summary>
    Private Sub ResetSelectedProperties(ByVal sender As System.Object, ByVal e As System.EventArgs)
        defaultProperties.Clear()
        defaultProperties.AddRange(New String() {ResourceStrings.DefaultFileNameProperty()})
    End Sub

    ''' <summary>
    ''' Adds each property picked in the dialog to the first group, keyed by its name so
    ''' `ContainsKey` can find it later. Each row gets a type subitem, the property name again and
    ''' an empty subitem.
    ''' </summary>
    Private Sub AddPropertiesFromDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim userattachsetting As New PropertyPickerDialog
        Dim properyVal As String
        Dim listViewItem As ListViewItem
        Dim ex As Exception


        Try
            If userattachsetting.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each properyVal In userattachsetting.SelectedProperties
                    ' An existing key is replaced only when the dialog allows overwriting;
                    ' otherwise that property is skipped.
                    If ItemsToMapListView.Items.ContainsKey(properyVal) Then
                        If userattachsetting.AllowOverwrite = True Then

                            ItemsToMapListView.Items(properyVal).Remove()
                            listViewItem = ItemsToMapListView.Items.Add(properyVal, properyVal, -1)
                            listViewItem.SubItems.Add(ResourceStrings.UserPropertyType())
                            listViewItem.SubItems.Add(properyVal)
                            listViewItem.SubItems.Add(String.Empty)
                            ItemsToMapListView.Groups.Item(0).Items.Add(listViewItem)
                        End If
                    Else

                        listViewItem = ItemsToMapListView.Items.Add(properyVal, properyVal, -1)
                        listViewItem.SubItems.Add(ResourceStrings.UserPropertyType())
                        listViewItem.SubItems.Add(properyVal)
                        listViewItem.SubItems.Add(String.Empty)
                        ItemsToMapListView.Groups.Item(0).Items.Add(listViewItem)

                    End If

                Next
                ' The general mapping is marked as changed whenever the dialog returns OK, even if
                ' every property was skipped.
                generalMappingChanged = True
            End If
        Catch ex1 As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingFormComponentName(), ResourceStrings.AddPropertiesError(), ex1.Message)
        End Try
    End Sub

#Region "DestinationTreeView Events"

    Private Sub HandleEnterKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Character 13 is the carriage return sent by the Enter key.
        If e.KeyChar = Convert.ToChar(13) Then

            EditSelectedMapping()
        End If
    End Sub

    Private Sub ActivateCurrentItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        EditSelectedMapping()
    End Sub

#Region "HtmlContent Generation Methods"

    ''' <summary>
    ''' Starts a fresh report buffer and returns whether that succeeded. The other Append helpers
    ''' assume this has been called, since `RenderReportToBrowser` leaves `LogDetailHtml` as
    ''' `Nothing`.
    ''' </summary>
    Private Function TryCreateReportBuilder() As Boolean
        Dim operationStatus As Boolean = False
        Try
            LogDetailHtml = New StringBuilder()
            operationStatus = True
        Catch htmlConetentException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ComponentName(), ResourceStrings.CreateHtmlContentError(), htmlConetentException.Message)
        End Try
        Return operationStatus
    End Function

    ''' <summary>
    ''' Writes the page head, opens the body, form and header, then adds the destination text, a
    ''' rule and the template heading. It ends by opening the table into which entries are appended.
    ''' </summary>
    Private Sub AppendHeaderLines()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForHeadTags())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForBodyStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForFormStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForDivStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForHeaderStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTHeadStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTHeadEndTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForHeaderEndTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTBodyStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForDestinationLibraryText())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForHrTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTemplateTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTableEndTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTableStartTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTBodyEndTag())
    End Sub

    Private Sub AppendFooterLine()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForSectionEndTag())
    End Sub
    ''' <summary>
    ''' Closes the form and body tags that `AppendHeaderLines` opened.
    ''' </summary>
    Private Sub AppendSummaryLines()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForFormEndTag())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForBodyEndTag())
    End Sub
    ''' <summary>
    ''' Wraps the given value between the link start and end fragments, inside a link section,
    ''' without encoding it.
    ''' </summary>
    Private Sub AppendLinkSection(ByVal value As String)
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForLinkSectionStart())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForLinkStart() & value & ResourceStrings.HtmlContentForLinkEnd())
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForLinkSectionEnd())
    End Sub

    Private Sub AppendNoteLine()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForNote())
    End Sub

    Private Sub AppendWarningLine()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForWarning())
    End Sub

    ''' <summary>
    ''' Appends the opening and closing task-settings fragments. A failure is logged instead of
    ''' stopping the report.
    ''' </summary>
    Private Sub AppendTaskSettingsSection()
        Try
            LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTaskSettingsStart())
            LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTaskSettingsEnd())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ComponentName(), ResourceStrings.TaskSettingsHtmlError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the closing body tag and shows the finished text in the browser. The builder is then
    ''' emptied and set to `Nothing`, so the next report needs `TryCreateReportBuilder` again.
    ''' </summary>
    Private Sub RenderReportToBrowser()
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForBodyEndTag())
        MappingBrowser.DocumentText = LogDetailHtml.ToString()
        LogDetailHtml.Remove(0, LogDetailHtml.Length)
        LogDetailHtml = Nothing
    End Sub
    ''' <summary>
    ''' Emits one entry in one of three forms. The default form is a template link. If
    ''' `isTemplatedisplay` is `False`, it is either a pending entry showing the plain name or a
    ''' group link carrying only the numeric group id.
    ''' </summary>
    Private Sub AppendEntryHtml(ByVal fileName As String, ByVal groupId As GroupId, Optional ByVal isPending As Boolean = False, Optional ByVal isTemplatedisplay As Boolean = True)
        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForEntryStart())
        If isTemplatedisplay Then
            ' The link target is the URL-encoded name followed by the group number, the form that
            ' `HandleBrowserNavigation` splits by its last digit. For example, "Q3 Plan" in group
            ' 2 becomes "Q3+Plan2", and decoding gives text "Q3 Plan" under root 2.
            Dim ConvertedfileName As Object = HttpUtility.UrlEncode(fileName)
            Dim groupIntId As Integer = groupId
            Dim groupName As String = ConvertedfileName & groupIntId.ToString()

            LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForTemplateLinkStart() & groupName & ResourceStrings.HtmlContentForTitle() & fileName & ResourceStrings.HtmlContentForCloseDiv())
        Else
            If isPending Then
                LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForPendingStart() & fileName & ResourceStrings.HtmlContentForDivEndTag())
            Else
                ' This link carries just the group number, so a group id below 10 yields the
                ' single-digit path that opens the new-mapping dialog.
                LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForGroupLinkStart() & CStr(CInt(groupId)) & ResourceStrings.HtmlContentForGroupLinkEnd())
            End If
        End If

        LogDetailHtml.AppendLine(ResourceStrings.HtmlContentForEntryEnd())
        ' The blank line only separates entries in the generated source.
        LogDetailHtml.AppendLine("")
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
