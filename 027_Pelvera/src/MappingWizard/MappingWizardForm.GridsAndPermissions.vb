Imports System.Text
Imports TaskWizard

Namespace MappingWizard
Partial Public Class MappingWizardForm
    Inherits Form
    Implements MetadataMappingContracts.IMappingGrids, MetadataMappingContracts.IPermissionMapping, MetadataMappingContracts.IApprovalMappingView, MetadataMappingContracts.IColumnMappingHost

    Private Function NavigateToSelectedItem() As Boolean
        Dim isNavigated As Boolean = False
        Try
            ' The index must lie within the current item count. Otherwise the
            ' Items(selectedItemIndex) lookups below would throw.
            If ItemsToMapListView.Items.Count >= 1 And selectedItemIndex >= 0 And selectedItemIndex < ItemsToMapListView.Items.Count Then
                LoadSelectedItem()
                ' IsFiredByNavigation is True only while the focus and selection changes below
                ' run. Anything raised by them can therefore tell navigation apart from a user
                ' click. Finally resets it even if a step throws.
                IsFiredByNavigation = True
                ItemsToMapListView.Focus()
                ItemsToMapListView.Items(selectedItemIndex).Focused = True
                ItemsToMapListView.Items(selectedItemIndex).Selected = True
                ItemsToMapListView.HideSelection = False
                isNavigated = True
            End If
        Finally
            IsFiredByNavigation = False
        End Try
        Return isNavigated
    End Function

    Private Sub ModifyListView(new_destination As String, new_type As String, new_source As String, new_default As String, _isItemExists As Boolean) Implements MetadataMappingContracts.IApprovalMappingView.ModifyListView
        Try
            AddOrUpdateMappingItem(new_destination, new_type, new_source, new_default, _isItemExists)
            isMappingModified = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            IsLoading = True
        End Try
    End Sub

    Private Sub DisposeMappingController()
        DocumentMetadata.DisposeController()
    End Sub

    Public Property Destination() As String Implements MetadataMappingContracts.IColumnMappingHost.Destination
        Get
            Return mDestination
        End Get
        Set(value As String)
            mDestination = value
        End Set
    End Property

    Public Property SourceType() As String Implements MetadataMappingContracts.IColumnMappingHost.SourceType
        Get
            Return mSourceType
        End Get
        Set(value As String)
            mSourceType = value
        End Set
    End Property

    Public Property Source() As String Implements MetadataMappingContracts.IColumnMappingHost.Source
        Get
            Return mSource
        End Get
        Set(value As String)
            mSource = value
        End Set
    End Property

    Public Property AlternateValue() As String Implements MetadataMappingContracts.IColumnMappingHost.AlternateValue
        Get
            Return mAlternateValue
        End Get
        Set(value As String)
            mAlternateValue = value
        End Set
    End Property

    Public Property ISFile() As Boolean Implements MetadataMappingContracts.IColumnMappingHost.ISFile
        Get
            Return mIsFile
        End Get
        Set(value As Boolean)
            mIsFile = value
        End Set
    End Property

    Private Sub LoadSelectedItem()
        ' The fields are cleared first, so an out-of-range index leaves blank values.
        ' mDestinationTag and mAlternateValueIndex are not cleared here and keep their previous
        ' values in that case.
        mDestination = ""
        mSourceType = ""
        mSource = ""
        mAlternateValue = ""
        mIsFile = False
        If ItemsToMapListView.Items.Count >= 1 And selectedItemIndex >= 0 And selectedItemIndex < ItemsToMapListView.Items.Count Then
            Dim selectedItem As ListViewItem = ItemsToMapListView.Items(selectedItemIndex)
            mDestination = selectedItem.Text
            ' An empty or missing item tag falls back to ResourceStrings.DefaultMappingTag.
            mDestinationTag = CStr(IIf(String.IsNullOrEmpty(CStr(selectedItem.Tag)), ResourceStrings.DefaultMappingTag(), selectedItem.Tag))
            ' Each item must carry at least four sub-items, because indices 1 to 3 are read.
            mSourceType = selectedItem.SubItems(1).Text
            mSource = selectedItem.SubItems(2).Text
            mAlternateValue = selectedItem.SubItems(3).Text
            ' A missing tag on the alternate-value sub-item means index 0.
            If selectedItem.SubItems(3).Tag Is Nothing Then
                mAlternateValueIndex = 0
            Else
                mAlternateValueIndex = If(String.IsNullOrEmpty(CStr(selectedItem.SubItems(3).Tag)), 0, Integer.Parse(CStr(selectedItem.SubItems(3).Tag)))
            End If
        End If
    End Sub

    Private Sub ModifyDomainGridView(new_source As String, new_destination As String) Implements MetadataMappingContracts.IMappingGrids.ModifyDomainGridView
        Try
            SetColumnMapping(new_source, new_destination)
            isUserModified = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ModifyUserGridView(new_source As String, new_destination As String) Implements MetadataMappingContracts.IMappingGrids.ModifyUserGridView
        Try
            SetFileMapping(new_source, new_destination)
            isUserModified = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetMappedUsersList() As Dictionary(Of String, String) Implements MetadataMappingContracts.IMappingGrids.GetMappedUsersList
        Dim mappedUsers As New Dictionary(Of String, String)()
        ' Dictionary.Add throws on a repeated key, so column 0 values must be unique. The Find
        ' lookup in OnAddUserMappingClick relies on that same key.
        For Each mapRow As DataRow In mUserMappingTable.Rows
            mappedUsers.Add(mapRow(0).ToString(), mapRow(1).ToString())
        Next
        Return mappedUsers
    End Function

    Private Property UserMappingTable() As DataTable Implements MetadataMappingContracts.IMappingGrids.UserMappingTable
        Get
            Return mUserMappingTable
        End Get
        Set(value As DataTable)
            mUserMappingTable = value
        End Set
    End Property

    Private Property DomainMappingTable() As DataTable Implements MetadataMappingContracts.IMappingGrids.DomainMappingTable
        Get
            Return mDomainDictionaryTable
        End Get
        Set(value As DataTable)
            mDomainDictionaryTable = value
        End Set
    End Property

    Private Sub ModifyPermissionGridView(new_source As String, new_destination As String) Implements MetadataMappingContracts.IPermissionMapping.ModifyPermissionGridView
        Try
            SetPropertyMapping(new_source, new_destination)
            isPermissionModified = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Public Property PermissionMappingTable() As DataTable Implements MetadataMappingContracts.IPermissionMapping.PermissionMappingTable
        Get
            Return mPermissionMappingTable
        End Get
        Set(value As DataTable)
            mPermissionMappingTable = value
        End Set
    End Property

    ''' <summary>
    ''' Any key press moves the focus to TemplateTreeView.
    ''' </summary>
    Private Sub FocusTemplateTreeOnKeyDown(sender As Object, e As KeyEventArgs)
        TemplateTreeView.Focus()
    End Sub

    Private Sub FocusTemplateTreeOnPreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        TemplateTreeView.Focus()
    End Sub

    Private Sub AddSharePointColumns(sender As Object, e As EventArgs)
        Dim columnPicker As ColumnPickerDialog
        ' Only lines present before the dialog opens are checked for duplicates. The check is
        ' exact and case-sensitive, as List.Contains uses default string equality.
        Dim existingColumns As New List(Of String)()
        For Each line As String In RtxtSharePointColumns.Lines
            existingColumns.Add(line)
        Next
        columnPicker = New ColumnPickerDialog(Nothing, False, "", "")
        If columnPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each column As String In columnPicker.SelectedColumns.Keys
                If Not existingColumns.Contains(column) Then
                    RtxtSharePointColumns.AppendText(column & ResourceStrings.ColumnLineBreak())
                End If
            Next
        End If
    End Sub

    Private Sub AddMetadataColumns(sender As Object, e As EventArgs)
        Dim columnSelector As ColumnSelectionDialog
        ' Only lines present before the dialog opens are checked for duplicates. The check is
        ' exact and case-sensitive.
        Dim existingColumns As New List(Of String)()
        For Each line As String In RtxtMetadataColumns.Lines
            existingColumns.Add(line)
        Next
        columnSelector = New ColumnSelectionDialog()
        If columnSelector.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each column As String In columnSelector.ColumnsList.Keys
                If Not existingColumns.Contains(column) Then
                    RtxtMetadataColumns.AppendText(column & ResourceStrings.ColumnLineBreak())
                End If
            Next
        End If
    End Sub

    Private Sub ShowCredentialsDialog()
        Using loginForm As New ActivityDialogs.CredentialsDialog(False, True)

        ' Cancel leaves the earlier destination URL, provider, credentials and authentication mode
        ' unchanged.
        If loginForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DestinationCredentials = loginForm.Credentials
            DestinationProvider = loginForm.Provider
            DestinationURL = loginForm.URL
            DestinationAuthenticationMode = loginForm.AuthenticationMode
            processStatusUpdater.StartProcess(Me, ResourceStrings.PermissionMap_TargetLoginProcess(), Nothing)
        End If
        End Using
    End Sub

    Private Sub AddSourcePermissions()
        ' The list is emptied before the picker opens, so Cancel leaves it empty.
        SourcePermissionListView.Items.Clear()
        Dim permissionSelector As New ActivityDialogs.ItemPickerDialog(SourcePermissionListView, False)

        If permissionSelector.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The three "All" entries use their text as key, take image index 2 and go into
            ' Groups(1), so the list needs at least two groups.
            Dim AllItemMember As ListViewItem = SourcePermissionListView.Items.Add(ResourceStrings.PermissionSelector_AllItems(), ResourceStrings.PermissionSelector_AllItems(), 2)
            SourcePermissionListView.Groups(1).Items.Add(AllItemMember)

            Dim AllDocItemMember As ListViewItem = SourcePermissionListView.Items.Add(ResourceStrings.PermissionSelector_AllDocuments(), ResourceStrings.PermissionSelector_AllDocuments(), 2)
            SourcePermissionListView.Groups(1).Items.Add(AllDocItemMember)

            Dim AllListItemMember As ListViewItem = SourcePermissionListView.Items.Add(ResourceStrings.PermissionSelector_AllLists(), ResourceStrings.PermissionSelector_AllLists(), 2)
            SourcePermissionListView.Groups(1).Items.Add(AllListItemMember)

            SourcePermissionListView.Visible = True
            pnlLoadPermission.Visible = Not SourcePermissionListView.Visible

        End If
    End Sub

    Private Sub OnSourcePermissionClick(sender As Object, e As EventArgs)
        CopySelectedSourcePermission()
    End Sub

    Private Sub OnSourcePermissionMouseClick(sender As Object, e As MouseEventArgs)
        CopySelectedSourcePermission()
    End Sub

    Private Sub OnSourcePermissionKeyDown(sender As Object, e As KeyEventArgs)
        CopySelectedSourcePermission()
    End Sub

    Private Sub OnAddSourcePermissionLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        AddSourcePermissions()
    End Sub

    Private Sub OnAddSourcePermissionClick(sender As Object, e As EventArgs)
        AddSourcePermissions()
    End Sub

    Private Sub OnPermissionItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs)
        ' Selecting an item toggles its check mark, so a click can check or uncheck it without
        ' hitting the box.
        If (e.IsSelected) Then
            If e.Item.Checked Then
                e.Item.Checked = False

            Else
                e.Item.Checked = True
            End If
        End If
        RefreshDestinationPermissionText()
    End Sub

    Private Sub OnDestinationPermissionItemChecked(sender As Object, e As ItemCheckedEventArgs)
        RefreshDestinationPermissionText()

    End Sub

    Private Sub OnLoadTargetPermissionLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ShowCredentialsDialog()
        ' Visibility is evaluated after the dialog closes, so the load panel stays visible while
        ' the list has no items.
        DestinationPermissionListView.Visible = DestinationPermissionListView.Items.Count > 0
        pnlLoadTargetPermission.Visible = Not DestinationPermissionListView.Visible
    End Sub

    Private Sub OnLoadTargetPermissionClick(sender As Object, e As EventArgs)
        ShowCredentialsDialog()
        DestinationPermissionListView.Visible = DestinationPermissionListView.Items.Count > 0
        pnlLoadTargetPermission.Visible = Not DestinationPermissionListView.Visible
    End Sub

    Private Sub CopySelectedSourcePermission()
        ' Only the first selected item is copied, and an empty selection leaves the text box as it
        ' was.
        If SourcePermissionListView.SelectedItems.Count > 0 Then
            txtSourcePermission.Text = SourcePermissionListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub RefreshDestinationPermissionText()
        ' Each checked item is formatted with PermissionSelector_MultiUser, which takes the item
        ' text as {0} and the separator as {1}. With nothing checked the text becomes empty, which
        ' OnAddPermissionMappingClick rejects.
        Dim destinationUsers As New System.Text.StringBuilder

        For Each checkedDestinationUser As ListViewItem In DestinationPermissionListView.CheckedItems
            destinationUsers.AppendFormat(ResourceStrings.PermissionSelector_MultiUser(), checkedDestinationUser.Text, ResourceStrings.PermissionSelector_MultiUserSeparator())
        Next
        txtDestinationPermission.Text = destinationUsers.ToString.Trim.TrimEnd(","c)
    End Sub

    Private Sub OnRemovePermissionClick(sender As Object, e As EventArgs)
        If permissionsGridview.SelectedCells.Count > 0 Then
            ' Only the row of the first selected cell is removed, even when cells from several
            ' rows are selected.
            Dim SourcePermissionIndex As Integer = permissionsGridview.SelectedCells(0).RowIndex
            permissionsGridview.Rows.RemoveAt(SourcePermissionIndex)
            ' AcceptChanges commits the pending row changes, so the table holds no rows in the
            ' Deleted state afterwards.
            mPermissionMappingTable.AcceptChanges()
            IsLoading = True
            isPermissionModified = True
        End If
    End Sub

    Private Sub OnClearPermissionsClick(sender As Object, e As EventArgs)
        ' Clear followed by AcceptChanges leaves an empty table with no pending changes.
        mPermissionMappingTable.Rows.Clear()
        mPermissionMappingTable.AcceptChanges()
        isPermissionModified = True
        IsLoading = True
    End Sub

    Private Sub OnAddPermissionMappingClick(sender As Object, e As EventArgs)
        Try
            Dim sourceUser As String
            Dim destinationUser As String
            sourceUser = txtSourcePermission.Text
            destinationUser = txtDestinationPermission.Text
            If String.IsNullOrEmpty(sourceUser) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Source_Permission_Required(), ResourceStrings.Permission_Error_Required_Message(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If String.IsNullOrEmpty(destinationUser) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Destination_Permission_Required(), ResourceStrings.Permission_Error_Required_Message(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The reserved unmapped value may not be a destination. It is compared after trimming
            ' and without regard to case.
            If String.Equals(destinationUser.Trim, ResourceStrings.Permission_Unmapped_Value(), StringComparison.InvariantCultureIgnoreCase) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Unmapped_Value_not_allowed(), ResourceStrings.Permission_Error_Required_Message(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The permission table is keyed on the source permission in column 0, so one source
            ' maps to exactly one destination text.
            Dim mapRow As DataRow = mPermissionMappingTable.Rows.Find(sourceUser)

            If mapRow IsNot Nothing Then
                ' Button2 makes No the default answer, so pressing Enter keeps the existing
                ' mapping. The message shows the new destination.
                Dim overwriteAnswer As DialogResult = Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Already_Mapped_Message_1() & destinationUser & ResourceStrings.Permission_Already_Mapped_Message_2(), ResourceStrings.Permission_Already_Mapped(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If overwriteAnswer = Windows.Forms.DialogResult.Yes Then
                    mapRow(1) = destinationUser
                End If
            Else
                mapRow = mPermissionMappingTable.NewRow
                mapRow(0) = sourceUser
                mapRow(1) = destinationUser
                mPermissionMappingTable.Rows.Add(mapRow)
            End If
            ' The input boxes are cleared and the flags are set even when the overwrite is
            ' declined.
            txtSourcePermission.Text = ""
            txtDestinationPermission.Text = ""
            isPermissionModified = True
            IsLoading = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            UncheckAndDeselectItems(SourcePermissionListView)
            UncheckAndDeselectItems(DestinationPermissionListView)
        End Try
    End Sub

    Private Sub OnPermissionGridCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        isPermissionModified = True
        IsLoading = True
    End Sub

    Private Sub OnLoadSourceUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LoadSourceUsers()
    End Sub

    Private Sub OnLoadTargetUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LoadTargetUsers()
        DestinationUsersListView.Visible = DestinationUsersListView.Items.Count > 0
        pnlLoadDestination.Visible = Not DestinationUsersListView.Visible
    End Sub

    Private Sub OnLoadTargetUsersClick(sender As Object, e As EventArgs)
        LoadTargetUsers()
        DestinationUsersListView.Visible = DestinationUsersListView.Items.Count > 0
        pnlLoadDestination.Visible = Not DestinationUsersListView.Visible
    End Sub

    Private Sub OnLoadSourceUsersLinkClickedFromPanel(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LoadUsersIntoList(SourceUsersListView, True)
    End Sub

    Private Sub OnLoadDestinationUsersLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LoadUsersIntoList(DestinationUsersListView, False)
    End Sub

    Private Sub OnLoadSourceUsersClick(sender As Object, e As EventArgs)
        LoadUsersIntoList(SourceUsersListView, True)
    End Sub

    Private Sub OnLoadDestinationUsersClick(sender As Object, e As EventArgs)
        LoadUsersIntoList(DestinationUsersListView, False)
    End Sub

    Private Sub OnLoadSourceUsersButtonClick(sender As Object, e As EventArgs)
        LoadSourceUsers()
    End Sub

    Private Sub LoadUsersIntoList(listView As ListView, Optional ByVal isSource As Boolean = False)

        Using userPicker As New ActivityDialogs.UserPickerDialog()
        If userPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The existing items are cleared only after OK, so Cancel keeps the current list.
            listView.Items.Clear()
            ' Distinct drops repeated names, so no two items share a key. Users use image 2 and
            ' groups image 4. Source items go into groups 2 and 3 and destination items into
            ' groups 4 and 5, so the list needs at least six groups.
            For Each user As String In userPicker.UsersList.Distinct()

                Dim userListViewItemMember As ListViewItem = listView.Items.Add(user, user, 2)
                If isSource = True Then
                    listView.Groups(2).Items.Add(userListViewItemMember)
                Else
                    listView.Groups(4).Items.Add(userListViewItemMember)
                End If
            Next
            For Each group As String In userPicker.GroupsList.Distinct()
                Dim groupListViewItemMember As ListViewItem = listView.Items.Add(group, group, 4)
                If isSource = True Then
                    listView.Groups(3).Items.Add(groupListViewItemMember)
                Else
                    listView.Groups(5).Items.Add(groupListViewItemMember)
                End If

            Next
            listView.Visible = listView.Items.Count > 0
            If isSource = True Then
                pnlLoadSource.Visible = Not listView.Visible
            Else
                pnlLoadDestination.Visible = Not listView.Visible
            End If

        End If
        End Using

    End Sub

    Private Sub LoadSourceUsers()
        SourceUsersListView.Items.Clear()
        Dim userSelector As New ActivityDialogs.ItemPickerDialog(SourceUsersListView, True)

        If userSelector.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SourceUsersListView.Visible = SourceUsersListView.Items.Count > 0
            pnlLoadSource.Visible = Not SourceUsersListView.Visible
        End If

    End Sub

    Private Sub LoadTargetUsers()
        Using loginForm As New ActivityDialogs.CredentialsDialog(True, False)

        ' Cancel keeps the earlier destination settings and starts no process.
        If loginForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DestinationURL = loginForm.URL
            DestinationAuthenticationMode = loginForm.AuthenticationMode
            DestinationProvider = loginForm.Provider
            DestinationCredentials = loginForm.Credentials
            processStatusUpdater.StartProcess(Me, ResourceStrings.UserMap_TargetLoginProcess(), Nothing)
        End If
        End Using
    End Sub

    Private Sub OnAddUserMappingClick(sender As Object, e As EventArgs)
        Try
            Dim sourceUser As String
            Dim destinationUser As String

            sourceUser = txtsourceUser.Text
            destinationUser = txtDestinationUser.Text
            If String.IsNullOrEmpty(sourceUser) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Source_User_Required(), ResourceStrings.Permission_MappingControl_Source_User_Required(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If String.IsNullOrEmpty(destinationUser) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Destination_User_Required(), ResourceStrings.Permission_MappingControl_Source_User_Required(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim mapRow As DataRow = mUserMappingTable.Rows.Find(sourceUser)

            If mapRow IsNot Nothing Then
                ' Unlike the permission prompt, this message shows the destination currently
                ' stored, not the new one.
                Dim overwriteAnswer As DialogResult = Windows.Forms.MessageBox.Show(ResourceStrings.User_Already_Mapped_Message_1() & mapRow(1).ToString & ResourceStrings.Permission_Already_Mapped_Message_2(), ResourceStrings.Permission_Already_Mapped(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If overwriteAnswer = Windows.Forms.DialogResult.Yes Then
                    mapRow(1) = destinationUser
                End If
            Else
                mapRow = mUserMappingTable.NewRow
                mapRow(0) = sourceUser
                mapRow(1) = destinationUser
                mUserMappingTable.Rows.Add(mapRow)
            End If

            txtsourceUser.Text = ""
            txtDestinationUser.Text = ""
            isUserModified = True
            IsLoading = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            DeselectAllItems(SourceUsersListView)
            DeselectAllItems(DestinationUsersListView)
        End Try
    End Sub

    Private Sub OnUserGridCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        isUserModified = True
        IsLoading = True
    End Sub

    Private Sub OnRemoveUserClick(sender As Object, e As EventArgs)
        If UserGridView.SelectedCells.Count > 0 Then
            Dim SourceUserIndex As Integer = UserGridView.SelectedCells(0).RowIndex
            UserGridView.Rows.RemoveAt(SourceUserIndex)
            mUserMappingTable.AcceptChanges()
            isUserModified = True
            IsLoading = True
        End If
    End Sub

    Private Sub OnClearUsersClick(sender As Object, e As EventArgs)
        mUserMappingTable.Rows.Clear()
        mUserMappingTable.AcceptChanges()
        isUserModified = True
        IsLoading = True
    End Sub

    Private Sub OnSourceUserSelected(sender As Object, e As EventArgs)
        If SourceUsersListView.SelectedItems.Count > 0 Then
            txtsourceUser.Text = SourceUsersListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub OnDestinationUserSelected(sender As Object, e As EventArgs)
        If DestinationUsersListView.SelectedItems.Count > 0 Then
            txtDestinationUser.Text = DestinationUsersListView.SelectedItems(0).Text

        End If

    End Sub

    Private Sub OnDomainGridCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        isDomainModified = True
        IsLoading = True
    End Sub

    Private Sub OnAddDomainMappingClick(sender As Object, e As EventArgs)
        Try
            Dim topdomaincurrentlyvisible As Boolean = False
            Dim topleveldomaininmappinglist As String = ""
            Dim sourceDomain As String
            Dim destinationDomain As String

            sourceDomain = txtSourceDomain.Text
            destinationDomain = txtDestinationDomain.Text
            ' Several source domains may be entered at once, separated by commas. For example, "a,
            ' b" splits into "a" and " b", and each part is checked and stored separately.
            Dim listofdomainstobecheckedasstrings As String() = sourceDomain.Split(","c)
            Dim listofsplitedinputdomain As New List(Of String)
            listofsplitedinputdomain.AddRange(listofdomainstobecheckedasstrings)
            ' The listed-domain check runs before the empty-input checks. If any one of the
            ' comma-separated parts is listed, the whole entry is rejected and that part is named
            ' in the message.
            For Each itm As String In listofsplitedinputdomain
                If IsDomainListed(itm) Then
                    topleveldomaininmappinglist = itm
                    topdomaincurrentlyvisible = True
                    Exit For
                End If
            Next
            If String.IsNullOrEmpty(sourceDomain) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Domain_Required(), ResourceStrings.Permission_MappingControl_Source_Domain_Required(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If String.IsNullOrEmpty(destinationDomain) Then
                Windows.Forms.MessageBox.Show(ResourceStrings.Permission_Error_Destination_Domain_Required(), ResourceStrings.Permission_MappingControl_Source_Domain_Required(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If topdomaincurrentlyvisible Then
                Windows.Forms.MessageBox.Show(ResourceStrings.TopLevelDomainCannotBemapped1() & topleveldomaininmappinglist & ResourceStrings.TopLevelDomainCannotBemapped2(),
                                              ResourceStrings.Permission_MappingControl_Source_Domain_Required(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' Rows.Find needs a primary key on the domain table. Here the lookup value is the
            ' destination domain, which is stored in column 1, so each destination holds at most
            ' one row and many source domains collect in its column 0.
            Dim mapRow As DataRow = mDomainDictionaryTable.Rows.Find(destinationDomain)

            If mapRow IsNot Nothing Then
                Dim overwriteAnswer As DialogResult = Windows.Forms.MessageBox.Show(ResourceStrings.ExistingMappedDomainInfo1() & destinationDomain & ResourceStrings.ExistingMappedDomainInfo2(), ResourceStrings.Permission_Already_Mapped(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If overwriteAnswer = Windows.Forms.DialogResult.Yes Then
                    Dim ExistingDomainString As String = mapRow(0).ToString
                    Dim ExistingDomainArrayFromGrid() As String = ExistingDomainString.Split(","c)
                    Dim ExistingStringCollectedFromGrid As New List(Of String)
                    ExistingStringCollectedFromGrid.AddRange(ExistingDomainArrayFromGrid)
                    Dim NotMappedStringBuilder As New StringBuilder
                    ' Only input domains not already in the row are appended. A domain counts as
                    ' present when it appears bare or prefixed with Permission_Not_Mapped_Value.
                    ' The comparison uses the trimmed value, but the untrimmed value is appended.
                    For Each domainvalue As String In listofsplitedinputdomain
                        If Not ExistingStringCollectedFromGrid.Contains(domainvalue.Trim) AndAlso Not ExistingStringCollectedFromGrid.Contains(ResourceStrings.Permission_Not_Mapped_Value() & domainvalue.Trim) Then
                            NotMappedStringBuilder.Append(domainvalue)
                            NotMappedStringBuilder.Append(ResourceStrings.SEPARATOR())
                        End If
                    Next
                    ' Permission_Will_Be_Mapped is used as a format string: {0} receives the
                    ' existing column 0 text and {1} the newly collected domains.
                    mapRow(0) = String.Format(ResourceStrings.Permission_Will_Be_Mapped(), mapRow(0), NotMappedStringBuilder.ToString.Trim.TrimEnd(","c))
                End If
            Else
                mapRow = mDomainDictionaryTable.NewRow
                Dim DomainStringBUilder As New StringBuilder
                For Each dip As String In listofsplitedinputdomain
                    DomainStringBUilder.Append(dip.Trim)
                    DomainStringBUilder.Append(ResourceStrings.SEPARATOR())
                Next
                ' The trailing separator is removed by Trim and TrimEnd(","c), so it is only fully
                ' stripped where it consists of whitespace and commas.
                mapRow(0) = DomainStringBUilder.ToString.Trim.TrimEnd(","c)
                mapRow(1) = destinationDomain
                mDomainDictionaryTable.Rows.Add(mapRow)
            End If


            txtSourceDomain.Text = ""
            txtDestinationDomain.Text = ""
            isDomainModified = True
            IsLoading = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ' The flag is False only while both domain lists are reset, and it is set to True
            ' afterwards whatever it held before.
            isPermissionSourceListProgammaticallyInvoked = False
            UncheckAndDeselectItems(SourceDomainListview)

            DeselectAllItems(DestinationDomainListView)
            isPermissionSourceListProgammaticallyInvoked = True
        End Try
    End Sub

    Private Sub UncheckAndDeselectItems(listView As ListView)
        For Each kvm As ListViewItem In listView.CheckedItems
            kvm.Checked = False
        Next
        For Each itm As ListViewItem In listView.SelectedItems
            itm.Selected = False
        Next
    End Sub

    Private Sub DeselectAllItems(listView As ListView)
        For Each itm As ListViewItem In listView.Items
            itm.Selected = False
        Next
    End Sub

    Private Sub OnRemoveDomainClick(sender As Object, e As EventArgs)
        If DomainGridView.SelectedCells.Count > 0 Then
            Dim SourceDomainIndex As Integer = DomainGridView.SelectedCells(0).RowIndex
            DomainGridView.Rows.RemoveAt(SourceDomainIndex)
            mDomainDictionaryTable.AcceptChanges()
            isDomainModified = True
            IsLoading = True
        End If
    End Sub

    Private Sub OnClearDomainsClick(sender As Object, e As EventArgs)
        ' Clear followed by AcceptChanges leaves an empty table with no pending changes.
        mDomainDictionaryTable.Rows.Clear()
        mDomainDictionaryTable.AcceptChanges()
        isDomainModified = True
        IsLoading = True
    End Sub

    Private Sub OnLoadDomainsClick(sender As Object, e As EventArgs)
        LoadDomainList()

    End Sub

    Private Sub LoadDomainList()
        ' The loading process is started only when no domain ids are present yet; otherwise the
        ' held ids are reused.
        If listOfDomainId Is Nothing OrElse listOfDomainId.Count = 0 Then
            processStatusUpdater.StartProcess(Me, ResourceStrings.LoadingDomainInfoMsg(), Nothing)
        End If

        ' Both lists are rebuilt from the same ids, so source and destination offer identical
        ' choices.
        SourceDomainListview.Items.Clear()
        DestinationDomainListView.Items.Clear()
        For Each domain As String In listOfDomainId
            SourceDomainListview.Items.Add(domain, domain, -1)
            DestinationDomainListView.Items.Add(domain, domain, -1)
        Next
        SourceDomainListview.Visible = SourceDomainListview.Items.Count > 0


        ' The load link is shown only while its list is empty.
        lnksourceDomain.Visible = Not SourceDomainListview.Visible
        DestinationDomainListView.Visible = DestinationDomainListView.Items.Count > 0
        lnkDestinationDomain.Visible = Not DestinationDomainListView.Visible


    End Sub

    Private Sub OnDestinationDomainSelected(sender As Object, e As EventArgs)
        If DestinationDomainListView.SelectedItems.Count > 0 Then
            txtDestinationDomain.Text = DestinationDomainListView.SelectedItems(0).Text

        End If
    End Sub

End Class

End Namespace
