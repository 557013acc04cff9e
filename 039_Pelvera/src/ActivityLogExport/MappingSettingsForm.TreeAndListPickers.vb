' Manages the settings form's navigation tree and its picker lists. AddTreeNode copies the
' selected settings item under a new name, and the overview list selects the tree node that
' matches a clicked item. Editing the single-report mapping table sets IsReportChange and
' IsClearConstituentChanges, and SaveChangedMappings reads those flag pairs to pass each dirty
' category to CommitMappingChanges before the tree selection moves. The picker handlers fill
' RecentListView or HistoryListView from dialogs and show each list or its placeholder panel
' depending on whether it has items. Checked items in ItemsListView are joined into DetailTextBox.
Imports System.IO

Imports Pelvera.XPlica

Imports AppHost
Imports Logging
Imports MetadataViewer

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Inherits System.Windows.Forms.Form
    Implements IColumnEditor, IColumnPage, IFormState

    ''' <summary>
    ''' Adds a copy of the selected node.
    ''' It will display an input box to enter the text for the new node and add the node.
    ''' </summary>
    Private Sub AddTreeNode(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The selected node must be a child node, because its Parent is read here, before the Try,
        ' and the parent's Index decides which settings category is copied. The dialog starts with
        ' the current name so the user can edit it into the new one.
        Dim frm As New DestinationNameForm(NavigationTreeView.SelectedNode.Text, False, NavigationTreeView.SelectedNode.Parent.Index)
        ' Set only for template-directory copies, which are written through ColumnDataStore, so
        ' the file copy below is skipped for them.
        Dim isFolderPresent As Boolean = False

        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Try

                Dim FileName As String = String.Empty
                Dim CopiedFileName As String = String.Empty
                Dim FielAccessDetails As DataRow()

                'specifying the File name
                If NavigationTreeView.SelectedNode.Parent.Index = ListNodeIndex Then
                    ' Each file category builds two paths from the same folder and extension: the
                    ' source comes from the node's trimmed text and the target from the entered
                    ' name. For example, a node "Weekly " under Lists copies lists folder +
                    ' separator + "Weekly" + mapping extension to the same folder under the new
                    ' name.
                    FileName = AccountSettingsStore.GetListsFolder() + ExportWizard.Strings2.PathSeparator() + NavigationTreeView.SelectedNode.Text.Trim() + ExportWizard.Strings2.MappingFileExtension()
                    CopiedFileName = AccountSettingsStore.GetListsFolder() + ExportWizard.Strings2.PathSeparator() + frm.DestinationName + ExportWizard.Strings2.MappingFileExtension()
                ElseIf NavigationTreeView.SelectedNode.Parent.Index = ReportNodeIndex Then
                    FileName = AccountSettingsStore.GetReportsFolder() + ExportWizard.Strings2.PathSeparator() + NavigationTreeView.SelectedNode.Text.Trim() + ExportWizard.Strings2.MappingFileExtension()
                    CopiedFileName = AccountSettingsStore.GetReportsFolder() + ExportWizard.Strings2.PathSeparator() + frm.DestinationName + ExportWizard.Strings2.MappingFileExtension()
                ElseIf NavigationTreeView.SelectedNode.Parent.Index = MappingNodeIndex Then
                    FileName = AccountSettingsStore.GetMappingsFolder() + ExportWizard.Strings2.PathSeparator() + NavigationTreeView.SelectedNode.Text.Trim() + ExportWizard.Strings2.MappingFileExtension()
                    CopiedFileName = AccountSettingsStore.GetMappingsFolder() + ExportWizard.Strings2.PathSeparator() + frm.DestinationName + ExportWizard.Strings2.MappingFileExtension()

                ElseIf NavigationTreeView.SelectedNode.Parent.Index = TemplateDirectoryNodeIndex Then
                    ' Template directories are stored as store entries rather than files: the
                    ' source folder's name/value rows are read first, then the destination entry
                    ' and its folder start are written, then each row is rewritten under the
                    ' destination name, and Save persists the store.
                    FielAccessDetails = ColumnDataStore.GetFolderEntries(NavigationTreeView.SelectedNode.Text.Trim())
                    isFolderPresent = True
                    ColumnDataStore.WriteEntry(frm.DestinationName)
                    ColumnDataStore.WriteFolderStart(frm.DestinationName)

                    'Write each of the file access details
                    For Each CurrentFileAccessDetail As DataRow In FielAccessDetails
                        ColumnDataStore.WriteEntry(frm.DestinationName, CurrentFileAccessDetail(ExportWizard.Strings2.TemplateNameColumn()).ToString(), CurrentFileAccessDetail(ExportWizard.Strings2.TemplateValueColumn()).ToString())
                    Next

                    ColumnDataStore.Save()

                ElseIf NavigationTreeView.SelectedNode.Parent.Index = ColumnOptionsNodeIndex Then
                    ' Column options and list template options use the options extension instead
                    ' of the mapping extension.
                    FileName = AccountSettingsStore.GetColumnOptionsFolder() + ExportWizard.Strings2.PathSeparator() + NavigationTreeView.SelectedNode.Text.Trim() + ExportWizard.Strings2.OptionsFileExtension()
                    CopiedFileName = AccountSettingsStore.GetColumnOptionsFolder() + ExportWizard.Strings2.PathSeparator() + frm.DestinationName + ExportWizard.Strings2.OptionsFileExtension()
                ElseIf NavigationTreeView.SelectedNode.Parent.Index = ListTemplateOptionsNodeIndex Then
                    FileName = AccountSettingsStore.GetListTemplateOptionsFolder() + ExportWizard.Strings2.PathSeparator() + NavigationTreeView.SelectedNode.Text.Trim() + ExportWizard.Strings2.OptionsFileExtension()
                    CopiedFileName = AccountSettingsStore.GetListTemplateOptionsFolder() + ExportWizard.Strings2.PathSeparator() + frm.DestinationName + ExportWizard.Strings2.OptionsFileExtension()
                End If

                If NavigationTreeView.SelectedNode.Parent.Index >= 0 Then
                    ' The copy overwrites any existing file with the target name. A failed copy is
                    ' only logged, and the rename and save steps below still run.
                    If File.Exists(FileName) And (Not isFolderPresent) Then
                        Dim SourceFileInfo As FileInfo
                        Try
                            SourceFileInfo = New FileInfo(FileName)
                            File.Copy(SourceFileInfo.FullName, CopiedFileName, True)
                        Catch ex As Exception
                            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.AddNodeLogCategory(), ExportWizard.Strings2.AddNodeLogSource(), ExportWizard.Strings2.AddNodeErrorText(), ex.Message)
                        Finally
                            SourceFileInfo = Nothing
                        End Try
                    End If

                    ' Report, list and preference items are saved from the in-memory
                    ' currentMappings. Exactly one of the three flags passed to Save is True; a
                    ' report copy calls Save(True, False, False). No file path is built for
                    ' preferences, so for them this save is the only copy made.
                    If NavigationTreeView.SelectedNode.Parent.Index = ReportNodeIndex Or NavigationTreeView.SelectedNode.Parent.Index = ListNodeIndex Or NavigationTreeView.SelectedNode.Parent.Index = PreferenceNodeIndex Then
                        currentMappings.Rename(frm.DestinationName)
                        currentMappings.Save(IIf(NavigationTreeView.SelectedNode.Parent.Index = ReportNodeIndex, True, False), IIf(NavigationTreeView.SelectedNode.Parent.Index = ListNodeIndex, True, False), IIf(NavigationTreeView.SelectedNode.Parent.Index = PreferenceNodeIndex, True, False))
                    ElseIf NavigationTreeView.SelectedNode.Parent.Index = MappingNodeIndex Then
                        ' These categories reload the item named by SelectedNodeText, rename it
                        ' and save it, so the new copy is written from the loaded object rather
                        ' than from edits held on the form.
                        currentMappingSettings = MappingSettings.Load(SelectedNodeText)
                        currentMappingSettings.Rename(frm.DestinationName)
                        currentMappingSettings.Save()

                    ElseIf NavigationTreeView.SelectedNode.Parent.Index = ColumnOptionsNodeIndex Then
                        currentColumnOptions = ColumnCreationOptionsmanager.Load(SelectedNodeText)
                        currentColumnOptions.Rename(frm.DestinationName)
                        currentColumnOptions.Save()
                    ElseIf NavigationTreeView.SelectedNode.Parent.Index = ListTemplateOptionsNodeIndex Then
                        currentListTemplateOptions = ListTemplateOptionsManager.Load(SelectedNodeText)
                        currentListTemplateOptions.Rename(frm.DestinationName)
                        currentListTemplateOptions.Save()
                    End If
                End If

                ' The new node reuses the source's image for both its normal and selected image
                ' and keeps the name in Tag. It is added to the top-level node at the parent's
                ' index, which is the parent itself when the parent is a root node, and is then
                ' selected.
                Dim newNode As TreeNode = New TreeNode(frm.DestinationName, NavigationTreeView.SelectedNode.ImageIndex, NavigationTreeView.SelectedNode.ImageIndex)
                newNode.Tag = frm.DestinationName
                NavigationTreeView.Nodes(NavigationTreeView.SelectedNode.Parent.Index).Nodes.Add(newNode)
                NavigationTreeView.SelectedNode = newNode

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.AddNodeLogCategory(), ExportWizard.Strings2.AddNodeLogSource(), ExportWizard.Strings2.AddNodeErrorText(), ex.Message)
            Finally
                ' Runs after a confirmed dialog whether or not the copy succeeded. Nothing here
                ' runs when the dialog is cancelled.
                NotifyProcessCompleted()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Maps the clicked item's group to a tree category and selects the first child node whose text
    ''' equals the item's text. If the group name matches no case, i keeps its default of 0 and the
    ''' first root node is searched. If no node matches, the tree selection does not change.
    ''' </summary>
    Private Sub SelectTreeNodeFromItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Check if the item has been selected.
        If OverviewListView.SelectedItems.Count > 0 Then
            Dim selectedItem As ListViewItem = OverviewListView.SelectedItems(0)
            Dim i As Integer

            Select Case selectedItem.Group.Name
                Case ExportWizard.Strings2.ListsGroupName() : i = ListNodeIndex
                Case ExportWizard.Strings2.ReportsGroupName() : i = ReportNodeIndex
                Case ExportWizard.Strings2.MappingsGroupName() : i = MappingNodeIndex
                Case ExportWizard.Strings2.TemplateDirectoryGroupName() : i = TemplateDirectoryNodeIndex
                Case ExportWizard.Strings2.ColumnOptionsGroupName() : i = ColumnOptionsNodeIndex
                Case ExportWizard.Strings2.ListTemplateOptionsGroupName() : i = ListTemplateOptionsNodeIndex
            End Select

            'Loop thru the nodes and see if the selected listviewitem exists.
            'If listviewitem text matches with one of the nodes in the treeview, then select the node.

            For Each node As TreeNode In NavigationTreeView.Nodes(i).Nodes
                If node.Text = selectedItem.Text Then
                    NavigationTreeView.SelectedNode = node
                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Enter key version of SelectTreeNodeFromItem, using the same group-to-category mapping and
    ''' first-match search. Other keys are ignored.
    ''' </summary>
    Private Sub SelectTreeNodeOnEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'Check the key that has been pressed.  If the key is enter, then
        'Select the selected listviewitem if it has a matching node in the treeview.

        If e.KeyCode = Keys.Enter Then

            'Check if the item has been selected.
            If OverviewListView.SelectedItems.Count > 0 Then
                Dim selectedItem As ListViewItem = OverviewListView.SelectedItems(0)
                Dim i As Integer

                Select Case selectedItem.Group.Name
                    Case ExportWizard.Strings2.ListsGroupName() : i = ListNodeIndex
                    Case ExportWizard.Strings2.ReportsGroupName() : i = ReportNodeIndex
                    Case ExportWizard.Strings2.MappingsGroupName() : i = MappingNodeIndex
                    Case ExportWizard.Strings2.TemplateDirectoryGroupName() : i = TemplateDirectoryNodeIndex
                    Case ExportWizard.Strings2.ColumnOptionsGroupName() : i = ColumnOptionsNodeIndex
                    Case ExportWizard.Strings2.ListTemplateOptionsGroupName() : i = ListTemplateOptionsNodeIndex
                End Select

                'Loop thru the nodes and see if the selected listviewitem exists.
                'If listviewitem text matches with one of the nodes in the treeview, then select the node.
                For Each node As TreeNode In NavigationTreeView.Nodes(i).Nodes
                    If node.Text = selectedItem.Text Then
                        NavigationTreeView.SelectedNode = node
                        Return
                    End If
                Next

            End If


        End If
    End Sub

    ''' <summary>
    ''' Handles a cancelable tree event. Each category whose change flag is set together with
    ''' IsClearConstituentChanges is committed for SelectedNodeText, and its flag is then cleared.
    ''' IsClearConstituentChanges itself is not reset here. If a commit throws, that flag and the
    ''' flags after it stay set, the remaining commits are skipped, and the error is logged.
    ''' e.Cancel is never set, so the tree action goes ahead anyway.
    ''' </summary>
    Private Sub SaveChangedMappings(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Try
            If IsConstituentListChanges And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, ListNodeIndex, True)
                IsConstituentListChanges = False
            End If
            If IsReportChange And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, ReportNodeIndex, True)
                IsReportChange = False
            End If

            If IsMappingChange And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, MappingNodeIndex, True)
                IsMappingChange = False
            End If

            If IsTemplateDirectoryChanges And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, TemplateDirectoryNodeIndex, True)
                IsTemplateDirectoryChanges = False
            End If

            If IsListTemplateOptionsChanges And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, ListTemplateOptionsNodeIndex, True)
                IsListTemplateOptionsChanges = False
            End If

            If IsColumnCreationOptionsChanges And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, ColumnOptionsNodeIndex, True)
                IsColumnCreationOptionsChanges = False
            End If

            If IsUserPreferenceChanges And IsClearConstituentChanges Then
                CommitMappingChanges(SelectedNodeText, PreferenceNodeIndex, True)
                IsUserPreferenceChanges = False
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.MappingLogCategory(), ExportWizard.Strings2.SaveChangesLogSource(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the row by the target value, so mappingTable needs a single-column primary key on that
    ''' column or Rows.Find throws. A new target adds a row. A known target has its row updated in
    ''' place, so each target keeps one row.
    ''' </summary>
    Private Sub UpsertMappingRow(ByVal bItem As String, ByVal eItem As String)
        Dim row As DataRow = mappingTable.Rows.Find(New Object() {eItem})

        If row Is Nothing Then
            row = mappingTable.NewRow
            row(ExportWizard.Strings2.SourceColumnName()) = bItem
            row(ExportWizard.Strings2.TargetColumnName()) = eItem
            mappingTable.Rows.Add(row)
        Else
            row(ExportWizard.Strings2.SourceColumnKey()) = bItem
            row(ExportWizard.Strings2.TargetColumnName()) = eItem
        End If
    End Sub
    ''' <summary>
    ''' Unlike UpsertMappingRow, this looks rows up by the source value, so singleReportMapingTable
    ''' is keyed on the source column. Repeating a source updates its row instead of adding a
    ''' duplicate.
    ''' </summary>
    Private Sub UpsertSettingRow(ByVal bItem As String, ByVal eItem As String)
        Dim row As DataRow = singleReportMapingTable.Rows.Find(bItem)

        If row Is Nothing Then
            row = singleReportMapingTable.NewRow
            row(ExportWizard.Strings2.SourceColumnName()) = bItem
            row(ExportWizard.Strings2.TargetColumnName()) = eItem
            singleReportMapingTable.Rows.Add(row)
        Else
            row(ExportWizard.Strings2.SourceColumnKey()) = bItem
            row(ExportWizard.Strings2.TargetColumnName()) = eItem
        End If
    End Sub

    ''' <summary>
    ''' filterTable is keyed by file ID, so each file has one row. Upserting a known ID replaces its
    ''' folder name.
    ''' </summary>
    Private Sub UpsertFilterRow(ByVal folderName As String, ByVal fileID As String)
        Dim row As DataRow = filterTable.Rows.Find(fileID)

        If row Is Nothing Then
            row = filterTable.NewRow
            row(ExportWizard.Strings2.FolderNameColumn()) = folderName
            row(ExportWizard.Strings2.FileIdColumn()) = fileID
            filterTable.Rows.Add(row)
        Else
            row(ExportWizard.Strings2.FolderNameColumn()) = folderName
            row(ExportWizard.Strings2.FileIdColumn()) = fileID
        End If
    End Sub

    ''' <summary>
    ''' The first list passes isReloadParent True, so ContentHostPanel is toggled. The second list's
    ''' handlers leave it False and toggle SecondContentHostPanel instead.
    ''' </summary>
    Private Sub OnFirstListLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ImportDistinctValues(RecentListView, True)
    End Sub
    Private Sub OnSecondListLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ImportDistinctValues(HistoryListView)
    End Sub

    ''' <summary>
    ''' After the reload, the list is shown when it has items and its host panel is shown when it is
    ''' empty, so one of the two is visible at a time.
    ''' </summary>
    Private Sub RefreshFirstListOnLink(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ShowSettingsDialog(RecentListView, True)
        RecentListView.Visible = RecentListView.Items.Count > 0
        ContentHostPanel.Visible = Not RecentListView.Visible
    End Sub
    Private Sub RefreshSecondListOnLink(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ShowSettingsDialog(HistoryListView)
        ' Same test as Count > 0 for the first list, written another way.
        HistoryListView.Visible = HistoryListView.Items.Count <> 0
        SecondContentHostPanel.Visible = Not HistoryListView.Visible
    End Sub

    Private Sub RefreshFirstListOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowSettingsDialog(RecentListView, True)
        RecentListView.Visible = RecentListView.Items.Count > 0
        ContentHostPanel.Visible = Not RecentListView.Visible
    End Sub

    Private Sub RefreshSecondListOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowSettingsDialog(HistoryListView)
        HistoryListView.Visible = HistoryListView.Items.Count <> 0
        SecondContentHostPanel.Visible = Not HistoryListView.Visible
    End Sub

    Private Sub OpenFirstListPicker(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ImportDistinctValues(RecentListView, True)
    End Sub

    Private Sub OpenSecondListPicker(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ImportDistinctValues(HistoryListView)
    End Sub

    ''' <summary>
    ''' Opens the value picker and, only on OK, replaces the list's items with the distinct selected
    ''' values. Each value is used as both key and text, with image 0, and is placed in the list's
    ''' first group, so the list must define at least one group. Visibility uses the count before
    ''' Distinct, so a selection of "A","A" adds one item and shows the list. Cancelling leaves the
    ''' list and the panels unchanged.
    ''' </summary>
    Private Sub ImportDistinctValues(ByVal list As ListView, Optional ByVal isReloadParent As Boolean = False)
        Dim frmRecon As New ListItemsDialog(True, False)

        If frmRecon.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            list.Items.Clear()
            For Each groupname As String In frmRecon.SelectedValues.Distinct
                Dim row As ListViewItem = list.Items.Add(groupname, groupname, 0)
                list.Groups(0).Items.Add(row)
            Next
            list.Visible = frmRecon.SelectedValues.Count > 0
            If isReloadParent Then
                ContentHostPanel.Visible = Not list.Visible
            Else
                SecondContentHostPanel.Visible = Not list.Visible
            End If
        End If
    End Sub
    ''' <summary>
    ''' On OK, the dialog's URL, authentication mode, keys and credentials are stored in form fields
    ''' before the reload task is started through processStatusUpdater with the list as its only
    ''' argument. Any exception is shown to the user and logged, and the form stays open.
    ''' </summary>
    Private Sub ShowSettingsDialog(ByVal list As ListView, Optional ByVal isReloadParent As Boolean = False)
        Try
            Dim frmRecon As New SharePointLoginForm(True, False)

            If frmRecon.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                selectedConstituentList = frmRecon.SharePointUrl
                selectedConstituentsTemplateIDs = frmRecon.AuthenticationMode
                selectedKeys = frmRecon.SelectedKeys
                selectedMatchingConstituentList = frmRecon.Credentials
                processStatusUpdater.Run(Me, ExportWizard.Strings2.ReloadListTaskName(), New Object() {list})
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, ExportWizard.Strings2.ErrorCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.GetLogCategory(), ExportWizard.Strings2.GetLogSource(), ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Copies the chosen recent value into ModeComboBox, which SaveEntryFromInputs reads as the
    ''' source value.
    ''' </summary>
    Private Sub CopyFirstSelectedText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RecentListView.SelectedItems.Count > 0 Then
            ModeComboBox.Text = RecentListView.SelectedItems(0).Text
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen history value into FilterTextBox, which SaveEntryFromInputs reads as the
    ''' target value.
    ''' </summary>
    Private Sub CopySecondSelectedText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If HistoryListView.SelectedItems.Count > 0 Then
            FilterTextBox.Text = HistoryListView.SelectedItems(0).Text
        End If
    End Sub

    ''' <summary>
    ''' Adds or updates one source-to-target row in singleReportMapingTable from the two inputs.
    ''' Both values are trimmed and must not be blank. An existing source asks before its target is
    ''' replaced; the default answer is No.
    ''' </summary>
    Private Sub SaveEntryFromInputs(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Dim bItem As String = ModeComboBox.Text.Trim()
            Dim eItem As String = FilterTextBox.Text.Trim()
            If String.IsNullOrWhiteSpace(bItem) Then
                Windows.Forms.MessageBox.Show(ExportWizard.Strings2.SourceRequiredMessage(), ExportWizard.Strings2.ValidationCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If String.IsNullOrWhiteSpace(eItem) Then
                Windows.Forms.MessageBox.Show(ExportWizard.Strings2.TargetRequiredMessage(), ExportWizard.Strings2.ValidationCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Looks up by source, the table's key. Column 0 holds the source and column 1 the
            ' target. For example, with A→X already present, entering A and Y shows X in the
            ' prompt, and Yes changes the row to A→Y.
            Dim oldCellvalue As DataRow = singleReportMapingTable.Rows.Find(bItem)
            If oldCellvalue IsNot Nothing Then
                Dim confirmresult As DialogResult = Windows.Forms.MessageBox.Show(ExportWizard.Strings2.OverwritePromptStart() & oldCellvalue(1) & ExportWizard.Strings2.OverwritePromptEnd() & ExportWizard.Strings2.LineBreak() & ExportWizard.Strings2.LineBreak() & ExportWizard.Strings2.OverwriteQuestion(), ExportWizard.Strings2.ConfirmCaption(), Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button2)
                If confirmresult = Windows.Forms.DialogResult.Yes Then
                    oldCellvalue(1) = eItem
                End If
            Else
                Dim newcellvalue As DataRow = singleReportMapingTable.NewRow
                newcellvalue(0) = bItem
                newcellvalue(1) = eItem
                singleReportMapingTable.Rows.Add(newcellvalue)
            End If

            ' The inputs are cleared and the flags are set even when the user answers No, so the
            ' report is still marked as changed.
            ModeComboBox.Text = ""
            FilterTextBox.Text = ""

            ' This pair of flags makes SaveChangedMappings commit under ReportNodeIndex the next
            ' time it runs.
            IsReportChange = True
            IsClearConstituentChanges = True

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.MappingLogCategory(), ExportWizard.Strings2.SaveEntryLogSource(), ex.Message)
        Finally
            ' In Finally, so both list selections are cleared even after a validation message,
            ' because Exit Sub inside Try still runs Finally.
            ClearListSelection(RecentListView)
            ClearListSelection(HistoryListView)
        End Try

    End Sub
    Private Sub ClearListSelection(ByVal lst As ListView)                 'Unselect items in Listview
        For Each item As ListViewItem In lst.Items
            item.Selected = False
        Next
    End Sub
    Private Sub ReloadSecondListOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ImportDistinctValues(HistoryListView)
    End Sub

    Private Sub OpenSecondListEditor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ImportGroupedValues(HistoryListView)
    End Sub
    ''' <summary>
    ''' Removes the grid row of the first selected cell. AcceptChanges then commits every pending
    ''' change in singleReportMapingTable, so no row stays in the Added, Modified or Deleted state.
    ''' </summary>
    Private Sub RemoveSelectedRow(ByVal sender As Object, ByVal e As System.EventArgs)
        If EditableGrid.SelectedCells.Count > 0 Then
            Dim index As Integer = EditableGrid.SelectedCells(0).RowIndex
            EditableGrid.Rows.RemoveAt(index)
            singleReportMapingTable.AcceptChanges()
            IsReportChange = True
            IsClearConstituentChanges = True
        End If
    End Sub
    ''' <summary>
    ''' Empties the table and commits it, then marks the report as changed so the empty mapping is
    ''' saved on the next commit.
    ''' </summary>
    Private Sub ClearAllRows(ByVal sender As Object, ByVal e As System.EventArgs)
        singleReportMapingTable.Rows.Clear()
        singleReportMapingTable.AcceptChanges()
        IsReportChange = True
        IsClearConstituentChanges = True
    End Sub

    ''' <summary>
    ''' Any cell edit in the grid marks the report as changed, so the edit is saved on the next
    ''' commit.
    ''' </summary>
    Private Sub MarkDirtyOnCellChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        IsReportChange = True
        IsClearConstituentChanges = True
    End Sub

    Private Sub OpenFirstListEditor(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ImportGroupedValues(RecentListView, True)
    End Sub
    ''' <summary>
    ''' Replaces the list's items with the dialog's distinct primary values in group 4 (image 0) and
    ''' distinct secondary values in group 5 (image 1), so the list must define at least six groups.
    ''' Cancelling leaves the list unchanged.
    ''' </summary>
    Private Sub ImportGroupedValues(ByVal list As ListView, Optional ByVal isReloadParent As Boolean = False)
        Dim frmrecon As New GroupValuesDialog
        If frmrecon.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            list.Items.Clear()
            For Each groupname As String In frmrecon.PrimaryGroups.Distinct
                Dim row As ListViewItem = list.Items.Add(groupname, groupname, 0)
                list.Groups(4).Items.Add(row)
            Next
            For Each groupname As String In frmrecon.SecondaryGroups.Distinct
                Dim row As ListViewItem = list.Items.Add(groupname, groupname, 1)
                list.Groups(5).Items.Add(row)
            Next

            ' Visibility follows the items added, so primary or secondary groups make the list
            ' visible.
            list.Visible = list.Items.Count > 0
            If isReloadParent Then
                ContentHostPanel.Visible = Not list.Visible
            Else
                SecondContentHostPanel.Visible = Not list.Visible
            End If
        End If
    End Sub

    Private Sub OpenSecondListEditorLink(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ImportGroupedValues(HistoryListView)
    End Sub

    Private Sub OpenFirstListEditorMenu(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ImportGroupedValues(RecentListView, True)
    End Sub

    ''' <summary>
    ''' Rebuilds both option lists from loadedItemNames.
    ''' </summary>
    Private Sub ReloadListsOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReloadLists()

    End Sub

    ''' <summary>
    ''' Copies the chosen option into SearchTextBox.
    ''' </summary>
    Private Sub CopySourceSelectedText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SelectionListView.SelectedItems.Count > 0 Then
            SearchTextBox.Text = SelectionListView.SelectedItems(0).Text
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DetailTextBox from the checked items in their current order, formatting each one
    ''' with the item separator. Trim removes outer whitespace and TrimEnd then strips trailing
    ''' commas, so no separator comma is left after the last item. With nothing checked, the box is
    ''' emptied.
    ''' </summary>
    Private Sub UpdateCheckedListText()
        Dim mappedOptions As New System.Text.StringBuilder
        Dim sourceText As String = DetailTextBox.Text
        Dim targetText As String = SearchTextBox.Text

        For Each item As ListViewItem In ItemsListView.CheckedItems
            mappedOptions.AppendFormat(ExportWizard.Strings2.CheckedItemFormat(), item.Text, ExportWizard.Strings2.ItemSeparator())
        Next

        DetailTextBox.Text = mappedOptions.ToString().Trim.TrimEnd(","c)

    End Sub
    ''' <summary>
    ''' Several check, change, mouse and key events call the same rebuild so the text stays in step
    ''' however the checks change.
    ''' </summary>
    Private Sub OnItemCheckChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        UpdateCheckedListText()
    End Sub
    Private Sub OnCheckedListChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        UpdateCheckedListText()

    End Sub
    Private Sub OnCheckedListMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        UpdateCheckedListText()

    End Sub
    Private Sub OnCheckedListKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        UpdateCheckedListText()

    End Sub


    ''' <summary>
    ''' Runs the no-items task when there are no names, then fills both lists from loadedItemNames.
    ''' A Nothing collection leaves both lists empty. Image index -1 means the items have no image.
    ''' </summary>
    Private Sub ReloadLists()
        'Check if there are no items to show

        If loadedItemNames Is Nothing OrElse loadedItemNames.Count = 0 Then
            processStatusUpdater.Run(Me, ExportWizard.Strings2.NoItemsTaskName(), Nothing)
        End If

        ItemsListView.Items.Clear()
        SelectionListView.Items.Clear()

        If loadedItemNames IsNot Nothing Then
            For Each baseOption As String In loadedItemNames
                ItemsListView.Items.Add(baseOption, baseOption, -1)
                SelectionListView.Items.Add(baseOption, baseOption, -1)
            Next
        End If

        ItemsListView.Visible = ItemsListView.Items.Count > 0
        ' Each link label is shown only while its list is empty, so the user has a way to load
        ' items.
        FirstLinkLabel.Visible = Not ItemsListView.Visible

        SelectionListView.Visible = SelectionListView.Items.Count > 0
        SecondLinkLabel.Visible = Not SelectionListView.Visible
        ' These checks set the same visibility already assigned above, so the result does not
        ' change.
        If ItemsListView.Items.Count > 0 Then
            ItemsListView.Visible = True

        Else
            ItemsListView.Visible = False

        End If
        If SelectionListView.Items.Count > 0 Then
            SelectionListView.Visible = True
        Else
            SelectionListView.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Uses the grid's row index directly as the position in mappingTable.Rows. Header clicks (-1)
    ''' and indexes beyond the table, such as the new-row line, are ignored.
    ''' </summary>
    Private Sub LoadFirstRowIntoInputs(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' This reads the clicked cell's row of mappingTable. Column 0
        ' goes to DetailTextBox and column 1 to SearchTextBox.
        If e.RowIndex < 0 OrElse e.RowIndex >= mappingTable.Rows.Count Then Return
        Dim dr As DataRow = mappingTable.Rows(e.RowIndex)
        ' Same as dr IsNot Nothing. ToString turns a DBNull cell into an empty string, so null
        ' cells clear the text boxes instead of throwing.
        If dr Is Nothing = False Then
            Dim oldCellValue As String = dr(0).ToString()
            Dim newCellValue As String = dr(1).ToString()

            DetailTextBox.Text = oldCellValue
            SearchTextBox.Text = newCellValue


        End If
    End Sub


End Class
End Namespace
