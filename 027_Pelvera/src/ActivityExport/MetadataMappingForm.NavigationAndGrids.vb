' Copies fixed rows of ItemsToMapListView into MetadataSettingsHolder.MetadataSettings. It also
' moves a current-item index through that list and keeps the upsertable user, domain and
' permission mapping tables. The Apply methods read rows 2 to 7 by position. Each reads subitem 1
' as the option, subitem 2 as the mapped value and subitem 3 as the alternate value. The
' navigation functions change currentItemIndex, select that item and then call
' RefreshSelectionState, which fills the backing fields exposed through IFormComponents. The
' remaining handlers open dialogs that add column names to the two rich text boxes, fill the
' permission lists or store a new connection.
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT
Imports System.ServiceModel
Imports Pelvera.DocKIT.AllList.Updating
Imports TaskWizard
Imports SharePointConnection

Namespace ActivityExport
Partial Public Class MetadataMappingForm
    Implements AppEnvironmentHost.IDesignerHost, AppEnvironmentHost.IDesignerState, AppEnvironmentHost.IMappingHost, AppEnvironmentHost.IFormComponents

#Region "Metadata Operations Settings"

    ''' <summary>
    ''' Reads row 2 and maps its option text to a FolderModifiedDateOptions value. All four subitems
    ''' are read before any setting changes, so an exception while reading the row is logged and
    ''' leaves the settings untouched.
    ''' </summary>
    Private Sub ApplyFolderModifiedDate()
        Dim value As String
        Dim lstVw As ListViewItem
        Dim lstVwDateOption As String
        Dim lstVwValue As String
        Try
            lstVw = ItemsToMapListView.Items(2)
            lstVwDateOption = lstVw.SubItems(1).Text
            lstVwValue = lstVw.SubItems(2).Text
            value = lstVw.SubItems(3).Text

            ' Import is switched on first, and only Case Else turns it off again. An option text
            ' that matches no case therefore disables the import instead of keeping an earlier
            ' state.
            MetadataSettingsHolder.MetadataSettings.ImportFolderModifiedDate = True

            Select Case lstVwDateOption
                Case UiText.dnl()
                    ' Only this option has the texts returned by UiText.gkz() and UiText.gla()
                    ' removed and the result trimmed before storing. The other options store
                    ' subitem 2 exactly as shown.
                    lstVwValue = lstVwValue.Replace(UiText.gkz(), "").Trim
                    lstVwValue = lstVwValue.Replace(UiText.gla(), "").Trim
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SelectedSystemDate
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDate = lstVwValue
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.ChosenDate
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDate = lstVwValue
                Case UiText.dnm()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SPDate
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDate = lstVwValue
                Case UiText.emr()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.InlineText
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDate = lstVwValue
                ' No date is written here, so FolderModifiedDate keeps whatever an earlier call
                ' stored.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.DoNotUpdate
                    MetadataSettingsHolder.MetadataSettings.ImportFolderModifiedDate = False
            End Select

            ' The alternate value is written after the Select in every branch, DoNotUpdate
            ' included.
            MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedDate = value
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.gld(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern as ApplyFolderModifiedDate for row 3, with user options in place of
    ''' date options. It also stores an alternate value type taken from the Tag of subitem 3.
    ''' </summary>
    Private Sub ApplyFolderCreatedBy()
        Dim Type As Integer
        Dim value As String
        Dim lstVw As ListViewItem
        Dim lstVwUserOption As String
        Dim lstVwValue As String
        Try
            lstVw = ItemsToMapListView.Items(3)
            lstVwUserOption = lstVw.SubItems(1).Text
            lstVwValue = lstVw.SubItems(2).Text
            value = lstVw.SubItems(3).Text
            ' CInt turns a Nothing Tag into 0 and throws on non-numeric text. The throw happens
            ' before any setting is written, so the catch leaves the settings unchanged.
            Type = CInt(lstVw.SubItems(3).Tag)
            MetadataSettingsHolder.MetadataSettings.ImportFolderCreatedBy = True
            Select Case lstVwUserOption
                Case UiText.dnm()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SharePointUser
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedBy = lstVwValue
                Case UiText.dnl()
                    ' Only the CurrentFolderItem option strips the UiText.gkz() and UiText.gla()
                    ' texts and trims. Every other branch stores subitem 2 verbatim.
                    lstVwValue = lstVwValue.Replace(UiText.gkz(), "").Trim
                    lstVwValue = lstVwValue.Replace(UiText.gla(), "").Trim
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.CurrentFolderItem
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedBy = lstVwValue
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SelectedUser
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedBy = lstVwValue
                Case UiText.dnk()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.LoggedinUser
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedBy = lstVwValue
                Case UiText.dnn()
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.InheritFolderParent
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedBy = lstVwValue
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFolderCreatedBy = False
                    MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.DoNotUpdate
            End Select

            ' CType does not check the integer against the enum's members, so a Tag of 7 is stored
            ' as 7 either way.
            MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedByType = CType(Type, AlternatevlaueType)
            MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedBy = value

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.glc(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles row 4 the same way as ApplyFolderCreatedBy. This variant has an AlternateValue
    ''' option and no LoggedinUser option.
    ''' </summary>
    Private Sub ApplyFolderModifiedBy()
        Dim value As String
        Dim lstVw As ListViewItem
        Dim lstVwUserOption As String
        Dim lstVwValue As String

        Try
            lstVw = ItemsToMapListView.Items(4)
            lstVwUserOption = lstVw.SubItems(1).Text
            lstVwValue = lstVw.SubItems(2).Text
            value = lstVw.SubItems(3).Text

            MetadataSettingsHolder.MetadataSettings.ImportFolderModifiedBy = True

            ' Select Case takes the first case whose text equals the option, so the order of these
            ' cases decides the match if two UiText calls return the same text.
            Select Case lstVwUserOption

                Case UiText.dnm()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SharePointUser
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedBy = lstVwValue
                Case UiText.dnl()
                    lstVwValue = lstVwValue.Replace(UiText.gkz(), "").Trim
                    lstVwValue = lstVwValue.Replace(UiText.gla(), "").Trim
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.CurrentFolderItem
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedBy = lstVwValue
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SelectedUser
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedBy = lstVwValue
                Case UiText.dnn()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.InheritFolderParent
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedBy = lstVwValue
                Case UiText.emr()
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.AlternateValue
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedBy = lstVwValue
                Case Else
                    MetadataSettingsHolder.MetadataSettings.ImportFolderModifiedBy = False
                    MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.DoNotUpdate
            End Select
            ' This line parses the Tag with CStr and Integer.Parse instead of CInt. A Nothing or
            ' non-numeric Tag therefore throws here, after the option and value above are already
            ' stored. The catch logs it and leaves AlternateFolderModifiedBy unchanged.
            MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedByType = CType(Integer.Parse(CStr(lstVw.SubItems(3).Tag)), AlternatevlaueType)
            MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedBy = value
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.glb(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads row 5 into the folder content type settings. Unlike the date and user methods, it
    ''' keeps no import flag. Case Else changes only the option, leaving FolderContentType as it
    ''' was.
    ''' </summary>
    Private Sub ApplyFolderContentType()
        Dim lstVw As ListViewItem
        Dim lstVwContentOption As String
        Dim lstVwValue As String
        Dim value As String

        Try
            lstVw = ItemsToMapListView.Items(5)
            lstVwContentOption = lstVw.SubItems(1).Text
            lstVwValue = lstVw.SubItems(2).Text
            value = lstVw.SubItems(3).Text

            Select Case lstVwContentOption
                Case UiText.dnm()
                    MetadataSettingsHolder.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.SharePointUser
                    MetadataSettingsHolder.MetadataSettings.FolderContentType = lstVwValue
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.SelectedItem
                    MetadataSettingsHolder.MetadataSettings.FolderContentType = lstVwValue
                Case UiText.dnn()
                    MetadataSettingsHolder.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.InheritFolderParent
                    MetadataSettingsHolder.MetadataSettings.FolderContentType = lstVwValue
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.DoNotUpdate
            End Select
            MetadataSettingsHolder.MetadataSettings.AlternateFolderContentType = value
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.gky(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads two rows: row 6 sets the approval status and row 7 sets the approver comment. Both
    ''' rows are fetched before either Select runs, so a missing row 7 aborts before any status is
    ''' stored.
    ''' </summary>
    Private Sub ApplyFolderApprovalStatus()
        Dim ApprovalStatus As ContentApprovalStatusOptions
        Dim StrCommentOption As String
        Dim value As String
        Dim lstVwItemStatus As ListViewItem
        Dim lstVwItemComment As ListViewItem
        Dim lstVwState As String
        Dim lstVwStatus As String
        Dim lstVwComment As String
        Dim lstVwCommentOption As String
        Try
            lstVwItemStatus = ItemsToMapListView.Items(6)
            lstVwState = lstVwItemStatus.SubItems(1).Text
            lstVwStatus = lstVwItemStatus.SubItems(2).Text
            ' Despite its variable name, this is the status row's alternate value. It is stored as
            ' AlternateFolderContentApprovalStatus.
            StrCommentOption = lstVwItemStatus.SubItems(3).Text
            ApprovalStatus = ContentApprovalStatusOptions.DoNotUpdate
            lstVwItemComment = ItemsToMapListView.Items(7)
            lstVwCommentOption = lstVwItemComment.SubItems(1).Text
            lstVwComment = lstVwItemComment.SubItems(2).Text
            value = lstVwItemComment.SubItems(3).Text
            Select Case lstVwState
                Case UiText.dnm()
                    ' For this option the displayed status text must be a member name of
                    ' ContentApprovalStatusOptions, and Enum.Parse compares case-sensitively here.
                    ' Any other text throws, which gets logged, and then no comment setting from
                    ' row 7 is applied.
                    ApprovalStatus = CType(CInt([Enum].Parse(GetType(ContentApprovalStatusOptions), lstVwStatus)), ContentApprovalStatusOptions)
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatus = ApprovalStatus
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatus = ContentApprovalStatusOptions.SelectedItem
                    ' The chosen-item case fixes the status at SelectedItem and stores the row's
                    ' text as a column name rather than as a status.
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusColumnName = lstVwStatus
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatus = ContentApprovalStatusOptions.DoNotUpdate
            End Select
            MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatus = StrCommentOption
            Select Case lstVwCommentOption
                Case UiText.dnm()
                    MetadataSettingsHolder.MetadataSettings.FolderApproverCommentsOption = ApproverCommentOptions.SharePointUser
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusComment = lstVwComment
                Case UiText.csq()
                    MetadataSettingsHolder.MetadataSettings.FolderApproverCommentsOption = ApproverCommentOptions.SelectedItem
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusComment = lstVwComment
                ' The comment text is cleared, but FolderApproverCommentsOption keeps its previous
                ' value.
                Case Else
                    MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusComment = ""
            End Select
            MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatusComment = value
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.gkx(), ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Finds the row by destination through Rows.Find, which needs domainMapTable to have a
    ''' single-column primary key on that column. A new row gets the source in the UiText.Џ()
    ''' column. An existing row gets it in the UiText.gkw() column.
    ''' </summary>
    Private Sub UpsertDomainRow(ByVal new_source As String, ByVal new_destination As String)
        Dim dr As DataRow = domainMapTable.Rows.Find(New Object() {new_destination})
        If dr Is Nothing Then
            dr = domainMapTable.NewRow
            dr(UiText.Џ()) = new_source
            dr(UiText.ч()) = new_destination
            domainMapTable.Rows.Add(dr)

        Else
            dr(UiText.gkw()) = new_source
            dr(UiText.ч()) = new_destination
        End If
    End Sub

    ''' <summary>
    ''' Finds the row by source rather than by destination. If the key is the source column, calling
    ''' twice with source A and destinations X then Y leaves one row mapping A to Y.
    ''' </summary>
    Private Sub UpsertUserRow(ByVal new_source As String, ByVal new_destination As String)
        Dim dr As DataRow = userMapTable.Rows.Find(new_source)
        If dr Is Nothing Then
            dr = userMapTable.NewRow
            dr(UiText.Џ()) = new_source
            dr(UiText.ч()) = new_destination
            userMapTable.Rows.Add(dr)

        Else
            dr(UiText.gkw()) = new_source
            dr(UiText.ч()) = new_destination
        End If
    End Sub

    ''' <summary>
    ''' Uses the same lookup-by-source upsert as UpsertUserRow, on permissionMapTable. Rows.Find
    ''' throws if that table has no primary key, and the calling handler shows that exception.
    ''' </summary>
    Private Sub UpsertPermissionRow(ByVal new_source As String, ByVal new_destination As String)
        Dim dr As DataRow = permissionMapTable.Rows.Find(new_source)
        If dr Is Nothing Then
            dr = permissionMapTable.NewRow
            dr(UiText.Џ()) = new_source
            dr(UiText.ч()) = new_destination
            permissionMapTable.Rows.Add(dr)

        Else
            dr(UiText.gkw()) = new_source
            dr(UiText.ч()) = new_destination
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both rich text boxes from columnSettings.ColumnManager, one name per line, each
    ''' followed by UiText.drm(). It also appends every name to loadedSharePointColumns and
    ''' loadedMetadataColumns. Those lists are not cleared here, so a second call adds each name
    ''' again.
    ''' </summary>
    Private Sub LoadColumnLists()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate(UiText.dlz(), 0)
            ' isLoadingColumns is True only while the boxes are filled. The Finally block resets
            ' it even when a load throws part way through.
            isLoadingColumns = True
            RtxtSharePointColumns.Text = ""
            For Each column As String In columnSettings.ColumnManager.Columns
                RtxtSharePointColumns.AppendText(column & UiText.drm())
                loadedSharePointColumns.Add(column)
            Next
            RtxtMetadataColumns.Text = ""
            For Each metadataColumn As String In columnSettings.ColumnManager.MetadataColumns
                RtxtMetadataColumns.AppendText(metadataColumn & UiText.drm())
                loadedMetadataColumns.Add(metadataColumn)
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dmg(), UiText.dmk(), ex.Message)
        Finally
            ' The Finally block always unlocks window updates, clears the flag and reports 100, so
            ' the status display finishes even after a logged error.
            Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            isLoadingColumns = False
            processStatusUpdater.OnProcessStatusUpdate(UiText.dlz(), 100)
        End Try
    End Sub

    ''' <summary>
    ''' Moving next steps toward index 0. It is allowed while the index is above 0, and DoNext
    ''' decrements. With the index at 3, DoNext goes to 2; at 0 it returns False and nothing
    ''' changes.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements AppEnvironmentHost.IMappingHost.CanMoveNext
        Return currentItemIndex > 0
    End Function

    ''' <summary>
    ''' Moving previous steps toward the end and is bounded by itemCount, not by the list's item
    ''' count. With itemCount 10 it is allowed up to index 8, and DoPrevious then reaches 9.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean Implements AppEnvironmentHost.IMappingHost.CanMovePrevious
        Return itemCount - 1 > currentItemIndex
    End Function

    Public Function DoNext() As Boolean Implements AppEnvironmentHost.IMappingHost.DoNext
        Dim result As Boolean = False
        If CanMoveNext() Then
            ' The index is changed before SelectCurrentItem. RefreshSelectionState runs again
            ' afterwards so the exposed properties describe the item just selected.
            currentItemIndex = currentItemIndex - 1
            result = SelectCurrentItem()
            RefreshSelectionState()
        Else
            ' The index is left untouched when the move is not allowed.
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Row 14's option column is compared with UiText.dnd(); any other text counts as enabled. This
    ''' throws if the list has fewer than 15 items.
    ''' </summary>
    Public Function IsFileContentApprovalEnabled() As Boolean Implements AppEnvironmentHost.IMappingHost.IsFileContentApprovalEnabled
        Return Not (ItemsToMapListView.Items(14).SubItems(1).Text = UiText.dnd())
    End Function

    ''' <summary>
    ''' This checks row 6, the same row ApplyFolderApprovalStatus reads for the folder status.
    ''' </summary>
    Public Function IsFolderContentApprovalEnabled() As Boolean Implements AppEnvironmentHost.IMappingHost.IsFolderContentApprovalEnabled
        Return Not (ItemsToMapListView.Items(6).SubItems(1).Text = UiText.dnd())
    End Function

    Public Function DoPrevious() As Boolean Implements AppEnvironmentHost.IMappingHost.DoPrevious
        Dim result As Boolean = False
        If CanMovePrevious() Then
            ' The increment happens only after CanMovePrevious passed, so the index never goes
            ' beyond itemCount minus 1 here.
            currentItemIndex = currentItemIndex + 1
            result = SelectCurrentItem()
            RefreshSelectionState()
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Searches only the third group for an item whose text matches the trimmed argument, ignoring
    ''' case under the invariant culture. The first match becomes current. With no match, it returns
    ''' False and the index stays unchanged. A Nothing argument throws at Trim.
    ''' </summary>
    Public Function DoSelect(ByVal destinationText As String) As Boolean Implements AppEnvironmentHost.IMappingHost.DoSelect
        Dim result As Boolean = False
        For Each item As ListViewItem In ItemsToMapListView.Groups(2).Items
            If String.Equals(item.Text, destinationText.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                ' item.Index is the position in the whole list, not within the group, and that is
                ' the index every other method here uses.
                currentItemIndex = item.Index
                result = SelectCurrentItem()
                RefreshSelectionState()
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns True only when currentItemIndex points at an existing item; otherwise nothing is
    ''' focused or selected. The selected item remains selected after the call.
    ''' </summary>
    Private Function SelectCurrentItem() As Boolean
        Dim result As Boolean = False
        Try
            ' The And operator evaluates all three tests without short-circuiting. None of them
            ' indexes the list, so an empty list still just yields False.
            If ItemsToMapListView.Items.Count >= 1 And currentItemIndex >= 0 And currentItemIndex < ItemsToMapListView.Items.Count Then
                RefreshSelectionState()
                Dim item As ListViewItem = ItemsToMapListView.Items(currentItemIndex)
                ' IsFiredByNavigation is True only while focus and selection change. The Finally
                ' block resets it even if one of these calls throws, and that exception then
                ' reaches the caller.
                IsFiredByNavigation = True
                ItemsToMapListView.Focus()
                ItemsToMapListView.Items(currentItemIndex).Focused = True
                ItemsToMapListView.Items(currentItemIndex).Selected = True
                ' HideSelection False keeps the selected row highlighted after focus moves to
                ' another control.
                ItemsToMapListView.HideSelection = False
                result = True
            End If
        Finally
            IsFiredByNavigation = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' isListModified is set only when UpdateMappingItem succeeds; an error is shown to the user.
    ''' </summary>
    Private Sub ModifyListView(ByVal new_destination As String, ByVal new_type As String, ByVal new_source As String, ByVal new_default As String, ByVal _isItemExists As Boolean) Implements AppEnvironmentHost.IMappingHost.ModifyListView
        ' All five arguments pass unchanged to UpdateMappingItem. A failure appears in a message
        ' box captioned with the form's title and is not rethrown.
        Try
            UpdateMappingItem(new_destination, new_type, new_source, new_default, _isItemExists)
            isListModified = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the values the Apply methods stored to MetadataSettingsHolder.Persist, so it has to
    ''' run after them for those values to be included.
    ''' </summary>
    Private Sub CommitMetadataSettings()
        MetadataSettingsHolder.Persist()
    End Sub

    ''' <summary>
    ''' RefreshSelectionState rebuilds destinationValue on every navigation, so a value set through
    ''' this property lasts only until the next move.
    ''' </summary>
    Public Property Destination() As String Implements AppEnvironmentHost.IFormComponents.Destination
        Get
            Return destinationValue
        End Get
        Set(ByVal value As String)
            destinationValue = value
        End Set
    End Property

    ''' <summary>
    ''' Holds subitem 1 of the current item, the option text, and is reset like the other selection
    ''' properties.
    ''' </summary>
    Public Property SourceType() As String Implements AppEnvironmentHost.IFormComponents.SourceType
        Get
            Return sourceTypeValue
        End Get
        Set(ByVal value As String)
            sourceTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Holds subitem 2 of the current item. It is empty whenever the index is out of range.
    ''' </summary>
    Public Property Source() As String Implements AppEnvironmentHost.IFormComponents.Source
        Get
            Return sourceValue
        End Get
        Set(ByVal value As String)
            sourceValue = value
        End Set
    End Property

    ''' <summary>
    ''' Holds subitem 3 of the current item, the alternate value. Its type is kept separately in
    ''' alternateValueType.
    ''' </summary>
    Public Property AlternateValue() As String Implements AppEnvironmentHost.IFormComponents.AlternateValue
        Get
            Return alternateValueText
        End Get
        Set(ByVal value As String)
            alternateValueText = value
        End Set
    End Property

    ''' <summary>
    ''' This is False for items in the group named UiText.Љ() and True for all other items.
    ''' </summary>
    Public Property ISFile() As Boolean Implements AppEnvironmentHost.IFormComponents.ISFile
        Get
            Return isFileItem
        End Get
        Set(ByVal value As Boolean)
            isFileItem = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the five exposed values first, so an out-of-range index leaves them empty and ISFile
    ''' False. itemTagValue and alternateValueType are not cleared and keep their last values in
    ''' that case.
    ''' </summary>
    Private Sub RefreshSelectionState()
        destinationValue = ""
        sourceTypeValue = ""
        sourceValue = ""
        alternateValueText = ""
        isFileItem = False
        If ItemsToMapListView.Items.Count >= 1 And currentItemIndex >= 0 And currentItemIndex < ItemsToMapListView.Items.Count Then
            Dim item As ListViewItem = ItemsToMapListView.Items(currentItemIndex)
            ' Items in the group named UiText.Љ() get UiText.emc() appended to their text and
            ' count as folders. Every other group is treated as holding files.
            If item.Group.Name = UiText.Љ() Then
                destinationValue = item.Text & UiText.emc()
                isFileItem = False
            Else
                destinationValue = item.Text
                isFileItem = True
            End If
            ' IIf evaluates both branches before choosing. An empty or Nothing Tag is replaced
            ' with UiText.ddx(), and any other Tag is kept as text.
            itemTagValue = CStr(IIf(String.IsNullOrEmpty(CStr(item.Tag)), UiText.ddx(), item.Tag))
            sourceTypeValue = item.SubItems(1).Text
            sourceValue = item.SubItems(2).Text
            alternateValueText = item.SubItems(3).Text
            ' A Nothing or empty Tag gives type 0. Any other text must parse as an integer;
            ' otherwise Integer.Parse throws out of this method and the later fields stay unset.
            If item.SubItems(3).Tag Is Nothing Then
                alternateValueType = 0
            Else
                alternateValueType = If(String.IsNullOrEmpty(CStr(item.SubItems(3).Tag)), 0, Integer.Parse(CStr(item.SubItems(3).Tag)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The row is upserted by source, so a repeated source replaces that row's destination. The
    ''' dirty flag is set only when the upsert succeeds.
    ''' </summary>
    Private Sub ModifyUserGridView(ByVal new_source As String, ByVal new_destination As String) Implements AppEnvironmentHost.IDesignerHost.ModifyUserGridView
        Try
            UpsertUserRow(new_source, new_destination)
            isUserMappingModified = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Domain edits set the same isUserMappingModified flag as user edits, because no separate
    ''' domain flag exists. UpsertDomainRow matches rows by destination, not by source.
    ''' </summary>
    Private Sub ModifyDomainGridView(ByVal new_source As String, ByVal new_destination As String) Implements AppEnvironmentHost.IDesignerHost.ModifyDomainGridView
        Try
            UpsertDomainRow(new_source, new_destination)
            isUserMappingModified = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Source Permissions"

    ''' <summary>
    ''' Builds a new dictionary from columns 0 and 1 of every user row. Dictionary.Add throws
    ''' ArgumentException when two rows share a column 0 text. A DBNull in column 0 becomes an
    ''' empty-string key.
    ''' </summary>
    Private Function GetMappedUsersList() As Dictionary(Of String, String) Implements AppEnvironmentHost.IDesignerHost.GetMappedUsersList
        Dim Dict As New Dictionary(Of String, String)
        Dim row As DataRow
        For Each row In userMapTable.Rows
            Dict.Add(row(0).ToString, (row(1).ToString))
        Next
        Return Dict
    End Function

    ''' <summary>
    ''' The setter replaces the table used by UpsertUserRow and GetMappedUsersList. A replacement
    ''' needs the same column names and a primary key for Rows.Find to work.
    ''' </summary>
    Private Property UserMappingTable() As DataTable Implements AppEnvironmentHost.IDesignerHost.UserMappingTable
        Get
            Return userMapTable
        End Get
        Set(ByVal value As DataTable)
            userMapTable = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the table used by UpsertDomainRow, whose lookup expects the primary key
    ''' on the destination column.
    ''' </summary>
    Private Property DomainMappingTable() As DataTable Implements AppEnvironmentHost.IDesignerHost.DomainMappingTable
        Get
            Return domainMapTable
        End Get
        Set(ByVal value As DataTable)
            domainMapTable = value
        End Set
    End Property

    ''' <summary>
    ''' Upserts by source. isPermissionMappingModified is set only when the upsert succeeds.
    ''' </summary>
    Private Sub ModifyPermissionGridView(ByVal new_source As String, ByVal new_destination As String) Implements AppEnvironmentHost.IDesignerState.ModifyPermissionGridView
        Try
            UpsertPermissionRow(new_source, new_destination)
            isPermissionMappingModified = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' This property is Public, while the user and domain table properties are Private. All three
    ''' are reachable through their interfaces.
    ''' </summary>
    Public Property PermissionMappingTable() As DataTable Implements AppEnvironmentHost.IDesignerState.PermissionMappingTable
        Get
            Return permissionMapTable
        End Get
        Set(ByVal value As DataTable)
            permissionMapTable = value
        End Set
    End Property

#End Region

#Region "Tree View Focus Api"
    ''' <summary>
    ''' Both key handlers only move focus to TemplateTreeView. The key is neither marked handled nor
    ''' suppressed.
    ''' </summary>
    Private Sub OnTemplateTreeKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        TemplateTreeView.Focus()
    End Sub

    Private Sub OnTemplateTreePreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        TemplateTreeView.Focus()
    End Sub
#End Region

#Region " Insert SharePoint exact match columns to list box "

    ''' <summary>
    ''' Copies the current lines, shows LibraryBrowserForm and appends each selected column key that
    ''' is not already a whole line. The comparison is exact and case-sensitive, so a line with
    ''' extra spaces does not block an append. Nothing changes on Cancel.
    ''' </summary>
    Private Sub AddSharePointColumns(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lstkeyintext As New List(Of String)

        For Each Value As String In RtxtSharePointColumns.Lines
            lstkeyintext.Add(Value)
        Next

        Dim objSelectSharePointColumns As New LibraryBrowserForm(Nothing, False, "", "")
        If (objSelectSharePointColumns.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            For Each col As String In objSelectSharePointColumns.SelectedColumns.Keys()
                If Not lstkeyintext.Contains(col) Then
                    RtxtSharePointColumns.AppendText(col & UiText.drm())
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as AddSharePointColumns for the metadata box, taking keys from
    ''' MetadataExportForm.ColumnsList.
    ''' </summary>
    Private Sub AddMetadataColumns(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lstkeys As New List(Of String)

        For Each Value As String In RtxtMetadataColumns.Lines
            lstkeys.Add(Value)
        Next
        Dim objSelectSharePointColumns As New MetadataExportForm()
        If (objSelectSharePointColumns.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            For Each col As String In objSelectSharePointColumns.ColumnsList.Keys()
                If Not lstkeys.Contains(col) Then
                    RtxtMetadataColumns.AppendText(col & UiText.drm())
                End If
            Next
        End If
    End Sub

#End Region ' Insert SharePoint exact match columns to list box 

    ''' <summary>
    ''' Only an OK result replaces the stored credentials, provider, URL and authentication mode and
    ''' then starts the process named by UiText.gkv(). On Cancel, the previous connection fields
    ''' remain.
    ''' </summary>
    Private Sub ConnectToSharePoint()
        Dim connectDialog As New SharePointConnectDialog(False, True)
        If connectDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            spCredentials = connectDialog.Credentials
            spProvider = connectDialog.Provider
            spUrl = connectDialog.URL
            spAuthenticationMode = connectDialog.AuthenticationMode
            processStatusUpdater.StartProcess(Me, UiText.gkv(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The list is cleared before the dialog opens, so cancelling leaves it empty. On OK, three
    ''' fixed entries are added and the list replaces the load panel.
    ''' </summary>
    Private Sub AddSourcePermissions()
        SourcePermissionListView.Items.Clear()
        Dim sourceBrowser As New SourceBrowserForm(SourcePermissionListView, False)
        If sourceBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Each entry uses the same UiText value as both key and text, with image index 2, and
            ' is then moved into the second group.
            Dim firstItem As ListViewItem = SourcePermissionListView.Items.Add(UiText.cnm(), UiText.cnm(), 2)
            SourcePermissionListView.Groups(1).Items.Add(firstItem)
            Dim secondItem As ListViewItem = SourcePermissionListView.Items.Add(UiText.cnn(), UiText.cnn(), 2)
            SourcePermissionListView.Groups(1).Items.Add(secondItem)
            Dim thirdItem As ListViewItem = SourcePermissionListView.Items.Add(UiText.cno(), UiText.cno(), 2)
            SourcePermissionListView.Groups(1).Items.Add(thirdItem)
            SourcePermissionListView.Visible = True
            pnlLoadPermission.Visible = Not SourcePermissionListView.Visible
        End If
    End Sub

    ''' <summary>
    ''' On OK, turns on groups, checkboxes and input, and shows the list only when it holds items.
    ''' isSource picks which placeholder panel is shown as the opposite of the list.
    ''' </summary>
    Private Sub ShowPermissionPicker(ByVal permissionListView As ListView, Optional ByVal isSource As Boolean = False)
        Dim picker As New PermissionPickerDialog(permissionListView, False, isSource)
        If picker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            permissionListView.ShowGroups = True
            permissionListView.Enabled = True
            permissionListView.CheckBoxes = True
            permissionListView.Visible = permissionListView.Items.Count > 0
            If isSource Then
                pnlLoadPermission.Visible = Not permissionListView.Visible
            Else
                pnlLoadTargetPermission.Visible = Not permissionListView.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three refresh handlers ignore their event data and only call
    ''' ShowSelectedSourcePermission.
    ''' </summary>
    Private Sub OnRefreshClick2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowSelectedSourcePermission()
    End Sub

    Private Sub OnRefreshMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ShowSelectedSourcePermission()
    End Sub

    Private Sub OnRefreshKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ShowSelectedSourcePermission()
    End Sub

    Private Sub OnSourcePermissionLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        AddSourcePermissions()
    End Sub

    ''' <summary>
    ''' This handler opens the picker on SourcePermissionListView with isSource True, so the panel
    ''' it toggles is pnlLoadPermission.
    ''' </summary>
    Private Sub OnTargetPermissionLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ShowPermissionPicker(SourcePermissionListView, True)
    End Sub

    ''' <summary>
    ''' This handler runs the same code as OnSourcePermissionLinkClicked, including clearing the
    ''' list first.
    ''' </summary>
    Private Sub OnAddSourcePermissionsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddSourcePermissions()
    End Sub

End Class
End Namespace
