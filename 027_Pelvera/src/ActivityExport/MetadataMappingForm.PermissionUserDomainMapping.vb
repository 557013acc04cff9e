Imports System.Text
Imports TaskWizard
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Management

Namespace ActivityExport
Partial Public Class MetadataMappingForm
    Inherits System.Windows.Forms.Form
    Implements AppEnvironmentHost.IDesignerHost, AppEnvironmentHost.IDesignerState, AppEnvironmentHost.IMappingHost, AppEnvironmentHost.IFormComponents

    Private Sub CheckAllSourcePermissions(sender As Object, e As EventArgs)
        Me.ShowPermissionPicker(Me.SourcePermissionListView, True)
    End Sub

    ''' <summary>
    ''' Selecting an item flips its checkbox, so clicking a row works like clicking its box.
    ''' Deselecting leaves the check unchanged.
    ''' </summary>
    Private Sub ToggleSourcePermissionCheck(sender As Object, e As ListViewItemSelectionChangedEventArgs)
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        Me.UpdateDestinationPermissionText()
    End Sub

    Private Sub OnSourcePermissionItemChecked(sender As Object, e As ItemCheckedEventArgs)
        Me.UpdateDestinationPermissionText()
    End Sub

    Private Sub OnLoadDestinationPermissionsLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ConnectToSharePoint()
        ' If connecting yields no items, the list stays hidden and the load panel is shown
        ' instead.
        Me.DestinationPermissionListView.Visible = Me.DestinationPermissionListView.Items.Count > 0
        Me.pnlLoadTargetPermission.Visible = Not Me.DestinationPermissionListView.Visible
    End Sub

    Private Sub RefreshDestinationPermissionView(sender As Object, e As EventArgs)
        Me.ConnectToSharePoint()
        Me.DestinationPermissionListView.Visible = Me.DestinationPermissionListView.Items.Count > 0
        Me.pnlLoadTargetPermission.Visible = Not Me.DestinationPermissionListView.Visible
    End Sub

    Private Sub UncheckAllDestinationPermissionsLink(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ShowPermissionPicker(Me.DestinationPermissionListView, False)
    End Sub

    Private Sub OnUncheckDestinationPermissionsClicked(sender As Object, e As EventArgs)
        Me.ShowPermissionPicker(Me.DestinationPermissionListView, False)
    End Sub

    Private Sub ShowSelectedSourcePermission()
        If Me.SourcePermissionListView.SelectedItems.Count > 0 Then
            Me.txtSourcePermission.Text = Me.SourcePermissionListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub UpdateDestinationPermissionText()
        Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
        For Each item As ListViewItem In Me.DestinationPermissionListView.CheckedItems
            builder.AppendFormat(UiText.ItemListFormat(), item.Text, UiText.ItemListSeparator())
        Next
        ' Trim removes trailing whitespace first, so TrimEnd can strip a final comma. If the
        ' entries come out as "a, b, ", the result is "a, b".
        Me.txtDestinationPermission.Text = builder.ToString().Trim().TrimEnd(CChar(","))
    End Sub

    Private Sub RemoveSelectedPermissionRow(sender As Object, e As EventArgs)
        If Me.permissionsGridview.SelectedCells.Count > 0 Then
            Dim selectedRowIndex As Integer = Me.permissionsGridview.SelectedCells(0).RowIndex
            Me.permissionsGridview.Rows.RemoveAt(selectedRowIndex)
            ' AcceptChanges commits the removal, so deleted rows leave the table instead of
            ' staying in the Deleted state.
            Me.permissionMappingTable.AcceptChanges()
            Me.isModified = True
            Me.permissionMappingChanged = True
        End If
    End Sub

    Private Sub ClearPermissionRows(sender As Object, e As EventArgs)
        Me.permissionMappingTable.Rows.Clear()
        ' After Clear, AcceptChanges leaves the table empty with no pending row states.
        Me.permissionMappingTable.AcceptChanges()
        Me.permissionMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub SavePermissionMapping(sender As Object, e As EventArgs)
        Try
            Dim sourceuser As String = Me.txtSourcePermission.Text
            Dim targetuser As String = Me.txtDestinationPermission.Text
            If String.IsNullOrEmpty(sourceuser) Then
                MessageBox.Show(UiText.PleaseSelectSourcePermission(), UiText.PermissionMappingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If String.IsNullOrEmpty(targetuser) Then
                MessageBox.Show(UiText.PleaseSelectDestinationPermissions(), UiText.PermissionMappingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' Mapping to the no-mapping-required text is refused, whatever its case or surrounding
            ' spaces.
            If String.Equals(targetuser.Trim(), UiText.NoMappingRequired(), StringComparison.InvariantCultureIgnoreCase) Then
                MessageBox.Show(UiText.NoMappingWasSelectedForDestinationPermissions(), UiText.PermissionMappingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' Rows.Find needs a primary key on the table. The key here is the source permission,
            ' so each source has one row and a repeat asks to replace the target.
            Dim existingRow As DataRow = Me.permissionMappingTable.Rows.Find(sourceuser)
            If existingRow IsNot Nothing Then
                Dim oldtarget As String = UiText.TheTargetPermissionForTheSourcePermission() & existingRow(1).ToString() & UiText.IsAlreadyMapped()
                Dim ersult = MessageBox.Show(oldtarget, UiText.Confirm(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If ersult = Windows.Forms.DialogResult.Yes Then
                    existingRow(1) = targetuser
                End If
            Else
                existingRow = Me.permissionMappingTable.NewRow()
                existingRow(0) = sourceuser
                existingRow(1) = targetuser
                Me.permissionMappingTable.Rows.Add(existingRow)
            End If
            Me.txtSourcePermission.Text = ""
            Me.txtDestinationPermission.Text = ""
            Me.permissionMappingChanged = True
            Me.isModified = True
        Catch ex As Exception

        Finally
            ' Both lists are reset even when validation returned early, because this runs in
            ' Finally.
            Me.UncheckAndDeselectItems(Me.SourcePermissionListView)
            Me.UncheckAndDeselectItems(Me.DestinationPermissionListView)
        End Try
    End Sub

    Private Sub OnPermissionGridCellChanged(sender As Object, e As DataGridViewCellEventArgs)
        Me.permissionMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub OnLoadSourceUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ShowUserPickerDialog(Me.SourceUsersListView, True)
    End Sub

    Private Sub OnLoadSourceUsersClicked(sender As Object, e As EventArgs)
        Me.ShowUserPickerDialog(Me.SourceUsersListView, True)
    End Sub

    Private Sub AddSourceUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.AddSourceUsers()
    End Sub

    Private Sub OnLoadDestinationUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ShowUserPickerDialog(Me.DestinationUsersListView, False)
    End Sub

    Private Sub OnLoadDestinationUsersClicked(sender As Object, e As EventArgs)
        Me.ShowUserPickerDialog(Me.DestinationUsersListView, False)
    End Sub

    Private Sub ReloadDestinationUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ConfigureDirectoryConnection()
        Me.DestinationUsersListView.Visible = Me.DestinationUsersListView.Items.Count > 0
        Me.pnlLoadDestination.Visible = Not Me.DestinationUsersListView.Visible
    End Sub

    Private Sub OnReloadDestinationUsersClicked(sender As Object, e As EventArgs)
        Me.ConfigureDirectoryConnection()
        Me.DestinationUsersListView.Visible = Me.DestinationUsersListView.Items.Count > 0
        Me.pnlLoadDestination.Visible = Not Me.DestinationUsersListView.Visible
    End Sub

    Private Sub OnSourceUsersDialogLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ImportUsersIntoList(Me.SourceUsersListView, True)
    End Sub

    Private Sub OnDestinationUsersDialogLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.ImportUsersIntoList(Me.DestinationUsersListView, False)
    End Sub

    Private Sub OnSourceUsersDialogClicked(sender As Object, e As EventArgs)
        Me.ImportUsersIntoList(Me.SourceUsersListView, True)
    End Sub

    Private Sub OnDestinationUsersDialogClicked(sender As Object, e As EventArgs)
        Me.ImportUsersIntoList(Me.DestinationUsersListView, False)
    End Sub

    Private Sub OnAddSourceUsersClicked(sender As Object, e As EventArgs)
        Me.AddSourceUsers()
    End Sub

    Private Sub ShowUserPickerDialog(ByVal targetList As ListView, Optional ByVal isSource As Boolean = False)
        ' The picker fills the list it is given. This form only adjusts visibility after OK.
        Dim picker As SharePointConnection.PermissionPickerDialog = New SharePointConnection.PermissionPickerDialog(targetList, True, isSource)
        Dim Dlg As DialogResult = picker.ShowDialog(Me)
        If Dlg = Windows.Forms.DialogResult.OK Then
            targetList.Visible = targetList.Items.Count > 0
            If isSource Then
                Me.pnlLoadSource.Visible = Not targetList.Visible
            Else
                Me.pnlLoadDestination.Visible = Not targetList.Visible
            End If
        End If
    End Sub

    Private Sub ImportUsersIntoList(ByVal targetList As ListView, Optional ByVal isSource As Boolean = False)
        Dim importForm As SharePointConnection.UserImportForm = New SharePointConnection.UserImportForm()
        If importForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The list is emptied only after OK, so an import replaces the contents while a cancel
            ' keeps them.
            targetList.Items.Clear()
            ' Distinct drops repeated names. Users go to groups 2 and 3 and groups to groups 4 and
            ' 5, so those group indexes must exist on both lists.
            For Each userName As String In importForm.UsersList.Distinct()
                Dim newItem As ListViewItem = targetList.Items.Add(userName, userName, 2)
                If isSource Then
                    targetList.Groups(2).Items.Add(newItem)
                Else
                    targetList.Groups(4).Items.Add(newItem)
                End If
            Next
            For Each groupName As String In importForm.GroupsList.Distinct()
                Dim newItem As ListViewItem = targetList.Items.Add(groupName, groupName, 4)
                If isSource Then
                    targetList.Groups(3).Items.Add(newItem)
                Else
                    targetList.Groups(5).Items.Add(newItem)
                End If
            Next
            ' Visibility follows the item count, so an import with groups but no users still
            ' shows the list.
            targetList.Visible = targetList.Items.Count > 0
            If isSource Then
                Me.pnlLoadSource.Visible = Not targetList.Visible
            Else
                Me.pnlLoadDestination.Visible = Not targetList.Visible
            End If
        End If
    End Sub

    Private Sub AddSourceUsers()
        ' The list is cleared before the browser opens, so cancelling leaves it empty.
        Me.SourceUsersListView.Items.Clear()
        Dim browser As SharePointConnection.SourceBrowserForm = New SharePointConnection.SourceBrowserForm(Me.SourceUsersListView, True)
        Dim Dlg As DialogResult = browser.ShowDialog(Me)
        If Dlg = Windows.Forms.DialogResult.OK Then
            Me.SourceUsersListView.Visible = Me.SourceUsersListView.Items.Count > 0
            Me.pnlLoadSource.Visible = Not Me.SourceUsersListView.Visible
        End If
    End Sub

    Private Sub ConfigureDirectoryConnection()
        Dim connectDialog As SharePointConnection.SharePointConnectDialog = New SharePointConnection.SharePointConnectDialog(True, False)
        Dim result As DialogResult = connectDialog.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Then
            Me.siteUrl = connectDialog.URL
            Me.authenticationMode = connectDialog.AuthenticationMode
            Me.authenticationProvider = connectDialog.Provider
            Me.siteCredentials = connectDialog.Credentials
            ' URL, mode, provider and credentials are stored before the work starts, so that work
            ' sees the new connection.
            Me.processStatusUpdater.StartProcess(Me, UiText.PleaseWait(), Nothing)
        End If
    End Sub

    Private Sub SaveUserMapping(sender As Object, e As EventArgs)
        Try
            Dim sourceuser As String = Me.txtsourceUser.Text
            Dim targetuser As String = Me.txtDestinationUser.Text
            If String.IsNullOrEmpty(sourceuser) Then
                MessageBox.Show(UiText.PleaseSelectSourceAccount(), UiText.UserMapping(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If String.IsNullOrEmpty(targetuser) Then
                MessageBox.Show(UiText.PleaseSelectDestinationAccount(), UiText.UserMapping(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The lookup is by source account, so a source maps to one destination. Saving again
            ' offers to replace it, defaulting to No.
            Dim existingRow As DataRow = Me.userMappingTable.Rows.Find(sourceuser)
            If existingRow IsNot Nothing Then
                Dim oldtarget As String = UiText.TheDestinationUsernameForTheSourceUsername() & existingRow(1).ToString() & UiText.IsAlreadyMapped()
                Dim ersult = MessageBox.Show(oldtarget, UiText.Confirm(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If ersult = Windows.Forms.DialogResult.Yes Then
                    existingRow(1) = targetuser
                End If
            Else
                existingRow = Me.userMappingTable.NewRow()
                existingRow(0) = sourceuser
                existingRow(1) = targetuser
                Me.userMappingTable.Rows.Add(existingRow)
            End If
            Me.txtsourceUser.Text = ""
            Me.txtDestinationUser.Text = ""
            Me.userMappingChanged = True
            Me.isModified = True
        Catch ex As Exception

        Finally
            ' User lists are only deselected, not unchecked, since user selection here is by
            ' highlighted item.
            Me.DeselectAllItems(Me.SourceUsersListView)
            Me.DeselectAllItems(Me.DestinationUsersListView)
        End Try
    End Sub

    Private Sub OnUserGridCellChanged(sender As Object, e As DataGridViewCellEventArgs)
        Me.userMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub RemoveSelectedUserRow(sender As Object, e As EventArgs)
        If Me.UserGridView.SelectedCells.Count > 0 Then
            Dim selectedRowIndex As Integer = Me.UserGridView.SelectedCells(0).RowIndex
            Me.UserGridView.Rows.RemoveAt(selectedRowIndex)
            Me.userMappingTable.AcceptChanges()
            Me.userMappingChanged = True
            Me.isModified = True
        End If
    End Sub

    Private Sub ClearUserRows(sender As Object, e As EventArgs)
        Me.userMappingTable.Rows.Clear()
        Me.userMappingTable.AcceptChanges()
        Me.userMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub ShowSelectedSourceUser(sender As Object, e As EventArgs)
        If Me.SourceUsersListView.SelectedItems.Count > 0 Then
            Me.txtsourceUser.Text = Me.SourceUsersListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub ShowSelectedDestinationUser(sender As Object, e As EventArgs)
        If Me.DestinationUsersListView.SelectedItems.Count > 0 Then
            Me.txtDestinationUser.Text = Me.DestinationUsersListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub OnDomainGridCellChanged(sender As Object, e As DataGridViewCellEventArgs)
        Me.domainMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub SaveDomainMapping(sender As Object, e As EventArgs)
        Try
            Dim flagkeyisSlelected As Boolean = False
            Dim sourceallDomains As String = ""
            Dim sourceDomain As String = Me.txtSourceDomain.Text
            Dim targetDomain As String = Me.txtDestinationDomain.Text
            ' The split does not trim, so "a.com, b.com" gives "a.com" and " b.com".
            ' IsDomainAlreadyMapped trims both sides before comparing.
            Dim sourceDomainsplit As String() = sourceDomain.Split(New Char() {","c})
            Dim SourceItems As List(Of String) = New List(Of String)()
            SourceItems.AddRange(sourceDomainsplit)
            ' A source domain may belong to only one destination row. The first source found in
            ' any row stops the scan and is the one named in the error.
            For Each items As String In SourceItems
                If Me.IsDomainAlreadyMapped(items) Then
                    sourceallDomains = items
                    flagkeyisSlelected = True
                    Exit For
                End If
            Next
            If String.IsNullOrEmpty(sourceDomain) Then
                MessageBox.Show(UiText.PleaseSelectSourceDomain(), UiText.MappingError(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If String.IsNullOrEmpty(targetDomain) Then
                MessageBox.Show(UiText.PleaseSelectDestinationDomain(), UiText.MappingError(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If flagkeyisSlelected Then
                MessageBox.Show(UiText.TheSourceDomain() & sourceallDomains & UiText.IsAlreadyMappedToOtherDestinationDomain(), UiText.MappingError(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The domain table is looked up by destination domain, so there is at most one row per
            ' destination, and its first column holds a comma-separated list of source domains.
            Dim existingRow As DataRow = Me.domainMappingTable.Rows.Find(New Object() {targetDomain})
            If existingRow IsNot Nothing Then
                Dim ersult = MessageBox.Show(UiText.TheSourceDomainsForTheDestinationDomain() & targetDomain & UiText.IsAlreadyMappedDoYouWantToOverwrite(), UiText.Confirm(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                ' Yes keeps the row's existing sources and appends only the new ones, joined
                ' through CombiningSourceDomains. Nothing already listed is removed.
                If ersult = Windows.Forms.DialogResult.Yes Then
                    Dim oldDomains As String = existingRow(0).ToString()
                    Dim multidomainsArray As String() = oldDomains.Split(New Char() {","c})
                    Dim multidomainsList As List(Of String) = New List(Of String)()
                    multidomainsList.AddRange(multidomainsArray)
                    Dim updateDomain As StringBuilder = New StringBuilder()
                    For Each domain As String In SourceItems
                        ' A source is skipped if the row already lists it, either bare or with
                        ' SourceDomainPrefix. This check is case-sensitive and matches list
                        ' entries untrimmed.
                        If Not multidomainsList.Contains(domain.Trim()) AndAlso Not multidomainsList.Contains(UiText.SourceDomainPrefix() & domain.Trim()) Then
                            updateDomain.Append(domain)
                            updateDomain.Append(UiText.CommaString())
                        End If
                    Next
                    existingRow(0) = String.Format(UiText.CombiningSourceDomains(), existingRow(0), updateDomain.ToString().Trim().TrimEnd(CChar(",")))
                End If
            Else
                existingRow = Me.domainMappingTable.NewRow()
                Dim domains As StringBuilder = New StringBuilder()
                For Each domain As String In SourceItems
                    ' New rows store each source trimmed, e.g. "a.com, b.com," becomes
                    ' "a.com,b.com".
                    domains.Append(domain.Trim())
                    domains.Append(UiText.CommaString())
                Next
                existingRow(0) = domains.ToString().Trim().TrimEnd(CChar(","))
                existingRow(1) = targetDomain
                Me.domainMappingTable.Rows.Add(existingRow)
            End If
            Me.txtSourceDomain.Text = ""
            Me.txtDestinationDomain.Text = ""
            Me.domainMappingChanged = True
            Me.isModified = True
        Catch ex As Exception

        Finally
            ' Rebuilding the source domain text is switched off here, because each uncheck raises
            ' ItemChecked and would refill the just-cleared box with whatever is still checked.
            Me.sourceDomainTextEnabled = False
            Me.UncheckAndDeselectItems(Me.SourceDomainListview)
            Me.DeselectAllItems(Me.DestinationDomainListView)
            ' Rebuilding is switched back on only after the list is cleared, so later user checks
            ' update the text again.
            Me.sourceDomainTextEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking before deselecting matters: the selection handlers toggle check state, so
    ''' clearing checks first leaves nothing for them to flip back.
    ''' </summary>
    Private Sub UncheckAndDeselectItems(ByVal lv As ListView)
        For Each item As ListViewItem In lv.CheckedItems
            item.Checked = False
        Next
        For Each item As ListViewItem In lv.SelectedItems
            item.Selected = False
        Next
    End Sub

    Private Sub DeselectAllItems(ByVal lv As ListView)
        For Each item As ListViewItem In lv.Items
            item.Selected = False
        Next
    End Sub

    Private Sub RemoveSelectedDomainRow(sender As Object, e As EventArgs)
        If Me.DomainGridView.SelectedCells.Count > 0 Then
            Dim selectedRowIndex As Integer = Me.DomainGridView.SelectedCells(0).RowIndex
            Me.DomainGridView.Rows.RemoveAt(selectedRowIndex)
            Me.domainMappingTable.AcceptChanges()
            Me.domainMappingChanged = True
            Me.isModified = True
        End If
    End Sub

    Private Sub ClearDomainRows(sender As Object, e As EventArgs)
        Me.domainMappingTable.Rows.Clear()
        Me.domainMappingTable.AcceptChanges()
        Me.domainMappingChanged = True
        Me.isModified = True
    End Sub

    Private Sub OnRefreshDomainsClicked(sender As Object, e As EventArgs)
        Me.LoadDomains()
    End Sub

    Private Sub LoadDomains()
        ' Loading work starts only when no domain names are held. Otherwise the existing names are
        ' reused and only the two lists are rebuilt.
        If Me.domainNames Is Nothing OrElse Me.domainNames.Count = 0 Then
            Me.processStatusUpdater.StartProcess(Me, UiText.LoadingDomains(), Nothing)
        End If
        Me.SourceDomainListview.Items.Clear()
        Me.DestinationDomainListView.Items.Clear()
        For Each domain As String In Me.domainNames
            ' Each domain name is also the item key, and the same names fill both the source and
            ' destination lists.
            Me.SourceDomainListview.Items.Add(domain, domain, -1)
            Me.DestinationDomainListView.Items.Add(domain, domain, -1)
        Next
        Me.SourceDomainListview.Visible = Me.SourceDomainListview.Items.Count > 0
        Me.lnksourceDomain.Visible = Not Me.SourceDomainListview.Visible
        Me.DestinationDomainListView.Visible = Me.DestinationDomainListView.Items.Count > 0
        Me.lnkDestinationDomain.Visible = Not Me.DestinationDomainListView.Visible
    End Sub

    Private Sub ShowSelectedDestinationDomain(sender As Object, e As EventArgs)
        If Me.DestinationDomainListView.SelectedItems.Count > 0 Then
            Me.txtDestinationDomain.Text = Me.DestinationDomainListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub UpdateSourceDomainText()
        Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder()
        If Me.sourceDomainTextEnabled Then
            For Each item As ListViewItem In Me.SourceDomainListview.CheckedItems
                builder.AppendFormat(UiText.ItemListFormat(), item.Text, UiText.ItemListSeparator())
            Next
            Me.txtSourceDomain.Text = builder.ToString().Trim().TrimEnd(CChar(","))
        End If
    End Sub

    ''' <summary>
    ''' This flattens every row's source list and compares trimmed text ignoring case, so " A.com"
    ''' matches "a.com".
    ''' </summary>
    Private Function IsDomainAlreadyMapped(ByVal domainName As String) As Boolean
        Dim mappedDomains As List(Of String) = New List(Of String)()
        For Each row As DataRow In Me.domainMappingTable.Rows
            Dim rowDomains As String = row(0).ToString()
            Dim splitDomains As String() = rowDomains.Split(New Char() {","c})
            mappedDomains.AddRange(splitDomains)
        Next
        For Each mappedDomain As String In mappedDomains
            If String.Equals(mappedDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub OnSourceDomainItemChecked(sender As Object, e As ItemCheckedEventArgs)
        Me.UpdateSourceDomainText()
    End Sub

    Private Sub OnSourceDomainSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs)
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        Me.UpdateSourceDomainText()
    End Sub

    Private Sub OnDomainLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Me.LoadDomains()
    End Sub

    Private Sub LoadProfiles()
        Try
            Me.processStatusUpdater.MarqueeStyle = True
            Me.processStatusUpdater.OnProcessStatusUpdate(UiText.LoadingProfilesStatus(), 0)
            ' LockWindowUpdate stops repainting during the clear and refill. Win32 allows only one
            ' locked window at a time.
            UIManagement.LockWindowUpdate(Me.ProfileList.Handle)
            Me.ProfileList.Items.Clear()
            Me.ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetProfileNames(False))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.Error(), UiText.UnableToLoadTheUserProfiles(), ex.Message)
        Finally
            ' The unlock is in Finally so an error during loading cannot leave the window frozen.
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            Me.ProfileList.Refresh()
            Me.processStatusUpdater.OnProcessStatusUpdate(UiText.LoadingProfilesStatus(), 100)
        End Try
    End Sub

    Private Function DeleteSelectedProfiles() As Boolean
        Dim result As Boolean = True
        Dim itemstoRemove As String() = Nothing
        Try
            ' The selected names are copied into an array before any removal. Removing from Items
            ' changes SelectedItems, which would break enumeration over it.
            Dim totalCount As Integer = 0, totalItems As Integer = Me.ProfileList.SelectedItems.Count
            Me.processStatusUpdater.OnProcessStatusUpdate(UiText.DeletingProfilesStatus(), 0)
            ' The array is sized to the selection exactly. A count of 0 gives an empty array and
            ' the loop does nothing.
            itemstoRemove = New String(totalItems - 1) {}
            Me.ProfileList.SelectedItems.CopyTo(itemstoRemove, 0)
            For Each itemtoRemove As String In itemstoRemove
                Try
                    ' The stored credential is deleted before the list entry. If the delete
                    ' throws, the name stays listed and the remaining profiles are still tried.
                    StoredCredential.Delete(itemtoRemove, StoredCredentialType.Generic)
                    Me.ProfileList.Items.Remove(itemtoRemove)
                    totalCount += 1
                    ' VB "/" divides as floating point before CInt rounds. Deleting 2 of 3 gives
                    ' 2/3*100 = 66.67, shown as 67.
                    Me.processStatusUpdater.OnProcessStatusUpdate(UiText.DeletingProfilesStatus(), CInt(totalCount / totalItems * 100))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.Error(), UiText.AnUnknownErrorOccurredWhileDeletingTheUserProfile(), ex.Message)
                    result = False
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.Error(), UiText.UnableToDeleteTheUserProfile(), ex.Message)
            result = False
        Finally
            Me.processStatusUpdater.OnProcessStatusUpdate(UiText.DeletingProfilesStatus(), 100)
            ' After any failure the list is reloaded from the stored profiles, so it matches what
            ' really remains.
            If Not result Then Me.LoadProfiles()
            itemstoRemove = Nothing
        End Try
        Return result
    End Function

    Private Sub ClearProfileList()
        Try
            Me.ProfileList.Items.Clear()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.Error(), UiText.TheUserProfileCouldNotBeDeleted(), ex.Message)
        End Try
    End Sub

    Private Sub UpdateRemoveButtonState()
        ' Remove is enabled only while at least one profile is listed.
        Me.RemoveButton.Enabled = Me.ProfileList.Items.Count > 0
    End Sub

    Private Sub AddProfile(sender As Object, e As EventArgs)
        Dim runAsDialog As SharePointConnection.RunAsDialog = New SharePointConnection.RunAsDialog()
        Dim Dlg As DialogResult = runAsDialog.ShowDialog(Me)
        If Dlg = Windows.Forms.DialogResult.OK Then
            Dim added As Boolean = True
            Try
                ' Any exception from adding the name is reported as an existing profile, and the
                ' list is then reloaded to match stored profiles.
                Me.ProfileList.Items.Add(runAsDialog.UserName)
            Catch ex As Exception
                MessageBox.Show(UiText.AConnectionProfileExists() & ex.Message, UiText.Profile(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                added = False
            End Try
            Me.Refresh()
            If Not added Then Me.processStatusUpdater.StartProcess(Me, UiText.LoadingTheUserProfiles(), Nothing)
            Me.UpdateRemoveButtonState()
        End If
    End Sub

    Private Sub ConfirmAndDeleteProfile(sender As Object, e As EventArgs)
        If Me.ProfileList.SelectedItems.Count > 0 Then
            If MessageBox.Show(UiText.AreYouSureYouWantToRemoveTheSelectedUserProfiles(), UiText.RemoveProfilesCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.processStatusUpdater.StartProcess(Me, UiText.PleaseWaitRemovingTheSelectedUserProfiles(), Nothing)
                Me.UpdateRemoveButtonState()
            End If
        Else
            MessageBox.Show(UiText.FirstSelectAnyUserProfileYouWantToRemove(), UiText.RemoveProfilesCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ApplySharePointColumns(sender As Object, e As EventArgs)
        ' Nothing is rebuilt while suppressColumnUpdate is set. Otherwise both column lists are
        ' cleared and refilled.
        If Not Me.suppressColumnUpdate Then
            Me.columnSettings.ColumnManager.Columns.Clear()
            ' Repeated lines are added once. Blank lines are not stored.
            For Each column As String In Me.RtxtSharePointColumns.Lines
                If column <> "" AndAlso Not Me.columnSettings.ColumnManager.Columns.Contains(column) Then Me.columnSettings.ColumnManager.Columns.Add(column)
            Next
            Me.columnSettings.ColumnManager.MetadataColumns.Clear()
            For Each column As String In Me.RtxtMetadataColumns.Lines
                If column <> "" AndAlso Not Me.columnSettings.ColumnManager.MetadataColumns.Contains(column) Then Me.columnSettings.ColumnManager.MetadataColumns.Add(column)
            Next
            Me.columnSettings.UpdateColumns()
        End If
    End Sub

End Class
End Namespace
