' Runs a settings editor in which a tree of setting groups picks one tab page, loads the matching
' stored mapping and fills its grids and lists, then writes edits back when the user leaves the
' node. Slow or refresh work goes through the ProgressTracker: RunTask is given a task name, and
' OnProgressChanged dispatches on that name to repopulate items, load the column manager or stored
' credentials, delete credentials, or list directory domains. OnBeforeNodeSelect checks per-kind
' dirty flags and calls SaveItem, which copies the on-screen rows into metadataOptions,
' permissionsSettings or mappingRegistry and saves them. Every SaveItem call ends in
' RaiseStatusChanged, which queues a LoadItemsTask so the item list is rebuilt after each save
' attempt.
Imports System.DirectoryServices

Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class CredentialForm
    Inherits System.Windows.Forms.Form
    Implements ApplicationHost.IDataEntryForm, ApplicationHost.IGroupedListForm, ApplicationHost.IItemsPane, ApplicationHost.IEditableForm

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on OnProgressChanged receives its ProgressChanged
    ''' events; each task name passed to RunTask must have a matching Case there or the request does
    ''' nothing.
    ''' </summary>
    Private WithEvents ProgressTracker As WizardViews.BackgroundTask

    ''' <summary>
    ''' Arguments is a positional array whose layout depends on the task; for LoadItemsTask, element
    ''' 0 is a flag and elements 1 to 5 are read only when that flag is False, so a False request
    ''' needs at least six elements.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal sender As Object, ByVal args As WizardViews.ProgressEventArgs) Handles ProgressTracker.ProgressChanged
        Select Case args.TaskName()
            Case App.Wizard.Strings2.LoadItemsTask
                ' RaiseStatusChanged always sends True here, so a refresh after a save only calls
                ' PopulateItems(True) and never reaches the seeding block below.
                If args.Arguments(0) Then
                    PopulateItems(True)
                Else
                    PopulateItems(False, args.Arguments(1), args.Arguments(2), args.Arguments(3), args.Arguments(4), args.Arguments(5))
                End If
                Try
                    ' Seeding runs only on the False path: each built-in mapping whose file is
                    ' missing from existingMappingFiles is created and written once.
                    If (Not CBool(args.Arguments(0))) Then
                        ' The lookup compares the mapping folder joined directly to the file name,
                        ' so existingMappingFiles must hold full paths built the same way or the
                        ' default mapping is recreated.
                        If (Not existingMappingFiles.Contains(ApplicationHost.AppDirectories.GetMappingFolder() & App.Wizard.Strings2.DefaultMappingFile)) Then
                            metadataOptions = Pelvera.DocKIT.Controls.MappingSettings.Load(App.Wizard.Strings2.DefaultMappingName)
                            LoadMetadataItems()
                            ' Prompt is False, so SaveItem treats the answer as Yes, and because
                            ' the key is DefaultMappingName it skips the new-name dialog and
                            ' writes straight to that mapping.
                            SaveItem(App.Wizard.Strings2.DefaultMappingName, 0, False)
                        End If
                        If (Not existingMappingFiles.Contains(ApplicationHost.AppDirectories.GetMappingFolder() & App.Wizard.Strings2.TemplateMappingFile)) Then
                            metadataOptions = Pelvera.DocKIT.Controls.MappingSettings.Load(App.Wizard.Strings2.TemplateMappingName)
                            LoadMetadataItems()
                            ' Items are indexed across the whole list view, not per group; rows 1,
                            ' 2, 9 and 10 get the default type in sub-item 1 and a source field in
                            ' sub-item 2, rows 1 and 9 using the first source field and rows 2 and
                            ' 10 the second.
                            MetadataListView.Items.Item(1).SubItems(1).Text = App.Wizard.Strings2.DefaultItemType
                            MetadataListView.Items.Item(1).SubItems(2).Text = App.Wizard.Strings2.FirstSourceField
                            MetadataListView.Items.Item(2).SubItems(1).Text = App.Wizard.Strings2.DefaultItemType
                            MetadataListView.Items.Item(2).SubItems(2).Text = App.Wizard.Strings2.SecondSourceField
                            MetadataListView.Items.Item(9).SubItems(1).Text = App.Wizard.Strings2.DefaultItemType
                            MetadataListView.Items.Item(9).SubItems(2).Text = App.Wizard.Strings2.FirstSourceField
                            MetadataListView.Items.Item(10).SubItems(1).Text = App.Wizard.Strings2.DefaultItemType
                            MetadataListView.Items.Item(10).SubItems(2).Text = App.Wizard.Strings2.SecondSourceField

                            ' The fifteen UpdateColumnGroup calls run in numeric order before
                            ' metadataOptions.Save; SaveItem runs the same fifteen before its own
                            ' Save but in a different order.
                            UpdateColumnGroup1()
                            UpdateColumnGroup2()
                            UpdateColumnGroup3()
                            UpdateColumnGroup4()
                            UpdateColumnGroup5()
                            UpdateColumnGroup6()
                            UpdateColumnGroup7()
                            UpdateColumnGroup8()
                            UpdateColumnGroup9()
                            UpdateColumnGroup10()
                            UpdateColumnGroup11()
                            UpdateColumnGroup12()
                            UpdateColumnGroup13()
                            UpdateColumnGroup14()
                            UpdateColumnGroup15()
                            metadataOptions.Save()
                        End If
                    End If
                Catch ex As Exception
                    ' A failure while seeding is only logged with its message; PopulateItems has
                    ' already run by then, so the list still shows whatever it loaded.
                    LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.LogSource, App.Wizard.Strings2.LoadErrorContext, ex.Message)
                End Try
            Case App.Wizard.Strings2.LoadColumnManagerTask
                ' The tracker is marked busy before the load and reports 100 when it finishes;
                ' columnManagerSettings was already loaded by OnSettingsNodeSelected before this
                ' task was queued.
                ProgressTracker.SetBusy(True)
                LoadColumnManager()
                ProgressTracker.ReportProgress(App.Wizard.Strings2.ColumnManagerLoadedMessage, 100)

            Case App.Wizard.Strings2.LoadCredentialsTask
                ProgressTracker.SetBusy(True)
                LoadStoredCredentials()
                ProgressTracker.ReportProgress(App.Wizard.Strings2.CredentialsLoadedMessage, 100)
            Case App.Wizard.Strings2.DeleteCredentialsTask
                ' Unlike the other load tasks, deletion runs without marking the tracker busy.
                DeleteSelectedCredentials()
            Case App.Wizard.Strings2.LoadDomainsTask

                ' Lists the children of the directory entry at DirectoryRootPath and keeps the
                ' name of each child whose schema class equals DomainSchemaClass; progress is
                ' reported once per domain found, and the Finally block clears the busy state
                ' whether or not enumeration failed.
                ProgressTracker.SetBusy(True)
                Try
                    Using domains As New DirectoryEntry()
                    domains.Path = App.Wizard.Strings2.DirectoryRootPath

                    For Each domain As DirectoryEntry In domains.Children
                      Using domain
                        ' The compare passes ignoreCase False, so the schema class name must match
                        ' with exact case.
                        If (String.Compare(domain.SchemaClassName, App.Wizard.Strings2.DomainSchemaClass, False) = 0) Then
                            domainNames.Add(domain.Name)
                            ProgressTracker.ReportProgress(App.Wizard.Strings2.DomainFoundMessage, 100)

                        End If
                      End Using
                    Next
                    End Using
                Catch exe As ApplicationException
                    ' Both handlers log the same source and context and swallow the error, so
                    ' domainNames keeps any names added before the failure.
                    LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.DomainLogSource, App.Wizard.Strings2.DomainErrorContext, exe.Message)
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.DomainLogSource, App.Wizard.Strings2.DomainErrorContext, ex.Message)
                Finally
                    ProgressTracker.SetBusy(False)
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Root nodes other than the two special ones disable editing and show the welcome page; root
    ''' indexes 5 and 6 open the column manager and credentials pages and queue their loads; a child
    ''' node's parent index picks the mapping kind: 0 columns, 1 domains, 2 users, 3 permissions, 4
    ''' value mappings.
    ''' </summary>
    Private Sub OnSettingsNodeSelected(ByVal sender As Object, ByVal args As TreeViewEventArgs)
        ' All three tests must hold for the welcome path, so any child node, or a root whose text
        ' matches either special node ignoring case, takes the editing branch.
        If (Not String.Equals(args.Node.Text, App.Wizard.Strings2.FirstSpecialNode, StringComparison.InvariantCultureIgnoreCase)) AndAlso (Not String.Equals(args.Node.Text, App.Wizard.Strings2.SecondSpecialNode, StringComparison.InvariantCultureIgnoreCase)) AndAlso (args.Node.Parent Is Nothing) Then
            NameTextBox.Enabled = False
            AddButton.Enabled = False
            DeleteButton.Enabled = False
            TitleLabel.Text = App.Wizard.Strings2.NoSelectionCaption
            SelectTabPage(0)
        Else
            NameTextBox.Enabled = True
            AddButton.Enabled = True
            DeleteButton.Enabled = True
            ' The special nodes show their own trimmed text as the title; every other node gets
            ' SelectionCaptionPrefix in front.
            If (((String.Equals(args.Node.Text, App.Wizard.Strings2.FirstSpecialNode, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(args.Node.Text, App.Wizard.Strings2.SecondSpecialNode, StringComparison.InvariantCultureIgnoreCase)))) Then
                TitleLabel.Text = args.Node.Text.Trim
            Else
                TitleLabel.Text = App.Wizard.Strings2.SelectionCaptionPrefix & args.Node.Text.Trim
            End If
            If args.Node.Parent Is Nothing Then
                ' Tree root index and tab page index differ by one here: root 5 shows page 6 and
                ' root 6 shows page 7.
                If args.Node.Index = 5 Then
                    SelectTabPage(6)
                    columnManagerSettings = Pelvera.DocKIT.Controls.ColumnManagerSettings.Load()
                    ProgressTracker.RunTask(Me, App.Wizard.Strings2.LoadColumnManagerTask, Nothing)
                ElseIf (args.Node.Index = 6) Then
                    SelectTabPage(7)
                    ProgressTracker.RunTask(Me, App.Wizard.Strings2.LoadCredentialsTask, Nothing)
                End If
            Else
                Select Case args.Node.Parent.Index
                    Case 0
                        ' The default and template mappings both lock the name box, but only the
                        ' default mapping also disables Add, Change and Delete; for example,
                        ' selecting the template leaves Add, Change and Delete enabled.
                        NameTextBox.Enabled = (Not (String.Equals(args.Node.Text, App.Wizard.Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(args.Node.Text, App.Wizard.Strings2.TemplateMappingName, StringComparison.InvariantCultureIgnoreCase)))
                        AddButton.Enabled = (Not String.Equals(args.Node.Text, App.Wizard.Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase))
                        ChangeButton.Enabled = (Not String.Equals(args.Node.Text, App.Wizard.Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase))
                        DeleteButton.Enabled = (Not String.Equals(args.Node.Text, App.Wizard.Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase))
                        SelectTabPage(1)
                        ' ChangeButton is disabled only for the default mapping, so the read-only
                        ' hint appears only for that node, placed relative to the tree's location.
                        If (Not ChangeButton.Enabled) Then
                            hintPopup.Show(App.Wizard.Strings2.ReadOnlyMappingHint, Me, GroupTreeView.Location.X + 55, GroupTreeView.Location.Y + 85, (2000))
                        End If
                        ' The mapping is loaded by trimmed node text, and each saved column is
                        ' then pushed into the list view by SetItemValues after LoadMetadataItems
                        ' has filled it.
                        metadataOptions = Pelvera.DocKIT.Controls.MappingSettings.Load(args.Node.Text.Trim)
                        settings = New ApplicationHost.MappingSelection(args.Node.Text.Trim)
                        LoadMetadataItems()
                        Dim Col As Pelvera.DocKIT.Controls.MappingColumns
                        For Each Col In metadataOptions.ColumnMapping.Columns
                            SetItemValues(Col.Destination, Col.type, Col.Source, Col.DefaultValue, False)
                        Next
                    Case 1
                        SelectTabPage(2)
                        ' The two Boolean flags select the mapping kind: False, True for domains,
                        ' True, False for users and False, False for permissions; SaveItem loads
                        ' and saves each kind with the same pair.
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(args.Node.Text.Trim, False, True)
                        ' The source and target list boxes are emptied and hidden with their hint
                        ' labels shown instead, and the row table is cleared before being refilled
                        ' from the stored list so rows from the previous node are not kept.
                        DomainsListBox.Items.Clear()
                        DomainsListBox.Visible = False
                        DomainsHintLabel.Visible = (Not DomainsListBox.Visible)
                        TargetDomainsListBox.Items.Clear()
                        TargetDomainsListBox.Visible = (False)
                        TargetDomainsHintLabel.Visible = (Not TargetDomainsListBox.Visible)
                        Dim MapDomain As Pelvera.DocKIT.Controls.MappingDomains
                        domainsTable.Rows.Clear()
                        For Each MapDomain In permissionsSettings.PermissionsMapping.DomainsList
                            AddDomainRow(MapDomain.Source, MapDomain.Destination)
                        Next
                    Case 2
                        SelectTabPage(3)
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(args.Node.Text.Trim, True, False)
                        UsersListBox.Items.Clear()
                        UsersListBox.Visible = False
                        UsersHintLabel.Visible = (Not UsersListBox.Visible)
                        TargetUsersListBox.Items.Clear()
                        TargetUsersListBox.Visible = (False)
                        TargetUsersHintLabel.Visible = (Not TargetUsersListBox.Visible)
                        usersTable.Rows.Clear()
                        Dim MapUser As Pelvera.DocKIT.Controls.MappingUsers
                        For Each MapUser In permissionsSettings.PermissionsMapping.UsersList
                            AddUserRow(MapUser.Source, MapUser.Destination)
                        Next
                    Case 3
                        SelectTabPage(4)
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(args.Node.Text.Trim, False, False)
                        PermissionsListBox.Items.Clear()
                        PermissionsListBox.Visible = False
                        PermissionsHintLabel.Visible = (Not PermissionsListBox.Visible)
                        TargetPermissionsListBox.Items.Clear()
                        TargetPermissionsListBox.Visible = (False)
                        TargetPermissionsHintLabel.Visible = (Not TargetPermissionsListBox.Visible)
                        permissionsTable.Rows.Clear()
                        Dim MapPermission As Pelvera.DocKIT.Controls.MappingPermissions
                        For Each MapPermission In permissionsSettings.PermissionsMapping.PermissionsList
                            AddPermissionRow(MapPermission.Source, MapPermission.Destination)
                        Next
                        ' Restored here and written back by SaveItem case 3, so the check box
                        ' round-trips with the permission mapping.
                        OverwriteCheckBox.Checked = permissionsSettings.GetOverwritePermissions()
                    Case 4
                        SelectTabPage(5)
                        ' A fresh registry is created on every selection, and the grid is bound to
                        ' the table for the untrimmed node text, with editing and toolbar enabled.
                        mappingRegistry = New ApplicationHost.MappingRegistry()
                        ValueMappingGrid.EnableEditing(True)
                        ValueMappingGrid.EnableToolbar(True)
                        ValueMappingGrid.SetDataSource(mappingRegistry.GetMappingTable(args.Node.Text))
                        ' An empty filter shows every row of the bound table.
                        ValueMappingGrid.SetFilter("")
                        ValueMappingGrid.RefreshView()
                End Select
            End If
        End If
        ' Focus returns to the tree after every selection, whichever branch ran.
        GroupTreeView.Focus()
    End Sub

    ''' <summary>
    ''' Keeps exactly one page in the tab control by clearing it and adding the page for the index:
    ''' 0 welcome, 1 columns, 2 domains, 3 users, 4 permissions, 5 values, 6 column manager, 7
    ''' credentials; any other index falls back to the welcome page.
    ''' </summary>
    Private Sub SelectTabPage(ByVal pageIndex As Integer)
        SettingsTabControl.PerformLayout()
        Select Case pageIndex
            Case 0
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(WelcomeTabPage)
            Case 1
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(ColumnsTabPage)
            Case 2
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(DomainsTabPage)
            Case 3
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(UsersTabPage)
            Case 4
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(PermissionsTabPage)
            Case 5
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(ValuesTabPage)
            Case 6
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(ColumnManagerTabPage)
            Case 7
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(CredentialsTabPage)
            Case Else
                SettingsTabControl.TabPages.Clear()
                SettingsTabControl.TabPages.Add(WelcomeTabPage)
        End Select
        SettingsTabControl.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Each mapping kind with unsaved edits is offered for saving under currentItemKey before the
    ''' selection moves; the event is never cancelled, so navigation always continues.
    ''' </summary>
    Private Sub OnBeforeNodeSelect(ByVal sender As Object, ByVal args As TreeViewCancelEventArgs)
        If (isDirty And canSave) Then
            SaveItem(currentItemKey, 0, True)
            ' The flag is cleared whether or not the user answered Yes, so declined edits are not
            ' offered again.
            isDirty = False
        End If
        If (isDomainsDirty And canSave) Then
            SaveItem(currentItemKey, 1, True)
            isDomainsDirty = False
        End If
        If (isUsersDirty And canSave) Then
            SaveItem(currentItemKey, 2, True)
            isUsersDirty = False
        End If
        If (isPermissionsDirty And canSave) Then
            SaveItem(currentItemKey, 3, True)
            isPermissionsDirty = False
        End If
        ' Value mappings track their own changes in the grid rather than in a form flag, so the
        ' grid's modified state is read here and reset after the save attempt whatever the answer
        ' was.
        isValuesDirty = ValueMappingGrid.IsModified()
        If (isValuesDirty And canSave) Then
            SaveItem(currentItemKey, 4, True)
            ValueMappingGrid.SetModified(False)
        End If
    End Sub

    ''' <summary>
    ''' itemType picks what is saved: 0 column mapping, 1 domains, 2 users, 3 permissions, 4 value
    ''' mapping; with prompt False no Yes/No box is shown and the save proceeds as if Yes was
    ''' chosen.
    ''' </summary>
    Private Sub SaveItem(ByVal itemKey As String, ByVal itemType As Integer, Optional ByVal prompt As Boolean = True)
        Try
            Dim CollRes As DialogResult
            If prompt Then
                CollRes = MessageBox.Show(App.Wizard.Strings2.SavePromptPrefix & itemKey & App.Wizard.Strings2.SavePromptSuffix, App.Wizard.Strings2.SavePromptTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                CollRes = DialogResult.Yes
            End If
            If CollRes = DialogResult.Yes Then
                Select Case itemType
                    Case 0
                        Dim ColGrp As New Dialogs.NewMappingDialog
                        Dim DestNde As System.Windows.Forms.TreeNode = Nothing
                        ' Saving the template never writes the template itself: the user names a
                        ' new mapping, a node for it is added under root 0, and the rows are saved
                        ' under the new name; cancelling the dialog leaves without saving, though
                        ' the Finally block still refreshes.
                        If (String.Equals(itemKey, App.Wizard.Strings2.TemplateMappingName, StringComparison.InvariantCultureIgnoreCase)) Then
                            ColGrp.Text = App.Wizard.Strings2.NewMappingTitle
                            If (ColGrp.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                                DestNde = New System.Windows.Forms.TreeNode(ColGrp.MappingName, 0, 0)
                                GroupTreeView.Nodes(0).Nodes.Add(DestNde)
                                metadataOptions = Pelvera.DocKIT.Controls.MappingSettings.Load(ColGrp.MappingName)
                                If settings IsNot Nothing Then
                                    settings.Save(ColGrp.MappingName)
                                End If
                            Else
                                Exit Sub
                            End If
                        Else
                            metadataOptions = Pelvera.DocKIT.Controls.MappingSettings.Load(itemKey)
                            If (settings IsNot Nothing) Then
                                settings.Save(itemKey)
                            End If
                        End If
                        ' columnList refers to the loaded mapping's own column collection, so
                        ' clearing and refilling it replaces the saved columns in place; only rows
                        ' in list view group 2 are written, reading sub-items 1, 2 and 3 as type,
                        ' source and default value.
                        columnList = metadataOptions.ColumnMapping.Columns
                        columnList.Clear()
                        Dim ColList As ListViewItem
                        Dim DestName, DestType, SourceName, DefValue As String
                        For Each ColList In MetadataListView.Groups(2).Items
                            DestName = ColList.Text
                            DestType = ColList.SubItems.Item(1).Text
                            SourceName = ColList.SubItems.Item(2).Text
                            DefValue = ColList.SubItems.Item(3).Text
                            columnList.Add(New Pelvera.DocKIT.Controls.MappingColumns(DestName, DestType, SourceName, DefValue))
                        Next
                        UpdateColumnGroup8()
                        UpdateColumnGroup1()
                        UpdateColumnGroup13()
                        UpdateColumnGroup6()
                        UpdateColumnGroup14()
                        UpdateColumnGroup7()
                        UpdateColumnGroup9()
                        UpdateColumnGroup2()
                        UpdateColumnGroup10()
                        UpdateColumnGroup3()
                        UpdateColumnGroup11()
                        UpdateColumnGroup4()
                        UpdateColumnGroup12()
                        UpdateColumnGroup5()
                        UpdateColumnGroup15()
                        metadataOptions.Save()
                        ' DestNde is set only on the template path, so only a newly created
                        ' mapping gets expanded and selected.
                        If Not DestNde Is Nothing Then
                            DestNde.ExpandAll()
                            GroupTreeView.SelectedNode = DestNde
                        End If
                    ' An empty grid blocks the save unless allowEmptyMappings is set; the user is
                    ' warned and the node is reselected under root 1, while the stored list is
                    ' then fully replaced from the table, passing column 1 as the first argument
                    ' and column 0 as the second.
                    Case 1
                        'Check for saving permission mapping without mapped values.
                        If DomainsGrid.Rows.Count = 0 AndAlso Not allowEmptyMappings Then
                            MessageBox.Show(App.Wizard.Strings2.EmptyDomainMappingPrefix & itemKey & App.Wizard.Strings2.EmptyMappingSuffix, App.Wizard.Strings2.DomainMappingTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ' If no child matches, FindChildNodeByText returns Nothing and the
                            ' tree is left with no selected node.
                            GroupTreeView.SelectedNode = FindChildNodeByText(GroupTreeView.Nodes(1), itemKey)
                            Exit Sub
                        End If
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(itemKey, False, True)
                        permissionsSettings.PermissionsMapping.DomainsList.Clear()
                        Dim DomainRow As DataRow
                        For Each DomainRow In domainsTable.Rows
                            permissionsSettings.PermissionsMapping.DomainsList.Add(New Pelvera.DocKIT.Controls.MappingDomains(DomainRow(1).ToString, DomainRow(0).ToString))
                        Next

                        permissionsSettings.Save(False, True)

                    ' Same rule as domains: an empty grid stops the save and reselects the node
                    ' under root 2, otherwise the users list is fully rebuilt from usersTable.
                    Case 2
                        'Check for saving permission mapping without mapped values.
                        If UsersGrid.Rows.Count = 0 AndAlso Not allowEmptyMappings Then
                            MessageBox.Show(App.Wizard.Strings2.EmptyUserMappingPrefix & itemKey & App.Wizard.Strings2.EmptyMappingSuffix, App.Wizard.Strings2.UserMappingTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            GroupTreeView.SelectedNode = FindChildNodeByText(GroupTreeView.Nodes(2), itemKey)
                            Exit Sub
                        End If
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(itemKey, True, False)
                        permissionsSettings.PermissionsMapping.UsersList.Clear()
                        Dim UserRow As DataRow
                        For Each UserRow In usersTable.Rows
                            permissionsSettings.PermissionsMapping.UsersList.Add(New Pelvera.DocKIT.Controls.MappingUsers(UserRow(1).ToString, UserRow(0).ToString))
                        Next
                        permissionsSettings.Save(True, False)

                    ' Permissions follow the same pattern under root 3, and also save the
                    ' overwrite check box state with the list.
                    Case 3
                        'Check for saving permission mapping without mapped values.
                        If PermissionsGrid.Rows.Count = 0 AndAlso Not allowEmptyMappings Then
                            MessageBox.Show(App.Wizard.Strings2.EmptyPermissionMappingPrefix & itemKey & App.Wizard.Strings2.EmptyMappingSuffix, App.Wizard.Strings2.PermissionMappingTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            GroupTreeView.SelectedNode = FindChildNodeByText(GroupTreeView.Nodes(3), itemKey)
                            Exit Sub
                        End If
                        permissionsSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(itemKey, False, False)
                        permissionsSettings.PermissionsMapping.PermissionsList.Clear()
                        Dim PermissionRow As DataRow
                        For Each PermissionRow In permissionsTable.Rows
                            permissionsSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.DocKIT.Controls.MappingPermissions(PermissionRow(1).ToString, PermissionRow(0).ToString))
                        Next
                        permissionsSettings.SetOverwritePermissions(OverwriteCheckBox.Checked)
                        permissionsSettings.Save(False, False)
                    ' The registry entry is created first if the name is new; if that fails, a
                    ' message is shown and nothing is saved.
                    Case 4
                        If (ValueMappingGrid.GetDataTable().Rows.Count = 0 AndAlso Not allowEmptyMappings) Then
                            MessageBox.Show(App.Wizard.Strings2.EmptyValueMappingPrefix & itemKey & App.Wizard.Strings2.EmptyMappingSuffix, App.Wizard.Strings2.ValueMappingTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            GroupTreeView.SelectedNode = FindChildNodeByText(GroupTreeView.Nodes(4), itemKey)
                            Exit Sub
                        End If
                        Try
                            If (Not (mappingRegistry.GetMappingNames().Contains(itemKey))) Then
                                mappingRegistry.AddMapping(itemKey)
                            End If
                        Catch ex As Exception
                            MessageBox.Show(App.Wizard.Strings2.CreateMappingErrorPrefix & itemKey & App.Wizard.Strings2.CreateMappingErrorSeparator & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        ' The stored pairs for this key are cleared and re-added from each grid
                        ' row by its source and destination columns, then saved, and AcceptChanges
                        ' resets the grid so IsModified reports False on the next node change.
                        valueMappingList.Clear()
                        mappingRegistry.ClearMapping(itemKey)
                        itemType = 1
                        Dim drRow As DataRow
                        For Each drRow In ValueMappingGrid.GetRows()
                            mappingRegistry.AddMapping(itemKey, drRow(App.Wizard.Strings2.SourceColumnName), drRow(App.Wizard.Strings2.DestinationColumnName))
                            itemType = itemType + 1
                        Next
                        mappingRegistry.Save()
                        ValueMappingGrid.AcceptChanges()
                End Select
            End If
        Catch ex As Exception
            ' Any failure during a save is written to the log only; the user sees no message for
            ' it.
            LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.LogSource, App.Wizard.Strings2.SaveErrorContext, ex.Message)
        Finally
            ' Runs even after an Exit Sub inside the Try, so every call, including a declined or
            ' blocked save, queues a list refresh.
            RaiseStatusChanged()
        End Try
    End Sub

    ''' <summary>
    ''' Searches only the parent's direct children and returns the first whose trimmed text equals
    ''' the given text with exact case; the search text itself is not trimmed, so a key with
    ''' surrounding spaces never matches.
    ''' </summary>
    Private Function FindChildNodeByText(ByVal parent As TreeNode, ByVal text As String) As TreeNode
        For Each node As TreeNode In parent.Nodes
            If String.Equals(node.Text.Trim(), text) Then Return node
        Next
        Return Nothing
    End Function

    Private Sub OnTreeKeyDown(ByVal sender As Object, ByVal args As KeyEventArgs)
        ' Delete works on currentItemKey rather than the selected node, and is ignored when that
        ' key names the default or template mapping, compared ignoring case.
        If ((args.KeyCode = Keys.Delete) AndAlso (Not (String.Equals(currentItemKey, App.Wizard.Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(currentItemKey, App.Wizard.Strings2.TemplateMappingName, StringComparison.InvariantCultureIgnoreCase)))) Then
            DeleteSelectedItem()
        End If
    End Sub

    Private Sub RaiseStatusChanged()
        ' The array has five elements, which is enough because a True flag makes the handler read
        ' only element 0.
        ProgressTracker.RunTask(Me, App.Wizard.Strings2.LoadItemsTask, New Object() {True, Nothing, Nothing, Nothing, Nothing})
    End Sub

End Class
End Namespace
