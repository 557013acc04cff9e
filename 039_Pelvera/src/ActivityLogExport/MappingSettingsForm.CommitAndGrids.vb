' Writes the mappings edited in this settings form back to their stored mapping objects, and
' deletes stored mappings on request. Each top-level tree node's index identifies one kind of
' mapping, and a child node's text names one stored mapping of that kind. CommitMappingChanges
' switches on that index, rebuilds the stored list from the matching grid, table or list view, and
' saves it. Dirty flags are set elsewhere in the form and cleared here. On close,
' SaveChangesOnClose offers a prompted commit for each flagged kind. SaveSelectedNode commits the
' selected child silently, and DeleteSelectedNode removes a mapping after checking protected names
' and whether it is in use.
Imports ExportWizard
Imports Logging

Namespace ActivityLogExport

Partial Public Class MappingSettingsForm
    Inherits System.Windows.Forms.Form
    Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState

    ''' <summary>
    ''' selectedIndex is matched against the top-level node indices, and a value that matches none
    ''' of them does nothing. Most branches follow the same pattern: Create, ResetMapping, clear the
    ''' list, re-add every grid row, then Save. The stored list is therefore replaced by the grid
    ''' contents, not merged with them. Every exception is logged and swallowed, so any flag that is
    ''' cleared after the save stays set when the save throws.
    ''' </summary>
    Private Sub CommitMappingChanges(ByVal selectedText As String, ByVal selectedIndex As Integer, Optional ByVal showPrompt As Boolean = True)
        Try
            Dim result As DialogResult
            If showPrompt Then
                ' Answering No skips every branch and leaves the flags untouched. The close
                ' handler clears its flag afterwards anyway.
                result = MessageBox.Show(Strings2.SaveMappingPromptStart() & selectedText & Strings2.SaveMappingPromptEnd(), Strings2.SaveMappingTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                ' A silent commit behaves exactly as if the user had answered Yes.
                result = Windows.Forms.DialogResult.Yes
            End If

            If result = Windows.Forms.DialogResult.Yes Then
                Select Case selectedIndex
                    Case permissionParent
                        ' An empty domain grid is not saved unless hasPerm is set. Instead, the
                        ' node is re-selected and the method exits.
                        If RecordsGrid.Rows.Count = 0 AndAlso Not hasPerm Then
                            MessageBox.Show(Strings2.NoDomainMappingsStart() & selectedText & Strings2.NoMappingsEnd(), Strings2.DomainMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' TreeNodeCollection.Find matches the node's Name key, not its Text,
                            ' and searches only direct children here. If no child matches,
                            ' indexing (0) throws and the outer Catch logs the error.
                            treeView1.SelectedNode = treeView1.Nodes(permissionParent).Nodes.Find(selectedText, False)(0)
                            Exit Sub
                        Else
                            ' The three Boolean arguments passed to Create and to Save are paired
                            ' per branch with the list being rebuilt: (False, True, False) goes
                            ' with DomainsList, (True, False, False) with UsersList, and (False,
                            ' False, True) with PermissionsList.
                            userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedText, False, True, False)
                            userMapping.ResetMapping(selectedText)
                            userMapping.PermissionsMapping.DomainsList.Clear()
                            For Each row As DataRow In dmView.Rows
                                ' Column 1 of each dmView row is passed first and column 0 second.
                                ' The permissions branch below uses the opposite order.
                                userMapping.PermissionsMapping.DomainsList.Add(New Pelvera.XPlica.MappingDomains(row(1).ToString(), row(0).ToString()))
                            Next
                            userMapping.Save(False, True, False)
                        End If
                    Case userParent
                        If EditableGrid.Rows.Count = 0 AndAlso Not hasPerm Then
                            MessageBox.Show(Strings2.NoUserMappingsStart() & selectedText & Strings2.NoMappingsEnd(), Strings2.UserMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            treeView1.SelectedNode = treeView1.Nodes(userParent).Nodes.Find(selectedText, False)(0)
                            Exit Sub
                        Else
                            userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedText, True, False, False)
                            userMapping.ResetMapping(selectedText)
                            userMapping.PermissionsMapping.UsersList.Clear()
                            For Each row As DataRow In suView.Rows
                                userMapping.PermissionsMapping.UsersList.Add(New Pelvera.XPlica.MappingUsers(row(1).ToString(), row(0).ToString()))
                            Next
                            userMapping.Save(True, False, False)
                        End If
                    ' This branch has no empty-grid guard, so an empty spView saves an empty
                    ' permission list. It is the only one of the three user-mapping branches that
                    ' clears its own dirty flag.
                    Case pmView
                        userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedText, False, False, True)
                        userMapping.ResetMapping(selectedText)
                        userMapping.PermissionsMapping.PermissionsList.Clear()
                        For Each row As DataRow In spView.Rows
                            userMapping.PermissionsMapping.PermissionsList.Add(New Pelvera.XPlica.MappingPermissions(row(0).ToString(), row(1).ToString()))
                        Next
                        userMapping.Save(False, False, True)
                        isPermMappingModified = False
                    Case mapView
                        ' The default and standard column mappings are never overwritten. Saving
                        ' changes to either one asks for a new template name instead, adds a child
                        ' node with image index 4, and saves the columns under that new name.
                        ' Cancelling returns with nothing saved.
                        If String.Equals(selectedText, Strings2.DefaultMappingName(), StringComparison.InvariantCultureIgnoreCase) _
                            OrElse String.Equals(selectedText, Strings2.StandardColumnMappingName(), StringComparison.InvariantCultureIgnoreCase) Then
                            Using selectMapping As New TemplateNameDialog
                                selectMapping.Text = Strings2.NewMappingDialogTitle()
                                If selectMapping.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    Dim listNode As New TreeNode(selectMapping.TemplateName, 4, 4)
                                    Me.treeView1.Nodes(mapView).Nodes.Add(listNode)
                                    columnMapping = Pelvera.XPlica.MappingSettings.Create(selectMapping.TemplateName)
                                    columnMapping.ResetMapping(selectMapping.TemplateName)
                                    isMappingModified = False
                                Else
                                    Return
                                End If
                            End Using
                        Else
                            columnMapping = Pelvera.XPlica.MappingSettings.Create(selectedText)
                            columnMapping.ResetMapping(selectedText)
                        End If

                        ' The columns are rebuilt only from group index 2 of olvMapColumns, so
                        ' items in other groups are not written. Each item supplies its text and
                        ' sub-items 1 and 2. Sub-item 3 becomes the enabled value when present;
                        ' otherwise an empty string is used.
                        columns = columnMapping.ColumnMapping.columns
                        columns.Clear()
                        For Each item As ListViewItem In olvMapColumns.Groups(2).Items
                            Dim targetFeild As String = item.Text
                            Dim sourceFeild As String = item.SubItems(1).Text
                            Dim targetColumn As String = item.SubItems(2).Text
                            Dim enabled As String = String.Empty
                            If (item.SubItems.Count > 3) Then
                                enabled = item.SubItems(3).Text
                            End If
                            columns.Add(New Pelvera.XPlica.MappingColumns(targetFeild, sourceFeild, targetColumn, enabled))
                        Next
                        ' These calls run after the columns are rebuilt and before
                        ' columnMapping.Save. Anything they set on the mapping is persisted by
                        ' that single save.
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
                        ApplyCheckInComments()
                        ApplyDiscussionBoardUpdatedDate()
                        columnMapping.Save()
                        isMappingModified = False
                    Case userPerm
                        ' Only the default name is protected for this kind; the standard column
                        ' name is not checked. A new template gets a child node with image index
                        ' 5, which is selected once the save completes.
                        If String.Equals(Strings2.DefaultMappingName(), selectedText, StringComparison.InvariantCultureIgnoreCase) Then
                            Using selectUserPerm As New TemplateNameDialog
                                selectUserPerm.Text = Strings2.NewMappingDialogTitle()
                                If selectUserPerm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    Dim listNode As New TreeNode(selectUserPerm.TemplateName, 5, 5)
                                    Me.treeView1.Nodes(userPerm).Nodes.Add(listNode)
                                    ' The single-argument reset prepares the new name, and each
                                    ' grid row then adds one source/target pair from the Source
                                    ' and Target cells.
                                    ColumnDataStore.ResetUserPermmapping(selectUserPerm.TemplateName)

                                    For Each row As Windows.Forms.DataGridViewRow In uwvView.Rows
                                        ColumnDataStore.ResetUserPermmapping(selectUserPerm.TemplateName, CStr(row.Cells(Strings2.SourceColumn()).Value), CStr(row.Cells(Strings2.TargetColumn()).Value))
                                    Next
                                    ColumnDataStore.Save()
                                    isUserPermMappingModified = False
                                    treeView1.SelectedNode = listNode
                                Else
                                    Return
                                End If
                            End Using
                        Else
                            ' With no rows and hasPerm not set, the stored mapping is deleted and
                            ' the method returns. ColumnDataStore.Save is called on this path.
                            If uwvView.Rows.Count = 0 AndAlso Not hasPerm Then
                                ColumnDataStore.DeleteUserPermmapping(selectedText)
                                ColumnDataStore.Save()
                                MessageBox.Show(Strings2.NoUserPermMappingsMessage(), Strings2.UserPermMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            ' Unlike the new-template path, this path also calls
                            ' DeleteUserPermmapping after the reset, before the rows are re-added.
                            ColumnDataStore.ResetUserPermmapping(selectedText)
                            ColumnDataStore.DeleteUserPermmapping(selectedText)
                            For Each row As Windows.Forms.DataGridViewRow In uwvView.Rows
                                ColumnDataStore.ResetUserPermmapping(selectedText, CStr(row.Cells(Strings2.SourceColumn()).Value), CStr(row.Cells(Strings2.TargetColumn()).Value))
                            Next
                            ' Both add buttons stay enabled only while the grid has at least one
                            ' row.
                            addButton2.Enabled = (uwvView.Rows.Count > 0)
                            addButton3.Enabled = (uwvView.Rows.Count > 0)
                            ColumnDataStore.Save()
                            isUserPermMappingModified = False
                        End If
                    Case fieldOption
                        ' On an empty grid the named mapping's columnCreationOptions is cleared and saved,
                        ' and isModified is left set.
                        If UserMappingGrid.Rows.Count = 0 AndAlso Not hasPerm Then
                            columnCreationOptions = Pelvera.XPlica.ColumnCreationOptionsmanager.Create(selectedText)
                            columnCreationOptions.ResetMapping(selectedText)
                            columnCreationOptions.columnOption.columns.Clear()
                            MessageBox.Show(Strings2.NoColumnOptionsMessage(), Strings2.ColumnOptionsTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            columnCreationOptions.Save()
                            Exit Sub
                        End If
                        columnCreationOptions = Pelvera.XPlica.ColumnCreationOptionsmanager.Create(selectedText)
                        columnCreationOptions.ResetMapping(selectedText)
                        columnCreationOptions.columnOption.columns.Clear()
                        Dim formatOption As String()
                        Dim fieldType As String
                        For Each row As Windows.Forms.DataGridViewRow In UserMappingGrid.Rows
                            fieldType = CStr(row.Cells(Strings2.FormatColumn()).Value)
                            ' The Format cell is split on FormatSeparator with empty parts
                            ' dropped. For example, a value with parts A and B gives {A, B}. The
                            ' two-part type then passes B before A, the three-part type passes A,
                            ' B, C in order, and any other type passes B, A and False. A cell with
                            ' fewer parts than a branch indexes throws; the Catch logs it,
                            ' isModified stays set, and nothing is saved.
                            formatOption = fieldType.Split(New String() {Strings2.FormatSeparator()}, StringSplitOptions.RemoveEmptyEntries)
                            If row.Cells(Strings2.TypeColumn()).Value = Strings2.FormatTypeTwoPart() Then
                                columnCreationOptions.columnOption.columns.Add(New Pelvera.XPlica.ColumnOptions(CStr(row.Cells(Strings2.FieldNameColumn()).Value), CStr(row.Cells(Strings2.DisplayNameColumn()).Value), CStr(row.Cells(Strings2.TypeColumn()).Value), formatOption(1), formatOption(0)))
                            ElseIf row.Cells(Strings2.TypeColumn()).Value = Strings2.FormatTypeThreePart() Then
                                columnCreationOptions.columnOption.columns.Add(New Pelvera.XPlica.ColumnOptions(CStr(row.Cells(Strings2.FieldNameColumn()).Value), CStr(row.Cells(Strings2.DisplayNameColumn()).Value), CStr(row.Cells(Strings2.TypeColumn()).Value), formatOption(0), formatOption(1), formatOption(2)))
                            Else
                                columnCreationOptions.columnOption.columns.Add(New Pelvera.XPlica.ColumnOptions(CStr(row.Cells(Strings2.FieldNameColumn()).Value), CStr(row.Cells(Strings2.DisplayNameColumn()).Value), CStr(row.Cells(Strings2.TypeColumn()).Value), formatOption(1), formatOption(0), False))
                            End If
                        Next
                        columnCreationOptions.Save()
                        isModified = False
                    Case listTempOpt
                        ' On an empty grid the selected template's list is cleared and saved.
                        ' isLduModified is still reset below on both paths.
                        If Lsview.Rows.Count = 0 AndAlso Not hasPerm Then
                            ' Unlike the non-empty path, this path does not call ResetMapping
                            ' before clearing and saving.
                            listOptionManager = Pelvera.XPlica.ListTemplateOptionsManager.Create(selectedText)
                            listOptionManager.Templates.MappedTemplates.Clear()
                            listOptionManager.Save()
                            MessageBox.Show(Strings2.NoListTemplatesMessage(), Strings2.ListTemplatesTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            listOptionManager = Pelvera.XPlica.ListTemplateOptionsManager.Create(selectedText)
                            listOptionManager.ResetMapping(selectedText)
                            listOptionManager.Templates.MappedTemplates.Clear()
                            For Each row As Windows.Forms.DataGridViewRow In Lsview.Rows
                                listOptionManager.Templates.MappedTemplates.Add(New Pelvera.XPlica.TemplatePair(CStr(row.Cells(Strings2.SourceTemplateColumn()).Value), CStr(row.Cells(Strings2.TargetTemplateColumn()).Value)))
                            Next

                            listOptionManager.Save()
                        End If
                        isLduModified = False
                End Select
            End If
        Catch ex As Exception
            ' Only the exception message is logged. The user sees no error, and control returns to
            ' the caller.
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.CommitMappingLogContext(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' dmView is the table the permissionParent commit reads, so replacing it through this property
    ''' changes what that branch saves.
    ''' </summary>
    Public Property DomainMappingTable As DataTable Implements AppHost.IFormState.DomainMappingTable
        Get
            Return dmView
        End Get
        Set(ByVal value As DataTable)
            dmView = value
        End Set
    End Property

    ''' <summary>
    ''' suView is read by the userParent commit and by GetMappedUsersList, so a replacement table
    ''' affects both.
    ''' </summary>
    Public Property UserMappingTable As DataTable Implements AppHost.IFormState.UserMappingTable
        Get
            Return suView
        End Get
        Set(ByVal value As DataTable)
            suView = value
        End Set
    End Property

    ''' <summary>
    ''' Column 0 of each row becomes the key and column 1 the value; for example, a row {"a", "b"}
    ''' gives the entry a→b. A duplicate column-0 value makes Dictionary.Add throw, and nothing here
    ''' catches it.
    ''' </summary>
    Public Function GetMappedUsersList() As Dictionary(Of String, String) Implements AppHost.IFormState.GetMappedUsersList
        Dim result As New Dictionary(Of String, String)()
        For Each row As DataRow In suView.Rows
            result.Add(row(0).ToString(), row(1).ToString())
        Next
        Return result
    End Function

    Public Sub ModifyDomainGridView(ByVal sourceUser As String, ByVal destinationUser As String) Implements AppHost.IFormState.ModifyDomainGridView
        Try
            ' Any failure sets isPerm. When isMapCreated is also set, that flag makes the close
            ' handler offer the permissionParent commit.
            UpsertMappingRow(sourceUser, destinationUser)
        Catch ex As Exception
            isPerm = True
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ModifyDomainLogContext(), ex.Message)
        End Try
    End Sub

    Public Sub ModifyUserGridView(ByVal sourceUser As String, ByVal destinationUser As String) Implements AppHost.IFormState.ModifyUserGridView
        Try
            UpsertSettingRow(sourceUser, destinationUser)
        Catch ex As Exception
            ' Sets the same flag as the domain case and logs the error.
            isPerm = True
            LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ModifyDomainLogContext(), ex.Message)
        End Try
    End Sub

    Private Sub InitializeMappingOptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The list is cleared before the ten Strings2 entries are added, so running this handler
        ' again does not duplicate them.
        domainNames.Clear()
        domainNames.AddRange({Strings2.DomainName1(), Strings2.DomainName2(), Strings2.DomainName3(), Strings2.DomainName4(), Strings2.DomainName5(), Strings2.DomainName6(), Strings2.DomainName7(), Strings2.DomainName8(), Strings2.DomainName9(), Strings2.DomainName10()})
        ' This gives userMapping an initial instance from Create, with an empty name and all three
        ' selectors False.
        userMapping = Pelvera.XPlica.UserMappingSettings.Create("", False, False, False)
    End Sub

    Private Sub RefreshProcessStatus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The node-status update sends False followed by the seven top-level nodes in a fixed
        ' order. Each of the two extra keys gets False followed by six Nothing entries.
        Me.processStatusUpdater.UpdateProcessStatus(Me, Strings2.NodeStatusKey(), New Object() {False, treeView1.Nodes(permissionParent), treeView1.Nodes(userParent), treeView1.Nodes(mapView), treeView1.Nodes(userPerm), treeView1.Nodes(fieldOption), treeView1.Nodes(listTempOpt), treeView1.Nodes(pmView)})
        Me.processStatusUpdater.UpdateProcessStatus(Me, Strings2.FirstExtraStatusKey(), New Object() {False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
        Me.processStatusUpdater.UpdateProcessStatus(Me, Strings2.SecondExtraStatusKey(), New Object() {False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' Commits run in this order: permissionParent, userParent, mapView, userPerm, listTempOpt,
    ''' fieldOption, pmView. Every commit uses the same SelectedNodeText, whatever kind it is for.
    ''' The permissionParent, userParent and pmView commits are offered only while isMapCreated is
    ''' set.
    ''' </summary>
    Private Sub SaveChangesOnClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If isPerm And isMapCreated Then
            ' isPerm leads to the permissionParent commit and isDomainSaved to the userParent one.
            ' Each flag is cleared after its commit even if the user declined or the commit exited
            ' early.
            CommitMappingChanges(SelectedNodeText, permissionParent, True)
            isPerm = False
        End If
        If isDomainSaved And isMapCreated Then
            CommitMappingChanges(SelectedNodeText, userParent, True)
            isDomainSaved = False
        End If
        If isMappingModified Then
            CommitMappingChanges(SelectedNodeText, mapView, True)
            isMappingModified = False
        End If
        If isUserPermMappingModified Then
            CommitMappingChanges(SelectedNodeText, userPerm, True)
            isUserPermMappingModified = False
        End If
        If isLduModified Then
            CommitMappingChanges(SelectedNodeText, listTempOpt, True)
            isLduModified = False
        End If
        If isModified Then
            CommitMappingChanges(SelectedNodeText, fieldOption, True)
            isModified = False
        End If
        If isPermMappingModified And isMapCreated Then
            CommitMappingChanges(SelectedNodeText, pmView, True)
            isPermMappingModified = False
        End If
    End Sub

    Private Sub SaveSelectedNode(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Top-level nodes have no Parent and are skipped. For a child node, the parent's index
            ' selects the commit branch, and the node text is trimmed and committed without a
            ' prompt.
            If treeView1.SelectedNode.Parent IsNot Nothing Then
                ' isMapCreated is cleared before the commit and again in Finally. The close
                ' handler's isMapCreated-guarded commits therefore cannot fire after a selection
                ' commit.
                isMapCreated = False
                CommitMappingChanges(treeView1.SelectedNode.Text.Trim(), treeView1.SelectedNode.Parent.Index, False)
            End If

        Catch ex As Exception
            ' This also catches the NullReferenceException raised when no node is selected.
            LogManager.GetLogger().WriteToLog(Strings2.UiLogSource(), Strings2.SelectNodeLogContext(), ex.Message)
        Finally
            isMapCreated = False
        End Try
    End Sub

    Private Sub OnDeleteNodeClick(ByVal sender As Object, ByVal e As System.EventArgs)

        DeleteSelectedNode()
    End Sub

    Private Sub DeleteSelectedNode()

        If treeView1.SelectedNode.Parent IsNot Nothing Then
            Try
                Dim selectedNode As String
                Dim parentIndex As Integer
                selectedNode = treeView1.SelectedNode.Text
                parentIndex = treeView1.SelectedNode.Parent.Index

                ' The default name is protected under every parent, while the standard column name
                ' is protected only under mapView. Both show the same message and exit.
                If String.Equals(selectedNode, Strings2.DefaultMappingName(), StringComparison.InvariantCultureIgnoreCase) Then
                    MessageBox.Show(Strings2.MappingMessageStart() & selectedNode & Strings2.PrimaryMappingEnd(), Strings2.DeleteMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf String.Equals(selectedNode, Strings2.StandardColumnMappingName(), StringComparison.InvariantCultureIgnoreCase) AndAlso treeView1.SelectedNode.Parent.Index = mapView Then
                    MessageBox.Show(Strings2.MappingMessageStart() & selectedNode & Strings2.PrimaryMappingEnd(), Strings2.DeleteMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf Not String.IsNullOrEmpty(selectedNode) And MappingValidator.IsMappingInUse(selectedNode, parentIndex) Then
                    MessageBox.Show(Strings2.MappingMessageStart() & selectedNode & Strings2.MappingInUseEnd(), Strings2.DeleteMappingTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' The default button is No, so pressing Enter does not delete.
                Dim delete As DialogResult = MessageBox.Show(Strings2.DeletePromptStart() & selectedNode & Strings2.DeletePromptEnd(), Strings2.DeletePromptTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If delete = Windows.Forms.DialogResult.Yes Then
                    ' Each branch deletes from the store for its kind. Only the userPerm branch
                    ' calls Save explicitly; the others rely on their DeleteMapping call.
                    Dim currentMapping As Integer = treeView1.SelectedNode.Parent.Index
                    If currentMapping = permissionParent Then
                        userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedNode, False, True, False)
                        userMapping.DeleteMapping(treeView1.SelectedNode.Text, False, True, False)
                    ElseIf currentMapping = userParent Then
                        userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedNode, True, False, False)
                        userMapping.DeleteMapping(treeView1.SelectedNode.Text, True, False, False)
                    ElseIf currentMapping = pmView Then
                        userMapping = Pelvera.XPlica.UserMappingSettings.Create(selectedNode, False, False, True)
                        userMapping.DeleteMapping(treeView1.SelectedNode.Text, False, False, True)
                    ElseIf currentMapping = mapView Then
                        columnMapping = Pelvera.XPlica.MappingSettings.Create(selectedNode)
                        columnMapping.DeleteMapping(selectedNode)
                    ElseIf currentMapping = userPerm Then
                        ColumnDataStore.RemoveUserPermMapping(selectedNode)
                        ColumnDataStore.Save()
                    ElseIf currentMapping = fieldOption Then
                        columnCreationOptions = Pelvera.XPlica.ColumnCreationOptionsmanager.Create(selectedNode)
                        columnCreationOptions.DeleteMapping(selectedNode)
                    ElseIf currentMapping = listTempOpt Then
                        listOptionManager = Pelvera.XPlica.ListTemplateOptionsManager.Create(selectedNode)
                        listOptionManager.DeleteMapping(selectedNode)
                    End If
                    ' The tree node is removed only after the store deletion returns. If a
                    ' deletion throws, the node stays, and the error is logged.
                    treeView1.SelectedNode.Remove()
                End If
                ' Exit Sub inside Try still runs Finally, so NotifyProcessCompleted fires on every
                ' path that entered the Try, including the early protected-name exits.
                Exit Sub

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.UiLogSource(), Strings2.DeleteMappingLogContext(), ex.Message)
            Finally
                NotifyProcessCompleted()
            End Try
        End If

    End Sub

    Private Sub NotifyProcessCompleted()
        ' The node-status key is sent with True and six Nothing entries, in contrast to the False
        ' sent with the node list by RefreshProcessStatus.
        processStatusUpdater.UpdateProcessStatus(Me, Strings2.NodeStatusKey(), New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
    End Sub

End Class
End Namespace
