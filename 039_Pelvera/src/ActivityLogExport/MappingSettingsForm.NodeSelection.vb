' Reacts to selection in the settings tree by showing one tab page, setting which edit buttons are
' enabled, and loading the stored settings for the chosen node into the data tables behind that
' page. Root nodes mostly lead to a select-node page, while child nodes are routed by their
' parent's index, and the trimmed node text is the key for each store lookup. New child nodes are
' added through a dialog that picks the group, clears or seeds the matching table, commits the
' change and then selects the new node. The fields currentUserMapping, currentMappingSettings, the
' tables and isEditingNode are shared with the rest of the partial class, and SelectedNodeText and
' IsModified expose form state through IFormState.
Imports ExportWizard
Imports Logging
Imports Pelvera.XPlica

Namespace ActivityLogExport
    Partial Class MappingSettingsForm
        Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState

        ''' <summary>
        ''' This routine shows the settings page that belongs to the selected tree node.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e">The selected tree node</param>
        Private Sub OnTreeNodeSelected(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            ' This branch takes any root node except Domain, Users, Permissions, BCS and the column
            ' store, and shows the select-node page with editing disabled. Child nodes and those
            ' five roots go to the Else branch.
            If (Not String.Equals(e.Node.Text, Strings2.SETTINGS_Domain(), StringComparison.InvariantCultureIgnoreCase) AndAlso _
                 Not String.Equals(e.Node.Text, Strings2.SETTINGS_Users(), StringComparison.InvariantCultureIgnoreCase) AndAlso _
                    Not String.Equals(e.Node.Text, Strings2.SETTINGS_Permissions(), StringComparison.InvariantCultureIgnoreCase) AndAlso _
                     e.Node.Index <> BcsNodeIndex AndAlso e.Node.Index <> ColumnStoreNodeIndex AndAlso _
                     e.Node.Parent Is Nothing) Then

                ' A bare root category has no mapping of its own, so all three node buttons are
                ' switched off before the select-node page is shown.
                DeleteNodeButton.Enabled = False
                DeleteAllNodesButton.Enabled = False
                EditNodeButton.Enabled = False

                SettingsTypeLabel.Text = (Strings2.SETTINGS_Select_Node())

                Dim index = e.Node.Index

                ' Page 9 is SelectNodeTabPage in ShowTabPage.
                ShowTabPage(9)

            Else

                ' All three buttons start enabled here. The check below turns both delete buttons
                ' off again for the four named nodes, but Edit stays on.
                DeleteNodeButton.Enabled = True
                DeleteAllNodesButton.Enabled = True
                EditNodeButton.Enabled = True

                ' A match on any of the four names shows the bare trimmed name in the label. Any
                ' other node gets the mapping prefix instead; for example, a child named " Sales "
                ' shows the prefix followed by "Sales".
                If String.Equals(e.Node.Text, Strings2.SETTINGS_Domain(), StringComparison.InvariantCultureIgnoreCase) Or _
                    String.Equals(e.Node.Text, Strings2.SETTINGS_Permissions(), StringComparison.InvariantCultureIgnoreCase) Or _
                        String.Equals(e.Node.Text, Strings2.SETTINGS_Users(), StringComparison.InvariantCultureIgnoreCase) Or _
                         String.Equals(e.Node.Text, Strings2.SETTINGS_Bulk_Attribute_Change(), StringComparison.InvariantCultureIgnoreCase) Then

                    DeleteAllNodesButton.Enabled = False
                    DeleteNodeButton.Enabled = False

                    SettingsTypeLabel.Text = e.Node.Text.Trim()
                Else

                    SettingsTypeLabel.Text = Strings2.SETTINGS_Mapping() + e.Node.Text.Trim()

                End If

                ' Only the BCS and column-store roots change the page here. The Domain, Users and
                ' Permissions roots leave whatever tab page was already showing.
                If e.Node.Parent Is Nothing Then

                    If e.Node.Index = BcsNodeIndex Then
                        ShowTabPage(4)

                    ElseIf e.Node.Index <> ListTemplateNodeIndex AndAlso e.Node.Index = ColumnStoreNodeIndex Then
                        ShowTabPage(6)
                        ' The column mapping store is fetched again on every selection of this
                        ' root, which replaces the previous columnMappingStore.
                        columnMappingStore = ColumnStoreManager.Retrieve()
                        processStatusUpdater.ReportStatus(Me, Strings2.SETTINGS_Append_List_Column_Page_Text(), Nothing)
                    End If

                Else

                    ' Child nodes are dispatched on their parent's index. A parent index that
                    ' matches no case changes neither the page nor the tables.
                    Select Case e.Node.Parent.Index

                        Case DomainNodeIndex 'Domain Node
                            ShowTabPage(0)

                            DetailTextBox.Text = ""
                            SearchTextBox.Text = ""
                            ' The three boolean arguments differ between the domain, user and
                            ' permission branches: False/True/False here, True/False/False for
                            ' users and False/False/True for permissions.
                            currentUserMapping = UserMappingSettings.Retrieve(e.Node.Text.Trim(), False, True, False)
                            ItemsListView.Items.Clear()
                            ItemsListView.Visible = False
                            ' Each link label is set to the inverse of its list's visibility. With
                            ' both lists hidden, both labels are visible.
                            FirstLinkLabel.Visible = Not ItemsListView.Visible
                            SelectionListView.Items.Clear()
                            SelectionListView.Visible = False
                            SecondLinkLabel.Visible = Not SelectionListView.Visible
                            ' The table is emptied before the stored pairs are upserted, so
                            ' selecting the same node twice does not duplicate rows.
                            domainTable.Rows.Clear()

                            For Each mapData As MappingDomains In currentUserMapping.PermissionsMapping.DomainsList
                                UpsertMappingRow(mapData.Source, mapData.Destination)
                            Next

                        Case UserNodeIndex 'User Node
                            ShowTabPage(1)

                            ModeComboBox.Text = ""
                            FilterTextBox.Text = ""

                            currentUserMapping = UserMappingSettings.Retrieve(e.Node.Text.Trim(), True, False, False)

                            RecentListView.Items.Clear()
                            RecentListView.Visible = False
                            ' This is the same pairing as in the domain branch: hiding a list
                            ' shows the panel that goes with it.
                            ContentHostPanel.Visible = Not RecentListView.Visible
                            HistoryListView.Items.Clear()
                            HistoryListView.Visible = False
                            HistoryPanel.Visible = Not HistoryListView.Visible
                            ' The user table is cleared first. Each stored source/destination pair
                            ' then goes through UpsertSettingRow.
                            userTable.Rows.Clear()

                            For Each mapData As MappingUsers In currentUserMapping.PermissionsMapping.UsersList
                                UpsertSettingRow(mapData.Source, mapData.Destination)
                            Next

                        Case PermissionNodeIndex 'Permission Node
                            ShowTabPage(10)
                            ' These checks read the tree's selected node through SelectedNodeText,
                            ' not e.Node. On the Default node the list and button panels are disabled.
                            If String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase) Then
                                ListPanel.Enabled = False
                                ButtonPanel.Enabled = False
                            Else
                                ButtonPanel.Enabled = True

                                ListPanel.Enabled = True
                            End If
                            ' Clearing the selection in both list views means no earlier selection
                            ' carries over to the newly chosen permission node.
                            ClearListViewSelection(TargetListView)
                            ClearListViewSelection(SourceListView)
                            PasswordTextBox.Focus()
                            PasswordTextBox.Text = ""
                            UrlTextBox.Text = ""
                            currentUserMapping = UserMappingSettings.Retrieve(e.Node.Text.Trim(), False, False, True)
                            permissionTable.Rows.Clear()
                            For Each mapData As MappingPermissions In currentUserMapping.PermissionsMapping.PermissionsList
                                UpsertFilterRow(mapData.Source, mapData.Destination)
                            Next

                            ' AcceptChanges marks the loaded rows as unchanged, so only edits made
                            ' after loading count as pending changes in the table.
                            permissionTable.AcceptChanges()

                            ' Run and Save depend on the row count of SiteListGrid, not on how
                            ' many permission rows were just loaded.
                            RunButton.Enabled = SiteListGrid.Rows.Count > 0

                            SaveButton.Enabled = SiteListGrid.Rows.Count > 0

                        Case MappingNodeIndex 'Mapping Node 

                            ShowTabPage(3)
                            ' The Default and System nodes are shown with their add and remove
                            ' buttons disabled.
                            If String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase) OrElse _
                                String.Equals(SelectedNodeText, Strings2.SETTINGS_System_Node(), StringComparison.InvariantCultureIgnoreCase) Then
                                MappingAddButton.Enabled = False
                                MappingRemoveButton.Enabled = False
                            Else
                                MappingAddButton.Enabled = True
                                MappingRemoveButton.Enabled = True
                            End If
                            ' The settings are fetched by trimmed node text, and
                            ' PopulateMetadataItems runs before the stored column mappings are
                            ' applied one by one through UpdateListItem.
                            currentMappingSettings = MappingSettings.Retrieve(e.Node.Text.Trim())
                            PopulateMetadataItems()

                            For Each colMap As MappingColumns In currentMappingSettings.ColumnMapping.columns
                                UpdateListItem(colMap.Destination, colMap.type, colMap.Source, False, colMap.DefaultValue)
                            Next

                        Case BcsNodeIndex 'Business Connectivity Service node
                            ShowTabPage(4)
                            ' These first three assignments depend only on the Default check. The
                            ' block after LoadColumnRows overrides Edit and Delete using the
                            ' loaded row count, while Import keeps this value.
                            EditColumnRowButton.Enabled = Not String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase)
                            DeleteColumnRowButton.Enabled = Not String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase)
                            ImportColumnRowsButton.Enabled = Not String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase)
                            ' True clears the column row table before the node's stored rows are
                            ' loaded.
                            LoadColumnRows(e.Node.Text.Trim(), True)

                            ' On a non-Default node, Edit and Delete are on only when the grid has
                            ' rows. For example, a node with zero stored rows gets Export and
                            ' Clear on and Edit and Delete off.
                            If Not String.Equals(SelectedNodeText, Strings2.SETTINGS_Default_Node(), StringComparison.InvariantCultureIgnoreCase) Then
                                ExportColumnRowsButton.Enabled = True
                                ClearColumnRowsButton.Enabled = True
                                ColumnRowsGrid.Enabled = True
                                EditColumnRowButton.Enabled = ColumnRowsGrid.Rows.Count > 0
                                DeleteColumnRowButton.Enabled = ColumnRowsGrid.Rows.Count > 0
                            Else
                                EditColumnRowButton.Enabled = False
                                DeleteColumnRowButton.Enabled = False
                                ExportColumnRowsButton.Enabled = False
                                ClearColumnRowsButton.Enabled = False
                                ColumnRowsGrid.Enabled = False
                            End If
                            ' The add button gets its attribute caption, and both input boxes are
                            ' emptied so a fresh entry can start.
                            AddColumnRowButton.Text = Strings2.SETTINGS_Add_Attribute_Button_Text()
                            AddColumnRowButton.Focus()
                            ColumnNameTextBox.Text = ""
                            ColumnValueTextBox.Text = ""

                        Case BulkAttributeNodeIndex 'Bulk Attribute Change node
                            ShowTabPage(7)
                            ' The option table is cleared before loading so that the duplicate
                            ' check below only sees rows from this node.
                            columnOptionTable.Rows.Clear()
                            currentColumnOptions = ColumnCreationOptionsmanager.Retrieve(e.Node.Text.Trim())

                            Dim existingRow As DataRow = Nothing
                            ' Options are keyed by the pair of source column and source list URL.
                            ' The inner scan looks for a row that already has the same pair, and a
                            ' row is added only when none is found, so the first option with a
                            ' given pair wins.
                            For Each colOption As ColumnOptions In currentColumnOptions.columnOption.columns
                                existingRow = Nothing
                                For Each targetRow As DataRow In columnOptionTable.Rows
                                    If targetRow(Strings2.DESTINATION_SOURCE_COLUMN()) = colOption.sourceColumn AndAlso _
                                        targetRow(Strings2.DESTINATION_SOURCE_LIST_URL()) = colOption.SourceListUrl Then
                                        existingRow = targetRow
                                    End If
                                Next
                                If existingRow Is Nothing Then
                                    existingRow = columnOptionTable.NewRow()
                                    existingRow(Strings2.DESTINATION_SOURCE_LIST_URL()) = colOption.SourceListUrl
                                    existingRow(Strings2.DESTINATION_SOURCE_COLUMN()) = colOption.sourceColumn
                                    existingRow(Strings2.DESTINATION_SOURCE_TYPE()) = colOption.sourceType
                                    ' The stored value is built by source type. A BCS column gives
                                    ' lookup list + separator + value, and a taxonomy column gives
                                    ' term store + separator + term group + separator + value. Any
                                    ' other type gives external content type + separator + value;
                                    ' for example, store S, group G and value V become S,
                                    ' separator, G, separator, V.
                                    If colOption.sourceType = Strings2.BCS_COLUMN_TYPE() Then
                                        existingRow(Strings2.DESTINATION_VALUE()) = colOption.TargetLookupList + Strings2.SEARCH_SEPERATOR() + colOption.TargetValue
                                    ElseIf colOption.sourceType = Strings2.TAXONOMY_COLUMN_TYPE() Then
                                        existingRow(Strings2.DESTINATION_VALUE()) = colOption.TargetTermStoreName + Strings2.SEARCH_SEPERATOR() + colOption.TargetTermGroup + Strings2.SEARCH_SEPERATOR() + colOption.TargetValue
                                    Else
                                        existingRow(Strings2.DESTINATION_VALUE()) = colOption.TargetExternalContentType + Strings2.SEARCH_SEPERATOR() + colOption.TargetValue
                                    End If

                                    columnOptionTable.Rows.Add(existingRow)
                                    ' existingRow is reset after the add, and it is also reset at
                                    ' the top of each outer pass, so no row carries over to the
                                    ' next option.
                                    existingRow = Nothing
                                End If
                            Next

                            columnOptionTable.AcceptChanges()
                            ' Edit and Delete for column options follow the row count of
                            ' UserMappingGrid.
                            EditColumnOptionButton.Enabled = UserMappingGrid.Rows.Count > 0
                            DeleteColumnOptionButton.Enabled = UserMappingGrid.Rows.Count > 0
                        Case ListTemplateNodeIndex ' List template 
                            ShowTabPage(8)
                            templateTable.Rows.Clear()
                            currentTemplateOptions = ListTemplateOptionsManager.Retrieve(e.Node.Text.Trim())

                            ' Each template pair becomes one row. Each name is added to its combo
                            ' box only if Contains does not find it already there.
                            For Each templateData As TemplatePair In currentTemplateOptions.Templates.MappedTemplates
                                Dim row As DataRow = templateTable.NewRow()
                                row(Strings2.SOURCELIST_Template()) = templateData.SourceListTemplate
                                row(Strings2.TargetList_Template()) = templateData.TargetListTemplate

                                ' Items are never removed from these combo boxes here, so names
                                ' from earlier selections remain in the lists.
                                If ListComboBox.Items.Contains(templateData.SourceListTemplate) = False Then
                                    ListComboBox.Items.Add(templateData.SourceListTemplate)
                                End If

                                If SiteComboBox.Items.Contains(templateData.TargetListTemplate) = False Then
                                    SiteComboBox.Items.Add(templateData.TargetListTemplate)
                                End If

                                templateTable.Rows.Add(row)
                            Next
                            ListComboBox.Text = ""
                            SiteComboBox.Text = ""
                            ' Accepting after the fill makes the loaded template rows the
                            ' unchanged baseline. Edit and Delete are then enabled only when the
                            ' grid shows at least one row.
                            templateTable.AcceptChanges()

                            EditTemplateButton.Enabled = TemplateGrid.Rows.Count > 0
                            DeleteTemplateButton.Enabled = TemplateGrid.Rows.Count > 0
                            AddTemplateButton.Text = Strings2.SETTINGS_Approval_Process_Mapping_Add_Button_Text()
                            AddTemplateButton.Focus()

                    End Select
                End If
            End If

            ' Focus goes back to the tree at the end of every path through the handler.
            SettingsTreeView.Focus()
        End Sub

        ''' <summary>
        ''' This routine loads the stored column rows of a node into the column row table.
        ''' </summary>
        ''' <param name="nodeName">Name of the node whose rows are loaded</param>
        ''' <param name="clearRows">Whether the table is cleared first</param>
        Private Sub LoadColumnRows(ByVal nodeName As String, Optional ByVal clearRows As Boolean = True)
            ' With clearRows False, the found rows are appended after any rows already in the
            ' table.
            If clearRows Then
                columnRowTable.Clear()
            End If
            ' A Nothing result and an empty array both leave the table unchanged, apart from the
            ' optional clear above.
            Dim foundRows As DataRow() = ColumnDataStore.GetRows(nodeName)
            If foundRows IsNot Nothing Then
                If foundRows.Length > 0 Then
                    ' The key counter is incremented before each assignment, so keys run 1..n and
                    ' restart at 1 on every call, even when appending. Three found rows get keys
                    ' 1, 2 and 3.
                    Dim count As Double = 0D
                    For Each row As DataRow In foundRows
                        ' currentColumnRow is a field, so after the loop it still refers to the
                        ' last row added.
                        currentColumnRow = columnRowTable.NewRow()
                        count = count + 1
                        currentColumnRow(Strings2.DataColumnKey()) = count
                        currentColumnRow(Strings2.DESTINATION_ManagedProperty()) = row(Strings2.DESTINATION_ManagedProperty())
                        currentColumnRow(Strings2.VALUE_Value()) = row(Strings2.VALUE_Value())
                        columnRowTable.Rows.Add(currentColumnRow)
                    Next
                End If
            End If
            ' AcceptChanges makes the loaded rows the unchanged baseline for later edits.
            columnRowTable.AcceptChanges()
        End Sub

        ''' <summary>
        ''' This routine shows the tab page that belongs to the given page number
        ''' </summary>
        ''' <param name="pageIndex"></param>
        Private Sub ShowTabPage(ByVal pageIndex As Integer)

            Me.SettingsTabControl.PerformLayout()
            ' Every case clears all tab pages before adding one, so the control always holds
            ' exactly one page. Page 2, and any number not listed (such as 5 or 11), shows
            ' DefaultTabPage.
            Select Case pageIndex
                Case 0 'Domain Mapping
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(DomainTabPage)
                Case 1 'User Mapping Page
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(UserTabPage)
                Case 2
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(DefaultTabPage)
                Case 3 'List Mapping Page
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(MappingTabPage)
                Case 4 'Business Connectivity Service List 
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(BcsTabPage)
                Case 6 'Column Mapping Page
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(ColumnStoreTabPage)
                Case 7 'Bulk Attribute Change
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(BulkAttributeTabPage)
                Case 8 'List Template Mapping
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(ListTemplateTabPage)
                Case 9 'Select Node Page
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(SelectNodeTabPage)
                Case 10 'Permission Template Page
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(PermissionTabPage)
                Case Else
                    Me.SettingsTabControl.TabPages.Clear()
                    SettingsTabControl.TabPages.Add(DefaultTabPage)
            End Select
            Me.SettingsTabControl.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' This routine is used when a new node is to be added under the selected tree node
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub OnAddItemClicked(ByVal sender As Object, ByVal e As EventArgs)
            ' isEditingNode is set for the duration of the add. The Finally block resets it and
            ' calls NotifyProcessCompleted on both success and failure.
            Try
                isEditingNode = True

                Dim index As Integer
                ' The root category index is taken from the selected node. A child under the Users
                ' root yields that root's index, and a selected root yields its own index.
                If SettingsTreeView.SelectedNode.Parent IsNot Nothing Then
                    index = SettingsTreeView.SelectedNode.Parent.Index
                Else
                    ' If no node is selected, SelectedNode is Nothing, the access throws, and the
                    ' Catch block logs only the exception message.
                    index = SettingsTreeView.SelectedNode.Index
                End If

                CreateNewNode(index)
                ' Exit Sub inside Try still runs the Finally block.
                Exit Sub

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LOG_SOURCE_TOOL(), Strings2.LOG_CATEGORY_ERROR(), ex.Message)
            Finally
                isEditingNode = False
                NotifyProcessCompleted()
            End Try
        End Sub

        ''' <summary>
        ''' This routine asks the user for a new mapping set and adds it as a node under the given root node
        ''' </summary>
        ''' <param name="nodeIndex"></param>
        Private Sub CreateNewNode(ByVal nodeIndex As Integer)
            ' The flag is set again here so it also holds when this method is called directly. It
            ' is cleared at the end, and when called from OnAddItemClicked, that Finally clears it
            ' as well if an exception occurs.
            isEditingNode = True
            ' The dialog receives the root index. Nothing is added unless it returns OK.
            Dim optionsDialog As New MetadataViewer.MappingOptionsForm(nodeIndex)
            If (optionsDialog.ShowDialog(Me) = DialogResult.OK) Then
                ' The branch is chosen by the group name returned from the dialog. A name that
                ' matches no case adds no node, but the status report after End Select still runs.
                Select Case optionsDialog.SelectedGroupName
                    Case Strings2.SETTINGS_Domain_Mapping()

                        'Add a new domain mapping to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 2, 12)

                        ' ImageIndex and SelectedImageIndex are both set to 15, which replaces the
                        ' image values passed to the constructor.
                        newNode.ImageIndex = 15
                        newNode.SelectedImageIndex = 15

                        ' The tag is the entered name with the replace text removed, while the
                        ' visible Text keeps the full name.
                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")

                        SettingsTreeView.Nodes(DomainNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(DomainNodeIndex).ExpandAll()

                        SearchTextBox.Text = ""
                        DetailTextBox.Text = ""
                        domainTable.Clear()

                        ' Only the domain branch reloads the lists, after the domain inputs and
                        ' table are cleared.
                        ReloadLists()

                        ' The new name is committed under the domain root. SelectedNode is set
                        ' only after the commit, so the tree moves to the node as the last step.
                        CommitMappingChanges(optionsDialog.SavedDestinationName, DomainNodeIndex, False)
                        SettingsTreeView.SelectedNode = newNode

                    Case Strings2.SETTINGS_User_Mapping()
                        'Add a new user mapping to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 3, mappingNodeSelectedImage)

                        newNode.ImageIndex = 15
                        newNode.SelectedImageIndex = 15

                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")

                        SettingsTreeView.Nodes(UserNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(UserNodeIndex).ExpandAll()

                        FilterTextBox.Text = ""
                        ModeComboBox.Text = ""
                        userTable.Clear()

                        ' The user table was cleared above, so the commit happens with an empty
                        ' user table.
                        CommitMappingChanges(optionsDialog.SavedDestinationName, UserNodeIndex, False)

                        SettingsTreeView.SelectedNode = newNode

                    Case Strings2.SETTINGS_Permission()
                        'Add a new permission mapping to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 3, mappingNodeSelectedImage)

                        newNode.ImageIndex = 15
                        newNode.SelectedImageIndex = 15

                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")

                        SettingsTreeView.Nodes(PermissionNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(PermissionNodeIndex).ExpandAll()

                        FilterTextBox.Text = ""
                        ModeComboBox.Text = ""
                        ' A new permission node starts with four fixed rows: Add, Remove, Modify
                        ' and Break. Each row has the action in column 0 and its description in
                        ' column 1.
                        Dim row As DataRow
                        permissionTable.Clear()
                        row = permissionTable.NewRow()
                        row(0) = Strings2.SETTINGS_Add()
                        row(1) = Strings2.SETTINGS_Add_Single_Permission()
                        permissionTable.Rows.Add(row)
                        ' Accepting after each row leaves all four seeded rows in the unchanged
                        ' state.
                        permissionTable.AcceptChanges()

                        row = permissionTable.NewRow()
                        row(0) = Strings2.SETTINGS_Remove()
                        row(1) = Strings2.SETTINGS_Remove_Single_Permission()
                        permissionTable.Rows.Add(row)
                        permissionTable.AcceptChanges()

                        row = permissionTable.NewRow()
                        row(0) = Strings2.SETTINGS_Modify()
                        row(1) = Strings2.SETTINGS_Modify_Single_Permissions_Level()
                        permissionTable.Rows.Add(row)
                        permissionTable.AcceptChanges()

                        row = permissionTable.NewRow()
                        row(0) = Strings2.SETTINGS_Break()
                        row(1) = Strings2.SETTINGS_Break_Inheritance_Add_Unique_Permissions()
                        permissionTable.Rows.Add(row)
                        permissionTable.AcceptChanges()

                        ' The commit runs after the four default rows are in the table.
                        CommitMappingChanges(optionsDialog.SavedDestinationName, PermissionNodeIndex, False)

                        SettingsTreeView.SelectedNode = newNode
                    Case Strings2.SETTINGS_List_Mapping()
                        'Add a new list mapping to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 4, 14)

                        newNode.ImageIndex = 15
                        newNode.SelectedImageIndex = 15

                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")

                        SettingsTreeView.Nodes(MappingNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(MappingNodeIndex).ExpandAll()
                        ' Mapping settings are fetched with an empty name, and the metadata items
                        ' are populated before the commit.
                        currentMappingSettings = MappingSettings.Retrieve("")
                        PopulateMetadataItems()
                        CommitMappingChanges(optionsDialog.SavedDestinationName, MappingNodeIndex, False)

                        SettingsTreeView.SelectedNode = newNode
                    Case Strings2.SETTINGS_Business_Connectivity_Service()
                        'Add a new object to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 5, 15)

                        newNode.ImageIndex = 15
                        newNode.SelectedImageIndex = 15
                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")
                        SettingsTreeView.Nodes(BcsNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(BcsNodeIndex).ExpandAll()
                        ' After the clear, the Default node's rows are loaded with clearRows
                        ' False, so the new BCS node starts with a copy of them, keyed 1..n.
                        columnRowTable.Clear()
                        LoadColumnRows(Strings2.SETTINGS_Default_Node(), False)
                        CommitMappingChanges(optionsDialog.SavedDestinationName, BcsNodeIndex, False)
                        ColumnNameTextBox.Text = String.Empty
                        ColumnValueTextBox.Text = String.Empty
                        ' The add button gets the plain add caption, unlike the attribute caption
                        ' set when a BCS child is selected.
                        AddColumnRowButton.Text = Strings2.SETTINGS_Add_Button_Text()
                        SettingsTreeView.SelectedNode = newNode
                    Case Strings2.SETTINGS_Bulk_Attribute_Change()
                        'Add a new object to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 7, 17)

                        newNode.ImageIndex = 15

                        newNode.SelectedImageIndex = 15
                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")
                        SettingsTreeView.Nodes(BulkAttributeNodeIndex).Nodes.Add(newNode)

                        SettingsTreeView.Nodes(BulkAttributeNodeIndex).ExpandAll()
                        ' The new bulk-attribute node starts with an empty option table.
                        columnOptionTable.Clear()
                        CommitMappingChanges(optionsDialog.SavedDestinationName, BulkAttributeNodeIndex, False)
                        SettingsTreeView.SelectedNode = newNode
                    Case Strings2.SETTINGS_List_Template()
                        'Add a new object to the tree view
                        Dim newNode As New System.Windows.Forms.TreeNode(optionsDialog.SavedDestinationName, 8, 18)

                        newNode.ImageIndex = 15

                        newNode.SelectedImageIndex = 15
                        newNode.Tag = optionsDialog.SavedDestinationName.Replace(Strings2.SETTINGS_Tag_Replace_Text(), "")
                        SettingsTreeView.Nodes(ListTemplateNodeIndex).Nodes.Add(newNode)
                        SettingsTreeView.Nodes(ListTemplateNodeIndex).ExpandAll()
                        ' The template table is emptied, so the template Edit and Delete buttons
                        ' are switched off below.
                        templateTable.Clear()
                        CommitMappingChanges(optionsDialog.SavedDestinationName, ListTemplateNodeIndex, False)
                        AddTemplateButton.Text = Strings2.SETTINGS_Approval_Process_Mapping_Add_Button_Text()
                        SettingsTreeView.SelectedNode = newNode
                        DeleteTemplateButton.Enabled = False
                        EditTemplateButton.Enabled = False
                End Select
                'Report the created tree node
                processStatusUpdater.ReportStatus(Me, Strings2.SETTINGS_Node_Created_Status(), New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
            Else
                ' On any result other than OK, the only action is refreshing LoginBrowser.
                LoginBrowser.Refresh()
            End If
            isEditingNode = False

        End Sub

        ''' <summary>
        ''' The text of the selected tree node
        ''' </summary>
        Public ReadOnly Property SelectedNodeText() As String Implements AppHost.IFormState.SelectedNodeText
            Get
                ' This returns the tree's selected node text untrimmed, and it throws if no node
                ' is selected. The Default and System comparisons in the selection handler use
                ' this value.
                Return SettingsTreeView.SelectedNode.Text
            End Get
        End Property

        ''' <summary>
        ''' IsModified reads and writes modifiedFlag directly, with no other side effect.
        ''' </summary>
        Public Property IsModified() As Boolean Implements AppHost.IFormState.IsModified
            Get
                Return modifiedFlag
            End Get
            Set(ByVal value As Boolean)
                modifiedFlag = value
            End Set
        End Property
    End Class
End Namespace
