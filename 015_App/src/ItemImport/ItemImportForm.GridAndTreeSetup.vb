' Drives the item grid of the import form and the panes around it. Each row's check cell and the
' grid's row selection are kept in step, and the Remove, Remove All, change-location and move
' buttons are enabled from the checked rows, the filled rows and the current row's position. A
' traversal dialog's choice is written into every checked row, and on export each checked row is
' copied into the task's list or workspace settings along with the destination path. The source
' pane is also laid out, the source tree loaded and the destination path filled in from a favorite
' or the last export folder. While the cell-click handler syncs selection, _isDestinationLoaded
' makes the SelectionChanged handler return at once, and most steps log exceptions through
' ErrorLogger instead of raising them.
Imports System.IO
Imports System.Net
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting
Imports App.Strings
Imports App.ImportOptions

Namespace ItemImport
Partial Public Class ItemImportForm
    Inherits Form

#Region "Private Variables"

    'Credential

    Private WithEvents processStatusUpdater As WizardViews.ProcessStatusReporter
#End Region

#Region "Item Grid Selection Event Handlers"
    ''' <summary>
    ''' On a click in a checkbox column, copies every row's check cell into its selection: True
    ''' selects the row, False deselects it, and DBNull leaves it as it was. A click in a button
    ''' column opens the traversal dialog for the current row.
    ''' </summary>
    Private Sub OnItemsGridCellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellClick
        Try
            'Identify the clicked column
            Dim clickedColumn As DataGridViewColumn = ItemsToImportGrid.Columns(e.ColumnIndex)
            If TypeOf clickedColumn Is DataGridViewCheckBoxColumn Then
                ' Setting row.Selected below raises SelectionChanged for each row, and this flag
                ' makes that handler return early instead of clearing and rewriting check cells in
                ' the middle of this loop.
                Me._isDestinationLoaded = True
                Dim row As DataGridViewRow
                For Each row In ItemsToImportGrid.Rows
                    ' The DBNull test must come first because Convert.ToBoolean throws
                    ' InvalidCastException on DBNull.
                    If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                        row.Selected = True
                    ElseIf Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Not Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                        row.Selected = False
                    End If
                Next row

                Me._isDestinationLoaded = False
            End If
            ItemsToImportGrid.Refresh()

            If TypeOf clickedColumn Is DataGridViewButtonColumn Then
                EditTraversalOptions()
            End If
        Catch ex As Exception
            ' Only the exception message is logged, and the click is otherwise dropped.
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt112198Len36(), StringTable.DecodeAt111326Len54(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to CellContentClick, so it runs on clicks in the content of any cell, not only when a
    ''' value changes.
    ''' </summary>
    Private Sub OnItemsGridCellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellContentClick

        If (e.ColumnIndex = 5 AndAlso ItemsToImportGrid.Rows(e.RowIndex).Cells(StringTable.DecodeAt640Len6()).Value IsNot Nothing) Then
            Me.RemoveButton.Enabled = HasItemsToImport()
            Me.ChangeExportLocationButton.Enabled = RemoveButton.Enabled
        End If

        ' HasCheckedItems commits the pending cell edit before counting, so a checkbox that was
        ' just clicked is already counted here; this result also replaces whatever the column-5
        ' branch above set.
        Me.RemoveButton.Enabled = HasCheckedItems()

        Me.ChangeExportLocationButton.Enabled = Me.RemoveButton.Enabled
    End Sub

    ''' <summary>
    ''' When a selection is made from a cell outside columns 0 and 5, the checked set is replaced by
    ''' the selected rows; from columns 0 or 5 the selected rows are added to the rows already
    ''' checked.
    ''' </summary>
    Private Sub OnItemsGridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemsToImportGrid.SelectionChanged
        If Me._isDestinationLoaded Then
            Return
        End If
        ' Button states are refreshed only while the form can take focus.
        If Me.CanFocus Then
            Me.UpdateNavigationButtons2()
        End If


        Try
            ' If there is no current cell this throws NullReferenceException, and the empty Catch
            ' below swallows it with nothing logged; the Finally still repaints the grid.
            If ItemsToImportGrid.CurrentCell.ColumnIndex <> 0 And ItemsToImportGrid.CurrentCell.ColumnIndex <> 5 Then
                Me.ClearAllSelections()
            End If
            Dim row As DataGridViewRow
            For Each row In ItemsToImportGrid.SelectedRows
                row.Cells(StringTable.DecodeAt96110Len50()).Value = True
            Next row
        Catch ex As Exception
        Finally
            ItemsToImportGrid.Refresh()
        End Try
    End Sub
#End Region

#Region "SELECTED ITEM COUNT"

    ''' <summary>
    ''' Counts the rows whose check cell is True, keeping the count in _pageSize as well as
    ''' returning it. Example: with check cells True, False and DBNull the result is 1, since DBNull
    ''' is skipped rather than converted.
    ''' </summary>
    Private Function CountCheckedRows() As Integer

        Me._pageSize = 0


        Dim row As DataGridViewRow
        For Each row In ItemsToImportGrid.Rows
            If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                Me._pageSize = Me._pageSize + 1
            End If
        Next row
        Return Me._pageSize
    End Function


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Opens the traversal dialog preset from the current row's traversal cell and, on OK, writes
    ''' the chosen FolderTraversal into the checked rows. A DBNull traversal cell falls back to the
    ''' default string.
    ''' </summary>
    Private Sub EditTraversalOptions()
        Dim batchTraversalSettingsForm As ImportOptionsDialog = Nothing
        Dim folderTraversalString As String = StringTable.DecodeAt80Len2()
        Try
            'Initialize folder traversal option for single select
            If Not DBNull.Value.Equals(Me.ItemsToImportGrid.CurrentRow.Cells(StringTable.DecodeAt93640Len66()).Value) Then
                folderTraversalString = CStr(Me.ItemsToImportGrid.CurrentRow.Cells(StringTable.DecodeAt93640Len66()).Value)
            End If

            ' Only one case gets New ImportOptionsDialog(False): the cell equals 512 and the
            ' traversal string matches DecodeAt73402Len48, ignoring case. Example: 512 with any
            ' other string, or any value other than 512, gets the parameterless dialog.
            If Me.ItemsToImportGrid.CurrentRow.Cells(StringTable.DecodeAt90442Len52()).Value = 512 And Not String.Compare(folderTraversalString, StringTable.DecodeAt73402Len48(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                batchTraversalSettingsForm = New ImportOptionsDialog()
            ElseIf Me.ItemsToImportGrid.CurrentRow.Cells(StringTable.DecodeAt90442Len52()).Value <> 512 Then
                batchTraversalSettingsForm = New ImportOptionsDialog()
            Else
                batchTraversalSettingsForm = New ImportOptionsDialog(False)
            End If

            ' Presets the dialog's radio option from the stored string, and any unrecognised value
            ' falls back to the full-structure option.
            Select Case folderTraversalString
                Case StringTable.DecodeAt48654Len42()
                    batchTraversalSettingsForm.ImportFullStructureOption.Checked = True

                Case StringTable.DecodeAt47876Len28()
                    batchTraversalSettingsForm.IgnoreStructureOption.Checked = True

                Case StringTable.DecodeAt4510Len32()
                    batchTraversalSettingsForm.ImportSubFoldersOnlyOption.Checked = True

                Case StringTable.DecodeAt46608Len30()
                    batchTraversalSettingsForm.ImportTopLevelOnlyOption.Checked = True

                Case Else
                    batchTraversalSettingsForm.ImportFullStructureOption.Checked = True
            End Select
            ' Both buttons are enabled before the dialog opens, whether or not any row is checked.
            Me.RemoveButton.Enabled = True
            Me.ChangeExportLocationButton.Enabled = True
            If batchTraversalSettingsForm.ShowDialog() = DialogResult.OK Then
                Dim row As DataGridViewRow
                ' The dialog result is applied to every checked row, not only to the current row
                ' that set up the dialog.
                For Each row In ItemsToImportGrid.Rows
                    If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                        Dim folderTraversalString_Iteration As String = StringTable.DecodeAt80Len2()
                        If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt93640Len66()).Value) Then
                            folderTraversalString_Iteration = CStr(row.Cells(StringTable.DecodeAt93640Len66()).Value)
                        End If
                        ' Each checked row is overwritten unless its cell equals 512 and its own
                        ' traversal value matches DecodeAt73402Len48 ignoring case; those rows
                        ' keep their value.
                        If row.Cells(StringTable.DecodeAt90442Len52()).Value <> 512 Then
                            row.Cells(StringTable.DecodeAt93640Len66()).Value = batchTraversalSettingsForm.FolderTraversal
                        ElseIf row.Cells(StringTable.DecodeAt90442Len52()).Value = 512 And Not String.Compare(folderTraversalString_Iteration, StringTable.DecodeAt73402Len48(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            row.Cells(StringTable.DecodeAt93640Len66()).Value = batchTraversalSettingsForm.FolderTraversal
                        End If

                    End If
                Next row

            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt72562Len54(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the source pane for an import that takes its rows from the task's list settings
    ''' instead of browsing or searching. Any exception aborts the remaining steps and is logged.
    ''' </summary>
    Private Sub ApplySourceSiteLayout()

        Try
            Me.SourcePathTextBox.ReadOnly = False


            If SearchResultsUI.SearchResultForm.Credentials IsNot Nothing Then
                ' DirectCast throws when the stored credentials are not a NetworkCredential, and
                ' the Catch then skips every layout step below.
                Me._credentials = DirectCast(SearchResultsUI.SearchResultForm.Credentials, NetworkCredential)
            End If
            ' An empty trial-search user is filled in as the current Windows domain, a separator
            ' and the user name, and _credentialsLoaded records whether that default was applied
            ' here.
            If String.IsNullOrEmpty(Me._taskSettings.SourceSite.DomainUserNameToPerformTrialSearch) Then
                Me._taskSettings.SourceSite.DomainUserNameToPerformTrialSearch = Environment.UserDomainName + StringTable.DecodeAt8050Len2() + Environment.UserName
                Me._credentialsLoaded = True
            Else
                Me._credentialsLoaded = False
            End If
            ' Provider value 1 shows a fixed caption instead of the user name.
            If Me._taskSettings.SourceSite.Provider = CType(1, RequestManagement.StsProvider) Then
                LoggedOnUserDropDownButton.Text = StringTable.DecodeAt59640Len36()

            Else
                LoggedOnUserDropDownButton.Text = Me._taskSettings.SourceSite.DomainUserNameToPerformTrialSearch
            End If

            ItemsToImportGrid.Columns(StringTable.DecodeAt93640Len66()).Visible = False
            ItemsToImportGrid.Columns(StringTable.DecodeAt94952Len22()).Visible = False
            ItemsToImportGrid.Columns(StringTable.DecodeAt127974Len54()).Visible = False
            Me.SourceViewOptions.Enabled = False
            Me.BrowseLevelOptions.Enabled = False
            Me.HomeToolStripDropDownButton.Enabled = False

            Me.UpToolStripButton.Enabled = False
            Me.SearchButton.Enabled = False


            ' Binds the grid to the task's list ContentTable, so its rows are those the task
            ' already holds.
            ItemsToImportGrid.DataSource = _taskSettings.GetListSettings().ContentTable


            ' The search tab is removed and its controls hidden, and the title panel is shrunk to
            ' fit the controls that are left.
            Me.SourceTabControl.TabPages.Remove(Me.SearchResultsTabPage)

            Me.FolderLabel.Visible = False
            Me.FolderUrlTextBox.Visible = False
            Me.SearchTextBox.Visible = False
            Me.SearchButton.Visible = False
            Me.AdvancedSearchLinkLabel.Visible = False
            Me.ExploreButton.Visible = False
            Me.SourceTitlePanel.Size = New Size(878, 29)
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt108656Len30(), ex.Message)
        End Try
    End Sub
#End Region

#Region "SETUP THE SOURCE SITE COLLECTION PAGE'S "
    '    Setup the Source Site Collection

    Private Sub LoadSourceTreeFromPath(ByVal cdnSourceSiteUrl As String)
        ' Same load sequence as LoadSourceTree, but for the given URL, without disabling the view
        ' options and without expanding the root. Initialize must run before the load, and the
        ' nodes are reloaded before the tree is selected.
        Try
            Me.SourceTreeView.Initialize(TreeLoadingMode.RequestManager)
            Me.SourceTreeView.LoadSourceSiteCollectionTree(cdnSourceSiteUrl)
            Me.SourceTreeView.ReloadTreeNodes()
            Me.SourceTreeView.Select()
        Catch c As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt108330Len20(), c.Message)
        End Try
    End Sub

    Private Sub LoadSourceTree()
        ' The view options are disabled before loading and stay disabled here whether or not the
        ' load succeeds.
        Me.SourceViewOptions.Enabled = False
        Try
            Me.SourceTreeView.Initialize(TreeLoadingMode.RequestManager)
            ' A Nothing URL makes Trim throw, and that is logged in the same way as a failed load.
            Me.SourceTreeView.LoadSourceSiteCollectionTree(_taskSettings.SourceSite.URL.Trim())
            Me.SourceTreeView.ReloadTreeNodes()
            Me.SourceTreeView.Select()
            ' Runs after ReloadTreeNodes so that the root node exists before it is expanded.
            ExpandRootNode(Me.SourceTreeView)
        Catch c As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt108330Len20(), c.Message)
        End Try

    End Sub
#End Region

#Region "Populate Destination Site collection related Controls"
    ''' <summary>
    ''' For a file-system export, the default is a folder under My Documents, a non-empty default
    ''' favorite replaces it, and _lastExportFolder wins over both once it is set. Example: on the
    ''' first call the computed path is stored in _lastExportFolder, and later calls reuse it even
    ''' if the favorite changes. Other exports show a fixed text and turn off the favorites
    ''' checkbox.
    ''' </summary>
    Private Sub InitializeDestination()
        'Initialize and show file system 
        If _taskSettings.FileOptions.ExportPhysicalFile Then
            Dim networkPath As String = System.IO.Path.Combine(ConfigHelpers.AppDataPaths.GetMyDocumentsPath(), StringTable.DecodeAt490Len12())
            If _favoriteSettings IsNot Nothing Then
                Dim newFavoriteExportLocation As String = _favoriteSettings.DefaultFileSystemFavorite
                If Not String.IsNullOrEmpty(newFavoriteExportLocation) Then
                    networkPath = newFavoriteExportLocation
                End If
            End If

            If String.IsNullOrEmpty(Me._lastExportFolder) Then
                Me._lastExportFolder = networkPath
            Else
                networkPath = Me._lastExportFolder
            End If

            Me.DestinationURLComboBox.Text = networkPath
            Me.DestinationURLTextBox.Text = networkPath
            Me.FileSystemFolderBrowserDialog.SelectedPath = networkPath
            Me.AddToFavoritesCheckBox.Enabled = True

        Else
            Me.DestinationURLComboBox.Text = StringTable.DecodeAt71240Len48()
            Me.DestinationURLTextBox.Text = StringTable.DecodeAt71240Len48()

            Me.AddToFavoritesCheckBox.Checked = False
            Me.AddToFavoritesCheckBox.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Expands only the first root node, and a Nothing tree does nothing.
    ''' </summary>
    Private Sub ExpandRootNode(ByVal treeviewInstance As ExportItems.SharePointTreeView)
        If treeviewInstance IsNot Nothing Then
            Dim siteCollectionNode As UI.SPTreeNode = Nothing
            Try
                ' An empty tree throws on Nodes(0), and a root that is not an SPTreeNode throws
                ' on the cast. Both are logged, not raised.
                siteCollectionNode = DirectCast(treeviewInstance.Nodes(0), UI.SPTreeNode)
                If siteCollectionNode IsNot Nothing Then
                    siteCollectionNode.Expand()
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt30016Len30(), ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region "HasItemsToImport"
    ''' <summary>
    ''' Returns True at the first row whose DecodeAt95362Len48 cell is not Nothing. A DBNull value
    ''' counts as filled because only Nothing is tested, and an empty grid gives False.
    ''' </summary>
    Private Function HasItemsToImport() As Boolean

        Dim intCount As Boolean = False
        Dim row As DataGridViewRow
        For Each row In ItemsToImportGrid.Rows
            If row.Cells(StringTable.DecodeAt95362Len48()).Value IsNot Nothing Then
                intCount = True
                Exit For
            End If
        Next row
        Return intCount
    End Function


#End Region

#Region "UpdateNavigationButtons2"

    ''' <summary>
    ''' With no rows, every removal button is off. Otherwise Remove follows HasItemsToImport, Remove
    ''' All is always on, and change location mirrors Remove but is shown only for file exports.
    ''' </summary>
    Private Sub UpdateNavigationButtons2()
        Try
            If ItemsToImportGrid.RowCount = 0 Then
                RemoveButton.Enabled = False
                RemoveAllButton.Enabled = False
                Me.ChangeExportLocationButton.Enabled = False
            Else
                RemoveButton.Enabled = HasItemsToImport()
                RemoveAllButton.Enabled = True
                Me.ChangeExportLocationButton.Enabled = RemoveButton.Enabled
                Me.ChangeExportLocationButton.Visible = _taskSettings.FileOptions.ExportPhysicalFile
            End If

            ' The move buttons follow the current row's position. Example: with 3 rows and the
            ' current row at index 2 (Count - 1), Top and Up are on while Down and Last are off.
            ' With no current row, the move buttons keep their previous states.
            If ItemsToImportGrid.RowCount < 2 Then
                MoveTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = False
                MoveLastButton.Enabled = False
            Else
                Dim row As DataGridViewRow = ItemsToImportGrid.CurrentRow
                If row IsNot Nothing Then
                    If row.Index = 0 Then
                        MoveTopButton.Enabled = False
                        MoveUpButton.Enabled = False
                        MoveDownButton.Enabled = True
                        MoveLastButton.Enabled = True
                    ElseIf row.Index = ItemsToImportGrid.Rows.Count - 1 Then
                        MoveTopButton.Enabled = True
                        MoveUpButton.Enabled = True
                        MoveDownButton.Enabled = False
                        MoveLastButton.Enabled = False
                    Else
                        MoveTopButton.Enabled = True
                        MoveUpButton.Enabled = True
                        MoveDownButton.Enabled = True
                        MoveLastButton.Enabled = True
                    End If
                End If
            End If


        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt69970Len46(), ex.Message)
        End Try
    End Sub

#End Region

#Region "Clean Up the search UI controls"
    ''' <summary>
    ''' Empties the result list and resets the search box, the paging buttons and the count labels.
    ''' </summary>
    Private Sub ClearSearchResults()
        Try
            SearchListView.Items.Clear()
            Me.NextButton.Enabled = False
            Me.BackButton.Enabled = False
            Me.SearchTextBox.Text = ""
            Me.PageCountTextBox.Enabled = False
            Me.PageCountLabel.Text = ""
            Me.SearchItemsCountLabel.Text = ""
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt69278Len60(), ex.Message)
        End Try
    End Sub
#End Region

#Region "PERFORM VALIDATION"

#Region "IsExistingFolder - Check whether a given folder exists"
    ''' <summary>
    ''' Returns what Directory.Exists reports, so a missing, empty or inaccessible path gives False,
    ''' and any exception also gives False.
    ''' </summary>
    Private Function IsExistingFolder(ByRef path As String) As Boolean
        Dim isValidPath As Boolean = False
        Try
            If System.IO.Directory.Exists(path) Then
                isValidPath = True
            Else
                isValidPath = False
            End If
        Catch ex As Exception
            isValidPath = False
        End Try
        Return isValidPath
    End Function
#End Region

#End Region

#Region "ExportSelectedItems"

    ''' <summary>
    ''' Appends each checked row to the task's list or workspace settings with the destination path,
    ''' then unchecks all rows. A destination that differs from its normalized form only shows a
    ''' warning and adds nothing.
    ''' </summary>
    Private Sub ExportSelectedItems()
        Try


            Me.processStatusUpdater.StartProgress(StringTable.DecodeAt63156Len84())
            Me.processStatusUpdater.EnableCancel(True)

            ' Stops the grid from repainting while rows are added, and the Finally passes
            ' IntPtr.Zero to release the lock even after an exception.
            ConfigHelpers.NativeMethods.LockWindowUpdate(Me.ItemsToImportGrid.Handle)

            Dim destinationURL As String = String.Empty
            If DestinationURLComboBox.Visible Then
                destinationURL = Me.DestinationURLComboBox.Text
            End If

            ' The text box value is the one used from here on, whatever was read from the combo
            ' box.
            destinationURL = Me.DestinationURLTextBox.Text

            ' The comparison ignores case and uses the invariant culture, so only a path that
            ' NormalizePath would change in more than letter case is rejected.
            If String.Compare(destinationURL, PathHelpers.UrlHelper.NormalizePath(destinationURL), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                Dim row As DataGridViewRow
                For Each row In ItemsToImportGrid.Rows
                    If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                        ' The task type name decides whether each row goes to the list settings or
                        ' to the workspace settings. Both calls pass the same two cells together
                        ' with the destination.
                        If Me._taskSettings.GetTaskTypeName() = StringTable.DecodeListTaskType() Then
                            Me._taskSettings.GetListSettings().AddNewRow(CStr(row.Cells(StringTable.DecodeAt95362Len48()).Value), CStr(row.Cells(StringTable.DecodeAt94558Len58()).Value), destinationURL)
                        Else
                            Me._taskSettings.GetWorkspaceSettings().AddNewRow(CStr(row.Cells(StringTable.DecodeAt95362Len48()).Value), CStr(row.Cells(StringTable.DecodeAt94558Len58()).Value), destinationURL)
                        End If
                    End If
                Next row
                If Me._taskSettings.GetTaskTypeName() <> StringTable.DecodeListTaskType() Then
                    ' Only the workspace table has its new rows marked unchanged, so a later
                    ' GetChanges on it will not return them.
                    Me._taskSettings.GetWorkspaceSettings().ContentTable.AcceptChanges()
                End If
                Me.ClearAllSelections()
            Else
                MessageBox.Show(StringTable.DecodeAt68864Len64(), StringTable.DecodeAt75526Len32(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' After a successful export every check cell was just cleared, so both buttons turn
            ' off; after a rejected destination they follow the rows that are still checked.
            Me.ChangeExportLocationButton.Enabled = Me.HasCheckedItems()
            RemoveButton.Enabled = Me.ChangeExportLocationButton.Enabled
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt86828Len54(), ex.Message)
        Finally
            ConfigHelpers.NativeMethods.LockWindowUpdate(IntPtr.Zero)

            Me.processStatusUpdater.EnableCancel(False)

            ItemsToImportGrid.Refresh()
        End Try
    End Sub
#End Region

#Region "ClearAllSelections"

    ''' <summary>
    ''' Sets every row's check cell to False, including rows that held DBNull, and the Finally
    ''' repaints the grid even if an exception occurs.
    ''' </summary>
    Private Sub ClearAllSelections()
        Try
            Dim row As DataGridViewRow
            For Each row In ItemsToImportGrid.Rows
                row.Cells(StringTable.DecodeAt96110Len50()).Value = False
            Next row

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt97048Len22(), ex.Message)
        Finally
            ItemsToImportGrid.Refresh()
        End Try

    End Sub

#End Region

#Region "HasCheckedItems"
    ''' <summary>
    ''' Reports whether any row's check cell is True, stopping at the first one found.
    ''' </summary>
    Private Function HasCheckedItems() As Boolean
        Dim isItemSelected As Boolean = False
        Try
            ' EndEdit commits an in-progress checkbox edit so that its new value is what gets read
            ' below.
            ItemsToImportGrid.EndEdit()
            Dim row As DataGridViewRow
            For Each row In ItemsToImportGrid.Rows
                If Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value) Then
                    isItemSelected = True
                    Exit For
                End If
            Next row
            ' Puts the current cell back into edit mode without selecting its contents, after the
            ' EndEdit above took it out.
            ItemsToImportGrid.BeginEdit(False)
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt96652Len24(), ex.Message)
        End Try
        Return isItemSelected
    End Function

#End Region


End Class
End Namespace
