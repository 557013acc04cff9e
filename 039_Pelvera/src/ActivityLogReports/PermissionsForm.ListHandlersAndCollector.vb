' Builds member–permission assignments for the permissions form and fills a member list from
' background results. Checked items in two list views are joined into the members and permission
' text boxes, and check or selection changes are undone while the selected node text equals
' ReportStrings.LockedNodeText. AddEntryClick checks those texts against the names already in the
' grid. It then adds a row to keyedRows, keyed by permission, or merges new members into the
' existing row for that permission. The nested request object receives collected members, adds
' them to a list view through Invoke and reports progress to the owner form.
Imports System.IO
Imports System.Text
Imports Contracts
Imports ExportTemplateWizard
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogReports
Partial Public Class PermissionsForm
    Inherits Form
    Implements IDesignerSupport
    Implements IEntryView
    Implements IDestinationView

#Region "Form Event Handlers"

    ''' <summary>
    ''' Both texts are required. The entry is refused if any of its names already appears in any
    ''' grid row. Otherwise a new permission gets a new row, and an existing permission can have its
    ''' members merged in after a Yes answer.
    ''' </summary>
    Private Sub AddEntryClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim members As String = membersTextBox.Text.Trim
        Dim permission As String = permissionTextBox.Text.Trim
        Dim duplicateName As String = String.Empty
        ' Because of the Trim above, a whitespace-only entry arrives here as an empty string and
        ' is rejected.
        If String.IsNullOrEmpty(members) Or String.IsNullOrWhiteSpace(members) Then
            MessageBox.Show(ReportStrings.MembersRequiredMessage, ReportStrings.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If String.IsNullOrEmpty(permission) Or String.IsNullOrWhiteSpace(permission) Then
            MessageBox.Show(ReportStrings.PermissionRequiredMessage, ReportStrings.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' On success FindMatch writes the first clashing name into duplicateName, which the
        ' message then shows.
        Dim isDuplicate As Boolean = FindMatch(members, duplicateName)
        If isDuplicate Then
            MessageBox.Show(ReportStrings.DuplicateMemberPrefix & duplicateName & ReportStrings.DuplicateMemberSuffix, ReportStrings.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        With keyedRows.Rows
            ' Rows.Find looks up the primary key of keyedRows, which throws if the table has none.
            ' The single key value passed is the permission, so the key is expected to be the
            ' permission column (column 1).
            Dim row As DataRow = .Find(New Object() {permission})
            If row Is Nothing Then
                row = keyedRows.NewRow
                row(0) = members
                row(1) = permission
                keyedRows.Rows.Add(row)
            Else
                Dim answer As DialogResult = MessageBox.Show(ReportStrings.MergeMembersPrompt, ReportStrings.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If answer = System.Windows.Forms.DialogResult.Yes Then
                    ' Merge example: the row holds "Ann,Bob" and the entry is "Bob,Cy". Only "Cy"
                    ' is absent from the existing list, so only it is formatted into addedNames.
                    ' The trailing separator is then trimmed, and the result is combined with the
                    ' old value through MergedValueFormat.
                    Dim existingNames() As String = (row(0).ToString).Split(New Char() {","c})
                    Dim newNames() As String = members.Split(New Char() { _
                     ","c})
                    Dim nameList As New List(Of String)
                    Dim addedNames As New StringBuilder
                    Dim newName As String
                    nameList.AddRange(existingNames)
                    For Each newName In newNames
                        ' List.Contains is an exact, case-sensitive match, unlike the
                        ' case-insensitive check in FindMatch.
                        If Not nameList.Contains(newName) Then addedNames.AppendFormat(ReportStrings.ListItemFormat, newName, ReportStrings.Separator)
                    Next
                    ' The row value is rewritten only if at least one new name was collected;
                    ' answering No, or adding nothing new, leaves the row unchanged.
                    If addedNames.Length > 1 Then
                        row(0) = String.Format(ReportStrings.MergedValueFormat, row(0), addedNames.ToString.Trim.TrimEnd(","c))
                    End If
                End If
            End If
        End With
        viewDirty = True
        membersTextBox.Text = ""
        permissionTextBox.Text = ""
        ' Remove and clear stay enabled only while the table holds rows.
        removeRowButton.Enabled = (keyedRows.Rows.Count > 0)
        clearRowsButton.Enabled = (keyedRows.Rows.Count > 0)
        viewDirty = True
        hasChanges = True
        ' The two list views are reset so the next entry starts from an empty selection.
        ClearListViewSelection(membersListView)
        ClearListViewSelection(permissionLevelsListView)
    End Sub

    ''' <summary>
    ''' All names from the first cell of every grid row are split on commas into one list and
    ''' compared case-insensitively with the split candidates. Example: the grid holds "Ann,Bob" and
    ''' names is "bob,Cy", so match becomes "bob" and the result is True. When nothing matches,
    ''' match is left as the caller passed it and the result is False.
    ''' </summary>
    Private Function FindMatch(ByVal names As String, ByRef match As String) As Boolean
        Dim assignedNames As New List(Of String)
        Dim candidates() As String = names.Split(New Char() {","c})
        For Each row As DataGridViewRow In assignmentsGrid.Rows
            Dim rowNames() As String = (row.Cells(0).Value.ToString).Split(New Char() { _
             ","c})
            assignedNames.AddRange(rowNames)
        Next
        For Each assignedName As String In assignedNames
            For Each candidate As String In candidates
                If String.Equals(candidate, assignedName, StringComparison.InvariantCultureIgnoreCase) Then
                    match = candidate
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only the first selected grid row is removed, even when several are selected.
    ''' </summary>
    Private Sub RemoveSelectedRow2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If assignmentsGrid.SelectedRows.Count > 0 Then
            Dim row As DataGridViewRow = assignmentsGrid.SelectedRows(0)
            assignmentsGrid.Rows.RemoveAt(row.Index)
            ' AcceptChanges commits pending changes in keyedRows, so rows marked deleted are
            ' dropped rather than kept in the Deleted state.
            keyedRows.AcceptChanges()
            hasChanges = True
            viewDirty = True
        End If
    End Sub

    Private Sub CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub


    ''' <summary>
    ''' The members text box is rebuilt from the checked items in list order, replacing anything
    ''' typed. Each item is formatted with ListItemFormat and Separator, and the last trailing comma
    ''' is stripped.
    ''' </summary>
    Private Sub RefreshCheckedListOne()
        Dim builder As New StringBuilder
        Dim membersText As String = membersTextBox.Text
        Dim permissionText As String = permissionTextBox.Text
        For Each item As ListViewItem In membersListView.CheckedItems
            builder.AppendFormat(ReportStrings.ListItemFormat, item.Text, ReportStrings.Separator)
        Next
        membersTextBox.Text = builder.ToString.Trim.TrimEnd(","c)
    End Sub

    ''' <summary>
    ''' Same as RefreshCheckedListOne, but it reads permissionLevelsListView and writes
    ''' permissionTextBox.
    ''' </summary>
    Private Sub RefreshCheckedListTwo()
        Dim builder As New StringBuilder
        Dim membersText As String = membersTextBox.Text
        Dim permissionText As String = permissionTextBox.Text
        For Each item As ListViewItem In permissionLevelsListView.CheckedItems
            builder.AppendFormat(ReportStrings.ListItemFormat, item.Text, ReportStrings.Separator)
        Next
        permissionTextBox.Text = builder.ToString.Trim.TrimEnd(","c)
    End Sub

    ''' <summary>
    ''' Typing the separator character switches searchTextBox to suggestion-only autocompletion.
    ''' </summary>
    Private Sub OnKeyPressAutoComplete(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ReportStrings.Separator Then searchTextBox.AutoCompleteMode = AutoCompleteMode.Suggest
    End Sub

    ''' <summary>
    ''' While the locked node is selected, any check is undone, so the members list cannot change.
    ''' Otherwise the members text is rebuilt from the current checks.
    ''' </summary>
    Private Sub OnFirstListItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        If Not String.Equals(SelectedNodeText, ReportStrings.LockedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
            RefreshCheckedListOne()
            Return
        End If
        e.Item.Checked = False
    End Sub

    Private Sub OnSecondListItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        If Not String.Equals(SelectedNodeText, ReportStrings.LockedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
            RefreshCheckedListTwo()
            Return
        End If
        e.Item.Checked = False
    End Sub

    ''' <summary>
    ''' The table is emptied and committed. The remove and clear buttons are not updated here.
    ''' </summary>
    Private Sub ClearAllRows(ByVal sender As System.Object, ByVal e As System.EventArgs)
        keyedRows.Rows.Clear()
        keyedRows.AcceptChanges()
        viewDirty = True
        hasChanges = True
    End Sub

    ''' <summary>
    ''' Selecting an item toggles its check, so a click on an item works like clicking its checkbox.
    ''' Deselection only refreshes the text. While the locked node is selected, the selection is
    ''' undone instead.
    ''' </summary>
    Private Sub OnFirstListItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If String.Equals(SelectedNodeText, ReportStrings.LockedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
            e.Item.Selected = False
            Return
        End If
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        RefreshCheckedListOne()
    End Sub

    Private Sub OnSecondListItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If String.Equals(SelectedNodeText, ReportStrings.LockedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
            e.Item.Selected = False
            Return
        End If
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        RefreshCheckedListTwo()
    End Sub

    ''' <summary>
    ''' Unlike the first two lists, this list has no locked-node check, so selecting always toggles
    ''' the check.
    ''' </summary>
    Private Sub OnThirdListItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        RefreshCheckedListThree()
    End Sub

    Private Sub OnHelpLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The file name is concatenated directly onto StartupPath, which has no trailing
        ' separator, so HelpFileName must begin with one.
        Dim helpPath As String = Application.StartupPath & ReportStrings.HelpFileName
        If File.Exists(helpPath) Then
            Help.ShowHelp(Me, helpPath)
        Else
            MessageBox.Show(ReportStrings.HelpFileMissingMessage, AppResources.ProductStrings.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the selected grid row and Enter accepts the current entry, both from the
    ''' keyboard.
    ''' </summary>
    Private Sub OnGridKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            RemoveSelectedRow(sender, e)
        ElseIf e.KeyCode = Keys.Enter Then
            AcceptEntry()
        End If
    End Sub

#End Region

#Region "Implementing Members"

    ''' <summary>
    ''' Gives a member collector the site URL, version family and definition type, then receives
    ''' each result through OnCollect. The instance keeps a running count of results handled, which
    ''' controls when work starts and what progress is reported.
    ''' </summary>
    Public Class MemberCollectRequest
        Implements IMemberCollectRequest
        ''' <summary>
        ''' Counts non-null results, including those that failed, because it is incremented in the
        ''' Finally block.
        ''' </summary>
        Dim collectedCount As Integer = 0
        Dim siteUrl As String
        Dim versionFamily As SPVersionFamily
        Dim definitionType As SoapRequestManager.DefinitionType
        Dim ownerForm As PermissionsForm
        Dim targetListView As System.Windows.Forms.ListView

        ''' <summary>
        ''' Matches the signature of ListViewItemCollection.Add(ListViewItem), so a group's Add can
        ''' be passed to Control.Invoke.
        ''' </summary>
        Delegate Function AddListViewItem(ByVal item As ListViewItem) As ListViewItem

        Sub New(ByVal url As String, ByVal family As SPVersionFamily, ByVal type As SoapRequestManager.DefinitionType, ByVal owner As PermissionsForm, ByVal listView As ListView)
            siteUrl = url
            versionFamily = family
            definitionType = type
            ownerForm = owner
            targetListView = listView
        End Sub

        Public Sub OnCollect(ByVal result As RequestResult) Implements IMemberCollectRequest.OnCollect
            ' With total fixed at 1 the value reported is collectedCount * 100, held at 100: 0 for
            ' the first member, 100 for every later one.
            Dim total As Integer = 1
            ' The owner's status updater is started only before the first result.
            If collectedCount = 0 Then ownerForm.processStatusUpdater.StartWork(False)
            ' Null results are ignored and not counted, so they neither start work nor advance
            ' progress.
            If Not result Is Nothing Then
                Try
                    ' A result that is not a MemberCollectRequestResult makes the cast throw; that
                    ' exception is logged below.
                    With CType(result, MemberCollectRequestResult)
                        If .Type = MemberCollectRequestResult.MemberType.User Then
                            Dim userName As String = .UserName
                            If (userName IsNot Nothing) Then
                                ' Everything up to and including the last DomainSeparator is
                                ' removed, leaving only the account part. Names without the
                                ' separator are kept as they are.
                                If userName.Contains(ReportStrings.DomainSeparator) Then userName = userName.Substring(userName.LastIndexOf(ReportStrings.DomainSeparator) + 1)
                            End If
                            ' Users get image index 0 and go into group 0, AD groups get image
                            ' index 1 and group 1, and any other type gets image index 1 and group
                            ' 2. The list view therefore needs at least three groups.
                            Dim userItem As ListViewItem = DirectCast(targetListView.Invoke(New Func(Of ListViewItem)(Function() targetListView.Items.Add(userName, userName, 0))), ListViewItem)
                            ' Invoke runs the item and group adds on the thread that owns the list
                            ' view.
                            targetListView.Invoke(New AddListViewItem(AddressOf targetListView.Groups(0).Items.Add), userItem)
                        ElseIf .Type = MemberCollectRequestResult.MemberType.AdGroup Then
                            ' Unlike user names, AD group and other group names are added without
                            ' removing a domain prefix.
                            Dim adGroupItem As ListViewItem = DirectCast(targetListView.Invoke(New Func(Of ListViewItem)(Function() targetListView.Items.Add(.UserName, .UserName, 1))), ListViewItem)
                            targetListView.Invoke(New AddListViewItem(AddressOf targetListView.Groups(1).Items.Add), adGroupItem)
                        Else
                            Dim groupItem As ListViewItem = DirectCast(targetListView.Invoke(New Func(Of ListViewItem)(Function() targetListView.Items.Add(.UserName, .UserName, 1))), ListViewItem)
                            targetListView.Invoke(New AddListViewItem(AddressOf targetListView.Groups(2).Items.Add), groupItem)
                        End If
                        ownerForm.processStatusUpdater.Update(ReportStrings.CollectingMembersStatus, CInt(Math.Min(100, collectedCount / total * 100)))
                    End With
                Catch ex As Exception
                    ' Only the exception message is logged, and OnCollect returns normally, so
                    ' later results are still processed.
                    Logging.LogService.GetInstance().WriteToLog(ReportStrings.LogSourceName, ReportStrings.CollectMembersErrorContext, _
                     ex.Message)
                Finally
                    ' The count advances even when adding failed, which keeps StartWork from
                    ' running again.
                    collectedCount += 1
                End Try
            End If
        End Sub

        ReadOnly Property Name() As String Implements IMemberCollectRequest.Name
            Get
                ' Always returns an empty string.
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Returns the definition type passed to the constructor.
        ''' </summary>
        ReadOnly Property Type() As SoapRequestManager.DefinitionType Implements IMemberCollectRequest.Type
            Get
                Return definitionType
            End Get
        End Property

        ReadOnly Property Family() As SPVersionFamily Implements IMemberCollectRequest.Family
            Get
                Return versionFamily
            End Get
        End Property

        ''' <summary>
        ''' Returns the site URL passed to the constructor.
        ''' </summary>
        ReadOnly Property Url() As String Implements IMemberCollectRequest.Url
            Get
                Return siteUrl
            End Get
        End Property


    End Class

#End Region

End Class
End Namespace
