' Saves and deletes named mappings shown as child nodes under seven top-level tree nodes, and
' handles the form's load, show, close and node-selection events. ApplyChanges picks a settings
' store by the index of the node's parent, rebuilds that store's list from the matching grid,
' table or list view, and saves it. Tree selection calls it without a prompt. Closing calls it
' with a prompt for each kind whose dirty flag is set. DeleteSelectedNode removes the stored
' mapping and its node. The kinds share the dirty flags, hasChanges and the mapping fields between
' these handlers.
Imports Pelvera.XPlica
Imports Logging
Imports Contracts
Imports ExportTemplateWizard
Namespace ActivityLogReports
Partial Public Class PermissionsForm
    Implements IDesignerSupport, IEntryView, IDestinationView

    ''' <summary>
    ''' nodeIndex is the index of a top-level node, as callers pass the parent index of the selected
    ''' node. Any exception in any branch goes to the Catch at the end and is only logged. The flag
    ''' reset after a branch's save is then skipped, so that kind stays dirty.
    ''' </summary>
    Private Sub ApplyChanges(ByVal nodeName As String, ByVal nodeIndex As Integer, Optional ByVal showConfirmation As Boolean = True)
        Try
            Dim __resultDialog As System.Windows.Forms.DialogResult
            ' When showConfirmation is False the result is forced to Yes, so a save from tree
            ' selection never asks the user.
            If (showConfirmation = True) Then
                __resultDialog = MessageBox.Show(String.Concat(ReportStrings.SaveMappingPromptStart(), nodeName, ReportStrings.SaveMappingPromptEnd()), ReportStrings.SaveMappingCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                __resultDialog = DialogResult.Yes
            End If
            If __resultDialog = DialogResult.Yes Then
                ' Each case clears its target list before refilling it from the current UI. The
                ' stored list then holds exactly the displayed rows, replacing earlier entries
                ' rather than merging with them.
                Select Case nodeIndex
                    Case listNodeIndex
                        ' The empty check reads the grid's row count, but the saved rows come from
                        ' mappingTable, the DomainMappingTable property.
                        If (domainMappingGrid.Rows.Count = 0 AndAlso allowEmptyMapping = False) Then
                            Dim answer As DialogResult = MessageBox.Show(String.Concat(ReportStrings.NoDomainsMessageStart(), nodeName, ReportStrings.NoEntriesMessageEnd()), ReportStrings.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ' Nodes.Find matches on the node key, not its text. If no child has
                            ' that key, indexing (0) throws and the outer Catch logs it.
                            treeView.SelectedNode = treeView.Nodes(listNodeIndex).Nodes.Find(nodeName, False)(0)
                            Return
                        End If
                        ' The three flags follow one pattern across this file: (True, False,
                        ' False) goes with UsersList, (False, True, False) with DomainsList and
                        ' (False, False, True) with PermissionsList. SaveSettings and
                        ' DeleteSettings receive the same pattern.
                        activeMapping = UserMappingSettings.GetInstance(nodeName, False, True, False)
                        DirectCast(activeMapping, MappingBase).SetColumnValues(nodeName)
                        activeMapping.PermissionsMapping.DomainsList.Clear()
                        For Each row As DataRow In mappingTable.Rows
                            ' The columns are swapped: a row ("a", "b") becomes
                            ' MappingDomains("b", "a"). Users below are swapped the same way,
                            ' permissions keep their column order.
                            activeMapping.PermissionsMapping.DomainsList.Add(New MappingDomains(row(1).ToString(), row(0).ToString()))
                        Next
                        activeMapping.SaveSettings(False, True, False)
                    Case documentNodeIndex
                        If (mappingGrid.Rows.Count = 0 AndAlso allowEmptyMapping = False) Then
                            Dim answer As DialogResult = MessageBox.Show(String.Concat(ReportStrings.NoUsersMessageStart(), nodeName, ReportStrings.NoEntriesMessageEnd()), ReportStrings.UserMappingErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            treeView.SelectedNode = treeView.Nodes(documentNodeIndex).Nodes.Find(nodeName, False)(0)
                            Return
                        End If
                        activeMapping = UserMappingSettings.GetInstance(nodeName, True, False, False)
                        DirectCast(activeMapping, MappingBase).SetColumnValues(nodeName)
                        activeMapping.PermissionsMapping.UsersList.Clear()
                        ' The rows come from cachedRows, the table behind UserMappingTable, while
                        ' the empty check reads mappingGrid.
                        For Each row As DataRow In cachedRows.Rows
                            activeMapping.PermissionsMapping.UsersList.Add(New MappingUsers(row(1).ToString(), row(0).ToString()))
                        Next
                        activeMapping.SaveSettings(True, False, False)
                    Case viewNodeIndex
                        activeMapping = UserMappingSettings.GetInstance(nodeName, False, False, True)
                        DirectCast(activeMapping, MappingBase).SetColumnValues(nodeName)
                        activeMapping.PermissionsMapping.PermissionsList.Clear()
                        For Each row As DataRow In keyedRows.Rows
                            activeMapping.PermissionsMapping.PermissionsList.Add(New MappingPermissions(row(0).ToString(), row(1).ToString()))
                        Next
                        activeMapping.SaveSettings(False, False, True)
                        ' viewDirty is cleared only here, after SaveSettings returns. A save that
                        ' throws leaves it set.
                        viewDirty = False
                    Case pageNodeIndex
                        Dim currNode As TreeNode = Nothing
                        Dim columnValue As String = Nothing
                        Using colDetail As New MappingNameDialog
                            ' The special new-mapping node (matched case-insensitively) asks for a
                            ' name. Cancelling returns before the column list is touched. Any
                            ' other name loads the existing mapping.
                            If String.Equals(nodeName, ReportStrings.NewMappingNodeText(), StringComparison.InvariantCultureIgnoreCase) Then
                                colDetail.Text = ReportStrings.NewMappingDialogTitle()
                                If colDetail.ShowDialog(CType(Me, IWin32Window)) = DialogResult.OK Then
                                    ' Image and selected-image index 4 are used for page nodes,
                                    ' and table nodes below use 5.
                                    Dim no As New TreeNode(colDetail.MappingName, 4, 4)
                                    treeView.Nodes(pageNodeIndex).Nodes.Add(no)
                                    settingsMapping = MappingSettings.GetInstance(colDetail.MappingName)
                                    DirectCast(settingsMapping, MappingBase).SetColumnValues(colDetail.MappingName)
                                    pageDirty = False
                                Else
                                    Return
                                End If
                            Else
                                settingsMapping = MappingSettings.GetInstance(nodeName)
                                DirectCast(settingsMapping, MappingBase).SetColumnValues(nodeName)
                            End If
                        End Using
                        ' columnList refers to the list held by settingsMapping, so Clear and Add
                        ' change the mapping itself.
                        Dim columnList As List(Of MappingColumns) = settingsMapping.ColumnMapping.columns
                        columnList.Clear()
                        Dim name As String, spName As String, spType As String
                        ' Only the items of the list view's third group (index 2) are saved. For
                        ' each item, the text, sub-item 1 and sub-item 2 become name, spName and
                        ' spType.
                        For Each it As ListViewItem In columnListView.Groups(2).Items
                            name = it.Text
                            spName = it.SubItems(1).Text
                            spType = it.SubItems(2).Text
                            columnList.Add(New MappingColumns(name, spName, spType, columnValue))
                        Next
                        ' These calls run after the columns are rebuilt and before
                        ' settingsMapping.SaveSettings, which comes last in this branch.
                        SaveSelectedItemSettings()
                        ApplyFolderName()
                        ApplyFileContentType()
                        ApplyFolderContentType()
                        ApplyFileCreatedDate()
                        ApplyFolderCreatedDate()
                        ApplyFileModifiedDate()
                        ApplyFolderModifiedDate()
                        ApplyFileCreatedBy()
                        ApplyFolderCreatedBy()
                        ApplyFileModifiedBy()
                        ApplyFolderModifiedBy()
                        ApplyFileCheckInComments()
                        ApplyDiscussionBoardLastUpdatedDate()
                        settingsMapping.SaveSettings()
                        pageDirty = False
                        If Not currNode Is Nothing Then
                            currNode.ExpandAll()
                            treeView.SelectedNode = currNode
                        End If
                    Case tableNodeIndex
                        ' A new table mapping gets a tree node, is registered, gets one column
                        ' pair per grid row, is saved and is then selected.
                        If String.Equals(ReportStrings.NewMappingNodeText(), nodeName, StringComparison.InvariantCultureIgnoreCase) Then
                            Using colDetail As New MappingNameDialog
                                colDetail.Text = ReportStrings.NewMappingDialogTitle()
                                If colDetail.ShowDialog(CType(Me, IWin32Window)) = DialogResult.OK Then
                                    Dim no As New TreeNode(colDetail.MappingName, 5, 5)
                                    treeView.Nodes(tableNodeIndex).Nodes.Add(no)
                                    ' The one-argument AddMapping registers the mapping name. The
                                    ' three-argument form adds a column and list pair read from
                                    ' the grid's named cells.
                                    MappingData.AddMapping(colDetail.MappingName)
                                    For Each row As DataGridViewRow In importColumnsGrid.Rows
                                        MappingData.AddMapping(colDetail.MappingName, CStr(row.Cells(ReportStrings.ImportColumnCellKey()).Value), CStr(row.Cells(ReportStrings.ImportListCellKey()).Value))
                                    Next
                                    MappingData.SaveSettings()
                                    tableDirty = False
                                    treeView.SelectedNode = no
                                Else
                                    Return
                                End If
                            End Using
                        Else
                            ' ClearColumns removes the columns of this mapping, and
                            ' MappingData.SaveSettings stores that before the method returns.
                            If (importColumnsGrid.Rows.Count = 0 AndAlso allowEmptyMapping = False) Then
                                MappingData.ClearColumns(nodeName)
                                MappingData.SaveSettings()
                                MessageBox.Show(ReportStrings.SelectAtLeastOneMappingMessage(), ReportStrings.ImportCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return
                            End If

                            ' AddMapping, then ClearColumns, then the re-add means the saved
                            ' columns equal the current grid rows.
                            MappingData.AddMapping(nodeName)
                            MappingData.ClearColumns(nodeName)
                            For Each row As DataGridViewRow In importColumnsGrid.Rows
                                MappingData.AddMapping(nodeName, CStr(row.Cells(ReportStrings.ImportColumnCellKey()).Value), CStr(row.Cells(ReportStrings.ImportListCellKey()).Value))
                            Next
                            MappingData.SaveSettings()
                            tableDirty = False
                        End If
                    Case formNodeIndex
                        ' With no rows and empty mappings not allowed, the stored columns are
                        ' cleared and saved before the message. formDirty is left unchanged on
                        ' this path.
                        If (columnOptionsGrid.Rows.Count = 0 AndAlso allowEmptyMapping = False) Then
                            columnOptionsMapping = ColumnCreationOptionsmanager.GetInstance(nodeName)
                            DirectCast(columnOptionsMapping, MappingBase).SetColumnValues(nodeName)
                            columnOptionsMapping.columnOption.columns.Clear()
                            MessageBox.Show(ReportStrings.NoColumnsMessage(), ReportStrings.ColumnOptionsCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            columnOptionsMapping.SaveSettings()
                            Return
                        End If
                        columnOptionsMapping = ColumnCreationOptionsmanager.GetInstance(nodeName)
                        DirectCast(columnOptionsMapping, MappingBase).SetColumnValues(nodeName)
                        columnOptionsMapping.columnOption.columns.Clear()
                        Dim i As Integer = 0
                        For Each row As DataGridViewRow In columnOptionsGrid.Rows
                            Dim FullName As String = CStr(row.Cells(ReportStrings.ColumnCellKey()).Value)
                            ' The column cell is split on the separator with empty parts dropped.
                            ' The date and other formats need at least two parts, the date-time
                            ' format three. Fewer parts throw, and the Catch logs it after the
                            ' list was already cleared in memory.
                            Dim FullNameArray As String() = FullName.Split(New String() {ReportStrings.ColumnValueSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                            If row.Cells(ReportStrings.DisplayFormatCellKey()).Value = ReportStrings.DateFormatText() Then
                                ' Date format passes part 1 then part 0. A value splitting into
                                ' ["x", "y"] gives "y", "x".
                                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(CStr(row.Cells(ReportStrings.CaptionCellKey()).Value), CStr(row.Cells(ReportStrings.ColumnNameCellKey()).Value), CStr(row.Cells(ReportStrings.DisplayFormatCellKey()).Value), FullNameArray(1), FullNameArray(0)))
                            ElseIf row.Cells(ReportStrings.DisplayFormatCellKey()).Value = ReportStrings.DateTimeFormatText() Then
                                ' Date-time passes parts 0, 1 and 2 in their original order.
                                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(CStr(row.Cells(ReportStrings.CaptionCellKey()).Value), CStr(row.Cells(ReportStrings.ColumnNameCellKey()).Value), CStr(row.Cells(ReportStrings.DisplayFormatCellKey()).Value), FullNameArray(0), FullNameArray(1), FullNameArray(2)))
                            Else
                                ' Other formats use the same swapped order as the date case, with
                                ' a final False argument.
                                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(CStr(row.Cells(ReportStrings.CaptionCellKey()).Value), CStr(row.Cells(ReportStrings.ColumnNameCellKey()).Value), CStr(row.Cells(ReportStrings.DisplayFormatCellKey()).Value), FullNameArray(1), FullNameArray(0), False))
                            End If

                        Next
                        columnOptionsMapping.SaveSettings()
                        formDirty = False
                    Case templateNodeIndex
                        ' This branch works on the listTemplateMapping already held and does not
                        ' call GetInstance for nodeName.
                        If (templateGrid.Rows.Count = 0 AndAlso allowEmptyMapping = False) Then
                            listTemplateMapping.Templates.MappedTemplates.Clear()
                            listTemplateMapping.SaveSettings()
                            MessageBox.Show(ReportStrings.NoTemplatesMessage(), ReportStrings.TemplatesCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            listTemplateMapping = ListTemplateOptionsManager.GetInstance(nodeName)
                            DirectCast(listTemplateMapping, MappingBase).SetColumnValues(nodeName)
                            listTemplateMapping.Templates.MappedTemplates.Clear()
                            For Each row As DataGridViewRow In templateGrid.Rows
                                ' Each row yields a TemplatePair, with the first argument from the
                                ' destination template cell and the second from the source
                                ' template cell.
                                listTemplateMapping.Templates.MappedTemplates.Add(New TemplatePair(CStr(row.Cells(ReportStrings.SharePointTemplateCellKey()).Value), CStr(row.Cells(ReportStrings.SourceTemplateCellKey()).Value)))
                            Next
                            listTemplateMapping.SaveSettings()
                        End If
                        ' Cleared on both branches, after each has called SaveSettings.
                        templateDirty = False
                End Select

            End If
        Catch ex As Exception
            ' The user sees nothing. The failure only reaches the log, with the exception message.
            LogService.GetInstance().WriteToLog(ReportStrings.UiLogSource(), ReportStrings.SaveMappingFailedMessage(), ex.Message)
        End Try
    End Sub

#Region " Properties "

    ''' <summary>
    ''' The setter replaces the table reference that the domain case of ApplyChanges reads.
    ''' </summary>
    Public Property DomainMappingTable() As System.Data.DataTable Implements IDestinationView.DomainMappingTable
        Get
            Return mappingTable
        End Get
        Set(ByVal value As System.Data.DataTable)
            mappingTable = value
        End Set
    End Property

    ''' <summary>
    ''' Backs cachedRows, which both the user case of ApplyChanges and GetMappedUsersList read.
    ''' </summary>
    Public Property UserMappingTable() As System.Data.DataTable Implements IDestinationView.UserMappingTable
        Get
            Return cachedRows
        End Get
        Set(ByVal value As System.Data.DataTable)
            cachedRows = value
        End Set
    End Property
    ''' <summary>
    ''' Keys are column 0 and values column 1. A repeated key makes Dictionary.Add throw, and this
    ''' method does not catch it.
    ''' </summary>
    Public Function GetMappedUsersList() As System.Collections.Generic.Dictionary(Of String, String) Implements IDestinationView.GetMappedUsersList
        Dim __userMapping As New Dictionary(Of String, String)
        For Each __dr As DataRow In cachedRows.Rows
            __userMapping.Add(__dr(0).ToString(), __dr(1).ToString())
        Next
        Return __userMapping
    End Function
    ''' <summary>
    ''' A failure in the helper is logged and sets listDirty, so closing will offer to save the
    ''' domain mapping when hasChanges is also set.
    ''' </summary>
    Public Sub ModifyDomainGridView(ByVal sourceUser As String, ByVal destinationUser As String) Implements IDestinationView.ModifyDomainGridView
        Try
            ModifyDomainGridView_Helper(sourceUser, destinationUser)
        Catch ex As Exception
            listDirty = True
            LogService.GetInstance().WriteToLog(ReportStrings.UiLogSource(), ReportStrings.DomainEntryFailedMessage(), ex.Message)
        End Try
    End Sub
    Public Sub ModifyUserGridView(ByVal sourceUser As String, ByVal destinationUser As String) Implements IDestinationView.ModifyUserGridView
        Try
            ModifyUserGridView_Helper(sourceUser, destinationUser)
        Catch ex As Exception
            ' The failure is logged and marks mappingDirty, the flag of the user mappings.
            mappingDirty = True
            LogService.GetInstance().WriteToLog(ReportStrings.UiLogSource(), ReportStrings.DomainEntryFailedMessage(), ex.Message)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Replaces any earlier reserved names with the ten from ReportStrings, then loads a user
    ''' mapping with an empty name and all three kind flags False, before any node is selected.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        reservedNames.Clear()
        reservedNames.AddRange(New String() {ReportStrings.ReservedMappingName1(), ReportStrings.ReservedMappingName2(), ReportStrings.ReservedMappingName3(), ReportStrings.ReservedMappingName4(), ReportStrings.ReservedMappingName5(), ReportStrings.ReservedMappingName6(), ReportStrings.ReservedMappingName7(), ReportStrings.ReservedMappingName8(), ReportStrings.ReservedMappingName9(), ReportStrings.ReservedMappingName10()})
        activeMapping = UserMappingSettings.GetInstance("", False, False, False)
    End Sub

    Private Sub OnFormShown(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim formNode, pageNode As TreeNode
        Dim listNode As TreeNode = treeView.Nodes(listNodeIndex)
        Dim templateNode, viewNode, tableNode As TreeNode
        Dim documentNode As TreeNode = treeView.Nodes(documentNodeIndex)
        pageNode = treeView.Nodes(pageNodeIndex)
        tableNode = treeView.Nodes(tableNodeIndex)
        formNode = treeView.Nodes(formNodeIndex)
        templateNode = treeView.Nodes(templateNodeIndex)
        viewNode = treeView.Nodes(viewNodeIndex)
        ' The first call passes eight values: False, then the seven top-level nodes in list,
        ' document, page, table, form, template, view order. The two calls after it pass False and
        ' six Nothing values.
        processStatusUpdater.InvokeMethod(Me, ReportStrings.ProgressStatusMember(), New Object() {False, listNode, documentNode, pageNode, tableNode, formNode, templateNode, viewNode})
        processStatusUpdater.InvokeMethod(Me, ReportStrings.SecondaryStatusMember(), New Object() {False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
        processStatusUpdater.InvokeMethod(Me, ReportStrings.TertiaryStatusMember(), New Object() {False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' Each dirty kind is applied with a prompt under the same SelectedNodeText, and its flag is
    ''' cleared whatever the answer or outcome. List, document and view also require hasChanges,
    ''' while page, table, template and form do not.
    ''' </summary>
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If listDirty And hasChanges Then
            ApplyChanges(SelectedNodeText, listNodeIndex, True)
            listDirty = False
        End If
        If mappingDirty And hasChanges Then
            ApplyChanges(SelectedNodeText, documentNodeIndex, True)
            mappingDirty = False
        End If
        If pageDirty Then
            ApplyChanges(SelectedNodeText, pageNodeIndex, True)
            pageDirty = False
        End If
        If tableDirty Then
            ApplyChanges(SelectedNodeText, tableNodeIndex, True)
            tableDirty = False
        End If
        If templateDirty Then
            ApplyChanges(SelectedNodeText, templateNodeIndex, True)
            templateDirty = False
        End If
        If formDirty Then
            ApplyChanges(SelectedNodeText, formNodeIndex, True)
            formDirty = False
        End If
        If viewDirty And hasChanges Then
            ApplyChanges(SelectedNodeText, viewNodeIndex, True)
            viewDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Top-level nodes have no parent and are skipped. A child node is applied under its trimmed
    ''' text with no prompt.
    ''' </summary>
    Private Sub OnNodeAfterSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If treeView.SelectedNode.Parent IsNot Nothing Then
                hasChanges = False
                ApplyChanges(treeView.SelectedNode.Text.Trim(), treeView.SelectedNode.Parent.Index, False)
            End If
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.MappingLogSource(), ReportStrings.LoadMappingFailedMessage(), ex.Message)
        Finally
            ' hasChanges is reset both before the apply and in Finally, so it is False after every
            ' selection, even one that throws.
            hasChanges = False
        End Try
    End Sub

    Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DeleteSelectedNode()
    End Sub

    ''' <summary>
    ''' Does nothing when a top-level node is selected. The inner Catch logs failures, and the outer
    ''' Finally refreshes the status after every path, including the early Returns.
    ''' </summary>
    Private Sub DeleteSelectedNode()
        If treeView.SelectedNode.Parent IsNot Nothing Then
            Try
                Dim nodeIndexInTree As Integer
                Dim nodeName As String
                Dim resDialog As DialogResult
                Try
                    ' Select Node
                    nodeName = treeView.SelectedNode.Text
                    nodeIndexInTree = treeView.SelectedNode.Parent.Index

                    ' The new-mapping placeholder node can never be deleted.
                    If String.Equals(nodeName, ReportStrings.NewMappingNodeText(), StringComparison.InvariantCultureIgnoreCase) Then
                        MessageBox.Show(String.Concat(ReportStrings.DeleteMappingMessageStart(), nodeName, ReportStrings.DeleteDefaultMappingMessageEnd()), ReportStrings.DeleteMappingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    ' A mapping that mappingReferences reports in use, for this name and parent
                    ' index, is kept. The user is warned.
                    If (Not String.IsNullOrEmpty(nodeName) And mappingReferences.IsInUse(nodeName, nodeIndexInTree)) Then
                        MessageBox.Show(String.Concat(ReportStrings.DeleteMappingMessageStart(), nodeName, ReportStrings.DeleteMappingInUseMessageEnd()), ReportStrings.DeleteMappingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    ' Button2 makes No the default answer.
                    resDialog = MessageBox.Show(String.Concat(ReportStrings.DeleteMappingConfirmStart(), nodeName, ReportStrings.DeleteMappingConfirmEnd()), ReportStrings.DeleteMappingConfirmCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If resDialog = DialogResult.Yes Then

                        ' Each kind passes the same flag pattern to DeleteSettings that it uses
                        ' for saving. The table kind deletes and then saves its whole store.
                        Select Case treeView.SelectedNode.Parent.Index
                            Case listNodeIndex
                                activeMapping = UserMappingSettings.GetInstance(nodeName, False, True, False)
                                activeMapping.DeleteSettings(treeView.SelectedNode.Text, False, True, False)
                            Case documentNodeIndex
                                activeMapping = UserMappingSettings.GetInstance(nodeName, True, False, False)
                                activeMapping.DeleteSettings(treeView.SelectedNode.Text, True, False, False)
                            Case viewNodeIndex
                                activeMapping = UserMappingSettings.GetInstance(nodeName, False, False, True)
                                activeMapping.DeleteSettings(treeView.SelectedNode.Text, False, False, True)
                            Case pageNodeIndex
                                settingsMapping = MappingSettings.GetInstance(nodeName)
                                settingsMapping.DeleteSettings(nodeName)
                            Case tableNodeIndex
                                MappingData.DeleteMapping(nodeName)
                                MappingData.SaveSettings()
                            Case formNodeIndex
                                columnOptionsMapping = ColumnCreationOptionsmanager.GetInstance(nodeName)
                                columnOptionsMapping.DeleteSettings(nodeName)
                            Case templateNodeIndex
                                listTemplateMapping = ListTemplateOptionsManager.GetInstance(nodeName)
                                listTemplateMapping.DeleteSettings(nodeName)
                        End Select
                        ' The node is removed only after the store deletion returns. If it throws,
                        ' the Catch logs the failure and the node stays in the tree.
                        treeView.SelectedNode.Remove()
                    End If
                Catch ex As Exception
                    LogService.GetInstance().WriteToLog(ReportStrings.MappingLogSource(), ReportStrings.DeleteMappingFailedMessage(), ex.Message)
                End Try
            Finally
                UpdateStatus()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Passes True and six Nothing values to the same status member that OnFormShown first calls
    ''' with False and the tree nodes.
    ''' </summary>
    Private Sub UpdateStatus()
        processStatusUpdater.InvokeMethod(Me, ReportStrings.ProgressStatusMember(), New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
    End Sub

End Class
End Namespace
