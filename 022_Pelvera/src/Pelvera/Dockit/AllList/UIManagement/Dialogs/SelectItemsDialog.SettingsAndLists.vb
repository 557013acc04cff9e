Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Net

Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.Dockit.AllList.UIManagement.Properties

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Logging.ErrorLog

Imports System.Environment
Imports System.Runtime.InteropServices

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

#Region " SelectItemsDialog Class "

    Partial Public Class SelectItemsDialog
        Inherits System.Windows.Forms.Form

#Region " Properties "

        Public Property Tasksettings() As TaskSettings
            Get
                Return _taskSettings
            End Get
            Set(ByVal value As TaskSettings)
                _taskSettings = value
            End Set
        End Property

        Public Property SourceWeb() As Pelvera.SharePoint.Remoting.SPWeb
            Get
                Return _sourceWeb
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.SPWeb)
                _sourceWeb = value
            End Set
        End Property

        Public Property SourceCredential() As NetworkCredential
            Get
                Return _credentials
            End Get
            Set(ByVal value As NetworkCredential)
                _credentials = value
            End Set
        End Property

        Public Property SourceUrlTag() As String
            Get
                Return _urlTag
            End Get
            Set(ByVal value As String)
                _urlTag = value
            End Set
        End Property

        Public ReadOnly Property DestinationList() As SPList
            Get
                Return _destinationList
            End Get
        End Property

        Public Property IsAddItemsToUpdate() As Boolean
            Get
                Return _isAddItemsToUpdate
            End Get
            Set(ByVal value As Boolean)
                _isAddItemsToUpdate = value
            End Set
        End Property

#End Region

#Region " Private Methods "

        Private Sub SelectItemsDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' The flag is turned off when the dialog closes so node enumeration does not continue
            ' after closing.
            _canEnumerateNodes = False
        End Sub

        Private Sub SetListName(ByVal listUrl As String)
            Dim clonedList As Dictionary(Of String, String) = Nothing
            Try
                If _listDetails IsNot Nothing Then
                    ' The loop walks a copy of _listDetails, so a change to the dictionary during
                    ' the loop cannot break the enumeration.
                    clonedList = New Dictionary(Of String, String)(_listDetails)
                    For Each kvp As KeyValuePair(Of String, String) In clonedList
                        ' Both URLs are trimmed before comparing and the first match wins. With no
                        ' match, _destinationUrl, _listName and the button text keep their
                        ' previous values.
                        If kvp.Value.Trim() = listUrl.Trim() Then
                            _destinationUrl = listUrl
                            _listName = kvp.Key
                            ListDropDownMenuButton.Text = kvp.Key
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Errors are logged and not rethrown, so callers continue with the previous list
                ' name.
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_SET_LIST_NAME, ex.Message)
            Finally
                clonedList = Nothing
            End Try
        End Sub

        Private Sub AddListNames()
            If _listDetails IsNot Nothing Then
                For Each listName As String In _listDetails.Keys
                    ' Every list name gets image 0 from SelectItemsImageList.
                    Me.ListDropDownMenuButton.DropDownItems.Add(listName, SelectItemsImageList.Images(0))
                Next
            End If
        End Sub

        Private Sub RetrieveSharePointLists()

            Dim eachList As SPList = Nothing
            Dim listCollection As SPListCollection = Nothing
            Dim listCount As Integer = 0
            Dim currentListCount As Integer = 0

            Try
                If _sourceWeb IsNot Nothing Then
                    ' Cancelling is allowed here, and the loop below checks for it.
                    processStatusUpdater.CanCancel = True

                    listCollection = _sourceWeb.GetSharePointLists()
                    ' A fresh dictionary and a cleared drop-down mean each retrieval replaces the
                    ' previous lists rather than adding to them.
                    _listDetails = New Dictionary(Of String, String)
                    listCount = listCollection.Count
                    Me.ListDropDownMenuButton.DropDownItems.Clear()

                    For Each eachList In listCollection
                        ' Lists with BaseTemplate 1 and hidden lists are left out of both the
                        ' drop-down and _listDetails.
                        If eachList.BaseTemplate <> 1 AndAlso eachList.Hidden = False Then
                            currentListCount = currentListCount + 1
                            ' The progress value is floating division scaled to a percentage and
                            ' converted to Integer. For example, 1 of 3 lists gives 33.33, which
                            ' becomes 33. Skipped lists count in listCount but not in
                            ' currentListCount, so the value can finish below 100. An empty
                            ' collection never enters the loop, so there is no division by zero.
                            processStatusUpdater.OnProcessStatusUpdate(String.Concat(Resources.RETRIEVING_METADATA, eachList.Title, Resources.CLOSED_PARANTHESES), CType(((currentListCount / listCount) * 100), Integer))
                            ' A second list with the same title makes Add throw. That ends the
                            ' loop in the Catch below, and _listDetails keeps only the entries
                            ' gathered so far.
                            _listDetails.Add(eachList.Title, eachList.DefaultViewUrl)
                        End If

                        ' Break from the loop if the background worker uses the cancel operation.
                        If processStatusUpdater.IsCancelRequested Then
                            Exit For
                        End If
                    Next

                End If
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_RETRIEVE_LIST, ex.Message)
            End Try
        End Sub

        Private Sub GetRemoteObject()
            Try
                ' On failure, _remoteObject keeps its previous value and the error is only logged.
                _remoteObject = _sourceWeb.GetObjectFromUrl(_destinationUrl, _objectType)
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.UI_GETREMOTEOBJECT, ex.Message)
            End Try
        End Sub

#End Region

#Region " Control Handlers "

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="OK_Button"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Validates the users input details.
        ''' </remarks>
        Private Sub OK_Button_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles OK_Button.Click
            ' OK only starts the validation step through the process status dialog.
            ShowProcessStatusDialog(Nothing, Resources.DATA_VALIDATION)
        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="Cancel_Button"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Clears the selected items in the update or delete list.
        ''' </remarks>        
        Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles Cancel_Button.Click
            ' Clears the selected list items.
            If DestinationTabControl.SelectedTab.Text = Resources.UPDATE_TAB_LABEL Then
                UpdateItemsGrid.DataSource = Nothing
            Else
                DeleteItemsGrid.DataSource = Nothing
            End If
            ShowProcessStatusDialog(Nothing, Resources.CANCEL_ACTION)
        End Sub

        ''' <summary>
        '''     Handles the click event
        '''     <see cref="RemoveItemsForUpdateButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Removes the selected items from the update list.
        ''' </remarks>        
        Private Sub btnRemove_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles RemoveItemsForUpdateButton.Click

            Dim selectedRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
            If selectedRow IsNot Nothing Then

                Dim currentIndex As Integer = selectedRow.Index

                '  Removes the selected list item from the update list.
                _taskSettings.UpdateItems.Remove(CType(selectedRow.Cells(1).Value, String))
                ' GetLastRow returns -1 when the grid has no rows. If the removed row was the last
                ' one, selection moves to the new last row.
                Dim lastIndex As Integer = UpdateItemsGrid.Rows.GetLastRow(DataGridViewElementStates.None)
                If lastIndex <> -1 AndAlso currentIndex > lastIndex And lastIndex < UpdateItemsGrid.Rows.Count Then
                    UpdateItemsGrid.Rows(lastIndex).Selected = True
                End If
                ShowItemCount()

            End If

            ActivateButtons()

        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="RemoveAllItemsForUpdateButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Clears all the selected list items in the primary update list.
        ''' </remarks>        
        Private Sub btnRemoveAll_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles RemoveAllItemsForUpdateButton.Click
            RemoveAll()
        End Sub

        ''' <summary>
        '''     Clears all the selected list items in the primary update list.
        ''' </summary>
        Private Sub RemoveAll()
            ShowProcessStatusDialog(Nothing, Resources.INFO_REMOVING_ITEMS)

            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor

            UpdateItemsGrid.AutoGenerateColumns = False
            ' Rebinding to _updateView resets the grid. AutoGenerateColumns is turned off first so
            ' only the designer columns are shown.
            UpdateItemsGrid.DataSource = _updateView
            ' Sorting on SNO_COLUMN restores the serial-number order that the move handlers rely
            ' on.
            UpdateItemsGrid.Sort(UpdateItemsGrid.Columns(SNO_COLUMN), ListSortDirection.Ascending)

            EnableNavigationButtons()


            Cursor.Current = Cursors.Default
            ShowItemCount()
            ActivateButtons()

        End Sub

        ''' <summary>
        '''     Clears all the selected list items in the delete list
        ''' </summary>
        Private Sub RemoveAllDeleteItems()

            Try
                ShowProcessStatusDialog(Nothing, Resources.INFO_REMOVING_DELETE_ITEMS)

                Me.Refresh()
                Cursor.Current = Cursors.WaitCursor

                DeleteItemsGrid.AutoGenerateColumns = False
                ' Same rebinding and sort as RemoveAll, applied to the delete grid and
                ' _deleteView.
                DeleteItemsGrid.DataSource = _deleteView
                DeleteItemsGrid.Sort(DeleteItemsGrid.Columns(SNO_DELETE_COLUMN), ListSortDirection.Ascending)

                EnableNavigationButtons()

                Cursor.Current = Cursors.Default
                ShowItemCount()
                ActivateButtons()

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.INFO_REMOVING_DELETE_ITEMS, ex.Message)
            End Try

        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="MoveUpButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Moves the selected list item one level up in the primary update list.
        ''' </remarks>        
        Private Sub MoveUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click

            Try
                Dim selectedPrimaryRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
                ' On the first row, Index - 1 is -1, so this throws. The Catch logs it and the
                ' Finally still refreshes the navigation buttons.
                Dim selectedPrimaryUpperRow As DataGridViewRow = UpdateItemsGrid.Rows(selectedPrimaryRow.Index - 1)

                ' Only the serial numbers are swapped, not the rows. For example, a selected 5 and
                ' an upper 4 become 4 and 5. The order comes from the sort on SNO_COLUMN.
                Dim tmp As Double = CType(selectedPrimaryRow.Cells(SNO_COLUMN).Value, Double)
                selectedPrimaryRow.Cells(SNO_COLUMN).Value = selectedPrimaryUpperRow.Cells(SNO_COLUMN).Value
                selectedPrimaryUpperRow.Cells(SNO_COLUMN).Value = tmp
                ' The current cell follows the row that was above, so repeated clicks keep moving
                ' the same selection.
                UpdateItemsGrid.CurrentCell = selectedPrimaryUpperRow.Cells(DESTINATION)
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_MOVE_UP, ex.Message)
            Finally
                EnableNavigationButtons()
            End Try

        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="MoveTopButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Moves the selected list item to the top in the primary update list.
        ''' </remarks>        
        Private Sub MoveTopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveTopButton.Click

            Try
                Dim selectedPrimaryRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
                Dim firstPrimaryRow As DataGridViewRow = UpdateItemsGrid.Rows(0)
                ' Moves the row to the top by giving it the first row's serial number minus one,
                ' for example 1 becomes 0. This assumes row 0 holds the lowest serial number,
                ' which holds while the grid is sorted ascending on SNO_COLUMN. Repeated moves can
                ' push values to zero and below.
                selectedPrimaryRow.Cells(SNO_COLUMN).Value = firstPrimaryRow.Cells(SNO_COLUMN).Value - 1
                UpdateItemsGrid.CurrentCell = firstPrimaryRow.Cells(DESTINATION)

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_MOVE_TOP, ex.Message)
            Finally
                EnableNavigationButtons()
            End Try

        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="MoveBottomButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Moves the selected list item to the bottom in the primary update list.
        ''' </remarks>        
        Private Sub MoveLastButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLastButton.Click
            Try
                Dim selectedPrimaryRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
                Dim lastPrimaryRow As DataGridViewRow = UpdateItemsGrid.Rows(UpdateItemsGrid.Rows.Count - 1)
                ' Moves the row to the bottom by giving it the last row's serial number plus one,
                ' for example 10 becomes 11. This assumes the last row holds the highest serial
                ' number.
                selectedPrimaryRow.Cells(SNO_COLUMN).Value = lastPrimaryRow.Cells(SNO_COLUMN).Value + 1
                UpdateItemsGrid.CurrentCell = lastPrimaryRow.Cells(DESTINATION)
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_MOVE_LAST, ex.Message)
            Finally
                EnableNavigationButtons()
            End Try
        End Sub

        ''' <summary>
        '''     Handles the click event of 
        '''     <see cref="MoveDownButton"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Moves the selected list item one level down in the primary update list.
        ''' </remarks>        
        Private Sub MoveDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
            Try
                Dim selectedPrimaryRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
                ' On the last row, Index + 1 is past the end, so this throws. The error is logged
                ' and the Finally still refreshes the buttons.
                Dim selectedPrimaryLowerRow As DataGridViewRow = UpdateItemsGrid.Rows(selectedPrimaryRow.Index + 1)

                ' Same swap as moving up, with the row below. For example, a selected 4 and a
                ' lower 5 become 5 and 4.
                Dim tmp As Double = CType(selectedPrimaryRow.Cells(SNO_COLUMN).Value, Double)
                selectedPrimaryRow.Cells(SNO_COLUMN).Value = selectedPrimaryLowerRow.Cells(SNO_COLUMN).Value
                selectedPrimaryLowerRow.Cells(SNO_COLUMN).Value = tmp
                UpdateItemsGrid.CurrentCell = selectedPrimaryLowerRow.Cells(DESTINATION)

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(Resources.UI_COMPONENT, Resources.LOG_MOVE_DOWN, ex.Message)
            Finally
                EnableNavigationButtons()
            End Try
        End Sub

        ''' <summary>
        '''     Handles the got focus event of
        '''     <see cref="SourceTreeView"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        Private Sub SourceTreeView_GotFocus(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles SourceTreeView.GotFocus
            ' Records that the tree view last had focus. The list view handler resets this.
            isExplorerViewSelectedPreviously = True
        End Sub

        ''' <summary>
        '''     Handles the got focus event of
        '''     <see cref="SourceListView"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs"></see> instance containing the event data.</param>
        Private Sub SourceListView_GotFocus(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles SourceListView.GotFocus
            isExplorerViewSelectedPreviously = False
        End Sub

        ''' <summary>
        '''     Handles the after select event of 
        '''     <see cref="SourceTreeView"></see>
        ''' 	control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.Windows.Forms.TreeViewEventArgs"></see> instance containing the event data.</param>
        ''' <remarks>
        '''     Displaying specific item in source listview control.
        ''' </remarks>
        Private Sub SourceTreeView_AfterSelect(ByVal sender As System.Object, _
                                               ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterSelect
            ' The node is one of the site tree's nodes (SPTreeNode). A node of another type makes the
            ' cast throw.
            Dim selectedNode As SPTreeNode = CType(e.Node, SPTreeNode)

            If selectedNode Is Nothing Then
                ExpandFirstNode(SourceTreeView)
            End If

            If SourceTreeView.SelectedNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(selectedNode.FullPath) And Not String.IsNullOrEmpty(_listName) Then
                ' Only the leading list name is removed from the path.
                ' For example, "Docs\A\B" with list "Docs" gives "\A\B". An occurrence inside a
                ' folder name is kept.
                If selectedNode.FullPath.StartsWith(_listName, StringComparison.Ordinal) Then
                    FolderUrlTextBox.Text = selectedNode.FullPath.Substring(_listName.Length)
                Else
                    FolderUrlTextBox.Text = selectedNode.FullPath
                End If
                If SourceTreeView.TopNode IsNot Nothing Then
                    ' Up is disabled only when the selected node is the top node.
                    UpToolStripButton.Enabled = Not SourceTreeView.SelectedNode.Equals(SourceTreeView.TopNode)
                End If
            End If
            ShowListViewItemsCount()
            InvalidateSourceToolBar()
            ActivateButtons()
        End Sub

#End Region

    End Class

#End Region

End Namespace
