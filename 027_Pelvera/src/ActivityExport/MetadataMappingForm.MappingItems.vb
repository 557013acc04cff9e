' Builds and maintains the list view that pairs each folder and file system property with the way
' its value is to be filled. LoadDefaultMappings and LoadBlankMappings clear the list and rebuild
' seventeen fixed rows: eight in the first group with image 0 and nine in the second with image 1.
' Each row goes to a helper that appends sub items chosen by an option enum. The default loader
' reads every option from MetadataSettingsHolder.MetadataSettings, while the blank loader passes
' fixed options. UpdateMappingItem, EditSelectedMapping and RemoveSelectedMapping then add, edit
' or remove rows, and the last two always set IsMappingChanged.
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.Controls
Imports TaskWizard

Namespace ActivityExport
Partial Public Class MetadataMappingForm
    Inherits Form
    Implements AppEnvironmentHost.IDesignerHost, AppEnvironmentHost.IDesignerState, AppEnvironmentHost.IMappingHost, AppEnvironmentHost.IFormComponents

#Region "Map metadata"

    ''' <summary>
    ''' In edit mode this rewrites sub items 1 to 3 of the selected row; in add mode it creates a
    ''' row in the third group. Both modes set the sub item 3 tag from the new value. Exceptions are
    ''' logged and shown to the user.
    ''' </summary>
    Private Sub UpdateMappingItem(ByVal ItemName As String, ByVal PropertyCaption As String, ByVal PropertyType As String, ByVal PropertyValue As String, ByVal IsEdit As Boolean)
        Try
            Dim PropertyItem As ListViewItem
            ' IsEdit chooses between rewriting the selected row and appending a new one. Neither
            ' branch looks for an existing row with the same name, so repeated adds create
            ' repeated rows.
            If IsEdit Then
                ' Edit mode rewrites the first selected row in place. With nothing selected this
                ' throws, and the Catch below logs and shows the error.
                PropertyItem = ItemsToMapListView.SelectedItems.Item(0)
                ' Indices 1 to 3 match the three sub items that the shown load helpers append
                ' after the row text and that add mode below appends too. Sub item 0, the row
                ' text, is left untouched.
                PropertyItem.SubItems(1).Text = PropertyCaption
                PropertyItem.SubItems(2).Text = PropertyType
                PropertyItem.SubItems(3).Text = PropertyValue

                ' Tag 0 marks a value equal to UiText.dnd(), the same text the load helpers put in
                ' the alternate column for their first option; any other value gets tag 1. The
                ' comparison ignores case, so a value differing only in letter case still gets 0.
                If String.Equals(PropertyValue, UiText.dnd(), StringComparison.InvariantCultureIgnoreCase) Then
                    PropertyItem.SubItems(3).Tag = 0
                Else
                    PropertyItem.SubItems(3).Tag = 1
                End If
            Else
                ' This overload is Add(key, text, imageIndex). The proper-case form becomes the
                ' item key, the raw ItemName is the shown text, and -1 leaves the row without an
                ' image. For example, ItemName "due date" gives key "Due Date" and text "due
                ' date".
                PropertyItem = ItemsToMapListView.Items.Add(StrConv(ItemName, VbStrConv.ProperCase), ItemName, -1)
                PropertyItem.SubItems.Add(PropertyCaption)
                PropertyItem.SubItems.Add(PropertyType)
                PropertyItem.SubItems.Add(PropertyValue)
                ' Groups.Item(2) is the third group, which keeps added rows apart from the folder
                ' and file groups filled by the load methods. It throws if the view has fewer than
                ' three groups, and the Catch below reports that.
                ItemsToMapListView.Groups.Item(2).Items.Add(PropertyItem)
                ' The same tag rule as edit mode, so a given value carries the same tag whether
                ' the row was added or edited.
                If String.Equals(PropertyValue, UiText.dnd(), StringComparison.InvariantCultureIgnoreCase) Then
                    PropertyItem.SubItems(3).Tag = 0
                Else
                    PropertyItem.SubItems(3).Tag = 1
                End If
                ' Selecting the new row lets a following edit or remove act on it, since both read
                ' SelectedItems.Item(0).
                PropertyItem.Selected = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), "UpdateMappingItem", ex.Message)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    'Map properties
    Private Sub EditSelectedMapping()
        Try
            ' The whole edit is skipped when TemplateName equals UiText.cms(), ignoring case, yet
            ' the Finally below still sets IsMappingChanged.
            If Not String.Equals(TemplateName, UiText.cms(), StringComparison.InvariantCultureIgnoreCase) Then
                ' With no selected row this throws, and the Catch only logs the error without
                ' telling the user, unlike UpdateMappingItem.
                Dim SelectedPresentItem As ListViewItem = ItemsToMapListView.SelectedItems.Item(0)
                Dim PresentObject As New MappingForm(Me)
                ' SelectedMappingIndex, MappingItemCount and the selection refresh are all updated
                ' before ShowDialog, so they hold the current row and list size while the modal
                ' MappingForm, built with this form as its argument, is open. The index is reset
                ' to 0 and then set to the row's Index, for example 3 for the fourth row.
                SelectedMappingIndex = 0
                MappingItemCount = ItemsToMapListView.Items.Count
                If SelectedPresentItem.Group IsNot ItemsToMapListView.Groups.Item(0) Then
                    Dim IsCustomProperty As Boolean = True
                End If
                SelectedMappingIndex = SelectedPresentItem.Index
                RefreshSelectionState()
                ' ShowDialog blocks until the dialog closes. Only a Cancel result sets
                ' IsDialogCancelled, and nothing here clears it on other results, so a True from
                ' an earlier cancel stays.
                Dim result As DialogResult = PresentObject.ShowDialog(Me)
                If result = Windows.Forms.DialogResult.Cancel Then
                    PresentObject.Close()
                    IsDialogCancelled = True
                End If
                ' A form shown with ShowDialog is not disposed when it closes, so Dispose releases
                ' it here for every result. An exception thrown before this line skips it.
                PresentObject.Dispose()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.gmc(), ex.Message)
        Finally
            ' Runs on success, cancel, skip and failure alike, so every call marks the mapping as
            ' changed even if nothing was edited.
            IsMappingChanged = True
        End Try
    End Sub

    Private Sub RemoveSelectedMapping()
        Try
            ' With no selection nothing is removed, yet the Finally still sets IsMappingChanged.
            If (ItemsToMapListView.SelectedItems.Count > 0) Then
                ' Indices 0 to 16 are the seventeen rows that both load methods build: eight
                ' folder rows, then nine file rows. Only rows after them, such as those added by
                ' UpdateMappingItem, can be removed.
                If Not ItemsToMapListView.SelectedItems.Item(0).Index <= 16 Then
                    ' The index is read before Remove, because removal clears the selection and
                    ' shifts every following row up by one.
                    Dim CurrentIndex As Integer = ItemsToMapListView.SelectedItems.Item(0).Index
                    ItemsToMapListView.Items.Remove(ItemsToMapListView.SelectedItems.Item(0))
                    ' Reselects the row that moved into the removed slot, or the previous row when
                    ' the last one was removed. With 20 rows, removing index 17 leaves 19 and
                    ' selects the new row 17. Removing index 19 leaves 19 rows, so 19 < 19 fails
                    ' and row 18 is selected. Because the removed index was at least 17, at least
                    ' 17 rows remain and CurrentIndex - 1 is a valid index.
                    If CurrentIndex < ItemsToMapListView.Items.Count Then
                        ItemsToMapListView.Items(CurrentIndex).Selected = True
                    Else
                        ItemsToMapListView.Items(CurrentIndex - 1).Selected = True
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.gev(), UiText.gmb(), ex.Message)
        Finally
            IsMappingChanged = True
        End Try
    End Sub

    Public Sub LoadDefaultMappings()
        Try
            ' Clearing first means repeated calls rebuild the seventeen rows rather than add a
            ' second set.
            ItemsToMapListView.Items.Clear()
            ' The image list is assigned so the image indices given below resolve: 0 for folder
            ' rows and 1 for file rows.
            ItemsToMapListView.SmallImageList = PropertyImageList

            ' Folder and file rows share the same caption and differ only in image index and
            ' group; the check-in comment row exists only for files. Each row is its own object,
            ' so no row sits in two groups.
            Dim FolderSystemProperty_Name As New ListViewItem(UiText.dfz(), 0)
            Dim FileSystemProperty_Name As New ListViewItem(UiText.dfz(), 1)

            Dim Folder_SystemDateTimeProperty_Created As New ListViewItem(UiText.dpu(), 0)
            Dim File_SystemDateTimeProperty_Created As New ListViewItem(UiText.dpu(), 1)
            Dim Folder_SystemDateTimeProperty_AppliedDate As New ListViewItem(UiText.dge(), 0)
            Dim File_SystemDateTimeProperty_AppliedDate As New ListViewItem(UiText.dge(), 1)
            Dim Folder_SystemUserProperty_Created As New ListViewItem(UiText.dpx(), 0)
            Dim File_SystemUserProperty_Created As New ListViewItem(UiText.dpx(), 1)
            Dim Folder_SystemUserProperty_AppliedBy As New ListViewItem(UiText.dpy(), 0)
            Dim File_SystemUserProperty_AppliedBy As New ListViewItem(UiText.dpy(), 1)

            Dim FolderDocumentContentSystemProperty_ContentType As New ListViewItem(UiText.dqg(), 0)
            Dim FileDocumentContentSystemProperty_ContentType As New ListViewItem(UiText.dqg(), 1)
            Dim FolderDocumentContentSystemProperty_Status As New ListViewItem(UiText.dpk(), 0)
            Dim FileDocumentContentSystemProperty_Status As New ListViewItem(UiText.dpk(), 1)
            Dim FolderDocumentContentSystemProperty_ApproverComments As New ListViewItem(UiText.dpq(), 0)
            Dim FileDocumentContentSystemProperty_ApproverComments As New ListViewItem(UiText.dpq(), 1)
            Dim SharepointSystemCheckIn_Comment As New ListViewItem(UiText.dps(), 1)

            ' Groups 0 and 1 must already exist on the list view. If either is missing, the Item
            ' call throws, the Catch logs it and the list stays empty.
            Dim group1 As ListViewGroup = ItemsToMapListView.Groups.Item(0)
            Dim group2 As ListViewGroup = ItemsToMapListView.Groups.Item(1)

            group1.Items.Add(FolderSystemProperty_Name)

            group1.Items.Add(Folder_SystemDateTimeProperty_Created)
            group1.Items.Add(Folder_SystemDateTimeProperty_AppliedDate)
            group1.Items.Add(Folder_SystemUserProperty_Created)
            group1.Items.Add(Folder_SystemUserProperty_AppliedBy)


            group1.Items.Add(FolderDocumentContentSystemProperty_ContentType)
            group1.Items.Add(FolderDocumentContentSystemProperty_Status)
            group1.Items.Add(FolderDocumentContentSystemProperty_ApproverComments)

            group2.Items.Add(FileSystemProperty_Name)

            group2.Items.Add(File_SystemDateTimeProperty_Created)
            group2.Items.Add(File_SystemDateTimeProperty_AppliedDate)
            group2.Items.Add(File_SystemUserProperty_Created)
            group2.Items.Add(File_SystemUserProperty_AppliedBy)

            group2.Items.Add(FileDocumentContentSystemProperty_ContentType)
            group2.Items.Add(FileDocumentContentSystemProperty_Status)
            group2.Items.Add(FileDocumentContentSystemProperty_ApproverComments)
            group2.Items.Add(SharepointSystemCheckIn_Comment)

            ' Each row is added to the list and then given its sub items. The order of these Add
            ' calls sets the row indices, with folder rows at 0 to 7 and file rows at 8 to 16,
            ' which RemoveSelectedMapping relies on when it protects indices up to 16.
            ItemsToMapListView.Items.Add(FolderSystemProperty_Name)
            ' Each helper receives the stored option plus the stored caption and alternate value,
            ' and the option alone decides whether those two strings are shown at all.
            Me.AddNameSubItems(FolderSystemProperty_Name, MetadataSettingsHolder.MetadataSettings.FolderNameOption, MetadataSettingsHolder.MetadataSettings.FolderName, MetadataSettingsHolder.MetadataSettings.AlternateFolderName)
            ItemsToMapListView.Items.Add(Folder_SystemDateTimeProperty_Created)
            AddDateSubItems(Folder_SystemDateTimeProperty_Created, MetadataSettingsHolder.MetadataSettings.FolderCreatedDateOptions, MetadataSettingsHolder.MetadataSettings.FolderCreatedDate, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedDate)
            ItemsToMapListView.Items.Add(Folder_SystemDateTimeProperty_AppliedDate)
            AddDateSubItems(Folder_SystemDateTimeProperty_AppliedDate, MetadataSettingsHolder.MetadataSettings.FolderModifiedDateOptions, MetadataSettingsHolder.MetadataSettings.FolderModifiedDate, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedDate)
            ItemsToMapListView.Items.Add(Folder_SystemUserProperty_Created)
            AddUserSubItems(Folder_SystemUserProperty_Created, MetadataSettingsHolder.MetadataSettings.FolderCreatedByOptions, MetadataSettingsHolder.MetadataSettings.FolderCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedByType)
            ItemsToMapListView.Items.Add(Folder_SystemUserProperty_AppliedBy)
            AddUserSubItems(Folder_SystemUserProperty_AppliedBy, MetadataSettingsHolder.MetadataSettings.FolderModifiedByOptions, MetadataSettingsHolder.MetadataSettings.FolderModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedByType)

            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_ContentType)
            AddContentTypeSubItems(FolderDocumentContentSystemProperty_ContentType, MetadataSettingsHolder.MetadataSettings.FolderContentTypeOption, MetadataSettingsHolder.MetadataSettings.FolderContentType, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentType)
            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_Status)
            AddApprovalStatusSubItems(FolderDocumentContentSystemProperty_Status, MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatus, MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusColumnName, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatus)
            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_ApproverComments)
            AddApproverCommentSubItems(FolderDocumentContentSystemProperty_ApproverComments, MetadataSettingsHolder.MetadataSettings.FolderApproverCommentsOption, MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusComment, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatusComment)

            ItemsToMapListView.Items.Add(FileSystemProperty_Name)
            Me.AddNameSubItems(FileSystemProperty_Name, MetadataSettingsHolder.MetadataSettings.FileNameOption, MetadataSettingsHolder.MetadataSettings.FileName, MetadataSettingsHolder.MetadataSettings.AlternateFileName)

            ItemsToMapListView.Items.Add(File_SystemDateTimeProperty_Created)
            AddDateSubItems(File_SystemDateTimeProperty_Created, MetadataSettingsHolder.MetadataSettings.FileCreatedDateOptions, MetadataSettingsHolder.MetadataSettings.FileCreatedDate, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedDate)
            ItemsToMapListView.Items.Add(File_SystemDateTimeProperty_AppliedDate)
            AddDateSubItems(File_SystemDateTimeProperty_AppliedDate, MetadataSettingsHolder.MetadataSettings.FileModifiedDateOptions, MetadataSettingsHolder.MetadataSettings.FileModifiedDate, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedDate)
            ItemsToMapListView.Items.Add(File_SystemUserProperty_Created)
            AddUserSubItems(File_SystemUserProperty_Created, MetadataSettingsHolder.MetadataSettings.FileCreatedByOptions, MetadataSettingsHolder.MetadataSettings.FileCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedByType)
            ItemsToMapListView.Items.Add(File_SystemUserProperty_AppliedBy)
            AddUserSubItems(File_SystemUserProperty_AppliedBy, MetadataSettingsHolder.MetadataSettings.FileModifiedByOptions, MetadataSettingsHolder.MetadataSettings.FileModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedByType)

            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_ContentType)
            AddContentTypeSubItems(FileDocumentContentSystemProperty_ContentType, MetadataSettingsHolder.MetadataSettings.FileContentTypeOption, MetadataSettingsHolder.MetadataSettings.FileContentType, MetadataSettingsHolder.MetadataSettings.AlternateFileContentType)

            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_Status)
            AddApprovalStatusSubItems(FileDocumentContentSystemProperty_Status, MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatus, MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusColumnName, MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatus)
            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_ApproverComments)
            AddApproverCommentSubItems(FileDocumentContentSystemProperty_ApproverComments, MetadataSettingsHolder.MetadataSettings.FileApproverCommentsOption, MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusComment, MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatusComment)

            ItemsToMapListView.Items.Add(SharepointSystemCheckIn_Comment)
            AddCheckInCommentSubItems(SharepointSystemCheckIn_Comment, MetadataSettingsHolder.MetadataSettings.CheckInCommentOption, MetadataSettingsHolder.MetadataSettings.CheckInComments, MetadataSettingsHolder.MetadataSettings.AlternateCheckInComments)

            ' Selecting the first folder row gives EditSelectedMapping and UpdateMappingItem's
            ' edit mode a row to act on right after loading.
            FolderSystemProperty_Name.Selected = True
        Catch ex As Exception
            ' Errors are only logged. A failure part way leaves the rows created so far in the
            ' list, and the failing row may lack some of its sub items.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.glz(), UiText.gma(), ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same seventeen rows in the same groups and order as LoadDefaultMappings, so row
    ''' indices line up between the two; only the option passed to each helper differs.
    ''' </summary>
    Public Sub LoadBlankMappings()
        Try
            ItemsToMapListView.Items.Clear()
            ItemsToMapListView.SmallImageList = PropertyImageList

            Dim FolderSystemProperty_Name As New ListViewItem(UiText.dfz(), 0)
            Dim FileSystemProperty_Name As New ListViewItem(UiText.dfz(), 1)

            Dim Folder_SystemDateTimeProperty_Created As New ListViewItem(UiText.dpu(), 0)
            Dim File_SystemDateTimeProperty_Created As New ListViewItem(UiText.dpu(), 1)
            Dim Folder_SystemDateTimeProperty_AppliedDate As New ListViewItem(UiText.dge(), 0)
            Dim File_SystemDateTimeProperty_AppliedDate As New ListViewItem(UiText.dge(), 1)
            Dim Folder_SystemUserProperty_Created As New ListViewItem(UiText.dpx(), 0)
            Dim File_SystemUserProperty_Created As New ListViewItem(UiText.dpx(), 1)
            Dim Folder_SystemUserProperty_AppliedBy As New ListViewItem(UiText.dpy(), 0)
            Dim File_SystemUserProperty_AppliedBy As New ListViewItem(UiText.dpy(), 1)

            Dim FolderDocumentContentSystemProperty_ContentType As New ListViewItem(UiText.dqg(), 0)
            Dim FileDocumentContentSystemProperty_ContentType As New ListViewItem(UiText.dqg(), 1)
            Dim FolderDocumentContentSystemProperty_Status As New ListViewItem(UiText.dpk(), 0)
            Dim FileDocumentContentSystemProperty_Status As New ListViewItem(UiText.dpk(), 1)
            Dim FolderDocumentContentSystemProperty_ApproverComments As New ListViewItem(UiText.dpq(), 0)
            Dim FileDocumentContentSystemProperty_ApproverComments As New ListViewItem(UiText.dpq(), 1)
            Dim SharepointSystemCheckIn_Comment As New ListViewItem(UiText.dps(), 1)

            Dim group1 As ListViewGroup = ItemsToMapListView.Groups.Item(0)
            Dim group2 As ListViewGroup = ItemsToMapListView.Groups.Item(1)

            group1.Items.Add(FolderSystemProperty_Name)

            group1.Items.Add(Folder_SystemDateTimeProperty_Created)
            group1.Items.Add(Folder_SystemDateTimeProperty_AppliedDate)
            group1.Items.Add(Folder_SystemUserProperty_Created)
            group1.Items.Add(Folder_SystemUserProperty_AppliedBy)


            group1.Items.Add(FolderDocumentContentSystemProperty_ContentType)
            group1.Items.Add(FolderDocumentContentSystemProperty_Status)
            group1.Items.Add(FolderDocumentContentSystemProperty_ApproverComments)

            group2.Items.Add(FileSystemProperty_Name)

            group2.Items.Add(File_SystemDateTimeProperty_Created)
            group2.Items.Add(File_SystemDateTimeProperty_AppliedDate)
            group2.Items.Add(File_SystemUserProperty_Created)
            group2.Items.Add(File_SystemUserProperty_AppliedBy)

            group2.Items.Add(FileDocumentContentSystemProperty_ContentType)
            group2.Items.Add(FileDocumentContentSystemProperty_Status)
            group2.Items.Add(FileDocumentContentSystemProperty_ApproverComments)
            group2.Items.Add(SharepointSystemCheckIn_Comment)

            ItemsToMapListView.Items.Add(FolderSystemProperty_Name)
            ' These fixed options select the first Case of the name, date, user, content type and
            ' approval status helpers, which ignore the caption and alternate arguments and show
            ' fixed texts. The settings values passed alongside still matter for AddUserSubItems,
            ' which reads the alternate type into the sub item 3 tag.
            Me.AddNameSubItems(FolderSystemProperty_Name, NameOptions.ItemName, MetadataSettingsHolder.MetadataSettings.FolderName, MetadataSettingsHolder.MetadataSettings.AlternateFolderName)
            ItemsToMapListView.Items.Add(Folder_SystemDateTimeProperty_Created)
            AddDateSubItems(Folder_SystemDateTimeProperty_Created, SystemDateUpdateOptions.Update_OnCreation, MetadataSettingsHolder.MetadataSettings.FolderCreatedDate, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedDate)
            ItemsToMapListView.Items.Add(Folder_SystemDateTimeProperty_AppliedDate)
            AddDateSubItems(Folder_SystemDateTimeProperty_AppliedDate, SystemDateUpdateOptions.Update_OnCreation, MetadataSettingsHolder.MetadataSettings.FolderModifiedDate, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedDate)
            ItemsToMapListView.Items.Add(Folder_SystemUserProperty_Created)
            AddUserSubItems(Folder_SystemUserProperty_Created, SystemUserUpdateOptions.Applying_Current_User, MetadataSettingsHolder.MetadataSettings.FolderCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderCreatedByType)
            ItemsToMapListView.Items.Add(Folder_SystemUserProperty_AppliedBy)
            AddUserSubItems(Folder_SystemUserProperty_AppliedBy, SystemUserUpdateOptions.Applying_Current_User, MetadataSettingsHolder.MetadataSettings.FolderModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFolderModifiedByType)

            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_ContentType)
            AddContentTypeSubItems(FolderDocumentContentSystemProperty_ContentType, ContentTypeOptions.IgnoreProperty, MetadataSettingsHolder.MetadataSettings.FolderContentType, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentType)
            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_Status)
            AddApprovalStatusSubItems(FolderDocumentContentSystemProperty_Status, ContentApprovalStatusOptions.Undefine, MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusColumnName, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatus)
            ItemsToMapListView.Items.Add(FolderDocumentContentSystemProperty_ApproverComments)
            AddApproverCommentSubItems(FolderDocumentContentSystemProperty_ApproverComments, ApproverCommentOptions.Undefine, MetadataSettingsHolder.MetadataSettings.FolderContentApprovalStatusComment, MetadataSettingsHolder.MetadataSettings.AlternateFolderContentApprovalStatusComment)

            ItemsToMapListView.Items.Add(FileSystemProperty_Name)
            Me.AddNameSubItems(FileSystemProperty_Name, NameOptions.ItemName, MetadataSettingsHolder.MetadataSettings.FileName, MetadataSettingsHolder.MetadataSettings.AlternateFileName)

            ItemsToMapListView.Items.Add(File_SystemDateTimeProperty_Created)
            AddDateSubItems(File_SystemDateTimeProperty_Created, SystemDateUpdateOptions.Update_OnCreation, MetadataSettingsHolder.MetadataSettings.FileCreatedDate, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedDate)
            ItemsToMapListView.Items.Add(File_SystemDateTimeProperty_AppliedDate)
            AddDateSubItems(File_SystemDateTimeProperty_AppliedDate, SystemDateUpdateOptions.Update_OnCreation, MetadataSettingsHolder.MetadataSettings.FileModifiedDate, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedDate)
            ItemsToMapListView.Items.Add(File_SystemUserProperty_Created)
            AddUserSubItems(File_SystemUserProperty_Created, SystemUserUpdateOptions.Applying_Current_User, MetadataSettingsHolder.MetadataSettings.FileCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileCreatedByType)
            ItemsToMapListView.Items.Add(File_SystemUserProperty_AppliedBy)
            AddUserSubItems(File_SystemUserProperty_AppliedBy, SystemUserUpdateOptions.Applying_Current_User, MetadataSettingsHolder.MetadataSettings.FileModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedBy, MetadataSettingsHolder.MetadataSettings.AlternateFileModifiedByType)

            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_ContentType)
            AddContentTypeSubItems(FileDocumentContentSystemProperty_ContentType, ContentTypeOptions.IgnoreProperty, MetadataSettingsHolder.MetadataSettings.FileContentType, MetadataSettingsHolder.MetadataSettings.AlternateFileContentType)

            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_Status)
            AddApprovalStatusSubItems(FileDocumentContentSystemProperty_Status, ContentApprovalStatusOptions.Undefine, MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusColumnName, MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatus)
            ItemsToMapListView.Items.Add(FileDocumentContentSystemProperty_ApproverComments)
            AddApproverCommentSubItems(FileDocumentContentSystemProperty_ApproverComments, ApproverCommentOptions.Undefine, MetadataSettingsHolder.MetadataSettings.FileContentApprovalStatusComment, MetadataSettingsHolder.MetadataSettings.AlternateFileContentApprovalStatusComment)

            ItemsToMapListView.Items.Add(SharepointSystemCheckIn_Comment)
            AddCheckInCommentSubItems(SharepointSystemCheckIn_Comment, CheckInCommentOptions.Undefine, MetadataSettingsHolder.MetadataSettings.CheckInComments, MetadataSettingsHolder.MetadataSettings.AlternateCheckInComments)

            FolderSystemProperty_Name.Selected = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.glz(), UiText.gma(), ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Appends three sub items to a name row: an option caption at index 1, the property caption at
    ''' index 2 and the alternate value at index 3. For ItemName all three are fixed texts, while
    ''' the other three options show the caller's caption and alternate value under a per-option
    ''' caption. An option matching no Case adds nothing, leaving the row with only its text.
    ''' </summary>
    Private Sub AddNameSubItems(ByVal ListViewItemObj As ListViewItem, ByVal PropertyName As NameOptions, ByVal PropertyNameValue As String, ByVal AlternateValue As String)
        Try
            Select Case PropertyName
                Case NameOptions.ItemName
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                    ListViewItemObj.SubItems.Add(UiText.enk())
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                Case NameOptions.FieldInternalName
                    ListViewItemObj.SubItems.Add(UiText.dnm())
                    ListViewItemObj.SubItems.Add(PropertyNameValue)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case NameOptions.ReplaceItemName
                    ListViewItemObj.SubItems.Add(UiText.csq())
                    ListViewItemObj.SubItems.Add(PropertyNameValue)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case NameOptions.VariableCaption
                    ListViewItemObj.SubItems.Add(UiText.dnn())
                    ListViewItemObj.SubItems.Add(PropertyNameValue)
                    ListViewItemObj.SubItems.Add(AlternateValue)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.emn(), UiText.gly(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Date rows use the same three-column layout. The first option shows fixed texts,
    ''' ValueInFuture adds a suffix to the caption, and None shows fixed option and caption texts
    ''' but keeps the caller's alternate value.
    ''' </summary>
    Private Sub AddDateSubItems(ByVal ListViewItemObj As ListViewItem, ByVal DateOptionsEnum As SystemDateUpdateOptions, ByVal ItemPropertyCaption As String, ByVal AlternateValue As String)
        Try
            Select Case DateOptionsEnum
                Case SystemDateUpdateOptions.Update_OnCreation
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                    ListViewItemObj.SubItems.Add(UiText.eng())
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                Case SystemDateUpdateOptions.ModifiedDate
                    ListViewItemObj.SubItems.Add(UiText.dnm())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemDateUpdateOptions.LookupSetting
                    ListViewItemObj.SubItems.Add(UiText.csq())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemDateUpdateOptions.ValueInFuture
                    ListViewItemObj.SubItems.Add(UiText.dnl())
                    ' The suffix test trims the caption, but the suffix is appended to the
                    ' untrimmed caption, so spaces around the stored caption stay in the shown
                    ' text. A Nothing caption makes Trim throw after the option column was added.
                    ' The Catch then logs it, and the row keeps one sub item and no Tag.
                    If ItemPropertyCaption.Trim().EndsWith(UiText.glv(), StringComparison.InvariantCultureIgnoreCase) Then
                        ListViewItemObj.SubItems.Add(ItemPropertyCaption & UiText.gkz())
                    Else
                        ListViewItemObj.SubItems.Add(ItemPropertyCaption & UiText.gla())
                    End If

                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemDateUpdateOptions.CurrentSystemDate
                    ListViewItemObj.SubItems.Add(UiText.dnk())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemDateUpdateOptions.None
                    ListViewItemObj.SubItems.Add(UiText.emr())
                    ListViewItemObj.SubItems.Add(UiText.enk())
                    ListViewItemObj.SubItems.Add(AlternateValue)
            End Select
            ' The row Tag marks it as a date row. It is set after the Select, so a row whose
            ' option matched no Case is marked too.
            ListViewItemObj.Tag = UiText.glw()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.emn(), UiText.glx(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' User rows use the same layout as date rows. In addition, the alternate value type is stored
    ''' as the tag of sub item 3.
    ''' </summary>
    Private Sub AddUserSubItems(ByVal ListViewItemObj As ListViewItem, ByVal UserOptionsEnum As SystemUserUpdateOptions, ByVal ItemPropertyCaption As String, ByVal AlternateValue As String, ByVal AlternateValueType As AlternatevlaueType)
        Try
            Select Case UserOptionsEnum
                Case SystemUserUpdateOptions.Applying_Current_User
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                    ListViewItemObj.SubItems.Add(UiText.enh())
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                Case SystemUserUpdateOptions.FullNameOfUser
                    ListViewItemObj.SubItems.Add(UiText.dnm())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemUserUpdateOptions.Lookup_Setting
                    ListViewItemObj.SubItems.Add(UiText.csq())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemUserUpdateOptions.Based_on_Date_Applied
                    ListViewItemObj.SubItems.Add(UiText.dnl())
                    ' Or evaluates both comparisons, trimming the caption twice. A match on either
                    ' text picks the gkz() suffix, otherwise gla() is used, and as with dates the
                    ' suffix goes onto the untrimmed caption.
                    If String.Equals(ItemPropertyCaption.Trim(), UiText.doh(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(ItemPropertyCaption.Trim(), UiText.gls(), StringComparison.InvariantCultureIgnoreCase) Then
                        ListViewItemObj.SubItems.Add(ItemPropertyCaption & UiText.gkz())
                    Else
                        ListViewItemObj.SubItems.Add(ItemPropertyCaption & UiText.gla())
                    End If
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemUserUpdateOptions.ValueInFuture
                    ListViewItemObj.SubItems.Add(UiText.dnk())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case SystemUserUpdateOptions.None
                    ListViewItemObj.SubItems.Add(UiText.emr())
                    ListViewItemObj.SubItems.Add(UiText.enk())
                    ListViewItemObj.SubItems.Add(AlternateValue)
            End Select
            ' As with dates, the row Tag marks the row's kind and is set whichever Case ran.
            ListViewItemObj.Tag = UiText.glt()
            ' Maps the alternate value type to the sub item 3 tag: FullName gives 0, UserName 1,
            ' EmailAddress 2, and any other value falls back to 0. SubItems(3) exists only if a
            ' Case added the three sub items, otherwise the access throws and the Catch logs it.
            ' UpdateMappingItem's edit mode later overwrites this tag with its own 0 or 1 rule.
            If AlternateValueType = AlternatevlaueType.FullName Then
                ListViewItemObj.SubItems(3).Tag = 0
            ElseIf AlternateValueType = AlternatevlaueType.UserName Then
                ListViewItemObj.SubItems(3).Tag = 1
            ElseIf AlternateValueType = AlternatevlaueType.EmailAddress Then
                ListViewItemObj.SubItems(3).Tag = 2
            Else
                ListViewItemObj.SubItems(3).Tag = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.emn(), UiText.glu(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For content type rows, IgnoreProperty shows fixed texts and the other four options show the
    ''' caller's caption and alternate value under their own option caption. No row Tag and no sub
    ''' item tag are set here.
    ''' </summary>
    Private Sub AddContentTypeSubItems(ByVal ListViewItemObj As ListViewItem, ByVal contentOptionsEnum As ContentTypeOptions, ByVal ItemPropertyCaption As String, ByVal AlternateValue As String)
        Try
            Select Case contentOptionsEnum
                Case ContentTypeOptions.IgnoreProperty
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                    ListViewItemObj.SubItems.Add(UiText.glq())
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                Case ContentTypeOptions.Caption
                    ListViewItemObj.SubItems.Add(UiText.dnm())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case ContentTypeOptions.LookupSetting
                    ListViewItemObj.SubItems.Add(UiText.csq())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case ContentTypeOptions.ReadFromFile
                    ListViewItemObj.SubItems.Add(UiText.dnk())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case ContentTypeOptions.ValueInFuture
                    ListViewItemObj.SubItems.Add(UiText.dnn())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.emn(), UiText.glr(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For approval status rows, Undefine shows fixed texts, LookupSetting and ValueInFuture show
    ''' the caller's caption and alternate value, and every other option falls to Case Else.
    ''' </summary>
    Private Sub AddApprovalStatusSubItems(ByVal ListViewItemObj As ListViewItem, ByVal sscontentaStatusOptionsEnum As ContentApprovalStatusOptions, ByVal ItemPropertyCaption As String, ByVal AlternateValue As String)
        Try
            Select Case sscontentaStatusOptionsEnum
                Case ContentApprovalStatusOptions.Undefine
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                    ListViewItemObj.SubItems.Add(UiText.enj())
                    ListViewItemObj.SubItems.Add(UiText.dnd())
                Case ContentApprovalStatusOptions.LookupSetting
                    ListViewItemObj.SubItems.Add(UiText.csq())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                Case ContentApprovalStatusOptions.ValueInFuture
                    ListViewItemObj.SubItems.Add(UiText.dnk())
                    ListViewItemObj.SubItems.Add(ItemPropertyCaption)
                    ListViewItemObj.SubItems.Add(AlternateValue)
                ' Case Else shows the option's own enum member name, taken through ToString, in
                ' the caption column. When that name equals UiText.fpf(), ignoring case,
                ' UiText.dpm() is shown instead. Renaming an enum member therefore changes what
                ' this column shows.
                Case Else
                    ListViewItemObj.SubItems.Add(UiText.dnm())
                    If String.Equals(sscontentaStatusOptionsEnum.ToString(), UiText.fpf(), StringComparison.InvariantCultureIgnoreCase) Then
                        ListViewItemObj.SubItems.Add(UiText.dpm())
                    Else
                        ListViewItemObj.SubItems.Add(sscontentaStatusOptionsEnum.ToString())
                    End If
                    ListViewItemObj.SubItems.Add(AlternateValue)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.emn(), UiText.glp(), ex.Message)
        End Try
    End Sub
#End Region

End Class
End Namespace
