' Keeps the tree of saved mapping templates on the metadata mapping form in step with the stores
' behind it. There are five roots, at indexes 0 to 4: column-mapping settings folders, domain
' mapping files, user mapping files, permission mapping files and character-renaming categories.
' LoadMappingFiles scans folders under the installation path and fills the shared file lists. It
' also writes a report section per root into activityReport and, unless only loading, adds child
' nodes through Invoke. SaveNodeMappings and DeleteSelectedNode choose which store to write or
' remove by the selected node's parent index, so root order and the Select Case branches must
' match. Tree events lead into these methods, and isAddingTemplate is raised while a node is added
' so saves made meanwhile accept empty grids.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace ActivityExport
    Partial Public Class MetadataMappingForm
        Inherits System.Windows.Forms.Form
        Implements AppEnvironmentHost.IDesignerHost, AppEnvironmentHost.IDesignerState, AppEnvironmentHost.IMappingHost, AppEnvironmentHost.IFormComponents

#Region "Save Selected Template Category"
        ''' <summary>
        ''' To save the mappings of the selected template category
        ''' </summary>
        ''' <param name="Template"></param>
        ''' <param name="GroupId"></param>
        ''' <param name="Silent"></param>
        ''' <remarks></remarks>
        Private Sub SaveNodeMappings(ByVal Template As [String], ByVal GroupId As Integer, _
                                Optional ByVal Silent As Boolean = True)
            ' Any exception from the prompts, dialogs or stores is written to the error log and
            ' not rethrown, so callers never see a save failure.
            Try
                ' A save under the reserved template name from UiText.cms() is refused before any
                ' prompt is shown.
                If (String.Equals(Template, TaskWizard.UiText.cms()) = True) Then
                    Return
                End If
                Dim dialgresult As DialogResult
                ' When Silent is True the user is asked to confirm. When it is False, as
                ' OnTreeNodeActivated passes, the answer is taken as Yes and the save goes ahead
                ' without asking.
                If Silent = True Then
                    dialgresult = MessageBox.Show(TaskWizard.UiText.gnv() + Template + TaskWizard.UiText.gnw(), TaskWizard.UiText.glz(), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    dialgresult = DialogResult.Yes
                End If
                ' Any answer other than Yes ends the save with nothing written.
                If (dialgresult.Equals(DialogResult.Yes) = False) Then
                    Return
                End If
                ' GroupId is the index of the root the template sits under, so each Case must
                ' match the tree's root order; a value outside 0 to 4 falls through and saves
                ' nothing.
                Select Case GroupId
                    'Settings
                    Case 0
                        Dim s As New SharePointConnection.DestinationNameDialog
                        Dim settingsNode As TreeNode
                        If String.Equals(Template, TaskWizard.UiText.cms(), StringComparison.InvariantCultureIgnoreCase) Then
                            s.Text = TaskWizard.UiText.gnx()
                            If (s.ShowDialog(Me) = DialogResult.OK) Then
                                settingsNode = New TreeNode(s.DestinationName, 0, 0)
                                TemplateTreeView.Nodes(0).Nodes.Add(settingsNode)
                                columnMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.GetMappingSettings(s.DestinationName)
                            Else
                                Return
                            End If
                        Else
                            columnMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.GetMappingSettings(Template)
                        End If
                        ' The stored column list is cleared and rebuilt from the third group of
                        ' ItemsToMapListView, so it always mirrors that group exactly, and an
                        ' empty group saves an empty mapping.
                        mappedColumns = columnMappingSettings.ColumnMapping.Columns
                        mappedColumns.Clear()
                        ' Every row needs sub-items 1 to 3. A short row throws here, and then Save
                        ' is never reached and the error is only logged.
                        For Each columns As ListViewItem In ItemsToMapListView.Groups(2).Items
                            Dim Column As String = columns.Text
                            Dim InternalColumnName As String = columns.SubItems(1).Text
                            Dim SharePointInternalColumnName As String = columns.SubItems(2).Text
                            Dim ColumnType As String = columns.SubItems(3).Text
                            mappedColumns.Add(New Pelvera.DocKIT.Controls.MappingColumns(Column, InternalColumnName, _
                                                                                      SharePointInternalColumnName, ColumnType))
                        Next
                        ' These calls run after the column list is rebuilt and before Save, so
                        ' whatever they change in the shared columnMappingSettings goes into the
                        ' same Save.
                        ApplyFileNameMetadata()
                        ApplyFolderNameMetadata()
                        ApplyFileContentTypeMetadata()
                        ApplyFolderContentType()
                        ApplyContentApprovalStatusMetadata()
                        ApplyFolderApprovalStatus()
                        ApplyFileCreatedDateMetadata()
                        ApplyFolderCreatedDateMetadata()
                        ApplyFileModifiedDateMetadata()
                        ApplyFolderModifiedDate()
                        ApplyFileCreatedByMetadata()
                        ApplyFolderCreatedBy()
                        ApplyFileModifiedByMetadata()
                        ApplyFolderModifiedBy()
                        ApplyCheckInCommentMetadata()
                        columnMappingSettings.Save()
                        ' settingsNode is set only when a new node was created through the name
                        ' dialog; that node is then expanded and selected so the user lands on the
                        ' template just saved.
                        If settingsNode IsNot Nothing Then
                            settingsNode.ExpandAll()
                            TemplateTreeView.SelectedNode = settingsNode
                        End If
                        'Domain Mapping
                    Case 1
                        ' An empty grid is accepted only while a node is being added. Otherwise
                        ' the user is warned and the template's node under root 1 is selected
                        ' again, and the store is left untouched.
                        If DomainGridView.Rows.Count = 0 AndAlso isAddingTemplate = False Then
                            MessageBox.Show(TaskWizard.UiText.gny() + Template + TaskWizard.UiText.gnz(), TaskWizard.UiText.cmu(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            TemplateTreeView.SelectedNode = FindChildNodeByText(TemplateTreeView.Nodes(1), Template)
                            Return
                        End If
                        ' The two Boolean arguments choose the kind of permissions store, and the
                        ' same pair is passed again to Save below: (False, True) for domains,
                        ' (True, False) for users and (False, False) for permissions.
                        permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(Template, False, True)
                        permissionsMappingSettings.PermissionsMapping.DomainsList.Clear()
                        ' Column 1 of each row becomes the constructor's first argument and column
                        ' 0 the second; the user and permission loops below follow the same order.
                        For Each domain As DataRow In domainMappingTable.Rows
                            permissionsMappingSettings.PermissionsMapping.DomainsList.Add(New Pelvera.DocKIT.Controls.MappingDomains(domain.Item(1).ToString(), domain.Item(0).ToString()))
                        Next
                        permissionsMappingSettings.Save(False, True)
                        'User Mapping
                    Case 2
                        ' Same empty-grid guard as the domain case, reselecting the template under
                        ' root 2.
                        If UserGridView.Rows.Count = 0 AndAlso isAddingTemplate = False Then
                            MessageBox.Show(TaskWizard.UiText.goa() + Template + TaskWizard.UiText.gnz(), TaskWizard.UiText.gkl(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            TemplateTreeView.SelectedNode = FindChildNodeByText(TemplateTreeView.Nodes(2), Template)
                            Return
                        End If
                        ' Same clear-and-rebuild as the domain case, read from userMappingTable
                        ' with the users flag pair.
                        permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(Template, True, False)
                        permissionsMappingSettings.PermissionsMapping.UsersList.Clear()
                        For Each user As DataRow In userMappingTable.Rows
                            permissionsMappingSettings.PermissionsMapping.UsersList.Add(New Pelvera.DocKIT.Controls.MappingUsers(user.Item(1).ToString(), user.Item(0).ToString()))
                        Next
                        permissionsMappingSettings.Save(True, False)
                        'Permissions
                    Case 3
                        If permissionsGridview.Rows.Count = 0 AndAlso isAddingTemplate = False Then
                            MessageBox.Show(TaskWizard.UiText.gob() + Template + TaskWizard.UiText.gnz(), TaskWizard.UiText.cmw(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            TemplateTreeView.SelectedNode = FindChildNodeByText(TemplateTreeView.Nodes(3), Template)
                            Return
                        End If
                        ' Same clear-and-rebuild again, from permissionMappingTable with the
                        ' permissions flag pair.
                        permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(Template, False, False)
                        permissionsMappingSettings.PermissionsMapping.PermissionsList.Clear()
                        For Each permission As DataRow In permissionMappingTable.Rows
                            permissionsMappingSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.DocKIT.Controls.MappingPermissions(permission.Item(1).ToString(), permission.Item(0).ToString()))
                        Next
                        ' The map-dependents choice is read from the check box at save time and
                        ' set through the MappingBase view before Save runs.
                        DirectCast(permissionsMappingSettings, Pelvera.DocKIT.MappingBase).SetMapDependents(Me.chkMapDependents.Checked)
                        permissionsMappingSettings.Save(False, False)
                        'Renaming
                    Case 4
                        ' For renaming, the row count comes from CharacterMappingControl1 rather
                        ' than a grid, under the same empty-grid rule.
                        If CharacterMappingControl1.GetMappingTable().Rows.Count = 0 AndAlso isAddingTemplate = False Then
                            MessageBox.Show(TaskWizard.UiText.goc() + Template + TaskWizard.UiText.gnz(), TaskWizard.UiText.god(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            TemplateTreeView.SelectedNode = FindChildNodeByText(TemplateTreeView.Nodes(4), Template)
                            Return
                        End If
                        Try
                            ' A template that has no category yet is created first. If that
                            ' throws, a message is shown and nothing is cleared or saved.
                            If Not characterMappings.GetCategoryNames().Contains(Template) Then characterMappings.AddMapping(Template)
                        Catch ex As Exception
                            MessageBox.Show(TaskWizard.UiText.goe() + Template + TaskWizard.UiText.gof() + ex.Message, Me.Text, MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)
                            Return
                        End Try
                        ErrorProvider1.Clear()
                        ' The category's entries are cleared before the rows are re-added, so the
                        ' stored mapping matches the control's rows exactly, and rows removed in
                        ' the control disappear from the store.
                        characterMappings.ClearMappings(Template)
                        GroupId = 1
                        For Each row As DataRow In CharacterMappingControl1.GetMappingRows()
                            ' Both cells are looked up by the column names from UiText.gmx() and
                            ' UiText.gmy() and must hold strings, because CType of DBNull to
                            ' String throws and the save is then logged and abandoned.
                            characterMappings.AddMapping(Template, CType(row(TaskWizard.UiText.gmx()), String), CType(row(TaskWizard.UiText.gmy()), String))
                            GroupId += 1
                        Next
                        characterMappings.Save()
                        ' Reached only after Save returns without an exception; a failed Save
                        ' skips it.
                        CharacterMappingControl1.AcceptMappingChanges()
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.gev(), TaskWizard.UiText.gog(), ex.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Returns the first direct child whose trimmed text equals text exactly and
        ''' case-sensitively, or Nothing when no child matches. The search text itself is not
        ''' trimmed.
        ''' </summary>
        Private Function FindChildNodeByText(ByVal parent As TreeNode, ByVal text As String) As TreeNode
            For Each node As TreeNode In parent.Nodes
                If String.Equals(node.Text.Trim(), text) Then Return node
            Next
            Return Nothing
        End Function
#End Region

#Region "Delete Selected Template Category"
        ''' <summary>
        ''' To delete selected template category
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnTreeKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' The Delete key removes the selected node unless the form's TemplateName is the
            ' reserved name from UiText.cms(), compared case-insensitively. All other keys are
            ' ignored.
            If e.KeyCode = Keys.Delete Then
                If Not String.Equals(Me.TemplateName, TaskWizard.UiText.cms(), StringComparison.InvariantCultureIgnoreCase) Then Me.DeleteSelectedNode()
            End If
        End Sub
#End Region

#Region "Statusbar of Checklist updating process"
        ''' <summary>
        ''' To invoke the status bar of the updating process
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub StartBackgroundProcess()
            ' Called after each add and each delete attempt. It passes this form as owner, the
            ' UiText.gmm() caption, and an argument array of True followed by five Nothing
            ' entries.
            processStatusUpdater.StartProcess(Me, TaskWizard.UiText.gmm(), New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing})
        End Sub
#End Region

#Region "To Load Templates from template source folder"
        ''' <summary>
        ''' To Load Templates from template source folder
        ''' </summary>
        ''' <param name="LoadOnly">true to skip adding the nodes to the tree</param>
        ''' <remarks></remarks>
        Private Sub LoadMappingFiles(ByVal LoadOnly As Boolean, ByVal settingsGroup As TreeNode, ByVal domainsGroup As TreeNode, _
                                ByVal usersGroup As TreeNode, ByVal permissionsGroup As TreeNode, _
                                ByVal renameGroup As TreeNode)
            ' A new converter replaces any from an earlier load, so later saves and deletes in
            ' this file use this one.
            characterMappings = New AppEnvironmentHost.CharacterConverter
            Dim dirColl As String()
            Dim filecollmapping As String()
            Dim filecollDomains As String()
            Dim filecollPermissions As String()
            activityReport.AppendLine(TaskWizard.UiText.ftt())
            ' The user, domain and permission folders are scanned only when the parent folder from
            ' UiText.gni() exists; the settings folder is checked on its own. Found paths are
            ' appended to the shared lists, which are not cleared first.
            If Directory.Exists(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gni()) Then
                If Directory.Exists(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnj()) Then
                    filecollmapping = Directory.GetFiles(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnj())
                    userMappingFiles.AddRange(filecollmapping)
                End If
                If Directory.Exists(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnk()) Then
                    filecollDomains = Directory.GetFiles(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnk())
                    domainMappingFiles.AddRange(filecollDomains)
                End If
                If Directory.Exists(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnl()) Then
                    filecollPermissions = Directory.GetFiles(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnl())
                    permissionMappingFiles.AddRange(filecollPermissions)
                End If
            End If
            If Directory.Exists(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnm()) Then
                ' Settings templates are subfolders rather than files, so GetDirectories is used
                ' and each folder's name becomes a template.
                dirColl = Directory.GetDirectories(AppEnvironmentHost.CredentialLookup.GetInstallationPath() + TaskWizard.UiText.gnm())
                settingsFolders.AddRange(dirColl)
            End If

            ' totalItemCount sums every file, folder and renaming category found, and it is the
            ' denominator for all progress percentages in the sections below.
            processedItemCount = 0
            If Not filecollmapping Is Nothing Then
                totalItemCount = filecollmapping.Length
            End If
            If Not filecollDomains Is Nothing Then
                totalItemCount += filecollDomains.Length
            End If
            If Not filecollPermissions Is Nothing Then
                totalItemCount += filecollPermissions.Length
            End If
            If Not dirColl Is Nothing Then
                totalItemCount += dirColl.Length
            End If
            If Not characterMappings Is Nothing Then
                totalItemCount += characterMappings.GetCategoryNames().Count
            End If
            ' The report is written in five sections in fixed order: settings, domains, users,
            ' permissions, renaming. Each section opens with intro, detail and separator lines
            ' plus a header link, and closes with notes and summary lines.
            AppendIntroLine()
            AppendDetailLine(TaskWizard.UiText.cmt())
            AppendSeparatorLine()
            Try
                ' Header links pass the flags (True, False), item links pass (False, True), and
                ' the placeholder for an empty section passes (False, False).
                AppendMappingLink(TaskWizard.UiText.Р(), GroupId.ColumnMapping, True, False)
                ' The reserved template from UiText.cms() is always listed as a settings item. The
                ' loop below skips a folder of that name, so it gets neither a tree node nor a
                ' second link.
                AppendMappingLink(TaskWizard.UiText.cms(), GroupId.ColumnMapping, False, True)
                If Not dirColl Is Nothing AndAlso dirColl.Count > 0 Then
                    For Each catName1 As String In dirColl
                        ' FileInfo is used on a directory path only to take its last name segment.
                        Dim fi As FileInfo = New FileInfo(catName1)
                        Dim dirName As String = fi.Name
                        ' The constructor's image 0 is overwritten with 15 for both states. Tag
                        ' holds the name with every occurrence of UiText.cup() removed.
                        Dim dirNode As TreeNode = New TreeNode(dirName, 0, 15)
                        dirNode.ImageIndex = 15
                        dirNode.SelectedImageIndex = 15
                        dirNode.Tag = dirName.Replace(TaskWizard.UiText.cup(), "")
                        ' The count rises even for the skipped reserved folder, so later
                        ' percentages still include it.
                        processedItemCount += 1
                        If Not String.Equals(fi.Name, TaskWizard.UiText.cms(), StringComparison.InvariantCultureIgnoreCase) Then
                            ' Both branches write the same report link; only when LoadOnly is
                            ' False is the node also added to the tree.
                            If LoadOnly = True Then
                                AppendMappingLink(dirName, GroupId.ColumnMapping, False, True)
                            Else
                                AppendMappingLink(dirName, GroupId.ColumnMapping, False, True)
                                ' Invoke runs Nodes.Add on the thread that owns TemplateTreeView
                                ' and waits for it, which lets this method run off the UI thread.
                                TemplateTreeView.Invoke((New NodeAddDelegate(AddressOf settingsGroup.Nodes.Add)), dirNode)
                            End If
                            ' totalItemCount already counts every item before the loops, so the division
                            ' never sees zero here. / yields a Double and CInt rounds half to
                            ' even: 5 of 20 gives 25, and 1 of 8 gives 12.5, which becomes 12.
                            ' processedItemCount rises by one for each item.
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.gnn(), CInt(processedItemCount / totalItemCount * 100))
                        End If
                    Next
                End If
                AppendNotesLine()
                AppendSummaryLines()
                AppendIntroLine()
                AppendDetailLine(TaskWizard.UiText.cmu())
                AppendSeparatorLine()

                ' Domain names are file names with the extension stripped. A missing folder and an
                ' empty folder both produce the single placeholder link from UiText.gnp().
                AppendMappingLink(TaskWizard.UiText.ђ(), GroupId.DomainMapping, True, False)
                If Not filecollDomains Is Nothing Then
                    If filecollDomains.Count > 0 Then
                        For Each strFileName As String In filecollDomains
                            Dim fi As FileInfo = New FileInfo(strFileName)
                            Dim dirName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                            ' Domain, user and permission nodes use image 10 for both states,
                            ' overriding the values given to the constructor.
                            Dim dirNode As TreeNode = New TreeNode(dirName, 1, 15)
                            dirNode.ImageIndex = 10
                            dirNode.SelectedImageIndex = 10
                            dirNode.Tag = dirName.Replace(TaskWizard.UiText.cup(), "")
                            processedItemCount += 1
                            If LoadOnly = True Then
                                AppendMappingLink(dirName, GroupId.DomainMapping, False, True)
                            Else
                                AppendMappingLink(dirName, GroupId.DomainMapping, False, True)
                                TemplateTreeView.Invoke((New NodeAddDelegate(AddressOf domainsGroup.Nodes.Add)), dirNode)
                            End If
                            ' Domain and user items report progress under the same UiText.gno()
                            ' caption.
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.gno(), CInt(processedItemCount / totalItemCount * 100))
                        Next
                    Else
                        AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.DomainMapping, False, False)
                    End If
                Else
                    AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.DomainMapping, False, False)
                End If
                AppendNotesLine()
                AppendSummaryLines()
                AppendIntroLine()
                AppendDetailLine(TaskWizard.UiText.cmv())
                AppendSeparatorLine()

                AppendMappingLink(TaskWizard.UiText.cpg(), GroupId.UserMapping, True, False)
                If Not filecollmapping Is Nothing Then
                    If filecollmapping.Count > 0 Then
                        ' userMappingNames is cleared and refilled only when user files exist;
                        ' with none found, names from an earlier load remain.
                        userMappingNames.Clear()
                        For Each strFileName As String In filecollmapping
                            Dim fi As FileInfo = New FileInfo(strFileName)
                            Dim dirName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                            Dim dirNode As TreeNode = New TreeNode(dirName, 2, 15)
                            dirNode.ImageIndex = 10
                            dirNode.SelectedImageIndex = 10
                            dirNode.Tag = dirName.Replace(TaskWizard.UiText.cup(), "")
                            processedItemCount += 1
                            userMappingNames.Add(dirName)
                            If LoadOnly = True Then
                                AppendMappingLink(dirName, GroupId.UserMapping, False, True)
                            Else
                                AppendMappingLink(dirName, GroupId.UserMapping, False, True)
                                TemplateTreeView.Invoke((New NodeAddDelegate(AddressOf usersGroup.Nodes.Add)), dirNode)
                            End If
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.gno(), CInt(processedItemCount / totalItemCount * 100))
                        Next
                    Else
                        AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.UserMapping, False, False)
                    End If
                Else
                    AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.UserMapping, False, False)
                End If
                AppendNotesLine()
                AppendSummaryLines()
                AppendIntroLine()
                AppendDetailLine(TaskWizard.UiText.cmw())
                AppendSeparatorLine()

                AppendMappingLink(TaskWizard.UiText.gnq(), GroupId.PermissionMapping, True, False)
                ' Same pattern as the domain section, for permission files under root 3.
                If Not filecollPermissions Is Nothing Then
                    If filecollPermissions.Count > 0 Then
                        For Each strFileName As String In filecollPermissions
                            Dim fi As FileInfo = New FileInfo(strFileName)
                            Dim dirName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                            Dim dirNode As TreeNode = New TreeNode(dirName, 3, 15)
                            dirNode.ImageIndex = 10
                            dirNode.SelectedImageIndex = 10
                            dirNode.Tag = dirName.Replace(TaskWizard.UiText.cup(), "")
                            processedItemCount += 1
                            If LoadOnly = True Then
                                AppendMappingLink(dirName, GroupId.PermissionMapping, False, True)
                            Else
                                AppendMappingLink(dirName, GroupId.PermissionMapping, False, True)
                                TemplateTreeView.Invoke((New NodeAddDelegate(AddressOf permissionsGroup.Nodes.Add)), dirNode)
                            End If
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.gnr(), CInt(processedItemCount / totalItemCount * 100))
                        Next
                    Else
                        AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.PermissionMapping, False, False)
                    End If
                Else
                    AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.PermissionMapping, False, False)
                End If
                AppendNotesLine()
                AppendSummaryLines()
                AppendIntroLine()
                AppendDetailLine(TaskWizard.UiText.gns())
                AppendSeparatorLine()

                AppendMappingLink(TaskWizard.UiText.gnt(), GroupId.RenamingMapping, True, False)
                ' Renaming categories come from the converter rather than a folder scan, and they
                ' were already counted into totalItemCount.
                If Not characterMappings Is Nothing Then
                    If characterMappings.GetCategoryNames().Count > 0 Then
                        For Each catName As String In characterMappings.GetCategoryNames()
                            Dim renamingName As String = catName
                            Dim renameNode As TreeNode = New TreeNode(renamingName, 4, 15)
                            renameNode.ImageIndex = 10
                            renameNode.SelectedImageIndex = 10
                            renameNode.Tag = renamingName.Replace(TaskWizard.UiText.cup(), "")
                            processedItemCount += 1
                            If LoadOnly = True Then
                                AppendMappingLink(renamingName, GroupId.RenamingMapping, False, True)
                            Else
                                AppendMappingLink(renamingName, GroupId.RenamingMapping, False, True)
                                TemplateTreeView.Invoke((New NodeAddDelegate(AddressOf renameGroup.Nodes.Add)), renameNode)
                            End If
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.gnr(), CInt(processedItemCount / totalItemCount * 100))
                        Next
                    Else
                        AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.RenamingMapping, False, False)
                    End If
                Else
                    AppendMappingLink(TaskWizard.UiText.gnp(), GroupId.RenamingMapping, False, False)
                End If
                AppendNotesLine()
                AppendSummaryLines()
            Catch ex As Exception
                ' An exception in any section is logged and ends the remaining sections early.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.fml(), TaskWizard.UiText.gnu(), ex.Message)
            Finally
            End Try
            ' This line is appended outside the Try, so every run that reaches the sections ends
            ' the report with it, even when a section failed.
            activityReport.AppendLine(TaskWizard.UiText.ftx())
        End Sub
#End Region

#Region "Draw Dot Line for root nodes"
        ' Code to draw a dotted line connecting the root nodes. 
        'This Code is only required when using custom images for the root node
        'Because the treeview draws a dotted line for the root nodes only if it uses 'default images (closed or open folders) for both the root nodes
        Private Sub OnDrawTreeNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs)
            ' DrawDefault lets the tree view draw the node itself; the code below only adds dotted
            ' lines on top of it.
            e.DrawDefault = True
            If TemplateTreeView.ShowLines AndAlso TemplateImageList IsNot Nothing Then
                'if our ImageIndex is greater than the number of Images we have then
                'we use a custom image so we need to draw the lines manually
                If e.Node.ImageIndex >= TemplateImageList.Images.Count Then
                    ' With a 16-pixel image and a Bounds.Left of 40, startX is 40 - 3 - 8 = 29,
                    ' and the horizontal line runs from x 21 to 37. The backslash is integer
                    ' division, so an odd width drops its half pixel.
                    Dim imgWidth As Integer = TemplateImageList.ImageSize.Width
                    Dim imgHeight As Integer = TemplateImageList.ImageSize.Height
                    'create a point for the start of our line.  Parameters are the X, Y mid point of the bounding rectangle.  This is offset from the left side of the branch to draw the node because the lines are a bit to far left when using large Node images
                    Dim startX As Integer = e.Node.Bounds.Left - 3 - imgWidth \ 2
                    ' For Top 10 and Bottom 27 the midpoint is 37 / 2 = 18.5, which CInt rounds to
                    ' even, giving 18.
                    Dim startY As Integer = CInt((e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2)
                    'create a new dotted pen
                    Using dottedPen As New Pen(TemplateTreeView.LineColor, 1.0F)
                        dottedPen.DashStyle = DashStyle.Dot
                        'draw line to the left of the image/text
                        e.Graphics.DrawLine(dottedPen, startX - imgWidth \ 2, startY, startX + imgWidth \ 2, startY)
                        'an expanded root node without check boxes also needs a line drawn downwards
                        If Not TemplateTreeView.CheckBoxes AndAlso e.Node.IsExpanded Then
                            ' The downward stub is half an image width long, measured from the
                            ' node's vertical middle.
                            e.Graphics.DrawLine(dottedPen, startX, startY, startX, startY + imgWidth \ 2)
                        End If
                    End Using
                End If
            End If
        End Sub
#End Region

#Region "Add Click"
        Private Sub OnTreeSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' A child node gives its parent's index and a root gives its own, so selecting
                ' either a root or one of its templates yields the same group index, 0 to 4.
                Dim nodeIndex As Integer = 0
                ' isAddingTemplate stays True for the whole AddTemplateNode call, so any
                ' SaveNodeMappings call made meanwhile accepts empty grids. The Finally block
                ' resets it even if the add throws.
                isAddingTemplate = True
                If Not TemplateTreeView.SelectedNode.Parent Is Nothing Then
                    nodeIndex = TemplateTreeView.SelectedNode.Parent.Index
                Else
                    nodeIndex = TemplateTreeView.SelectedNode.Index
                End If
                If nodeIndex < 5 Then
                    AddTemplateNode(nodeIndex)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.cuh(), TaskWizard.UiText.gnh(), ex.Message)
            Finally
                isAddingTemplate = False
                ' The background process starts after every selection change, whether or not a
                ' node was added or the add failed.
                Me.StartBackgroundProcess()
            End Try
        End Sub
#End Region

#Region "Clone Click"
        Private Sub OnTreeNodeActivated(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Only template nodes are saved, since roots have no parent. The parent's index
                ' becomes the GroupId, and Silent False skips the confirmation prompt.
                If Not TemplateTreeView.SelectedNode.Parent Is Nothing Then
                    isCloningTemplate = False
                    SaveNodeMappings(TemplateTreeView.SelectedNode.Text.Trim(), TemplateTreeView.SelectedNode.Parent.Index, False)
                End If
            Catch ex As Exception
            Finally
                isCloningTemplate = False
            End Try
        End Sub
#End Region

#Region "Delete Template Category"
        Private Sub OnDeleteClicked(ByVal sender As Object, ByVal e As EventArgs)
            DeleteSelectedNode()
        End Sub

        ''' <summary>
        ''' To delete selected template category
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DeleteSelectedNode()
            ' Nothing happens when a root is selected, not even the background restart in the
            ' Finally block.
            If Not TemplateTreeView.SelectedNode.Parent Is Nothing Then
                Dim nodeText As String = TemplateTreeView.SelectedNode.Text
                Dim parentName As Integer = TemplateTreeView.SelectedNode.Parent.Index
                Dim dlgresult As DialogResult
                Try
                    ' And binds tighter than Or, so the test reads as (name not empty And (used by
                    ' category Or used by task)) Or used by schedule. Neither operator
                    ' short-circuits, so all three lookups run.
                    If Not String.IsNullOrEmpty(nodeText) And _
                    (templateUsageChecker.IsUsedByCategory(nodeText, parentName) Or templateUsageChecker.IsUsedByTask(nodeText)) Or templateUsageChecker.IsUsedBySchedule(nodeText) Then
                        MessageBox.Show(TaskWizard.UiText.gnb() + nodeText + TaskWizard.UiText.gnc(), TaskWizard.UiText.gnd(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Return still runs the Finally block below, so the flag reset and the
                        ' background restart happen even when the delete is refused.
                        Return
                    End If
                    ' The confirmation defaults to No (Button2), so pressing Enter keeps the
                    ' template.
                    dlgresult = MessageBox.Show(TaskWizard.UiText.gpx() + nodeText + TaskWizard.UiText.gne(), _
                                                        TaskWizard.UiText.gnf(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If dlgresult = DialogResult.Yes Then
                        ' The parent index chooses the store as in SaveNodeMappings, and the
                        ' permissions cases pass the same flag pairs used when saving. For
                        ' settings, the template folder is removed before the settings entry is
                        ' deleted.
                        Select Case TemplateTreeView.SelectedNode.Parent.Index
                            Case 0
                                columnMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.GetMappingSettings(nodeText)
                                columnMappingSettings.RemoveTemplateFolder(nodeText)
                                columnMappingSettings.Delete(nodeText)
                            Case 1
                                permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(nodeText, False, True)
                                permissionsMappingSettings.Delete(TemplateTreeView.SelectedNode.Text, False, True)
                            Case 2
                                permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(nodeText, True, False)
                                permissionsMappingSettings.Delete(TemplateTreeView.SelectedNode.Text, True, False)
                            Case 3
                                permissionsMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.GetPermissionsMappingSettings(nodeText, False, False)
                                permissionsMappingSettings.Delete(TemplateTreeView.SelectedNode.Text, False, False)
                            Case 4
                                ' The converter is saved only when RemoveCategory reports that
                                ' something was removed.
                                If characterMappings.RemoveCategory(nodeText) Then characterMappings.Save()
                        End Select
                        ' The tree node is removed only after the store call returns. If that call
                        ' throws, the node stays in the tree and the error is logged.
                        If Not TemplateTreeView.SelectedNode Is Nothing Then
                            TemplateTreeView.SelectedNode.Remove()
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.gev(), TaskWizard.UiText.gng(), ex.Message)
                Finally
                    isCloningTemplate = False
                    ' Runs after every delete attempt on a template node, whether it was
                    ' confirmed, cancelled, refused or failed.
                    Me.StartBackgroundProcess()
                End Try
            End If
        End Sub
#End Region
    End Class
End Namespace
