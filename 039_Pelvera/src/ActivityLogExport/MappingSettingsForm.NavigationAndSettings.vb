' Runs keyed background actions for the mapping form, exposes the current settings row through the
' IFormState properties, and steps through the rows of SettingsListView for the IColumnPage
' navigation. The actions cover building a report, loading column lists, collecting directory
' groups, fetching remote lists into a ListView, seeding the default permission mappings and
' filling the two combo boxes. currentIndex is the shared cursor: DoNext, DoPrevious and DoSelect
' move it, SelectCurrentItem highlights that row, and LoadSelectedItem copies the row's columns
' into the backing fields that the properties return. OnSaveEntryClick adds or updates rows in
' mappingTable, and several handlers raise the settingsChanged, isDirty and entriesChanged flags.
Imports System.DirectoryServices
Imports System.IO
Imports Pelvera.XPlica
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports ExportWizard
Imports Logging
Imports CollectionModel
Imports AppHost

Namespace ActivityLogExport

Partial Public Class MappingSettingsForm
    Inherits Form
    Implements IColumnEditor, IColumnPage, IFormState

    ''' <summary>
    ''' Runs one background action chosen by the key from e.GetKey(). What each position in
    ''' e.GetArguments() holds depends on the case, so callers must pack the argument array to match the
    ''' key they send.
    ''' </summary>
    Private Sub HandleActionRequest(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs)
        ' The key is checked against each case in order. A key that matches no case does nothing.
        Select Case (e.GetKey())
            Case Strings2.hyz()
                ' The report is built and shown only when InitializeReport returns True.
                ' CompleteReport then runs after either ShowReport branch.
                If InitializeReport() Then
                    BuildReportText()
                    ' Argument 0 goes through CBool. When it is True, all seven node slots are
                    ' passed as Nothing. Otherwise positions 1 to 7 are cast to TreeNode, so the
                    ' array needs at least eight elements. An element that is not a TreeNode makes
                    ' CType throw.
                    If CBool(e.GetArguments()(0)) Then
                        ShowReport(True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Else
                        ShowReport(False, CType(e.GetArguments()(1), TreeNode), CType(e.GetArguments()(2), TreeNode), CType(e.GetArguments()(3), TreeNode), CType(e.GetArguments()(4), TreeNode), CType(e.GetArguments()(5), TreeNode), CType(e.GetArguments()(6), TreeNode), CType(e.GetArguments()(7), TreeNode))
                    End If
                    CompleteReport()
                End If
            Case Strings2.hza()
                ' The bar runs as a marquee while LoadColumnLists runs, and a status text is then
                ' posted with the value 100.
                processStatusUpdater.SetMarqueeStyle(True)
                LoadColumnLists()
                processStatusUpdater.ShowStatusText(Strings2.fye(), 100)
            Case Strings2.hzb()
                processStatusUpdater.SetMarqueeStyle(True)
                Try
                    ' The path is set after construction. Enumerating Children then binds to that
                    ' path and yields a new DirectoryEntry for each child.
                    Using rootEntry As New DirectoryEntry()
                    rootEntry.Path = Strings2.hzc()
                    For Each childEntry As DirectoryEntry In rootEntry.Children
                        Try
                        ' The schema class name is compared case-sensitively, because ignoreCase
                        ' is False. Each matching child adds its Name to groupNames and posts a
                        ' status update, so there is one update per match.
                        If String.Compare(childEntry.SchemaClassName, Strings2.Ы(), False) = 0 Then
                            groupNames.Add(childEntry.Name)
                            processStatusUpdater.ShowStatusText(Strings2.hzd(), 100)
                        End If
                        Finally
                            ' Disposing in the inner Finally releases every child entry, even when
                            ' the compare or Add throws.
                            childEntry.Dispose()
                        End Try
                    Next
                    End Using
                Catch ex As ApplicationException
                    ' Neither catch rethrows. Group names added before the failure stay in
                    ' groupNames, and only the exception message is logged.
                    LogManager.GetLogger().WriteToLog(Strings2.fcs(), Strings2.hze(), ex.Message)
                Catch ex As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.fcs(), Strings2.hze(), ex.Message)
                Finally
                    ' The marquee is switched off whether the enumeration succeeded or failed.
                    processStatusUpdater.SetMarqueeStyle(False)
                End Try
            Case Strings2.hzf()
                processStatusUpdater.SetMarqueeStyle(True)
                Try
                    Dim filter As NodeFilter = Nothing
                    ' Only StsProvider.None builds a filter with no owner form. Any other
                    ' providerType value is sent as Office365, with the containing form passed
                    ' along.
                    If providerType = StsProvider.None Then
                        filter = New NodeFilter(serverUrl, RemotingRequestBuilder.BuildRequestName(), userCredentials, StsProvider.None, Nothing)
                    Else
                        filter = New NodeFilter(serverUrl, RemotingRequestBuilder.BuildRequestName(), userCredentials, StsProvider.Office365, Me.FindForm())
                    End If
                    Dim connection As RemoteSiteModel.SiteConnection = filter.ConnectToWeb(siteUrl, "", Nothing)
                    ' Argument 0 must be the ListView to fill. It is cleared inside BeginUpdate
                    ' and EndUpdate, so it repaints once.
                    Dim targetView As ListView = CType(e.GetArguments()(0), ListView)
                    targetView.BeginUpdate()
                    targetView.Items.Clear()
                    targetView.EndUpdate()
                    ' The collector gets the connection's object URL, its server family, the List
                    ' definition type, this form and the same ListView that was just cleared.
                    Dim collector As New ItemCollector(connection.GetObjectUrl(), connection.GetObjectVersion().GetServerFamily(), ListDefinitions.DefinitionType.List, Me, CType(e.GetArguments()(0), ListView))
                    filter.SendRequest(RequestType.GetLists, collector, True, "")
                Catch ex As Exception
                    ' The dialog is shown through Me.Invoke so that it runs on the thread that
                    ' owns the form. Invoke waits, so the log entry is written after the dialog
                    ' closes.
                    Dim errorDialog As New ErrorDialog()
                    errorDialog.ErrorInfo = ex
                    Me.Invoke(New Func(Of DialogResult)(Function() errorDialog.ShowError))
                    LogManager.GetLogger().WriteToLog(Strings2.fcs(), Strings2.hzg(), errorDialog.ErrorInfo.Message)
                Finally
                    processStatusUpdater.SetMarqueeStyle(False)
                End Try
            Case Strings2.hzh()
                ' The defaults are created and persisted only when the mapping file is missing
                ' from the permission mapping folder. The ListView filling below runs in both
                ' cases.
                If Not File.Exists(AccountSettingsStore.GetPermissionMappingFolder() & Strings2.hzi()) Then
                    userMappings = UserMappingSettings.__n7c6805c69d6f2747d1d935f8(Strings2.dcm(), False, False, True)
                    ' Four source-to-target pairs are stored. The same strings appear again below
                    ' as items in the target and source lists.
                    userMappings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyj(), Strings2.ddh()))
                    userMappings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyk(), Strings2.fyl()))
                    userMappings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fym(), Strings2.fyn()))
                    userMappings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyo(), Strings2.ddj()))
                    userMappings.Persist(False, False, True)
                End If
                Dim item As ListViewItem
                ' Items.Add takes a key, a text and an image index. Group 0 of the target list
                ' gets five items with image 4. Each run adds new items without clearing, so
                ' running this case twice produces duplicates.
                item = TargetListView.Items.Add(Strings2.fyj(), Strings2.fyj(), 4)
                TargetListView.Groups(0).Items.Add(item)
                item = Nothing
                item = TargetListView.Items.Add(Strings2.fyk(), Strings2.fyk(), 4)
                TargetListView.Groups(0).Items.Add(item)
                item = Nothing
                item = TargetListView.Items.Add(Strings2.fyo(), Strings2.fyo(), 4)
                TargetListView.Groups(0).Items.Add(item)
                item = Nothing
                item = TargetListView.Items.Add(Strings2.fym(), Strings2.fym(), 4)
                TargetListView.Groups(0).Items.Add(item)
                item = Nothing
                item = TargetListView.Items.Add(Strings2.hzj(), Strings2.hzj(), 4)
                TargetListView.Groups(0).Items.Add(item)
                ' Group 1 of the target list gets seven items with image 5. They are the four
                ' mapped-to values from above plus three more.
                item = TargetListView.Items.Add(Strings2.ddh(), Strings2.ddh(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.fyl(), Strings2.fyl(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.ddj(), Strings2.ddj(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.fyn(), Strings2.fyn(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.hzk(), Strings2.hzk(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.hzl(), Strings2.hzl(), 5)
                TargetListView.Groups(1).Items.Add(item)
                item = TargetListView.Items.Add(Strings2.hzm(), Strings2.hzm(), 5)
                TargetListView.Groups(1).Items.Add(item)
                ' Group 0 of the source list repeats the same seven values as target group 1, in
                ' the same order and with the same image.
                item = SourceListView.Items.Add(Strings2.ddh(), Strings2.ddh(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.fyl(), Strings2.fyl(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.ddj(), Strings2.ddj(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.fyn(), Strings2.fyn(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.hzk(), Strings2.hzk(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.hzl(), Strings2.hzl(), 5)
                SourceListView.Groups(0).Items.Add(item)
                item = SourceListView.Items.Add(Strings2.hzm(), Strings2.hzm(), 5)
                SourceListView.Groups(0).Items.Add(item)
            Case Strings2.hzn()
                ' Forty-five entries are appended without clearing the list first. SiteComboBox
                ' below receives the same sequence in the same order, so the two boxes must be
                ' kept in step when entries change.
                ListComboBox.Items.Add(Strings2.hzo())
                ListComboBox.Items.Add(Strings2.hzp())
                ListComboBox.Items.Add(Strings2.hzq())
                ListComboBox.Items.Add(Strings2.hzr())
                ListComboBox.Items.Add(Strings2.hzs())
                ListComboBox.Items.Add(Strings2.hzt())
                ListComboBox.Items.Add(Strings2.hzu())
                ListComboBox.Items.Add(Strings2.hzv())
                ListComboBox.Items.Add(Strings2.hzw())
                ListComboBox.Items.Add(Strings2.hzx())
                ListComboBox.Items.Add(Strings2.hzy())
                ListComboBox.Items.Add(Strings2.eqj())
                ListComboBox.Items.Add(Strings2.hzz())
                ListComboBox.Items.Add(Strings2.erl())
                ListComboBox.Items.Add(Strings2.erg())
                ListComboBox.Items.Add(Strings2.era())
                ListComboBox.Items.Add(Strings2.eqn())
                ListComboBox.Items.Add(Strings2.eqq())
                ListComboBox.Items.Add(Strings2.eqw())
                ListComboBox.Items.Add(Strings2.eqv())
                ListComboBox.Items.Add(Strings2.eri())
                ListComboBox.Items.Add(Strings2.eqx())
                ListComboBox.Items.Add(Strings2.eqh())
                ListComboBox.Items.Add(Strings2.eqy())
                ListComboBox.Items.Add(Strings2.iaa())
                ListComboBox.Items.Add(Strings2.iab())
                ListComboBox.Items.Add(Strings2.eqk())
                ListComboBox.Items.Add(Strings2.iac())
                ListComboBox.Items.Add(Strings2.eqs())
                ListComboBox.Items.Add(Strings2.iad())
                ListComboBox.Items.Add(Strings2.iae())
                ListComboBox.Items.Add(Strings2.etd())
                ListComboBox.Items.Add(Strings2.iaf())
                ListComboBox.Items.Add(Strings2.etf())
                ListComboBox.Items.Add(Strings2.iag())
                ListComboBox.Items.Add(Strings2.iah())
                ListComboBox.Items.Add(Strings2.iai())
                ListComboBox.Items.Add(Strings2.iaj())
                ListComboBox.Items.Add(Strings2.iak())
                ListComboBox.Items.Add(Strings2.ial())
                ListComboBox.Items.Add(Strings2.iam())
                ListComboBox.Items.Add(Strings2.ian())
                ListComboBox.Items.Add(Strings2.iao())
                ListComboBox.Items.Add(Strings2.iap())
                ListComboBox.Items.Add(Strings2.iaq())
                SiteComboBox.Items.Add(Strings2.hzo())
                SiteComboBox.Items.Add(Strings2.hzp())
                SiteComboBox.Items.Add(Strings2.hzq())
                SiteComboBox.Items.Add(Strings2.hzr())
                SiteComboBox.Items.Add(Strings2.hzs())
                SiteComboBox.Items.Add(Strings2.hzt())
                SiteComboBox.Items.Add(Strings2.hzu())
                SiteComboBox.Items.Add(Strings2.hzv())
                SiteComboBox.Items.Add(Strings2.hzw())
                SiteComboBox.Items.Add(Strings2.hzx())
                SiteComboBox.Items.Add(Strings2.hzy())
                SiteComboBox.Items.Add(Strings2.eqj())
                SiteComboBox.Items.Add(Strings2.hzz())
                SiteComboBox.Items.Add(Strings2.erl())
                SiteComboBox.Items.Add(Strings2.erg())
                SiteComboBox.Items.Add(Strings2.era())
                SiteComboBox.Items.Add(Strings2.eqn())
                SiteComboBox.Items.Add(Strings2.eqq())
                SiteComboBox.Items.Add(Strings2.eqw())
                SiteComboBox.Items.Add(Strings2.eqv())
                SiteComboBox.Items.Add(Strings2.eri())
                SiteComboBox.Items.Add(Strings2.eqx())
                SiteComboBox.Items.Add(Strings2.eqh())
                SiteComboBox.Items.Add(Strings2.eqy())
                SiteComboBox.Items.Add(Strings2.iaa())
                SiteComboBox.Items.Add(Strings2.iab())
                SiteComboBox.Items.Add(Strings2.eqk())
                SiteComboBox.Items.Add(Strings2.iac())
                SiteComboBox.Items.Add(Strings2.eqs())
                SiteComboBox.Items.Add(Strings2.iad())
                SiteComboBox.Items.Add(Strings2.iae())
                SiteComboBox.Items.Add(Strings2.etd())
                SiteComboBox.Items.Add(Strings2.iaf())
                SiteComboBox.Items.Add(Strings2.etf())
                SiteComboBox.Items.Add(Strings2.iag())
                SiteComboBox.Items.Add(Strings2.iah())
                SiteComboBox.Items.Add(Strings2.iai())
                SiteComboBox.Items.Add(Strings2.iaj())
                SiteComboBox.Items.Add(Strings2.iak())
                SiteComboBox.Items.Add(Strings2.ial())
                SiteComboBox.Items.Add(Strings2.iam())
                SiteComboBox.Items.Add(Strings2.ian())
                SiteComboBox.Items.Add(Strings2.iao())
                SiteComboBox.Items.Add(Strings2.iap())
                SiteComboBox.Items.Add(Strings2.iaq())
        End Select
    End Sub

    ''' <summary>
    ''' The options dialog is modal and owned by this form. Only an OK result sets settingsChanged.
    ''' Cancel leaves the flag as it was.
    ''' </summary>
    Private Sub OpenOptionsDialog(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim optionsForm As New ColumnMappingForm(Me, SelectedNodeText)
        Dim result As DialogResult = optionsForm.ShowDialog(Me)
        If result = DialogResult.OK Then
            settingsChanged = True
        End If
    End Sub

    Private Sub OnEditClick(ByVal sender As Object, ByVal e As System.EventArgs)
        EditSelectedItem()
    End Sub

    Private Sub OnResetClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveSelectedItem()
    End Sub

    ''' <summary>
    ''' These six properties read and write the backing fields. LoadSelectedItem overwrites those
    ''' fields each time the current row changes, so any value set from outside lasts only until the
    ''' next navigation.
    ''' </summary>
    Public Property Destination() As String Implements IFormState.Destination
        Get
            Return _destination
        End Get
        Set(ByVal value As String)
            _destination = value
        End Set
    End Property

    Public Property SourceType() As String Implements IFormState.SourceType
        Get
            Return _sourceType
        End Get
        Set(ByVal value As String)
            _sourceType = value
        End Set
    End Property

    Public Property Source() As String Implements IFormState.Source
        Get
            Return _source
        End Get
        Set(ByVal value As String)
            _source = value
        End Set
    End Property

    Public Property AlternateValue() As String Implements IFormState.AlternateValue
        Get
            Return _alternateValue
        End Get
        Set(ByVal value As String)
            _alternateValue = value
        End Set
    End Property

    Public Property ISFile() As Boolean Implements IFormState.ISFile
        Get
            Return _isFile
        End Get
        Set(ByVal value As Boolean)
            _isFile = value
        End Set
    End Property

    Public Property ISCustomField() As Boolean Implements IFormState.ISCustomField
        Get
            Return _isCustomField
        End Get
        Set(ByVal value As Boolean)
            _isCustomField = value
        End Set
    End Property

    ''' <summary>
    ''' All six fields are reset first. An empty list or an out-of-range currentIndex therefore
    ''' leaves empty strings and False rather than the previous row's values.
    ''' </summary>
    Private Sub LoadSelectedItem()
        _destination = ""
        _sourceType = ""
        _source = ""
        _alternateValue = ""
        _isFile = False
        _isCustomField = False
        ' The non-short-circuit And evaluates all three comparisons. This is harmless here,
        ' because none of them indexes the collection.
        If SettingsListView.Items.Count >= 1 And currentIndex >= 0 And currentIndex < SettingsListView.Items.Count Then
            Dim item As ListViewItem = SettingsListView.Items(currentIndex)
            ' Rows in the group named by Strings2.Е get a suffix appended and count as non-file
            ' rows. Rows in every other group keep their text and are marked as files.
            If item.Group.Name = Strings2.Е() Then
                _destination = item.Text & Strings2.fci()
                _isFile = False
            Else
                _destination = item.Text
                _isFile = True
            End If
            ' Rows in group 2 are custom fields and skip the alternate value. Other rows read
            ' column 3's text and parse its Tag as an index. A Tag that is Nothing or empty gives
            ' 0, and "3" gives 3. A non-numeric Tag makes Integer.Parse throw FormatException.
            If item.Group Is SettingsListView.Groups(2) Then
                _isCustomField = True
            Else
                _isCustomField = False
                _alternateValue = item.SubItems(3).Text
                If item.SubItems(3).Tag Is Nothing Then
                    alternateValueIndex = 0
                Else
                    alternateValueIndex = CInt(If(String.IsNullOrEmpty(CStr(item.SubItems(3).Tag)), 0, Integer.Parse(CStr(item.SubItems(3).Tag))))
                End If
            End If
            ' IIf evaluates both branches. An empty or missing row Tag falls back to
            ' Strings2.ets().
            fieldKey = CStr(IIf(String.IsNullOrEmpty(CStr(item.Tag)), Strings2.ets(), item.Tag))
            _sourceType = item.SubItems(1).Text
            _source = item.SubItems(2).Text
            ' When the source type matches Strings2.enh(), ignoring case, column 3 is read again.
            ' This also fills the alternate value and index for custom-field rows in group 2.
            If String.Equals(_sourceType, Strings2.enh(), StringComparison.InvariantCultureIgnoreCase) Then
                _alternateValue = item.SubItems(3).Text
                If item.SubItems(3).Tag Is Nothing Then
                    alternateValueIndex = 0
                Else
                    alternateValueIndex = CInt(If(String.IsNullOrEmpty(CStr(item.SubItems(3).Tag)), 0, Integer.Parse(CStr(item.SubItems(3).Tag))))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' "Next" moves toward index 0. For example, with currentIndex 0 this returns False, while
    ''' CanMovePrevious returns True whenever totalItems is greater than 1.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements IColumnPage.CanMoveNext
        Return currentIndex > 0
    End Function

    ''' <summary>
    ''' "Previous" moves toward higher indices. With totalItems 5 it is allowed while currentIndex
    ''' is 3 or less, and stops at 4.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean Implements IColumnPage.CanMovePrevious
        Return (totalItems - 1) > currentIndex
    End Function

    Public Function DoNext() As Boolean Implements IColumnPage.DoNext
        Dim result As Boolean = False
        If CanMoveNext() Then
            ' The cursor moves first, then the row is selected. LoadSelectedItem runs a second
            ' time after SelectCurrentItem has already loaded the row.
            currentIndex = currentIndex - 1
            result = SelectCurrentItem()
            LoadSelectedItem()
        Else
            result = False
        End If
        Return result
    End Function

    Public Function IsFileContentApprovalEnabled() As Boolean Implements IColumnPage.IsFileContentApprovalEnabled
        ' The row positions are fixed: row 14 here and row 6 in the folder variant. Column 1 is
        ' compared with = under the default binary comparison. The list must hold at least 15
        ' rows, or the index throws.
        Return Not (SettingsListView.Items(14).SubItems(1).Text = Strings2.emz())
    End Function

    Public Function IsFolderContentApprovalEnabled() As Boolean Implements IColumnPage.IsFolderContentApprovalEnabled
        Return Not (SettingsListView.Items(6).SubItems(1).Text = Strings2.emz())
    End Function

    Public Function DoPrevious() As Boolean Implements IColumnPage.DoPrevious
        Dim result As Boolean = False
        If CanMovePrevious() Then
            ' The mirror of DoNext: the cursor steps up by one, then the row is selected and
            ' reloaded.
            currentIndex = currentIndex + 1
            result = SelectCurrentItem()
            LoadSelectedItem()
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only rows in group 2 are searched, matching the trimmed destination without regard to case.
    ''' The first match wins, and its Index is its position in the whole Items collection. If there
    ''' is no match, the method returns False and leaves currentIndex unchanged. A Nothing
    ''' destination throws on Trim.
    ''' </summary>
    Public Function DoSelect(ByVal destination As String) As Boolean Implements IColumnPage.DoSelect
        Dim result As Boolean = False
        For Each item As ListViewItem In SettingsListView.Groups(2).Items
            If String.Equals(item.Text, destination.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                currentIndex = item.Index
                result = SelectCurrentItem()
                LoadSelectedItem()
                Exit For
            End If
        Next
        Return result
    End Function

    Private Function SelectCurrentItem() As Boolean
        Dim result As Boolean = False
        Try
            ' Out-of-range indexes leave the list untouched and return False.
            If SettingsListView.Items.Count >= 1 And currentIndex >= 0 And currentIndex < SettingsListView.Items.Count Then
                LoadSelectedItem()
                ' IsModified is True only while the row loads and takes focus and selection. The
                ' Finally clears it on every path, including an exception, which still propagates.
                IsModified = True
                SettingsListView.Focus()
                SettingsListView.Items(currentIndex).Focused = True
                SettingsListView.Items(currentIndex).Selected = True
                ' With HideSelection off, the chosen row stays highlighted after focus leaves the
                ' ListView.
                SettingsListView.HideSelection = False
                result = True
            End If
        Finally
            IsModified = False
        End Try
        Return result
    End Function

    Private Sub ApplyMappingSettings()
        ' currentMappingSettings is assigned in OnFormLoad, so this call relies on the form having
        ' loaded.
        currentMappingSettings.Persist()
    End Sub

    ''' <summary>
    ''' The arguments are forwarded with isItemExists and defaultvalue swapped to match
    ''' UpdateListItem's order. Failures are logged and swallowed, and settingsChanged is set even
    ''' when the update failed.
    ''' </summary>
    Public Sub ModifyListView(ByVal destination As String, ByVal sourcetype As String, ByVal source As String, ByVal defaultvalue As String, ByVal isItemExists As Boolean) Implements IColumnPage.ModifyListView
        Try
            UpdateListItem(destination, sourcetype, source, isItemExists, defaultvalue)
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.dpu(), Strings2.hyy(), ex.Message)
        Finally
            settingsChanged = True
        End Try
    End Sub

    Private Sub OnGroupMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        EditSelectedItem()
    End Sub

    ''' <summary>
    ''' The order matters: settings are created, then the metadata items, then CommitMappingChanges
    ''' for the selected node and index. An exception skips the remaining steps, is logged, and
    ''' settingsChanged is still set.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            currentMappingSettings = MappingSettings.__n7c6805c69d6f2747d1d935f8("")
            PopulateMetadataItems()
            CommitMappingChanges(SelectedNodeText, selectedMappingIndex, False)
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.dpu(), Strings2.Т(), ex.Message)
        Finally
            settingsChanged = True
        End Try
    End Sub

    ''' <summary>
    ''' Nothing happens unless ValidateInputs returns True. For the node equal to Strings2.dcm(),
    ''' the edit and remove buttons are disabled before saving.
    ''' </summary>
    Private Sub OnSaveEntryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If ValidateInputs() Then
                If String.Equals(Strings2.dcm(), SelectedNodeText, StringComparison.InvariantCultureIgnoreCase) Then
                    btnEditEntry.Enabled = False
                    btnRemoveEntry.Enabled = False
                End If
                ' Rows.Find looks up by the table's primary key using the trimmed source text, so
                ' mappingTable must have a primary key defined. For example, " A " becomes "A",
                ' and an existing row "A" gets its target replaced instead of a second row being
                ' added.
                Dim existingRow As DataRow = mappingTable.Rows.Find(txtSourceValue.Text.Trim())
                If existingRow IsNot Nothing Then
                    existingRow(Strings2.dik()) = txtTargetValue.Text.Trim()
                    ' AcceptChanges marks the rows as unchanged. Their RowState no longer records
                    ' the edit, and the change is tracked through isDirty and entriesChanged
                    ' instead.
                    mappingTable.AcceptChanges()
                Else
                    Dim newRow As DataRow = mappingTable.NewRow()
                    ' A new row gets 1 in the key column, plus the trimmed source and target.
                    ' Adding a row re-enables the edit and remove buttons.
                    newRow(Strings2.DataColumnKey()) = 1
                    newRow(Strings2.dih()) = txtSourceValue.Text.Trim()
                    newRow(Strings2.dik()) = txtTargetValue.Text.Trim()
                    mappingTable.Rows.Add(newRow)
                    mappingTable.AcceptChanges()
                    btnEditEntry.Enabled = True
                    btnRemoveEntry.Enabled = True
                End If
                ' After a successful save, both text boxes are cleared and the button text is
                ' reset, ready for the next entry.
                txtTargetValue.Text = String.Empty
                txtSourceValue.Text = String.Empty
                CType(btnSaveEntry, ButtonBase).Text = Strings2.djb()
                isDirty = True
                entriesChanged = True
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed. If one occurs before the text boxes are
            ' cleared, the user's input stays in place.
            LogManager.GetLogger().WriteToLog(Strings2.dpu(), Strings2.hyx(), ex.Message)
        End Try
    End Sub

End Class
End Namespace
