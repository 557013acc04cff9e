' Manages the mapping template tree: it saves the grid contents for a selected template into its
' named settings instance, fills the tree and a text summary from the mapping folders and
' character dictionaries, and handles drawing, activation, editing and deletion of nodes. The
' tree's top-level groups are addressed by index: 0 column, 1 domain, 2 user, 3 permission and 4
' character mapping, and a child node's parent index picks the branch taken in OpenMappingEditor
' and DeleteSelectedNode. These methods share form state: mapSets, permissionsSettings,
' charSettings, CopyOnCreate, isSelected and the chkFileslenght progress counter.
' PopulateTemplateTree rebuilds charSettings, so the character-mapping save and delete branches
' work on the mapper built by its most recent run. Node additions during population go through
' TemplateTreeView.Invoke, so they run on the tree's thread.
Imports TaskWizard

Namespace MappingWizard
Partial Public Class MappingWizardForm
    Inherits System.Windows.Forms.Form
    Implements MetadataMappingContracts.IMappingGrids, MetadataMappingContracts.IPermissionMapping, MetadataMappingContracts.IApprovalMappingView, MetadataMappingContracts.IColumnMappingHost

#Region " OpenMappingEditor "

    ''' <summary>
    ''' Saves the editor's current grid into the settings instance named strTitle for group
    ''' nodeIndex, then persists it with that instance's AddPolicytoInstance. With DisplayMessage
    ''' False the Yes/No confirmation is skipped. Any exception is logged, not rethrown, so the
    ''' caller cannot tell whether the save happened.
    ''' </summary>
    Private Sub OpenMappingEditor(ByVal strTitle As String, ByVal nodeIndex As Integer, Optional ByVal DisplayMessage As Boolean = True)
        Dim nodeAdded As TreeNode
        Try
            ' The comparison here is case-sensitive. For groups 1 to 4, a title exactly equal to
            ' NewTemplateName does nothing. For group 0 the naming dialog below handles that title
            ' instead.
            If nodeIndex = 0 OrElse Not String.Equals(strTitle, ResourceStrings.NewTemplateName) Then
                Dim objResult As DialogResult
                ' When no message is shown, the result is forced to Yes so the save goes ahead.
                If DisplayMessage Then objResult = MessageBox.Show(ResourceStrings.AddTemplatePart1 & strTitle & ResourceStrings.AddTemplatePart2, ResourceStrings.AddTemplate, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) Else objResult = DialogResult.Yes
                If objResult = DialogResult.Yes Then
                    Select Case nodeIndex
                        Case 0  'Column Mapping
                            ' The destination dialog is used only to ask for a new template name.
                            ' Its DestinationName becomes both the tree node text and the settings
                            ' instance name.
                            Dim objTemplateFileName As ActivityDialogs.DestinationDialog = New ActivityDialogs.DestinationDialog
                            ' This dialog branch runs for a title that matches NewTemplateName
                            ' ignoring case.
                            If String.Equals(strTitle, ResourceStrings.NewTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
                                objTemplateFileName.Text = ResourceStrings.AddTemplateName
                                If objTemplateFileName.ShowDialog(Me) = DialogResult.OK Then
                                    ' nodeAdded stays Nothing on every other path. The check
                                    ' before ExpandAll relies on that, so only a newly named
                                    ' template is selected afterwards.
                                    nodeAdded = New TreeNode(objTemplateFileName.DestinationName, 0, 0)
                                    Me.TemplateTreeView.Nodes(0).Nodes.Add(nodeAdded)
                                    mapSets = Pelvera.DocKIT.Controls.MappingSettings.GetInstance(objTemplateFileName.DestinationName)
                                Else
                                    ' Cancelling the name dialog leaves mapSets and the tree
                                    ' unchanged.
                                    Exit Sub
                                End If
                            Else
                                mapSets = Pelvera.DocKIT.Controls.MappingSettings.GetInstance(strTitle)
                            End If
                            _mappingColumns = mapSets.ColumnMapping.Columns
                            _mappingColumns.Clear()
                            ' Only group 0 of the list view is read, and the NewRowSign
                            ' placeholder row is skipped. Each remaining row must have at least
                            ' four subitems (destination name, internal name, condition).
                            ' Otherwise SubItems throws and the outer handler logs it.
                            For Each objListItem As ListViewItem In ItemsToMapListView.Groups(0).Items
                                If objListItem.Text <> ResourceStrings.NewRowSign Then
                                    Dim SourceColumnName As String = objListItem.Text
                                    Dim DestinationColumnName As String = objListItem.SubItems(1).Text
                                    Dim DestinationInternalName As String = objListItem.SubItems(2).Text
                                    Dim condition As String = objListItem.SubItems(3).Text
                                    _mappingColumns.Add(New Pelvera.DocKIT.Controls.MappingColumns(SourceColumnName, DestinationColumnName, DestinationInternalName, condition))
                                End If
                            Next
                            ' These Apply steps run after the column list is rebuilt and before
                            ' AddPolicytoInstance, which is the last call made on mapSets in this
                            ' branch.
                            ApplyFileNameSettings()
                            ApplyFolderName()
                            ApplyFileContentType()
                            ApplyFolderContentType()
                            ApplyContentApprovalStatus()
                            ApplyFolderContentApproval()
                            ApplyFileCreatedDateSettings()
                            ApplyFolderCreatedDate()
                            ApplyFileModifiedDate()
                            ApplyFolderModifiedDate()
                            ApplyFileCreatedBy()
                            ApplyFolderCreatedBy()
                            ApplyFileModifiedBy()
                            ApplyFolderModifiedBy()
                            ApplyCheckInComments()
                            mapSets.AddPolicytoInstance()
                            If nodeAdded Is Nothing = False Then
                                nodeAdded.ExpandAll()
                                Me.TemplateTreeView.SelectedNode = nodeAdded
                            End If
                        Case 1  'Domain Mapping
                            ' An empty grid blocks the save, except while CopyOnCreate is True.
                            ' OnTreeNodeActivated sets it for the duration of AddTreeNodeForGroup,
                            ' so creating a template can store an empty mapping.
                            If Me.DomainGridView.Rows.Count = 0 AndAlso Not CopyOnCreate Then
                                MessageBox.Show(ResourceStrings.NoColumns1 & strTitle & ResourceStrings.NoColumns2, ResourceStrings.DomainsMapping, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' The child of group 1 whose text matches strTitle is reselected.
                                ' If none matches, the selection is cleared.
                                TemplateTreeView.SelectedNode = FindGroupChildByText(1, strTitle) : Exit Sub
                            Else
                                ' The flag pair passed to GetInstance selects the list: (False,
                                ' True) for domains here, (True, False) for users and (False,
                                ' False) for permissions. The same pair is repeated in
                                ' AddPolicytoInstance and in RemoveFromInstanceNames when
                                ' deleting.
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, False, True)
                                permissionsSettings.PermissionsMapping.DomainsList.Clear()
                                ' The list is cleared and refilled from DomainsTable, so removed
                                ' rows don't survive. Column 1 of each row is passed first and
                                ' column 0 second.
                                For Each dr As DataRow In Me.DomainsTable.Rows
                                    permissionsSettings.PermissionsMapping.DomainsList.Add(New Pelvera.DocKIT.Controls.MappingDomains(dr.Item(1).ToString, dr.Item(0).ToString))
                                Next
                                permissionsSettings.AddPolicytoInstance(False, True)
                            End If
                        Case 2  'User Mapping
                            If Me.UserGridView.Rows.Count = 0 AndAlso Not CopyOnCreate Then
                                MessageBox.Show(ResourceStrings.NoUserColumns1 & strTitle & ResourceStrings.NoColumns2, ResourceStrings.UsersMapping, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                TemplateTreeView.SelectedNode = FindGroupChildByText(2, strTitle) : Exit Sub
                            Else
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, True, False)
                                permissionsSettings.PermissionsMapping.UsersList.Clear()
                                For Each dr As DataRow In Me.UsersTable.Rows
                                    permissionsSettings.PermissionsMapping.UsersList.Add(New Pelvera.DocKIT.Controls.MappingUsers(dr.Item(1).ToString, dr.Item(0).ToString))
                                Next
                                permissionsSettings.AddPolicytoInstance(True, False)
                            End If
                        Case 3  'Permissions Mapping
                            If permissionsGridview.Rows.Count = 0 AndAlso Not CopyOnCreate Then
                                MessageBox.Show(ResourceStrings.NoPermissionColumns1 & strTitle & ResourceStrings.NoColumns2, ResourceStrings.PermissionsMapping, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                TemplateTreeView.SelectedNode = FindGroupChildByText(3, strTitle) : Exit Sub
                            Else

                                'Code for permission mapping 
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, False, False)
                                permissionsSettings.PermissionsMapping.PermissionsList.Clear()
                                For Each dr As DataRow In Me.PermissionsTable.Rows
                                    permissionsSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.DocKIT.Controls.MappingPermissions(dr.Item(1).ToString, dr.Item(0).ToString))
                                Next
                                ' Only the permission group stores the map-dependents checkbox
                                ' state, and it is set before the instance is persisted.
                                permissionsSettings.SetMapDependents(chkMapDependents.Checked)
                                permissionsSettings.AddPolicytoInstance(False, False)
                            End If
                        Case 4
                            If CharacterMappingControl1.GetMappingGrid().Rows.Count = 0 AndAlso Not CopyOnCreate Then
                                MessageBox.Show(ResourceStrings.CharacterNoColumns1 & strTitle & ResourceStrings.NoColumns2, ResourceStrings.CharMaps, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                TemplateTreeView.SelectedNode = FindGroupChildByText(4, strTitle) : Exit Sub
                            Else

                                Try
                                    ' A dictionary is registered under the title only if it
                                    ' doesn't exist yet. If that fails, the user is told and the
                                    ' method returns before anything is cleared.
                                    If charSettings.GetDictionaryNames().Contains(strTitle) = False Then
                                        charSettings.Add(strTitle)
                                    End If
                                Catch x As Exception
                                    MessageBox.Show(ResourceStrings.AddCharMapPreInit1 & strTitle & ResourceStrings.AddCharMapPreInit2 & x.Message, [Text], MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                ErrorProvider1.Clear()
                                ' The dictionary is emptied and refilled from the grid rows, so
                                ' the saved dictionary mirrors the grid exactly.
                                charSettings.ClearDictionary(strTitle)

                                Dim cmID As Integer = 1
                                For Each dr As DataRow In CharacterMappingControl1.GetMappingRows()
                                    ' CStr on a DBNull source or destination cell throws, and the
                                    ' outer handler logs it.
                                    charSettings.Add(strTitle, CStr(dr(ResourceStrings.cmSourceValue)), CStr(dr(ResourceStrings.cmDestinationValue)))
                                    cmID += 1
                                Next
                                charSettings.AddPolicytoInstance()

                                ' The control is refreshed only after the dictionary has been
                                ' persisted.
                                CharacterMappingControl1.RefreshMappings()

                            End If
                    End Select
                End If
            End If
        Catch Ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExceptionTextAddTemplate, ResourceStrings.ExceptionSubjectAddNodeToTree, Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first child of the top-level group whose text equals strTitle after both are
    ''' trimmed. The match is case-sensitive, so " Sales " matches "Sales" but "sales" doesn't.
    ''' Returns Nothing when none matches. A groupIndex outside the top-level nodes throws.
    ''' </summary>
    Private Function FindGroupChildByText(ByVal groupIndex As Integer, ByVal strTitle As String) As TreeNode
        For Each node As TreeNode In Me.TemplateTreeView.Nodes(groupIndex).Nodes
            If node.Text.Trim() = strTitle.Trim() Then Return node
        Next
        Return Nothing
    End Function

#End Region

#Region " OnTreeKeyDown "

    Private Sub OnTreeKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Delete is ignored while the form's TemplateName equals NewTemplateName, compared without
        ' regard to case.
        If e.KeyCode = Keys.Delete AndAlso Not String.Equals(Me.TemplateName, ResourceStrings.NewTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
            DeleteSelectedNode()
        End If
    End Sub

#End Region

#Region " StartStatusProcess "

    Private Sub StartStatusProcess()
        ' The six-element argument array has the same shape as PopulateTemplateTree's parameters.
        ' With True for blnNewNode, that method never touches the five parent nodes, so Nothing is
        ' acceptable for them.
        processStatusUpdater.StartProcess(Me, ResourceStrings.LoadingTemplates, New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing})
    End Sub

#End Region

#Region " PopulateTemplateTree "

    ''' <summary>
    ''' Reads the mapping folders and character dictionaries, appends a section per group to the
    ''' summary text and, when blnNewNode is False, adds a tree node per entry. Each parent
    ''' parameter receives one group: parentNodeCM column mappings, parentNodePM domains,
    ''' parentNodePrMM users, parentNodeMM permissions and parentNodeCharMM character dictionaries.
    ''' With blnNewNode True only summary entries are written.
    ''' </summary>
    Private Sub PopulateTemplateTree(ByVal blnNewNode As Boolean, ByVal parentNodeCM As TreeNode, ByVal parentNodePM As TreeNode, ByVal parentNodePrMM As TreeNode, ByVal parentNodeMM As TreeNode, ByVal parentNodeCharMM As TreeNode)
        Dim subdirectoryEntriesCM As String()
        Dim subdirectoryEntriesPM As String()
        Dim subdirectoryEntriesPrMM As String()
        Dim subdirectoryEntriesMM As String()
        ' A fresh CharacterMapper replaces charSettings on every call. The save and delete
        ' branches for group 4 then use this instance.
        charSettings = New Contracts.CharacterMapper

        strMessage.AppendLine(ResourceStrings.RetrieveTemplate)

        ' The user, permission and people mapping folders are read only when ConfigPath exists;
        ' the column mapping folder is checked on its own. AddRange appends to the form's lists,
        ' and this method doesn't clear them.
        If System.IO.Directory.Exists(Contracts.AppPaths.GetDataPath() & ResourceStrings.ConfigPath) Then
            If System.IO.Directory.Exists(Contracts.AppPaths.GetDataPath() & ResourceStrings.UserMappingConfigPath) Then
                ' Files under UserMappingConfigPath feed the user group,
                ' PermissionMappingConfigPath the domain group, and
                ' PermissionPeopleMappingConfigPath the permission group.
                subdirectoryEntriesCM = System.IO.Directory.GetFiles(Contracts.AppPaths.GetDataPath() & ResourceStrings.UserMappingConfigPath)
                UsermappingDirectoryList.AddRange(subdirectoryEntriesCM)
            End If

            If System.IO.Directory.Exists(Contracts.AppPaths.GetDataPath() & ResourceStrings.PermissionMappingConfigPath) Then
                subdirectoryEntriesPM = System.IO.Directory.GetFiles(Contracts.AppPaths.GetDataPath() & ResourceStrings.PermissionMappingConfigPath)
                PermissionsmappingDirectoryList.AddRange(subdirectoryEntriesPM)
            End If

            If System.IO.Directory.Exists(Contracts.AppPaths.GetDataPath() & ResourceStrings.PermissionPeopleMappingConfigPath) Then
                subdirectoryEntriesPrMM = System.IO.Directory.GetFiles(Contracts.AppPaths.GetDataPath() & ResourceStrings.PermissionPeopleMappingConfigPath)
                PrmappingDirectoryList.AddRange(subdirectoryEntriesPrMM)
            End If
        End If

        If System.IO.Directory.Exists(Contracts.AppPaths.GetDataPath() & ResourceStrings.ColumnMappingConfigPath) Then
            ' Column mappings are folders rather than files, so GetDirectories is used and each
            ' folder name becomes a template name.
            subdirectoryEntriesMM = System.IO.Directory.GetDirectories(Contracts.AppPaths.GetDataPath() & ResourceStrings.ColumnMappingConfigPath)
            FieldMappingFilenameList.AddRange(subdirectoryEntriesMM)
        End If

        ' Only this line assigns chkFileslenght; the others add to it. If the user mapping folder
        ' wasn't read, the previous value is carried over. Each loop below adds 1 per item again.
        ' For example, 3 user files, 2 domain files and 1 dictionary give 6 here and 12 after the
        ' loops.
        If subdirectoryEntriesCM IsNot Nothing Then chkFileslenght = subdirectoryEntriesCM.Length
        If subdirectoryEntriesPM IsNot Nothing Then chkFileslenght += subdirectoryEntriesPM.Length
        If subdirectoryEntriesPrMM IsNot Nothing Then chkFileslenght += subdirectoryEntriesPrMM.Length
        If subdirectoryEntriesMM IsNot Nothing Then chkFileslenght += subdirectoryEntriesMM.Length
        If charSettings IsNot Nothing Then chkFileslenght += charSettings.GetDictionaryNames().Count

        ' Each group's summary section is built in the same order: footer, link heading, note,
        ' group header entry, item entries, then warning and summary lines. The groups follow the
        ' tree order 0 to 4.
        AppendFooterLine()
        AppendLinkSection(ResourceStrings.ColumnsMapping)
        AppendNoteLine()

        Try

            '************ Column mapping *****************************************************************************

            AppendEntryHtml(ResourceStrings.ColumnMapping, GroupId.ColumnMapping, True, False)
            ' The column section always lists NewTemplateName first. The loop below skips a folder
            ' with that name, compared without regard to case, so it isn't listed twice and gets
            ' no node or progress update.
            AppendEntryHtml(ResourceStrings.NewTemplateName, GroupId.ColumnMapping, False, True)

            If subdirectoryEntriesMM IsNot Nothing Then
                If subdirectoryEntriesMM.Count > 0 Then
                    For Each strmapColumnName As String In subdirectoryEntriesMM
                        Dim strT As New System.IO.FileInfo(strmapColumnName)
                        Dim strName As String = (strT.Name)
                        Dim nodeItem As TreeNode = New TreeNode(strName, 0, 15)
                        nodeItem.ImageIndex = 15
                        nodeItem.SelectedImageIndex = 15
                        ' The tag holds the name with ConstantMappingFileName removed, while the
                        ' node text keeps the full name.
                        nodeItem.Tag = strName.Replace(ResourceStrings.ConstantMappingFileName, "")
                        chkFileslenght += 1
                        If Not String.Equals(strT.Name, ResourceStrings.NewTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
                            If blnNewNode Then
                                AppendEntryHtml(strName, GroupId.ColumnMapping, False, True)
                            Else
                                AppendEntryHtml(strName, GroupId.ColumnMapping, False, True)
                                ' Invoke runs the parent's Nodes.Add on the tree's thread and
                                ' waits for it to finish, so nodes appear in folder order.
                                Me.TemplateTreeView.Invoke(New AddNodeDelegate(AddressOf parentNodeCM.Nodes.Add), New Object() {nodeItem})
                            End If
                            ' The counter is incremented before this division, so the divisor is
                            ' at least 1 here. For example, _progressValue 3 with chkFileslenght
                            ' 12 reports 25.
                            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingColumnMappings, CInt((_progressValue / chkFileslenght) * 100))
                        End If
                    Next
                End If
            End If

            AppendWarningLine()
            AppendSummaryLines()
            AppendFooterLine()
            AppendLinkSection(ResourceStrings.DomainsMapping)
            AppendNoteLine()

            '********************************* Domain Mapping and Users Mapping ************************************
            AppendEntryHtml(ResourceStrings.DomainMapping, GroupId.DomainMapping, True, False)
            If subdirectoryEntriesPM IsNot Nothing Then
                If subdirectoryEntriesPM.Count > 0 Then
                    For Each strmapDP As String In subdirectoryEntriesPM
                        Dim strT1 As New System.IO.FileInfo(strmapDP)
                        ' Domain, user and permission entries use the file name without its
                        ' extension. Column entries keep the folder name unchanged.
                        Dim strName1 As String = System.IO.Path.GetFileNameWithoutExtension(strT1.Name)
                        Dim nodeItem1 As TreeNode = New TreeNode(strName1, 1, 15)
                        nodeItem1.ImageIndex = 10
                        nodeItem1.SelectedImageIndex = 10
                        nodeItem1.Tag = strName1.Replace(ResourceStrings.ConstantMappingFileName, "")
                        chkFileslenght += 1
                        If blnNewNode Then
                            AppendEntryHtml(strName1, GroupId.DomainMapping, False, True)
                        Else
                            AppendEntryHtml(strName1, GroupId.DomainMapping, False, True)
                            Me.TemplateTreeView.Invoke(New AddNodeDelegate(AddressOf parentNodePM.Nodes.Add), New Object() {nodeItem1})
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingPeopleMappings, CInt((_progressValue / chkFileslenght) * 100))
                    Next
                Else
                    ' An empty folder and a missing folder both produce a NothingAvailable entry.
                    ' The column section has no such fallback because it always has the
                    ' NewTemplateName entry.
                    AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.DomainMapping, False, False)
                End If

            Else
                AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.DomainMapping, False, False)
            End If

            AppendWarningLine()
            AppendSummaryLines()
            AppendFooterLine()
            AppendLinkSection(ResourceStrings.UsersMappingHeading)
            AppendNoteLine()

            AppendEntryHtml(ResourceStrings.UserMapping, GroupId.UserMapping, True, False)

            If subdirectoryEntriesCM IsNot Nothing Then
                If subdirectoryEntriesCM.Count > 0 Then
                    ' userMappingNames is cleared and refilled only when at least one user file
                    ' exists. With no files, its previous contents are kept.
                    userMappingNames.Clear()
                    For Each strmapCM As String In subdirectoryEntriesCM
                        Dim strT2 As New System.IO.FileInfo(strmapCM)
                        Dim strName2 As String = System.IO.Path.GetFileNameWithoutExtension(strT2.Name)
                        Dim nodeItem2 As TreeNode = New TreeNode(strName2, 2, 15)
                        nodeItem2.ImageIndex = 10
                        nodeItem2.SelectedImageIndex = 10
                        nodeItem2.Tag = strName2.Replace(ResourceStrings.ConstantMappingFileName, "")
                        chkFileslenght += 1
                        userMappingNames.Add(strName2)
                        If blnNewNode Then
                            AppendEntryHtml(strName2, GroupId.UserMapping, False, True)
                        Else
                            AppendEntryHtml(strName2, GroupId.UserMapping, False, True)
                            Me.TemplateTreeView.Invoke(New AddNodeDelegate(AddressOf parentNodePrMM.Nodes.Add), New Object() {nodeItem2})
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingPeopleMappings, CInt((_progressValue / chkFileslenght) * 100))
                    Next
                Else
                    AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.UserMapping, False, False)
                End If
            Else
                AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.UserMapping, False, False)
            End If

            AppendWarningLine()
            AppendSummaryLines()
            AppendFooterLine()
            AppendLinkSection(ResourceStrings.PermissionsMapping)
            AppendNoteLine()

            '************************************ Permission Mapping and Renaming *******************************

            AppendEntryHtml(ResourceStrings.PermissionMapping, GroupId.PermissionMapping, True, False)
            If subdirectoryEntriesPrMM IsNot Nothing Then
                If subdirectoryEntriesPrMM.Count > 0 Then
                    For Each strmapPM As String In subdirectoryEntriesPrMM
                        Dim strT4 As New System.IO.FileInfo(strmapPM)
                        Dim strName3 As String = System.IO.Path.GetFileNameWithoutExtension(strT4.Name)
                        Dim nodeItem3 As TreeNode = New TreeNode(strName3, 3, 15)
                        nodeItem3.ImageIndex = 10
                        nodeItem3.SelectedImageIndex = 10
                        nodeItem3.Tag = strName3.Replace(ResourceStrings.ConstantMappingFileName, "")
                        chkFileslenght += 1
                        If blnNewNode Then
                            AppendEntryHtml(strName3, GroupId.PermissionMapping, False, True)
                        Else
                            AppendEntryHtml(strName3, GroupId.PermissionMapping, False, True)

                            Me.TemplateTreeView.Invoke(New AddNodeDelegate(AddressOf parentNodeMM.Nodes.Add), New Object() {nodeItem3})
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingPermissionMappings, CInt((_progressValue / chkFileslenght) * 100))
                    Next
                Else
                    AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.PermissionMapping, False, False)
                End If
            Else
                AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.PermissionMapping, False, False)
            End If

            AppendWarningLine()
            AppendSummaryLines()
            AppendFooterLine()
            AppendLinkSection(ResourceStrings.RenamingMappingHeading)
            AppendNoteLine()

            AppendEntryHtml(ResourceStrings.RenamingMapping, GroupId.RenamingMapping, True, False)
            ' Character dictionaries come from the new CharacterMapper's names, not from a folder
            ' listing. They were already counted once into chkFileslenght above.
            If charSettings IsNot Nothing Then
                If charSettings.GetDictionaryNames().Count > 0 Then
                    For Each apiDictionaryName As String In charSettings.GetDictionaryNames()
                        Dim strAPIdic As String = apiDictionaryName
                        Dim nodeItem4 As TreeNode = New TreeNode(strAPIdic, 4, 15)
                        nodeItem4.ImageIndex = 10
                        nodeItem4.SelectedImageIndex = 10
                        nodeItem4.Tag = strAPIdic.Replace(ResourceStrings.ConstantMappingFileName, "")
                        chkFileslenght += 1
                        If blnNewNode Then
                            AppendEntryHtml(strAPIdic, GroupId.RenamingMapping, False, True)
                        Else
                            AppendEntryHtml(strAPIdic, GroupId.RenamingMapping, False, True)
                            Me.TemplateTreeView.Invoke(New AddNodeDelegate(AddressOf parentNodeCharMM.Nodes.Add), New Object() {nodeItem4})
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingPermissionMappings, CInt((_progressValue / chkFileslenght) * 100))
                    Next
                Else
                    AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.RenamingMapping, False, False)
                End If
            Else
                AppendEntryHtml(ResourceStrings.NothingAvailable, GroupId.RenamingMapping, False, False)
            End If

            AppendWarningLine()
            AppendSummaryLines()

        Catch ex As Exception
            ' Any exception ends population at that point, so later groups get neither nodes nor
            ' summary sections. The finishing line below is still appended.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LoadNodeProcess, ResourceStrings.ErrorbtnNewMapping, ex.Message)
        End Try

        strMessage.AppendLine(ResourceStrings.RetrieveTemplateFinished)

    End Sub

#End Region

#Region " OnDrawTreeNode "

    ''' <summary>
    ''' The node is always drawn by the system. Only when its ImageIndex lies beyond the image list,
    ''' so there is no icon to draw, is a dotted connector added where the icon would sit. A short
    ''' vertical stub is also drawn under it when the node is expanded and checkboxes are off.
    ''' </summary>
    Private Sub OnDrawTreeNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs)
        e.DrawDefault = True
        If TemplateTreeView.ShowLines AndAlso TemplateImageList IsNot Nothing AndAlso e.Node.ImageIndex >= TemplateImageList.Images.Count Then
            Dim w As Integer = TemplateImageList.ImageSize.Width
            Dim h As Integer = TemplateImageList.ImageSize.Height
            ' Centres the connector half an image width left of the node bounds, with a 3-pixel
            ' gap. For example, Left 40 and width 16 give x = 29, and the horizontal line runs
            ' from 21 to 37 at the vertical middle of the node.
            Dim x As Integer = e.Node.Bounds.Left - 3 - w \ 2
            Dim y As Integer = CInt((e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2)
            Using p As New Pen(TemplateTreeView.LineColor, 1)
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                e.Graphics.DrawLine(p, x - w \ 2, y, x + w \ 2, y)
                If Not TemplateTreeView.CheckBoxes AndAlso e.Node.IsExpanded Then
                    ' The stub length is half the image width, taken from Width rather than
                    ' Height.
                    e.Graphics.DrawLine(p, x, y, x, y + w \ 2)
                End If
            End Using
        End If
    End Sub

#End Region

#Region " OnTreeNodeActivated "

    ''' <summary>
    ''' Finds the group of the activated node, either its parent's index or its own index for a
    ''' top-level node, and creates a template there with CopyOnCreate set. The Finally block always
    ''' resets CopyOnCreate and restarts the status process, even after a logged error.
    ''' </summary>
    Private Sub OnTreeNodeActivated(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim mappingIndex As Integer = 0
            CopyOnCreate = True
            If TemplateTreeView.SelectedNode.Parent IsNot Nothing Then mappingIndex = TemplateTreeView.SelectedNode.Parent.Index Else mappingIndex = TemplateTreeView.SelectedNode.Index
            ' Only the five known groups, indexes 0 to 4, are handled.
            If mappingIndex < 5 Then
                AddTreeNodeForGroup(mappingIndex)
            End If
        Catch Ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExceptionthreadSubjectStartProcess, ResourceStrings.ExceptionTextStartProcess, Ex.Message)
        Finally
            CopyOnCreate = False
            StartStatusProcess()
        End Try
    End Sub

#End Region

#Region " OnEditNodeClick "

    ''' <summary>
    ''' Saves the selected child template without confirmation, using its trimmed text and its
    ''' parent's index as the group. Top-level nodes are ignored. Exceptions are discarded without
    ''' logging, and isSelected ends False either way.
    ''' </summary>
    Private Sub OnEditNodeClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TemplateTreeView.SelectedNode.Parent IsNot Nothing Then
                isSelected = False
                OpenMappingEditor(TemplateTreeView.SelectedNode.Text.Trim, TemplateTreeView.SelectedNode.Parent.Index, False)
            End If
        Catch ex As Exception

        Finally
            isSelected = False
        End Try
    End Sub

#End Region

#Region " OnDeleteClick "

    Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DeleteSelectedNode()
    End Sub

#End Region

#Region " DeleteSelectedNode "

    Private Sub DeleteSelectedNode()
        If TemplateTreeView.SelectedNode.Parent IsNot Nothing Then
            Try
                Dim strTitle As String = TemplateTreeView.SelectedNode.Text
                Dim nodeIndex As Integer = TemplateTreeView.SelectedNode.Parent.Index
                ' And and Or don't short-circuit, so all three checks always run. And binds
                ' tighter, giving (non-empty And (CheckNewMappingClicked Or
                ' CheckEmptyNodeClicked)) Or CheckNewMappingName. CheckNewMappingName alone blocks
                ' deletion, even for an empty title.
                If Not String.IsNullOrEmpty(strTitle) And _
                   (ErrorCheckHelper.CheckNewMappingClicked(strTitle, nodeIndex) Or _
                   ErrorCheckHelper.CheckEmptyNodeClicked(strTitle)) Or ErrorCheckHelper.CheckNewMappingName(strTitle) Then
                    MessageBox.Show(ResourceStrings.NoDeleteTemplate1 & strTitle & ResourceStrings.NoDeleteTemplate2, ResourceStrings.DeleteTemplate, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Button2 makes No the default answer, so pressing Enter cancels the deletion.
                    Dim objResult As DialogResult = MessageBox.Show(ResourceStrings.DeleteTemplate1 & strTitle & ResourceStrings.DeleteTemplate2, ResourceStrings.DeleteTemplateTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If objResult = DialogResult.Yes Then
                        ' Column templates have their instance deleted and their name removed.
                        ' Groups 1 to 3 only remove the name, using the same flag pairs as when
                        ' saving. Group 4 persists only when RemoveDictionary reports success.
                        Select Case TemplateTreeView.SelectedNode.Parent.Index
                            Case 0
                                mapSets = Pelvera.DocKIT.Controls.MappingSettings.GetInstance(strTitle)
                                mapSets.DeleteInstance(strTitle)
                                mapSets.RemoveFromInstanceNames(strTitle)
                            Case 1
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, False, True)
                                permissionsSettings.RemoveFromInstanceNames(TemplateTreeView.SelectedNode.Text, False, True)
                            Case 2
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, True, False)
                                permissionsSettings.RemoveFromInstanceNames(TemplateTreeView.SelectedNode.Text, True, False)
                            Case 3
                                permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetInstance(strTitle, False, False)
                                permissionsSettings.RemoveFromInstanceNames(TemplateTreeView.SelectedNode.Text, False, False)
                            Case 4
                                If charSettings.RemoveDictionary(strTitle) Then charSettings.AddPolicytoInstance()
                        End Select
                        ' The tree node is removed only after the settings calls succeed. If one
                        ' throws, the node stays and the error is logged.
                        If TemplateTreeView.SelectedNode IsNot Nothing Then
                            TemplateTreeView.SelectedNode.Remove()
                        End If
                    End If
                End If
            Catch Ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExceptionTextAddTemplate, ResourceStrings.ExceptionthreadSubjectDeleteNodes, Ex.Message)
            Finally
                isSelected = False
                ' The status process restarts after every delete attempt that gets past the parent
                ' check, including a cancelled or blocked one.
                StartStatusProcess()
            End Try
        End If
    End Sub

#End Region

End Class
End Namespace
