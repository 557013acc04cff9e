' Drives a form that steps through destination entries in the lvDestination list view and edits
' three grids of settings. Navigation (DoNext, DoPrevious, DoSelect) changes CurrentItemIndex,
' then ReadItemDataAndSetValues selects that row and LoadCurrentItem copies its columns into the
' backing fields that the interface properties expose. The handlers for the custom-field,
' column-option and approval-mapping grids insert, update or delete rows in a DataTable looked up
' by primary key, call AcceptChanges, and raise dirty flags such as tableDirty, formDirty,
' templateDirty and hasChanges. Column lists typed into two text boxes are rebuilt and persisted
' through m_objColumnStore. An HTML log buffer is created by InitializeLog before WriteLogHeader
' fills it.
Imports Pelvera.XPlica
Imports Contracts
Imports Logging
Imports ExportTemplateWizard

Namespace ActivityLogReports

Partial Public Class PermissionsForm
    Inherits System.Windows.Forms.Form
    Implements IDesignerSupport, IEntryView, IDestinationView


#Region "Properties"

#Region "Destination Inteerface Properties"

    ''' <summary>
    ''' Each interface property below reads and writes a private backing field directly.
    ''' LoadCurrentItem overwrites all of these fields on every navigation, so a value set through a
    ''' setter lasts only until the next move.
    ''' </summary>
    Property Destination As String Implements IDesignerSupport.Destination
        Get
            Return SPDestination
        End Get

        Set(value As String)
            SPDestination = value
        End Set
    End Property

    Property SourceType As String Implements IEntryView.SourceType
        Get
            Return SourceFieldType
        End Get
        Set(value As String)
            SourceFieldType = value
        End Set
    End Property

    Property Source As String Implements IEntryView.Source
        Get
            Return SourceField
        End Get
        Set(value As String)
            SourceField = value
        End Set
    End Property

    Property AlternateValue As String Implements IEntryView.AlternateValue
        Get
            Return SourceDefaultValue
        End Get
        Set(value As String)
            SourceDefaultValue = value
        End Set
    End Property

    Property ISFile As Boolean Implements IDestinationView.ISFile
        Get
            Return SPItemIsFile
        End Get
        Set(value As Boolean)
            SPItemIsFile = value
        End Set
    End Property

    Property ISCustomField As Boolean Implements IDestinationView.ISCustomField
        Get
            Return SPItemIsCustom
        End Get
        Set(value As Boolean)
            SPItemIsCustom = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Clears every backing field first, so an out-of-range index or an empty list leaves all six
    ''' values blank or False rather than holding the previous item's data.
    ''' </summary>
    Private Sub LoadCurrentItem()
        SPDestination = ""
        SourceFieldType = ""
        SourceField = ""
        SourceDefaultValue = ""
        SPItemIsFile = False
        SPItemIsCustom = False
        ' All three bounds are tested because the index can be moved by the navigation methods and
        ' by DoSelect. With 5 items, index 5 fails the last test and nothing is loaded.
        If lvDestination.Items.Count >= 1 And CurrentItemIndex >= 0 And CurrentItemIndex < lvDestination.Items.Count Then
            Dim Item As ListViewItem = lvDestination.Items(CurrentItemIndex)
            ' Items in the group whose name matches this string get a suffix on their destination
            ' text and count as non-file. Items in every other group keep their plain text and
            ' count as files.
            If Item.Group.Name = ReportStrings.А() Then
                SPDestination = Item.Text & ReportStrings.esk()
                SPItemIsFile = False
            Else
                SPDestination = Item.Text
                SPItemIsFile = True
            End If
            ' Group 2 is the custom group, compared by reference. Only non-custom items read a
            ' default value and a match number from the fourth column.
            If Item.Group Is (lvDestination.Groups(2)) Then
                SPItemIsCustom = True
            Else
                SPItemIsCustom = False
                SourceDefaultValue = Item.SubItems(3).Text

                If Item.SubItems(3).Tag Is Nothing Then
                    arrMatch = 0
                Else
                    ' A missing or empty tag gives arrMatch 0, and a tag of "3" gives 3. A
                    ' non-numeric tag makes Integer.Parse throw out of this method, because
                    ' nothing here catches it.
                    arrMatch = If(String.IsNullOrEmpty(CStr(Item.SubItems(3).Tag)), 0, Integer.Parse(CStr(Item.SubItems(3).Tag)))
                End If

            End If

            ' An empty or missing item tag falls back to a fixed ReportStrings value, so ItemID is
            ' set whenever the index is in range.
            ItemID = IIf(String.IsNullOrEmpty(Item.Tag), ReportStrings.ekj(), Item.Tag)
            SourceFieldType = Item.SubItems(1).Text
            SourceField = Item.SubItems(2).Text
        End If
    End Sub

    ''' <summary>
    ''' "Next" walks toward lower indexes. With index 3 this is True and DoNext moves to 2. At index
    ''' 0 it is False.
    ''' </summary>
    Public Function CanMoveNext() As Boolean
        Return Me.CurrentItemIndex > 0
    End Function

    ''' <summary>
    ''' "Previous" walks toward higher indexes, up to ItemCount - 1. With ItemCount 5 and index 4, 4
    ''' &gt; 4 is False, so no move happens.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean
        Return (Me.ItemCount - 1) > Me.CurrentItemIndex
    End Function

    Public Function DoNext() As Boolean
        Dim IsValidToNext As Boolean = False

        If CanMoveNext() Then
            ' The index is changed before the read, so ReadItemDataAndSetValues selects and loads
            ' the new row.
            Me.CurrentItemIndex -= 1
            IsValidToNext = ReadItemDataAndSetValues()
            ' ReadItemDataAndSetValues has already called LoadCurrentItem. This call fills the
            ' fields again from the row at CurrentItemIndex.
            LoadCurrentItem()
        Else
            IsValidToNext = False
        End If
        Return IsValidToNext
    End Function

    ''' <summary>
    ''' Reads the second column of the item at fixed position 14, so the list view must hold at
    ''' least 15 items or the indexer throws. The setting counts as enabled whenever the text
    ''' differs from the compared string.
    ''' </summary>
    Public Function IsFileContentApprovalEnabled() As Boolean
        Return Not (lvDestination.Items(14).SubItems(1).Text = ReportStrings.edr())
    End Function

    ''' <summary>
    ''' Same test as above but on the item at fixed position 6, so at least 7 items must exist.
    ''' </summary>
    Public Function IsFolderContentApprovalEnabled() As Boolean
        Return Not (lvDestination.Items(6).SubItems(1).Text = ReportStrings.edr())
    End Function

    Public Function DoPrevious() As Boolean
        Dim IsValidToNext As Boolean = False

        If CanMovePrevious() Then
            Me.CurrentItemIndex += 1
            IsValidToNext = ReadItemDataAndSetValues()
            LoadCurrentItem()
        Else
            IsValidToNext = False
        End If
        Return IsValidToNext
    End Function

    ''' <summary>
    ''' Searches only the items of group 2, comparing case-insensitively against the trimmed
    ''' argument. The first match wins. If nothing matches, the current item is left unchanged and
    ''' False is returned.
    ''' </summary>
    Public Function DoSelect(ByVal destination As String) As Boolean
        Dim IsValidToNext As Boolean = False

        For Each lvi As ListViewItem In lvDestination.Groups(2).Items
            If String.Equals(lvi.Text, destination.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                ' lvi.Index is the item's position in the whole Items collection, not within the
                ' group, which is the same numbering CurrentItemIndex uses everywhere else.
                Me.CurrentItemIndex = lvi.Index
                IsValidToNext = ReadItemDataAndSetValues()
                LoadCurrentItem()
                Exit For
            End If
        Next
        Return IsValidToNext
    End Function

    ''' <summary>
    ''' Returns True only when CurrentItemIndex is in range. In that case it loads the item's
    ''' fields, then gives the row focus and selection and keeps the highlight visible when the list
    ''' view loses focus.
    ''' </summary>
    Private Function ReadItemDataAndSetValues() As Boolean
        Dim IsValidToNext As Boolean = False
        Try
            If lvDestination.Items.Count >= 1 And CurrentItemIndex >= 0 And CurrentItemIndex < lvDestination.Items.Count Then
                LoadCurrentItem()
                Dim Item As ListViewItem = lvDestination.Items(CurrentItemIndex)
                ' IsInitialized is True only while focus and selection are being changed. The
                ' Finally resets it to False even if one of these steps throws.
                IsInitialized = True
                lvDestination.Focus()
                lvDestination.Items(CurrentItemIndex).Focused = True
                lvDestination.Items(CurrentItemIndex).Selected = True
                lvDestination.HideSelection = False
                IsValidToNext = True
            End If
        Finally

            IsInitialized = False
        End Try
        Return IsValidToNext
    End Function

    Private Sub SaveSettings()
        settingsMapping.Persist()
    End Sub

    ''' <summary>
    ''' Forwards to AddOrUpdateListItem, whose parameter order puts isItemExists before the default
    ''' value. Failures are logged rather than raised, and pageDirty is set in either case.
    ''' </summary>
    Public Sub ModifyListView(ByVal destination As String, ByVal sourcetype As String, ByVal source As String, ByVal defaultvalue As String, ByVal isItemExists As Boolean)
        Try
            AddOrUpdateListItem(destination, sourcetype, source, isItemExists, defaultvalue)

        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.din(), ReportStrings.µΊ(), ex.Message)
        Finally
            pageDirty = True
        End Try
    End Sub

    Private Sub OnSourceListMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        m_PlayRadioButtonChangeSound()
    End Sub

    ''' <summary>
    ''' Loads the settings mapping, fills the metadata items and then applies the selected node. If
    ''' any step throws, the error is logged and the Return still lets the Finally mark the page
    ''' dirty.
    ''' </summary>
    Private Sub OnFormLoad2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            settingsMapping = MappingSettings.__n7c6805c69d6f2747d1d935f8("")
            PopulateMetadataItems()

            ApplyChanges(SelectedNodeText, pageNodeIndex, False)

        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.din(), ReportStrings.Н(), ex.Message)
            Return
        Finally
            pageDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the two text boxes into dtCustomFields as an insert or an update, keyed by the
    ''' destination text. Validation failures return without touching the table, and exceptions are
    ''' logged, not raised.
    ''' </summary>
    Private Sub OnSaveEntryClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            If ValidateEntryInput() Then
                ' The edit and remove buttons are turned off only when the selected node matches
                ' this fixed name, compared case-insensitively.
                If String.Equals(ReportStrings.cvm(), SelectedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
                    btnEditCustomField.Enabled = False
                    btnRemoveCustomField.Enabled = False
                End If
                ' Rows.Find needs a primary key on dtCustomFields. A matching destination updates
                ' only the source column of the existing row, so saving the same destination twice
                ' never adds a duplicate.
                Dim selectedRow As DataRow = dtCustomFields.Rows.Find(txtCustomAttributeDestination.Text)
                If selectedRow IsNot Nothing Then
                    selectedRow(ReportStrings.dbc()) = txtCustomAttributeSource.Text
                    dtCustomFields.AcceptChanges()
                Else
                    Dim row As DataRow = dtCustomFields.NewRow()
                    ' New rows get a constant 1 in this column alongside the destination and
                    ' source values.
                    row(ReportStrings.day()) = 1
                    row(ReportStrings.daz()) = txtCustomAttributeDestination.Text
                    row(ReportStrings.dbc()) = txtCustomAttributeSource.Text
                    dtCustomFields.Rows.Add(row)
                    dtCustomFields.AcceptChanges()
                End If
                ' Clearing both boxes and restoring the button caption ends an edit started by
                ' OnEntrySelectionChanged, so the next save is treated as a fresh entry.
                txtCustomAttributeSource.Text = String.Empty
                txtCustomAttributeDestination.Text = String.Empty
                btnAddCustomField.Text = ReportStrings.dbt()
                tableDirty = True
                hasChanges = True
            End If
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.din(), ReportStrings.µΉ(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the destination first, then the source. Whitespace-only text counts as empty, and
    ''' focus moves to the first empty box so only one message is shown per click.
    ''' </summary>
    Private Function ValidateEntryInput() As Boolean
        If String.IsNullOrWhiteSpace(txtCustomAttributeDestination.Text) Then
            MessageBox.Show(ReportStrings.hqc(), ReportStrings.hqd(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCustomAttributeDestination.Focus()
            Return False
        End If
        If String.IsNullOrWhiteSpace(txtCustomAttributeSource.Text) Then
            MessageBox.Show(ReportStrings.µΈ(), ReportStrings.hqd(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCustomAttributeSource.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the rows for the fixed node name, marks the table and form as changed and enables the
    ''' edit and remove buttons whatever the row count turns out to be.
    ''' </summary>
    Private Sub OnAddEntryClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadColumnRows(ReportStrings.cvm(), True)
        tableDirty = True
        hasChanges = True
        btnEditCustomField.Enabled = True
        btnRemoveCustomField.Enabled = True
    End Sub

    ''' <summary>
    ''' Copies the first selected grid row into the two text boxes and changes the button caption. A
    ''' later save then finds the same destination key and updates that row.
    ''' </summary>
    Private Sub OnEntrySelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgCustomFields.SelectedRows.Count > 0 Then

            btnAddCustomField.Text = ReportStrings.ete()
            Dim selectedRow As DataGridViewRow = dgCustomFields.SelectedRows(0)
            txtCustomAttributeSource.Text = selectedRow.Cells(ReportStrings.dbd()).Value
            txtCustomAttributeDestination.Text = selectedRow.Cells(ReportStrings.dbb()).Value
        End If
    End Sub

    ''' <summary>
    ''' Skipped while m_blnIsLoading is True. Otherwise both column lists are rebuilt from scratch
    ''' from the text box lines and persisted together.
    ''' </summary>
    Private Sub ApplyColumnSettings(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            If Not m_blnIsLoading Then
                m_objColumnStore.ColumnManager.SourceSharePointColumns.Clear()
                Dim line As String
                For Each line In txtSharepointColumns.Lines
                    ' The check uses the trimmed line, and the line is added trimmed.
                    If Not m_objColumnStore.ColumnManager.SourceSharePointColumns.Contains(line.Trim) Then
                        m_objColumnStore.ColumnManager.SourceSharePointColumns.Add(line.Trim)
                    End If
                Next
                ' Same rebuild for the metadata list. For example, the lines "Title", " Title "
                ' and "" give the entries "Title" and "", because blank lines trim to an empty
                ' entry that is kept once.
                m_objColumnStore.ColumnManager.MetadataColumns.Clear()
                Dim mline As String
                For Each mline In txtMetadataColumns.Lines
                    If Not m_objColumnStore.ColumnManager.MetadataColumns.Contains(mline.Trim) Then
                        m_objColumnStore.ColumnManager.MetadataColumns.Add(mline.Trim)
                    End If
                Next
                m_objColumnStore.Persist()
            End If
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.din(), ReportStrings.hqb(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a snapshot of the current lines before the dialog opens. On OK, only the checked names
    ''' that are not already present are appended, each followed by the separator string.
    ''' </summary>
    Private Sub OnImportSourceColumnsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmColumnSync As New ColumnSelectionDialog(False, String.Empty, String.Empty, True)
        Dim strExistingColumns As New List(Of String)
        Dim strColumn As String
        For Each strColumn In txtSharepointColumns.Lines
            strExistingColumns.Add(strColumn)
        Next
        ' The column store is reloaded before the dialog is shown, replacing the instance that
        ' ApplyColumnSettings writes to.
        Me.m_objColumnStore = ColumnStoreManager.__n7c6805c69d6f2747d1d935f8()
        If frmColumnSync.ShowDialog(Me) = DialogResult.OK Then
            For Each columnName As String In frmColumnSync.CheckedColumns.Keys
                ' List.Contains compares exactly and case-sensitively against the untrimmed lines,
                ' so " Title" in the box does not block appending "Title".
                If Not strExistingColumns.Contains(columnName) Then
                    txtSharepointColumns.AppendText(String.Concat(columnName, ReportStrings.dsz()))
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Works like the source-column import, but takes names from the keys of the dialog's checked
    ''' metadata pairs and appends to the metadata text box.
    ''' </summary>
    Private Sub OnImportMetadataColumnsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmColumnSync As New SourceSelectionDialog
        Dim strExistingColumns As New List(Of String)
        Dim strColumn As String
        For Each strColumn In txtMetadataColumns.Lines
            strExistingColumns.Add(strColumn)
        Next
        Dim bind As KeyValuePair(Of String, String)
        Me.m_objColumnStore = ColumnStoreManager.__n7c6805c69d6f2747d1d935f8()

        If frmColumnSync.ShowDialog(Me) = DialogResult.OK Then
            For Each bind In frmColumnSync.CheckedMetadataColumns
                If Not strExistingColumns.Contains(bind.Key) Then
                    txtMetadataColumns.AppendText(String.Concat(bind.Key, ReportStrings.dsz()))
                End If
            Next
        End If
    End Sub

    Private Sub OnDeleteEntryClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If dgCustomFields.Rows.Count > 0 Then
                ' When rows exist but none is selected, selectedRow is Nothing and the user is told.
                ' The Finally still refreshes the buttons.
                Dim selectedRow As DataGridViewRow = If(dgCustomFields.SelectedRows.Count > 0, dgCustomFields.SelectedRows(0), Nothing)

                If selectedRow IsNot Nothing Then
                    Dim sel As DataRow
                    ' The key cell's value is used with Rows.Find on the table's primary key.
                    ' Delete followed by AcceptChanges removes the row for good.
                    Dim col As String = selectedRow.Cells(ReportStrings.dbb()).Value
                    sel = dtCustomFields.Rows.Find(col)
                    If sel IsNot Nothing Then
                        sel.Delete()
                    End If
                    dtCustomFields.AcceptChanges()
                Else
                    MessageBox.Show(ReportStrings.hpz(), ReportStrings.dbc(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If

        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.esu(), ReportStrings.hqa(), ex.Message)
        Finally
            tableDirty = True
            ' The buttons are re-enabled from the grid's row count after any outcome, including a
            ' caught exception.
            btnEditCustomField.Enabled = dgCustomFields.Rows.Count > 0
            btnRemoveCustomField.Enabled = dgCustomFields.Rows.Count > 0
            btnAddCustomField.Text = ReportStrings.dbt()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the custom-field table and disables the edit and remove buttons even if clearing
    ''' fails. The failure is only logged.
    ''' </summary>
    Private Sub OnClearEntriesClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            dtCustomFields.Rows.Clear()
            dtCustomFields.AcceptChanges()
            btnAddCustomField.Text = ReportStrings.dbt()
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.esu(), ReportStrings.µº(), ex.Message)
        Finally
            tableDirty = True
            btnEditCustomField.Enabled = False
            btnRemoveCustomField.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' The approval combo is disabled for items whose text is listed in disabledListItems. With no
    ''' selection, its state is left as it was.
    ''' </summary>
    Private Sub OnSourceSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If lvDestination.SelectedItems.Count > 0 Then
            Dim selectItems As ListViewItem = lvDestination.SelectedItems(0)
            cmbApprovalContentTypeOptionAttributes.Enabled = Not disabledListItems.Contains(selectItems.Text)

        End If

    End Sub

    Private Sub OnSourceKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' On OK, adds a column option to the mapping loaded for the selected node and a matching
    ''' display row to m_dtCreateAttributes. Cancel changes neither.
    ''' </summary>
    Private Sub OnAddColumnOptionClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmColumnOption As New ColumnOptionDialog
        Dim row As DataRow
        If frmColumnOption.ShowDialog(Me) = DialogResult.OK Then
            columnOptionsMapping = ColumnCreationOptionsmanager.__n7c6805c69d6f2747d1d935f8(SelectedNodeText)
            ' The source column type chooses the constructor. One type passes the term store and
            ' term group, another passes the lookup list, and all other types pass hsx and False.
            If frmColumnOption.SourceColumnType = ReportStrings.eyl() Then
                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(frmColumnOption.SourceList, frmColumnOption.SourceColumn, frmColumnOption.SourceColumnType, frmColumnOption.TermStore, frmColumnOption.TermGroup, frmColumnOption.TargetValue))
            ElseIf frmColumnOption.SourceColumnType = ReportStrings.eyd() Then
                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(frmColumnOption.SourceList, frmColumnOption.SourceColumn, frmColumnOption.SourceColumnType, frmColumnOption.TargetValue, frmColumnOption.LookupList))
            Else
                columnOptionsMapping.columnOption.columns.Add(New ColumnOptions(frmColumnOption.SourceList, frmColumnOption.SourceColumn, frmColumnOption.SourceColumnType, frmColumnOption.TargetValue, frmColumnOption.hsx, False))
            End If

            ' row is declared just above without a value, so this branch runs on every OK.
            If row Is Nothing Then
                row = m_dtCreateAttributes.NewRow()
                row(ReportStrings.dfc()) = frmColumnOption.SourceList
                row(ReportStrings.dfe()) = frmColumnOption.SourceColumn
                row(ReportStrings.dfg()) = frmColumnOption.SourceColumnType
                If frmColumnOption.SourceColumnType = ReportStrings.eyd() Then
                    ' The display value joins its parts with the same separator string. A lookup
                    ' type gives LookupList, separator, TargetValue, and the term type gives
                    ' TermStore, separator, TermGroup, separator, TargetValue.
                    row(ReportStrings.dfi()) = String.Concat(frmColumnOption.LookupList, ReportStrings.hcc(), frmColumnOption.TargetValue)
                ElseIf frmColumnOption.SourceColumnType = ReportStrings.eyl() Then
                    row(ReportStrings.dfi()) = String.Concat(frmColumnOption.TermStore, ReportStrings.hcc(), frmColumnOption.TermGroup, ReportStrings.hcc(), frmColumnOption.TargetValue)
                Else
                    row(ReportStrings.dfi()) = String.Concat(frmColumnOption.hsx, ReportStrings.hcc(), frmColumnOption.TargetValue)
                End If
                m_dtCreateAttributes.Rows.Add(row)
                m_dtCreateAttributes.AcceptChanges()
                formDirty = True
                hasChanges = True
            End If
        End If

        ' The remove buttons are refreshed from the grid's row count whether or not the dialog was
        ' confirmed.
        btnRemoveColumn.Enabled = dgCreateAttributes.Rows.Count > 0
        btnRemoveAllColumns.Enabled = dgCreateAttributes.Rows.Count > 0
    End Sub

    Private Sub OnClearColumnOptionsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_dtCreateAttributes.Rows.Clear()
        m_dtCreateAttributes.AcceptChanges()
        formDirty = True
        hasChanges = True
        btnRemoveColumn.Enabled = False
        btnRemoveAllColumns.Enabled = False
    End Sub

    ''' <summary>
    ''' Acts only when exactly one row is selected, and finds the data row by the key cell's value.
    ''' The remove buttons are turned off only once the table is empty.
    ''' </summary>
    Private Sub OnDeleteColumnOptionClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgCreateAttributes.SelectedRows.Count = 1 Then
            Dim dataGridViewRow As DataGridViewRow = dgCreateAttributes.SelectedRows(0)
            Dim objRow As DataRow = m_dtCreateAttributes.Rows.Find(dataGridViewRow.Cells(ReportStrings.dfb()).Value)
            If objRow IsNot Nothing Then
                objRow.Delete()
            End If
            m_dtCreateAttributes.AcceptChanges()
            formDirty = True
            hasChanges = True
            If m_dtCreateAttributes.Rows.Count <= 0 Then
                btnRemoveColumn.Enabled = False
                btnRemoveAllColumns.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Both combo texts are required. The decision text is the table key, so an existing decision
    ''' gets its comment replaced instead of a second row.
    ''' </summary>
    Private Sub OnAddMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If String.IsNullOrWhiteSpace(cmbApprovalDecision.Text) Then
            MessageBox.Show(ReportStrings.hpw(), ReportStrings.hpx(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If String.IsNullOrWhiteSpace(cmbApprovalComment.Text) Then
            MessageBox.Show(ReportStrings.hpy(), ReportStrings.hpx(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' New texts are added to the drop-down lists so that OnEditMappingClick can later find
        ' them with FindStringExact.
        If Not cmbApprovalDecision.Items.Contains(cmbApprovalDecision.Text) Then
            cmbApprovalDecision.Items.Add(cmbApprovalDecision.Text)
        End If

        If Not cmbApprovalComment.Items.Contains(cmbApprovalComment.Text) Then
            cmbApprovalComment.Items.Add(cmbApprovalComment.Text)
        End If

        Dim selectedRow As DataRow = m_dtApprovalContentTypeOptions.Rows.Find(cmbApprovalDecision.Text)

        If selectedRow IsNot Nothing Then
            selectedRow(ReportStrings.dgt()) = cmbApprovalComment.Text
            m_dtApprovalContentTypeOptions.AcceptChanges()
        Else
            Dim row As DataRow = m_dtApprovalContentTypeOptions.NewRow()
            row(ReportStrings.dgq()) = cmbApprovalDecision.Text
            row(ReportStrings.dgt()) = cmbApprovalComment.Text
            m_dtApprovalContentTypeOptions.Rows.Add(row)
            m_dtApprovalContentTypeOptions.AcceptChanges()
        End If

        ' Clearing both combos and enabling both remove buttons leaves the form ready for the next
        ' mapping.
        cmbApprovalDecision.Text = ""
        cmbApprovalComment.Text = ""
        templateDirty = True
        hasChanges = True
        btnRemoveAllApprovalContentTypeOptions.Enabled = True
        btnRemoveApprovalContentTypeOptions.Enabled = True
    End Sub

    Private Sub OnRemoveMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If dgApprovalContentTypeOptions.Rows.Count > 0 Then
                ' When rows exist but none is selected, SelectedRows(0) throws. The Catch logs it
                ' and the Finally still refreshes the buttons.
                Dim selectedRow As DataGridViewRow = dgApprovalContentTypeOptions.SelectedRows(0)
                If selectedRow IsNot Nothing Then
                    Dim row As DataRow = m_dtApprovalContentTypeOptions.Rows.Find(selectedRow.Cells(ReportStrings.dgs()).Value)
                    If row IsNot Nothing Then
                        ' Rows.Remove drops the row at once. Only a row that was actually found
                        ' marks the template as changed.
                        m_dtApprovalContentTypeOptions.Rows.Remove(row)
                        m_dtApprovalContentTypeOptions.AcceptChanges()
                        templateDirty = True
                        hasChanges = True
                    End If

                End If
            End If
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.din(), ReportStrings.hpv(), ex.Message)
        Finally
            btnRemoveApprovalContentTypeOptions.Enabled = dgApprovalContentTypeOptions.Rows.Count > 0
            btnRemoveAllApprovalContentTypeOptions.Enabled = dgApprovalContentTypeOptions.Rows.Count > 0
        End Try
    End Sub

    ''' <summary>
    ''' Marks the template as changed even if clearing throws. The remove buttons are not updated
    ''' here.
    ''' </summary>
    Private Sub OnClearMappingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            m_dtApprovalContentTypeOptions.Rows.Clear()
            m_dtApprovalContentTypeOptions.AcceptChanges()
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.esu(), ReportStrings.µµ(), ex.Message)
        Finally
            templateDirty = True
            hasChanges = True
        End Try
    End Sub

    ''' <summary>
    ''' Changes the add button's caption and selects the row's decision and comment in the combos.
    ''' FindStringExact returns -1 for a missing text, which clears that combo's selection.
    ''' </summary>
    Private Sub OnEditMappingClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgApprovalContentTypeOptions.SelectedRows.Count > 0 Then
            btnAddApprovalDecision.Text = ReportStrings.hpu()
            Dim intIndex As Int32
            Dim selectedRow As DataGridViewRow = dgApprovalContentTypeOptions.SelectedRows(0)
            intIndex = cmbApprovalDecision.FindStringExact(selectedRow.Cells(ReportStrings.dgs()).Value)
            cmbApprovalDecision.SelectedIndex = intIndex
            cmbApprovalComment.SelectedIndex = cmbApprovalComment.FindStringExact(selectedRow.Cells(ReportStrings.dgu()).Value)
        End If
    End Sub

    ''' <summary>
    ''' Replaces HTML with an empty builder and returns True, or False after logging if creation
    ''' fails. It must run before WriteLogHeader, which appends to HTML.
    ''' </summary>
    Private Function InitializeLog() As Boolean
        Dim statusoutput As Boolean = False
        Try
            HTML = New System.Text.StringBuilder
            statusoutput = True
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(ReportStrings.djj(), ReportStrings.hhm(), ex.Message)
        End Try
        Return statusoutput
    End Function


    ''' <summary>
    ''' Appends fourteen fixed header strings in order, each on its own line, to whatever HTML
    ''' already holds.
    ''' </summary>
    Private Sub WriteLogHeader()
        HTML.AppendLine(ReportStrings.hgy())
        HTML.AppendLine(ReportStrings.hgz())
        HTML.AppendLine(ReportStrings.hha())
        HTML.AppendLine(ReportStrings.hhb())
        HTML.AppendLine(ReportStrings.hhc())
        HTML.AppendLine(ReportStrings.hhd())
        HTML.AppendLine(ReportStrings.hhe())
        HTML.AppendLine(ReportStrings.hhf())
        HTML.AppendLine(ReportStrings.hhg())
        HTML.AppendLine(ReportStrings.hhh())
        HTML.AppendLine(ReportStrings.hhi())
        HTML.AppendLine(ReportStrings.hhj())
        HTML.AppendLine(ReportStrings.hhk())
        HTML.AppendLine(ReportStrings.hhl())

    End Sub

#End Region

End Class
End Namespace
