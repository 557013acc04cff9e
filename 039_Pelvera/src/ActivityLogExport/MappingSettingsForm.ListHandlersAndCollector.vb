' Manages the form's name-to-user mapping list. Two text boxes hold comma-separated values, filled
' either by typing or by checking items in two list views. Add turns them into a row of
' dtObjectsList, or merges new names into an existing row if the user agrees. Remove, Clear and
' the Delete key take rows away, and each change sets triggerListChanged and
' isAdministratorViewChanged. While SelectedNodeText equals Strings2.objAdministrator, both list
' views refuse checks and selections. A nested collector takes each collect result, adds it to a
' list view group through Invoke and updates the form's progress display.
Imports System.Text
Imports Pelvera.SharePoint.Remoting
Imports ExportWizard
Imports MessageResourcesNamespace
Imports Logging
Imports CollectionModel
Imports AppHost

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Inherits System.Windows.Forms.Form
    Implements IColumnEditor, IColumnPage, IFormState

    ''' <summary>
    ''' Validates both text boxes, rejects names already shown in SiteListGrid, then adds a new row
    ''' or merges into the row found for the same UrlTextBox value.
    ''' </summary>
    Private Sub OnAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim strObjName As String = PasswordTextBox.Text.Trim()
        Dim strUser As String = UrlTextBox.Text.Trim()
        Dim name As String = String.Empty
        ' Text was trimmed above, so whitespace-only input arrives empty; Or evaluates both
        ' checks, which is harmless on a non-null string.
        If String.IsNullOrEmpty(strObjName) Or String.IsNullOrWhiteSpace(strObjName) Then
            MessageBox.Show(Strings2.SiteColl_Sites_Err,
                                                   Strings2.NAME_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If String.IsNullOrEmpty(strUser) Or String.IsNullOrWhiteSpace(strUser) Then
            MessageBox.Show(Strings2.USR_MSG_USERNAME_EMPTY, _
                                  Strings2.NAME_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' TryFindMatch returns the clashing name through its ByRef argument, so the warning names
        ' the exact entry.
        If TryFindMatch(strObjName, name) = True Then
            Dim message As String = String.Concat(Strings2.Exists_Err_Prefix, name, Strings2.Exists_Err_Suffix)
            MessageBox.Show(message,
                                                    Strings2.NAME_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim dtRow As DataRow
        ' Rows.Find needs a primary key on dtObjectsList; the one-element key array means the key
        ' is a single column matched against strUser.
        dtRow = dtObjectsList.Rows.Find(New Object() {strUser})
        If dtRow Is Nothing Then
            dtRow = dtObjectsList.NewRow()
            dtRow(0) = strObjName
            dtRow(1) = strUser
            dtObjectsList.Rows.Add(dtRow)
        Else
            Dim res = MessageBox.Show(Strings2.USR_PERM_PARSE_LST, Strings2.NAME_HEADER, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If res = System.Windows.Forms.DialogResult.Yes Then
                ' Only names missing from the existing row are appended: with a row holding "a,b"
                ' and input "b,c", only "c" goes to the format. Contains here is case-sensitive,
                ' unlike TryFindMatch.
                Dim objNames() As String = dtRow(0).ToString().Split(","c)
                Dim objName As String = strObjName
                Dim strArrObjNames() As String = objName.Split(","c)
                Dim objNamesList As New List(Of String)
                Dim strAppend As New StringBuilder
                objNamesList.AddRange(objNames)
                For Each objName In strArrObjNames
                    If Not objNamesList.Contains(objName) Then
                        strAppend.AppendFormat(Strings2.CONCAT_CHAR_INDEX_FORMAT, objName, _
                                      Strings2.STRING_COMMA)
                    End If
                Next
                ' The row is rewritten only when something was appended; the joined list is
                ' trimmed and its trailing commas removed before formatting with the old value.
                If strAppend.Length > 1 Then
                    dtRow(0) = String.Format(Strings2.OBJ_MAPPED_USR_MSG, _
                                                                dtRow(0), strAppend.ToString().Trim().TrimEnd(","c))
                End If
            End If
        End If
        ' After an add or a merge, the inputs and both list selections are cleared, and Save and
        ' Run are enabled only while the table has rows.
        triggerListChanged = True
        PasswordTextBox.Text = ""
        UrlTextBox.Text = ""
        SaveButton.Enabled = dtObjectsList.Rows.Count > 0
        RunButton.Enabled = dtObjectsList.Rows.Count > 0
        triggerListChanged = True
        isAdministratorViewChanged = True
        ClearListViewSelection(TargetListView)
        ClearListViewSelection(SourceListView)

    End Sub
    ''' <summary>
    ''' Splits every first-column cell of SiteListGrid on commas and compares each against each
    ''' input name, ignoring case under the invariant culture. Example: cell "Alpha,Beta" and input
    ''' "x,beta" give True with strMappedObjName = "beta". Parts are not trimmed, so " beta" would
    ''' not match "beta".
    ''' </summary>
    Private Function TryFindMatch(ByVal strObjNames As String, ByRef strMappedObjName As String) As Boolean
        Dim arrObjNames As New List(Of String)
        Dim arrObjName() As String = strObjNames.Split(","c)
        For Each row As DataGridViewRow In SiteListGrid.Rows
            Dim arrObjNames_ As String() = row.Cells(0).Value.ToString.Split(","c)
            arrObjNames.AddRange(arrObjNames_)
        Next
        For Each ObjName In arrObjNames
            For Each objName_ In arrObjName
                If (String.Equals(objName_, ObjName, StringComparison.InvariantCultureIgnoreCase)) Then
                    strMappedObjName = objName_
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Only the first selected row is removed. AcceptChanges then commits pending changes in
    ''' dtObjectsList so they no longer count as pending edits.
    ''' </summary>
    Private Sub OnRemoveClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SiteListGrid.SelectedRows.Count > 0 Then
            Dim selectedRow As DataGridViewRow = SiteListGrid.SelectedRows(0)
            SiteListGrid.Rows.RemoveAt(selectedRow.Index)
            dtObjectsList.AcceptChanges()
            isAdministratorViewChanged = True
            triggerListChanged = True
        End If
    End Sub

    Private Sub OnCellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub
    ''' <summary>
    ''' Rebuilds PasswordTextBox from the checked items of TargetListView, replacing anything typed.
    ''' Trim and TrimEnd drop the trailing separator left by the last item.
    ''' </summary>
    Private Sub RefreshTextFromFirstList()
        Dim sb As New StringBuilder()
        Dim strobjpath As String = PasswordTextBox.Text
        Dim struser As String = UrlTextBox.Text
        For Each itm As ListViewItem In TargetListView.CheckedItems
            sb.AppendFormat(Strings2.CONCAT_CHAR_INDEX_FORMAT, itm.Text, Strings2.STRING_COMMA)
        Next
        PasswordTextBox.Text = sb.ToString().Trim().TrimEnd(","c)

    End Sub
    ''' <summary>
    ''' Same as RefreshTextFromFirstList, but it reads SourceListView and writes UrlTextBox.
    ''' </summary>
    Private Sub RefreshTextFromSecondList()
        Dim sb As New StringBuilder()
        Dim strobjpath As String = PasswordTextBox.Text
        Dim struser As String = UrlTextBox.Text
        For Each itm As ListViewItem In SourceListView.CheckedItems
            sb.AppendFormat(Strings2.CONCAT_CHAR_INDEX_FORMAT, itm.Text, Strings2.STRING_COMMA)
        Next
        UrlTextBox.Text = sb.ToString().Trim().TrimEnd(","c)

    End Sub
    ''' <summary>
    ''' Typing a comma switches ListComboBox to Suggest mode; nothing here switches it back.
    ''' </summary>
    Private Sub OnSearchKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Strings2.STRING_COMMA Then
            ListComboBox.AutoCompleteMode = AutoCompleteMode.Suggest
        End If
    End Sub
    Private Sub OnFirstListItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        ' While the administrator node is selected, a check is undone at once, so the text box
        ' keeps its value.
        If Not String.Equals(SelectedNodeText, Strings2.objAdministrator, StringComparison.InvariantCultureIgnoreCase) Then
            RefreshTextFromFirstList()
        Else
            e.Item.Checked = False
        End If

    End Sub

    Private Sub OnSecondListItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        If Not String.Equals(SelectedNodeText, Strings2.objAdministrator, StringComparison.InvariantCultureIgnoreCase) Then
            RefreshTextFromSecondList()
        Else
            e.Item.Checked = False
        End If
    End Sub

    Private Sub OnClearClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        dtObjectsList.Rows.Clear()
        dtObjectsList.AcceptChanges()
        triggerListChanged = True
        isAdministratorViewChanged = True
    End Sub

    ''' <summary>
    ''' A selection toggles the item's check state, so clicking a row acts like clicking its
    ''' checkbox; the text is refreshed on deselection too.
    ''' </summary>
    Private Sub OnFirstListItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If String.Equals(SelectedNodeText, Strings2.objAdministrator, StringComparison.InvariantCultureIgnoreCase) Then
            e.Item.Selected = False
        Else
            If e.IsSelected Then
                If e.Item.Checked Then
                    e.Item.Checked = False
                Else
                    e.Item.Checked = True
                End If
            End If
            RefreshTextFromFirstList()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the first-list handler for SourceListView and UrlTextBox.
    ''' </summary>
    Private Sub OnSecondListItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If String.Equals(SelectedNodeText, Strings2.objAdministrator, StringComparison.InvariantCultureIgnoreCase) Then
            e.Item.Selected = False
        Else
            If e.IsSelected Then
                If e.Item.Checked Then
                    e.Item.Checked = False
                Else
                    e.Item.Checked = True
                End If
            End If
            RefreshTextFromSecondList()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other two lists, this one has no administrator guard; it toggles the check and
    ''' then defers to UpdateCheckedListText.
    ''' </summary>
    Private Sub OnThirdListItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If e.IsSelected Then
            If e.Item.Checked Then
                e.Item.Checked = False
            Else
                e.Item.Checked = True
            End If
        End If
        UpdateCheckedListText()
    End Sub

    Private Sub OnHelpLinkClicked(ByVal sender As System.Object, ByVal e As LinkLabelLinkClickedEventArgs)
        ' StartupPath and the file name are joined by plain concatenation, so the constant must
        ' carry its own leading path separator.
        Dim strHelpFileName As String = Application.StartupPath & Strings2.XPLICA_HELP_FILENAME
        If System.IO.File.Exists(strHelpFileName) Then
            Help.ShowHelp(Me, strHelpFileName)
        Else
            MessageBox.Show(Strings2.ERR_HELP_FILE_NOT_FOUND, MessageResources.ProductCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub
    ''' <summary>
    ''' Delete removes and Enter edits the selected item, through RemoveSelectedItem and
    ''' EditSelectedItem.
    ''' </summary>
    Private Sub OnKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Delete Then
            RemoveSelectedItem()
        ElseIf e.KeyCode = Keys.Enter Then
            EditSelectedItem()
        End If
    End Sub
#Region "Class ItemCollector"
    Partial Public Class ItemCollector
        Implements CollectorBase
        ''' <summary>
        ''' Keeps the target list view and owning form for later OnCollect calls; count starts at
        ''' zero so the first call hides the progress bar.
        ''' </summary>
        Public Sub New(ByVal siteUrl As String, ByVal family As SPVersionFamily,
                       ByVal type As ListDefinitions.DefinitionType, ByVal imp As MappingSettingsForm, _
                       ByVal lstContents As ListView)
            count = 0
            mUrl = siteUrl
            mFamily = family
            m_Type = type
            ctrl_ = imp
            lst = lstContents
        End Sub
        ''' <summary>
        ''' Called once per collected item. A Nothing result returns before the Try, so it does not
        ''' advance count.
        ''' </summary>
        Public Sub OnCollect(ByVal result As CollectResult) Implements CollectorBase.OnCollect
            Dim maxCount As Integer = 1
            If count = 0 Then
                ctrl_.processStatusUpdater.SetProgressVisible(False)
            End If
            If result Is Nothing Then
                Exit Sub
            End If
            Try
                ' A result of another type throws here; the Catch logs only its message, and
                ' Finally still counts it.
                Dim treeResult As ItemCollectResult = DirectCast(result, ItemCollectResult)
                Dim item As ListViewItem
                Dim item1 As ListViewItem
                Dim item2 As ListViewItem
                If treeResult.MemberKind = ItemCollectResult.MemberType.MiscMember Then
                    Dim username As String = treeResult.Name

                    ' Only misc members are checked for duplicate keys; user and other members are
                    ' added every time. Misc items use image index 0, the others index 1.
                    If (Not lst.Items.ContainsKey(username)) Then
                        ' Invoke runs the add on the list view's thread and returns the new item,
                        ' which is then placed in group 0, 1 or 2; the list needs at least three
                        ' groups.
                        item = DirectCast(lst.Invoke(New Func(Of ListViewItem)(Function() lst.Items.Add(username, username, _
                                                            0))), ListViewItem)
                        lst.Invoke(New AddDataItem(AddressOf lst.Groups(0).Items.Add), New Object() {item})
                    End If
                ElseIf treeResult.MemberKind = ItemCollectResult.MemberType.UserMember Then
                    item1 = DirectCast(lst.Invoke(New Func(Of ListViewItem)(Function() lst.Items.Add(treeResult.Name, treeResult.Name, _
                                                    1))), ListViewItem)
                    lst.Invoke(New AddDataItem(AddressOf lst.Groups(1).Items.Add), New Object() {item1})
                Else
                    item2 = DirectCast(lst.Invoke(New Func(Of ListViewItem)(Function() lst.Items.Add(treeResult.Name, treeResult.Name, _
                                                    1))), ListViewItem)
                    lst.Invoke(New AddDataItem(AddressOf lst.Groups(2).Items.Add), New Object() {item2})
                End If
                ' With maxCount fixed at 1, the first call reports 0 percent and every later call
                ' reports 100 after Math.Min caps it.
                ctrl_.processStatusUpdater.ShowProgress(Strings2.CODE_LOADING_TEXT, CType(Math.Min(100, (count / maxCount) * 100), Integer))
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LOGGER_CAT_UI, Strings2.LOGGER_ERR, ex.Message)
            Finally
                ' Finally increments count for each non-null result, whether it was added or
                ' failed.
                count = count + 1
            End Try
        End Sub
        ''' <summary>
        ''' Always empty; this collector exposes no name of its own.
        ''' </summary>
        Public ReadOnly Property Name() As String Implements CollectorBase.Name
            Get
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property Type() As ListDefinitions.DefinitionType Implements CollectorBase.Type
            Get
                Return m_Type
            End Get
        End Property
        Public ReadOnly Property Family() As Pelvera.SharePoint.Remoting.SPVersionFamily Implements Pelvera.SharePoint.Remoting.ISPVersion.Family
            Get
                Return mFamily
            End Get
        End Property
        Public ReadOnly Property Url() As String Implements Pelvera.SharePoint.Remoting.ISPVersion.Url
            Get
                Return mUrl
            End Get
        End Property

    End Class
#End Region

    Partial Friend Class ErrorDialog
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Every read of this property opens a message box showing LastException's message and
        ''' returns the button the user pressed.
        ''' </summary>
        Public ReadOnly Property ShowError() As DialogResult
            Get
                Return MessageBox.Show(LastException.Message, Strings2.LOGGER_CAT_UI, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Get
        End Property
    End Class
End Class
End Namespace
