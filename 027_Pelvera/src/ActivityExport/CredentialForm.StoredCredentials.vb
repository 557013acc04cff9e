Imports System.Text
Imports Pelvera.Windows.Management

Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CredentialForm
    Inherits System.Windows.Forms.Form
    Implements ApplicationHost.IDataEntryForm, ApplicationHost.IGroupedListForm, ApplicationHost.IItemsPane, ApplicationHost.IEditableForm

    Private Sub SaveEntries(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim userText As String = UsersTextBox.Text
            Dim keyText As String = TargetTextBox.Text
            Dim userNames As String() = userText.Split(","c)
            Dim userList As List(Of String) = New List(Of String)
            userList.AddRange(userNames)
            If (String.IsNullOrEmpty(userText)) Then
                MessageBox.Show(App.Wizard.Strings2.AddUserAccountMessage(), App.Wizard.Strings2.ApplicationTitle(),
                                MessageBoxButtons.OK, MessageBoxIcon.[Warning])
                Return
            End If
            If (String.IsNullOrEmpty(keyText)) Then
                MessageBox.Show(App.Wizard.Strings2.AddPasswordMessage(), App.Wizard.Strings2.ApplicationTitle(),
                                MessageBoxButtons.OK, MessageBoxIcon.[Warning])
                Return
            End If
            ' Find looks up keyText by MappingTable's primary key; any exception in this block is
            ' swallowed without a message.
            Dim row As DataRow = MappingTable.Rows.Find(New Object() {keyText})
            If (Not row Is Nothing) Then
                Dim answer As DialogResult = MessageBox.Show(App.Wizard.Strings2.UserNameExistsMessage() + keyText + _
                         App.Wizard.Strings2.UpdateDetailsMessage(), App.Wizard.Strings2.UpdatePasswordTitle(), MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                ' Answering No adds nothing, but the text boxes are still cleared and both change
                ' flags still set below.
                If (answer = Windows.Forms.DialogResult.Yes) Then
                    Dim existing As String = row(0).ToString()
                    Dim inUsernames As String() = existing.Split(","c)
                    Dim inUsernameList As List(Of String) = New List(Of String)
                    inUsernameList.AddRange(inUsernames)
                    Dim str1 As StringBuilder = New StringBuilder()
                    For Each _currentTeamId As String In userList
                        ' A name is skipped if the row already holds it, either bare or with the
                        ' previous-user prefix; the check uses the trimmed name.
                        If (False = inUsernameList.Contains(_currentTeamId.Trim()) AndAlso _
                            False = inUsernameList.Contains(App.Wizard.Strings2.PreviousUserPrefix() & _currentTeamId.Trim())) Then
                            str1.Append(_currentTeamId)
                            str1.Append(App.Wizard.Strings2.ValueSeparator())
                        End If
                    Next
                    row(0) = String.Format(App.Wizard.Strings2.JoinValuesFormat(), row(0),
                                         str1.ToString().Trim().TrimEnd(","c))
                End If
            Else : row = MappingTable.NewRow()
                Dim str1 As StringBuilder = New StringBuilder()
                For Each _currentTeamId As String In userList
                    str1.Append(_currentTeamId.Trim())
                    str1.Append(App.Wizard.Strings2.ValueSeparator())
                Next
                ' Trim then TrimEnd removes trailing whitespace and commas, so a trailing
                ' separator made of those characters is dropped.
                row(0) = str1.ToString().Trim().TrimEnd(","c)
                row(1) = keyText
                MappingTable.Rows.Add(row)
            End If
            UsersTextBox.Text = ""
            TargetTextBox.Text = ""
            hasChanges = True
            mappingChanged = True
        Catch ex As Exception
            Return
        Finally
            ClearListViewChecks(UsersListView)
            ClearListViewSelection(TargetListView)
        End Try
    End Sub

    Private Sub ClearListViewChecks(ByVal view As ListView)
        For Each item As ListViewItem In view.CheckedItems
            item.Checked = False
        Next

        For Each item As ListViewItem In view.SelectedItems
            item.Selected = False
        Next
    End Sub

    Private Sub ClearListViewSelection(ByVal view As ListView)
        For Each item As ListViewItem In view.Items
            item.Selected = False
        Next
    End Sub

    Private Sub RemoveSelectedRow(ByVal sender As Object, ByVal e As EventArgs)
        If (MappingGrid.SelectedCells.Count > 0) Then
            ' Only the row of the first selected cell is removed, even when cells in several rows
            ' are selected.
            Dim rowIndex As Integer = MappingGrid.SelectedCells(0).RowIndex
            MappingGrid.Rows.RemoveAt(rowIndex)
            ' Commits all pending changes in MappingTable, so deleted rows are gone rather than
            ' left marked Deleted.
            MappingTable.AcceptChanges()
            hasChanges = True
            mappingChanged = True
        End If
    End Sub

    Private Sub ClearAllRows(ByVal sender As Object, ByVal e As EventArgs)
        MappingTable.Rows.Clear()
        MappingTable.AcceptChanges()
        hasChanges = True
        mappingChanged = True
    End Sub

    Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As EventArgs)
        ReloadSourceList()
    End Sub

    Private Sub ReloadSourceList()
        If (availableNames Is Nothing Or availableNames.Count = 0) Then
            ' The notice does not stop the reload; the lists are still cleared and refilled below.
            ProgressTracker.ShowNotification(Me, App.Wizard.Strings2.ConnectToSiteMessage(), Nothing)
        End If
        UsersListView.Items.Clear()
        TargetListView.Items.Clear()
        For Each entry As String In availableNames
            UsersListView.Items.Add(entry, entry, -1)
            TargetListView.Items.Add(entry, entry, -1)
        Next
        ' An empty list is hidden and its label shown instead, so exactly one of the two is
        ' visible.
        UsersListView.Visible = UsersListView.Items.Count > 0
        UsersEmptyLabel.Visible = (Not UsersListView.Visible)
        TargetListView.Visible = TargetListView.Items.Count > 0
        TargetEmptyLabel.Visible = (Not TargetListView.Visible)
    End Sub

    Private Sub SelectSourceItem(ByVal sender As Object, ByVal e As EventArgs)
        If (TargetListView.SelectedItems.Count > 0) Then
            TargetTextBox.Text = TargetListView.SelectedItems(0).Text
        End If
    End Sub

    ''' <summary>
    ''' Replaces the text box contents with the checked names rather than appending to them.
    ''' </summary>
    Private Sub CopySelectedToText()
        Dim builder As StringBuilder = New StringBuilder()
        For Each item As ListViewItem In UsersListView.CheckedItems
            builder.AppendFormat(App.Wizard.Strings2.UserListFormat(), item.Text, App.Wizard.Strings2.UserListSeparator())
        Next
        UsersTextBox.Text = builder.ToString().Trim().TrimEnd(","c)
    End Sub

    Private Sub OnCopyButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        CopySelectedToText()
    End Sub

    Private Sub OnCopyMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        CopySelectedToText()
    End Sub

    Private Sub OnCopyKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        CopySelectedToText()
    End Sub

    Private Sub OnReloadLinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        ReloadSourceList()
    End Sub

    Private Sub LoadStoredCredentials()
        Try
            ProgressTracker.SetBusy(True)
            ProgressTracker.ReportProgress(App.Wizard.Strings2.LoadingAccountsMessage(), 0)
            ' Stops the list box from repainting while it is refilled; the Finally block must
            ' always unlock it, or it stays frozen.
            NativeInterop.NativeMethods.LockWindowUpdate(CredentialsListBox.Handle)
            CredentialsListBox.Items.Clear()
            CredentialsListBox.Items.AddRange(ApplicationHost.ProfileStore.GetCredentialNames())
        Catch ex As Exception
            LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.ErrorLogCategory(), App.Wizard.Strings2.LoadAccountsError(), ex.Message)
        Finally
            NativeInterop.NativeMethods.LockWindowUpdate(IntPtr.Zero)
            CredentialsListBox.Refresh()

            ' Reports 100 even when loading failed, so the progress display always completes.
            ProgressTracker.ReportProgress(App.Wizard.Strings2.LoadingAccountsMessage(), 100)
        End Try
    End Sub

    Private Function DeleteSelectedCredentials() As Boolean
        Dim succeeded As Boolean = True
        Dim selectedNames() As String = Nothing
        Try
            Dim removeCounter As Integer = 0
            Dim min As Integer = CredentialsListBox.SelectedItems().Count
            ProgressTracker.ReportProgress(App.Wizard.Strings2.RemovingAccountsMessage(), 0)
            ' With nothing selected this makes an empty array, the loop is skipped, and the
            ' function returns True.
            ReDim selectedNames(min - 1)
            CredentialsListBox.SelectedItems.CopyTo(selectedNames, 0)
            ' Names are copied into an array first because removing an item from the list box also
            ' changes SelectedItems while the loop is running.
            For Each credentialName As String In selectedNames
                ' A failure on one name is logged and the loop moves on to the rest, but the whole
                ' call then returns False.
                Try
                    StoredCredential.Delete(credentialName, StoredCredentialType.Generic)
                    CredentialsListBox.Items.Remove(credentialName)
                    removeCounter += 1
                    ' `/` is floating division and CInt rounds, so removing 1 of 3 reports 33 and
                    ' 2 of 3 reports 67.
                    ProgressTracker.ReportProgress(App.Wizard.Strings2.RemovingAccountsMessage(), CInt(removeCounter / min * 100))
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.ErrorLogCategory(), App.Wizard.Strings2.RemoveAccountError(), ex.Message)
                    succeeded = False
                End Try
            Next

        Catch ex As Exception
            LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.ErrorLogCategory(), App.Wizard.Strings2.RemoveAccountsError(), ex.Message)
            succeeded = False
        Finally
            ProgressTracker.ReportProgress(App.Wizard.Strings2.RemovingAccountsMessage(), 100)
            ' After any failed deletion, the list is reloaded from the store so that it matches
            ' what was actually deleted.
            If (False = succeeded) Then LoadStoredCredentials()
            selectedNames = Nothing
        End Try
        Return succeeded
    End Function

    Private Sub ClearCredentialList()
        Try
            Me.CredentialsListBox.Items().Clear()
        Catch ex As Exception
            LoggerProvider.LogManager.GetLogger().WriteToLog(App.Wizard.Strings2.ErrorLogCategory(), App.Wizard.Strings2.ClearAccountsError(), ex.Message)
        End Try

    End Sub

    Private Sub UpdateDeleteButtonState()
        ' The button is enabled only while the list has at least one entry.
        DeleteCredentialButton.Enabled = CredentialsListBox.Items.Count > 0
    End Sub

    Private Sub OnAddCredentialClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Dialogs.AddCredentialDialog = New Dialogs.AddCredentialDialog()
        If (dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            Dim added As Boolean = True
            Try
                ' Only the list box is updated here; the name shown comes from the dialog.
                Me.CredentialsListBox.Items().Add(dialog.CredentialName)
            Catch ex As Exception
                MessageBox.Show(App.Wizard.Strings2.AddAccountErrorMessage() + ex.Message, App.Wizard.Strings2.AddAccountTitle(),
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                added = False
            End Try
            Me.Refresh()
            If (Not added) Then
                ProgressTracker.ShowNotification(Me, App.Wizard.Strings2.AddAccountFailedNotice(), Nothing)
            End If
            UpdateDeleteButtonState()
        End If
    End Sub

    Private Sub OnDeleteClick2(ByVal sender As Object, ByVal e As EventArgs)
        If (CredentialsListBox.SelectedItems().Count > 0) Then
            Dim result As DialogResult = MessageBox.Show(App.Wizard.Strings2.ConfirmRemoveMessage(), App.Wizard.Strings2.RemoveAccountTitle(),
                                                         MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If (result = Windows.Forms.DialogResult.Yes) Then
                ProgressTracker.ShowNotification(Me, App.Wizard.Strings2.RemoveAccountNotice(), Nothing)
                UpdateDeleteButtonState()
            End If
        Else
            MessageBox.Show(App.Wizard.Strings2.SelectAccountMessage(), App.Wizard.Strings2.RemoveAccountTitle(),
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub OnNoOpClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub OnLoadColumns(ByVal sender As Object, ByVal e As EventArgs)
        ' This is skipped while the form is initializing, so loading the text boxes does not
        ' overwrite and save the columns.
        If (Not isInitializing) Then
            ' Both lists are rebuilt from scratch; a repeated line is kept once, at its first
            ' position.
            exportOptions.ColumnManager.Columns.Clear()
            Dim _columnName As String
            For Each _columnName In ColumnsTextBox.Lines()
                If (_columnName <> "" AndAlso Not exportOptions.ColumnManager.Columns.Contains(_columnName)) Then
                    exportOptions.ColumnManager.Columns.Add(_columnName)
                End If
            Next
            exportOptions.ColumnManager.MetadataColumns.Clear()
            For Each _metadataColumnName As String In MetadataColumnsTextBox.Lines()
                If (_metadataColumnName <> "" AndAlso Not exportOptions.ColumnManager.MetadataColumns.Contains(_metadataColumnName)) Then
                    exportOptions.ColumnManager.MetadataColumns.Add(_metadataColumnName)
                End If
            Next
            ' This runs after both lists are rebuilt, so the saved state always holds the pair
            ' together.
            exportOptions.SaveColumns()
        End If
    End Sub
End Class
End Namespace
