' Moves a wizard through a list of items to map and turns rows of ItemsToMapListView into folder
' metadata settings and mapping tables. Navigation keeps a current position in mItemQueueNum and,
' after each move, calls ProcessItem and then LoadSelectedItem. Each Apply routine finds one row
' by its unique key and reads sub-item 1 (the chosen option text), sub-item 2 (the option's data)
' and sub-item 3 (an alternate value), then writes the matching fields of
' DocumentMetadata.MetadataSettings. The three Set…Mapping routines add or update rows in their
' DataTables. LoadColumnLists fills the column text boxes and name lists from
' ColumnMetadata.ColumnManager.
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard

Namespace MappingWizard
    Partial Public Class MappingWizardForm
        Inherits Form
        Implements MetadataMappingContracts.IMappingGrids, MetadataMappingContracts.IPermissionMapping, MetadataMappingContracts.IApprovalMappingView, MetadataMappingContracts.IColumnMappingHost

        ''' <summary>
        ''' Going "next" lowers mItemQueueNum, so the position runs from the last index down to 0.
        ''' Moving next is allowed only while the position is above 0.
        ''' </summary>
        Public Function CanMoveNext() As Boolean Implements MetadataMappingContracts.IApprovalMappingView.CanMoveNext
            Dim CanBeMoved As Boolean = (mItemQueueNum > 0)
            Return CanBeMoved
        End Function

        ''' <summary>
        ''' Going "previous" raises mItemQueueNum, so the position must stay below the last index.
        ''' For example, with mItemCount = 5 the position may go back only while it is 0 to 3; at 4,
        ''' (5 - 1) &gt; 4 is False.
        ''' </summary>
        Public Function CanMovePrevious() As Boolean Implements MetadataMappingContracts.IApprovalMappingView.CanMovePrevious
            Dim CanBeMoved As Boolean = ((mItemCount - 1) > mItemQueueNum)
            Return CanBeMoved
        End Function

        ''' <summary>
        ''' Returns False without touching any state when the position is already 0. Otherwise it
        ''' returns ProcessItem's result, and LoadSelectedItem runs whether that result was True or
        ''' False.
        ''' </summary>
        Public Function DoNext() As Boolean Implements MetadataMappingContracts.IApprovalMappingView.DoNext
            Dim blnResult As Boolean = False
            If CanMoveNext() Then
                ' The position changes before ProcessItem runs, so ProcessItem and
                ' LoadSelectedItem both see the new index.
                mItemQueueNum -= 1
                blnResult = ProcessItem()
                LoadSelectedItem()
            Else
                blnResult = False
            End If
            Return blnResult
        End Function

        ''' <summary>
        ''' Reports whether an approval-status option has been chosen. The approval-status row must
        ''' exist and its option column (sub-item 1) must be non-empty. A missing row, or any
        ''' exception while reading it, yields False.
        ''' </summary>
        Public Function IsFileContentApprovalEnabled() As Boolean Implements MetadataMappingContracts.IApprovalMappingView.IsFileContentApprovalEnabled
            Try
                Dim LvItem As ListViewItem
                Dim ItemIndex As Integer = 0
                ItemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.ApprovalStatusColumnUniqueKey())
                If ItemIndex <> -1 Then
                    LvItem = ItemsToMapListView.Items(ItemIndex)
                    ' An empty option column means no approval mapping was picked for this row.
                    If LvItem.SubItems(1).Text = "" Then
                        Return False
                    End If
                    Return True
                End If

            Catch ex As Exception

            End Try
            ' Reached when the keyed row is absent or when reading it threw. The exception is
            ' discarded and the answer is False.
            Return False
        End Function

        ''' <summary>
        ''' Reads the same approval-status row with the same test as IsFileContentApprovalEnabled,
        ''' so for a given list state both return the same value.
        ''' </summary>
        Public Function IsFolderContentApprovalEnabled() As Boolean
            Try
                Dim LvItem As ListViewItem
                Dim ItemIndex As Integer = 0
                ItemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.ApprovalStatusColumnUniqueKey())
                If ItemIndex <> -1 Then
                    LvItem = ItemsToMapListView.Items(ItemIndex)
                    If LvItem.SubItems(1).Text = "" Then
                        Return False
                    End If
                    Return True
                End If

            Catch ex As Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Mirror of DoNext. It raises the position by one, then returns ProcessItem's result after
        ''' reloading the selected item. It returns False with no change when CanMovePrevious is
        ''' False.
        ''' </summary>
        Public Function DoPrevious() As Boolean Implements MetadataMappingContracts.IApprovalMappingView.DoPrevious
            Dim blnResult As Boolean = False
            If CanMovePrevious() Then
                mItemQueueNum += 1
                blnResult = ProcessItem()
                LoadSelectedItem()
            Else
                blnResult = False
            End If
            Return blnResult
        End Function

        ''' <summary>
        ''' Jumps straight to the item whose text matches destination. The match ignores case and
        ''' surrounding spaces on destination. Only the first match is used. With no match, or an
        ''' empty first group, nothing changes and the result is False. destination must not be
        ''' Nothing when the group has items, because Trim is called on it for each one.
        ''' </summary>
        Public Function DoSelect(ByVal destination As String) As Boolean
            Dim blnResult As Boolean = False
            Dim Item As ListViewItem
            ' Only items in the list view's first group are searched. Items in other groups or in
            ' no group can never be selected this way.
            For Each Item In ItemsToMapListView.Groups(0).Items
                If String.Equals(Item.Text, destination.Trim(), StringComparison.InvariantCultureIgnoreCase) Then
                    ' Item.Index is the item's position in the whole Items collection, not within
                    ' the group. The navigation methods treat mItemQueueNum the same way.
                    mItemQueueNum = Item.Index
                    blnResult = ProcessItem()
                    LoadSelectedItem()
                    Exit For
                End If
            Next
            Return blnResult
        End Function

        ''' <summary>
        ''' Writes the folder created-date settings from the row keyed by
        ''' FolderCreatedDateUniqueKey. Nothing is written when that row is absent.
        ''' </summary>
        Private Sub ApplyFolderCreatedDate()
            Try
                Dim itemIndex As Integer = 0
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.FolderCreatedDateUniqueKey())
                Try
                    If itemIndex <> -1 Then
                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        ' All three sub-items are read before any setting is written. A row with
                        ' fewer than four sub-items therefore throws here and leaves every
                        ' created-date setting unchanged.
                        Dim colValue As String = litem.SubItems(1).Text
                        Dim colData As String = litem.SubItems(2).Text
                        Dim alternateValue As String = litem.SubItems(3).Text
                        ' The import flag is set first and is only turned off again by the Case
                        ' Else branch. Any recognised option leaves it True.
                        DocumentMetadata.MetadataSettings.ImportFolderCreatedDate = True

                        ' The option text must equal one of the resource strings exactly. The
                        ' first two cases compare against DateMappingOption1 and
                        ' DateMappingOption5, while the rest compare against the shared
                        ' MappingOption strings.
                        Select Case colValue
                            Case ResourceStrings.DateMappingOption1()
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.CurrentDate
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = colData
                            Case ResourceStrings.DateMappingOption5()
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.LastTwentyFourHours
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = colData
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.OneWeekFromNow
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.CurrentMonth
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = colData
                            Case ResourceStrings.MappingOption4()
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.CurrentYear
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = colData
                            ' Unrecognised or empty option text switches the import off and clears
                            ' the option and its data.
                            Case Else
                                DocumentMetadata.MetadataSettings.ImportFolderCreatedDate = False
                                DocumentMetadata.MetadataSettings.FolderCreatedDateOptions = MetadataSystemDateUpdateOptions.None
                                DocumentMetadata.MetadataSettings.FolderCreatedDate = ""
                        End Select
                        ' The alternate value is stored after every branch, including Case Else,
                        ' so it can be set even when the import is off.
                        DocumentMetadata.MetadataSettings.AlternateFolderCreatedDate = alternateValue
                    End If

                Catch ex As Exception
                    ' Failures while reading or applying the row are logged as "applying"
                    ' failures. Settings written before the failure keep their new values.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderCreatedDate(), ex.Message)
                End Try

            Catch ex As Exception
                ' Failures in the key lookup itself land here and are logged as "reading"
                ' failures.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedReadingFolderCreatedDate(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as ApplyFolderCreatedDate, for the row keyed by
        ''' FolderModifiedDateUniqueKey. Here every case compares against the shared MappingOption
        ''' strings. A failure in the outer lookup is caught without being logged.
        ''' </summary>
        Private Sub ApplyFolderModifiedDate()
            Try
                Dim itemIndex As Integer = 0
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.FolderModifiedDateUniqueKey())
                Try
                    If itemIndex <> -1 Then

                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        Dim colValue As String = litem.SubItems(1).Text
                        Dim colData As String = litem.SubItems(2).Text
                        Dim alternateValue As String = litem.SubItems(3).Text
                        DocumentMetadata.MetadataSettings.ImportFolderModifiedDate = True

                        ' The option-to-enum pairing matches the created-date routine: 1 is
                        ' CurrentDate, 2 is OneWeekFromNow, 3 is CurrentMonth, 4 is CurrentYear
                        ' and 5 is LastTwentyFourHours. Only the case order differs.
                        Select Case colValue
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.OneWeekFromNow
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = colData
                            Case ResourceStrings.MappingOption4()
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.CurrentYear
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = colData
                            Case ResourceStrings.MappingOption1()
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.CurrentDate
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = colData
                            Case ResourceStrings.MappingOption5()
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.LastTwentyFourHours
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.CurrentMonth
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = colData
                            ' Clears the data, resets the option and turns the import off, so no
                            ' stale modified-date mapping survives an unrecognised option.
                            Case Else
                                DocumentMetadata.MetadataSettings.FolderModifiedDate = ""
                                DocumentMetadata.MetadataSettings.FolderModifiedDateOptions = MetadataSystemDateUpdateOptions.None
                                DocumentMetadata.MetadataSettings.ImportFolderModifiedDate = False
                        End Select

                        DocumentMetadata.MetadataSettings.AlternateFolderModifiedDate = alternateValue
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderModifiedDate(), ex.Message)
                End Try

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes the folder created-by settings from the row keyed by FolderCreatedByUniqueKey.
        ''' Sub-item 3's Tag carries the alternate value's type, and it is stored alongside the
        ''' alternate text.
        ''' </summary>
        Private Sub ApplyFolderCreatedBy()
            Try
                Dim itemIndex As Integer = 0
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.FolderCreatedByUniqueKey())
                Try
                    If itemIndex <> -1 Then

                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        Dim colValue As String = litem.SubItems(1).Text
                        Dim colData As String = litem.SubItems(2).Text
                        Dim alternateValue As String = litem.SubItems(3).Text
                        ' The Tag object is converted implicitly to Integer. A non-numeric Tag
                        ' throws here, before any setting is written. A Tag of Nothing converts to
                        ' 0 and gets past this line.
                        Dim alternateType As Integer = litem.SubItems(3).Tag
                        DocumentMetadata.MetadataSettings.ImportFolderCreatedBy = True

                        ' Option text maps to a user field: 1 is Department, 2 is SamAccountName,
                        ' 3 is DisplayName, 4 is Organization and 5 is Email.
                        Select Case colValue
                            Case ResourceStrings.MappingOption4()
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.Organization
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = colData
                            Case ResourceStrings.MappingOption1()
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.Department
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = colData
                            Case ResourceStrings.MappingOption5()
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.Email
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = colData
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.SamAccountName
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.DisplayName
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = colData
                            Case Else
                                DocumentMetadata.MetadataSettings.ImportFolderCreatedBy = False
                                DocumentMetadata.MetadataSettings.FolderCreatedByOptions = MetadataSystemUserUpdateOptions.None
                                DocumentMetadata.MetadataSettings.FolderCreatedBy = ""
                        End Select

                        ' The Tag is parsed again as text. A Tag of Nothing throws here, after the
                        ' option fields were already written. That leaves AlternateFolderCreatedBy
                        ' unchanged and sends the error to the "applying" log entry.
                        DocumentMetadata.MetadataSettings.AlternateFolderCreatedByType = Integer.Parse(litem.SubItems(3).Tag)
                        DocumentMetadata.MetadataSettings.AlternateFolderCreatedBy = alternateValue
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderCreatedBy(), ex.Message)
                End Try

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedReadingFolderCreatedBy(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow and option-to-enum pairing as ApplyFolderCreatedBy, for the row keyed by
        ''' FolderModifiedByUniqueKey.
        ''' </summary>
        Private Sub ApplyFolderModifiedBy()
            Try
                Dim itemIndex As Integer = 0
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.FolderModifiedByUniqueKey())
                Try
                    If itemIndex <> -1 Then

                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        Dim colValue As String = litem.SubItems(1).Text
                        Dim colData As String = litem.SubItems(2).Text
                        Dim alternateValue As String = litem.SubItems(3).Text
                        DocumentMetadata.MetadataSettings.ImportFolderModifiedBy = True

                        Select Case colValue
                            Case ResourceStrings.MappingOption4()
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.Organization
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = colData
                            Case ResourceStrings.MappingOption1()
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.Department
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = colData
                            Case ResourceStrings.MappingOption5()
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.Email
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = colData
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.SamAccountName
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.DisplayName
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = colData
                            Case Else
                                DocumentMetadata.MetadataSettings.ImportFolderModifiedBy = False
                                DocumentMetadata.MetadataSettings.FolderModifiedByOptions = MetadataSystemUserUpdateOptions.None
                                DocumentMetadata.MetadataSettings.FolderModifiedBy = ""
                        End Select

                        ' The Tag on sub-item 3 must parse as an integer. Otherwise the inner
                        ' handler logs the failure after the option fields have been set, and
                        ' AlternateFolderModifiedBy is not updated.
                        DocumentMetadata.MetadataSettings.AlternateFolderModifiedByType = Integer.Parse(litem.SubItems(3).Tag)
                        DocumentMetadata.MetadataSettings.AlternateFolderModifiedBy = alternateValue
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderModifiedBy(), ex.Message)
                End Try

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedReadingFolderModifiedBy(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the folder content-type settings from the row keyed by DocumentTypeUniqueKey.
        ''' Unlike the date and user routines, there is no import flag to set or clear.
        ''' </summary>
        Private Sub ApplyFolderContentType()
            Try
                Dim itemIndex As Integer = 0
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.DocumentTypeUniqueKey())
                Try
                    If itemIndex <> -1 Then

                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        Dim colValue As String = litem.SubItems(1).Text
                        Dim colData As String = litem.SubItems(2).Text
                        Dim alternateValue As String = litem.SubItems(3).Text

                        ' Pairing: 1 is MIMEType, 2 is ApplicationName, 3 is UTI, 4 is
                        ' FileExtension and 5 is ContentType.
                        Select Case colValue
                            Case ResourceStrings.MappingOption4()
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.FileExtension
                                DocumentMetadata.MetadataSettings.FolderContentType = colData
                            Case ResourceStrings.MappingOption1()
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.MIMEType
                                DocumentMetadata.MetadataSettings.FolderContentType = colData
                            Case ResourceStrings.MappingOption5()
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.ContentType
                                DocumentMetadata.MetadataSettings.FolderContentType = colData
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.ApplicationName
                                DocumentMetadata.MetadataSettings.FolderContentType = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.UTI
                                DocumentMetadata.MetadataSettings.FolderContentType = colData
                            ' An unrecognised option resets the content type to None with empty
                            ' data. The alternate value below is still stored.
                            Case Else
                                DocumentMetadata.MetadataSettings.FolderContentTypeOption = MetadataContentTypeOptions.None
                                DocumentMetadata.MetadataSettings.FolderContentType = ""
                        End Select

                        DocumentMetadata.MetadataSettings.AlternateFolderContentType = alternateValue
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderContentType(), ex.Message)
                End Try

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedReadingFolderContentType(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Writes the folder approval-status settings from the approval-status row and then, when
        ''' present, the approver-comment settings from the approval-comment row. The comment row is
        ''' handled only when the status row exists.
        ''' </summary>
        Private Sub ApplyFolderContentApproval()
            Try
                Dim itemIndex As Integer = 0
                Dim colValue As String
                Dim colData As String
                Dim alternateValue As String
                itemIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.ApprovalStatusColumnUniqueKey())

                Try
                    If itemIndex <> -1 Then

                        Dim litem As ListViewItem = ItemsToMapListView.Items(itemIndex)
                        colValue = litem.SubItems(1).Text
                        colData = litem.SubItems(2).Text
                        alternateValue = litem.SubItems(3).Text

                        ' Starts at Standard. It is replaced only when option 4 supplies a status
                        ' name.
                        Dim defaultSelectedColumn As MetadataContentApprovalStatusOptions = MetadataContentApprovalStatusOptions.Standard

                        Select Case colValue
                            Case ResourceStrings.MappingOption4()
                                ' Under option 4, the data column holds a status name rather than
                                ' a column name. A "none" entry, matched regardless of case, is
                                ' first swapped for the enum's own name for that status.
                                If String.Equals(colData, ResourceStrings.NoneText(), StringComparison.InvariantCultureIgnoreCase) Then
                                    colData = ResourceStrings.NoneStatusName()
                                End If
                                ' The text must name a member of
                                ' MetadataContentApprovalStatusOptions. A name that fails to parse
                                ' throws, and the inner handler logs it. The alternate value and
                                ' the comment row are then not processed.
                                defaultSelectedColumn = [Enum].Parse(GetType(MetadataContentApprovalStatusOptions), colData)
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = defaultSelectedColumn
                            ' The remaining options store a fixed status and use the data column
                            ' as the source column name. Option 4 leaves the stored column name as
                            ' it was.
                            Case ResourceStrings.MappingOption2()
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.CreatedBy
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatusColumnName = colData
                            Case ResourceStrings.MappingOption3()
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.ModifiedBy
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatusColumnName = colData
                            Case ResourceStrings.MappingOption1()
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.ApprovedBy
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatusColumnName = colData
                            Case ResourceStrings.MappingOption5()
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.CurrentDate
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatusColumnName = colData
                            ' An unrecognised option falls back to Standard with no source column.
                            Case Else
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatus = MetadataContentApprovalStatusOptions.Standard
                                DocumentMetadata.MetadataSettings.FolderContentApprovalStatusColumnName = ""
                        End Select

                        ' Stored after any branch, including the fallback.
                        DocumentMetadata.MetadataSettings.AlternateFolderContentApprovalStatus = alternateValue


                        Dim itemCommentIndex As Integer = 0
                        ' The comment row is looked up separately, and its absence simply leaves
                        ' the comment settings untouched.
                        itemCommentIndex = ItemsToMapListView.Items.IndexOfKey(ResourceStrings.ApprovalCommentColumnUniqueKey())

                        If itemCommentIndex <> -1 Then

                            Dim litemComment As ListViewItem = ItemsToMapListView.Items(itemCommentIndex)
                            Dim ColCdWithComment As String = litemComment.SubItems(1).Text
                            Dim ColDataComment As String = litemComment.SubItems(2).Text
                            ' alternateValue is reused. From here on it holds the comment row's
                            ' alternate value, not the status row's.
                            alternateValue = litemComment.SubItems(3).Text

                            ' Pairing for comments: 1 is ApprovalComments, 2 is ApprovedBy, 3 is
                            ' ModifiedBy, 4 is CreatedBy and 5 is CurrentDate. The data column is
                            ' stored as the comment source.
                            Select Case ColCdWithComment
                                Case ResourceStrings.MappingOption4()
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.CreatedBy
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ColDataComment
                                Case ResourceStrings.MappingOption2()
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.ApprovedBy
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ColDataComment
                                Case ResourceStrings.MappingOption3()
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.ModifiedBy
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ColDataComment
                                Case ResourceStrings.MappingOption1()
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.ApprovalComments
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ColDataComment
                                Case ResourceStrings.MappingOption5()
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.CurrentDate
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ColDataComment
                                Case Else
                                    DocumentMetadata.MetadataSettings.FolderApproverCommentsOption = MetadataApproverCommentOptions.None
                                    DocumentMetadata.MetadataSettings.FolderContentApprovalStatusComment = ""
                            End Select
                            ' Stored after any comment branch, including None.
                            DocumentMetadata.MetadataSettings.AlternateFolderContentApprovalStatusComment = alternateValue
                        End If

                    End If

                Catch ex As Exception
                    ' A failure anywhere in the status or comment handling lands here. Fields
                    ' already written keep their values.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedApplyingFolderApproval(), ex.Message)
                End Try

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.MappingLogSource(), ResourceStrings.FailedReadingFolderApproval(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' This is the way of checking custom property is exists or not.
        ''' </summary>
        ''' <param name="name"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnMapping(ByVal name As String, ByVal value As String)
            ' Adds or updates a row in mColumnMappingTable, looked up by value rather than by
            ' name. Rows.Find needs the table to have a primary key; without one it throws
            ' MissingPrimaryKeyException.
            Dim dr As DataRow
            dr = mColumnMappingTable.Rows.Find(New Object() {value})

            If Not dr Is Nothing Then
                ' On a hit, the name goes into MappedPropertyNameColumn and the value into
                ' PropertyValueColumn. A new row instead fills PropertyNameColumn.
                dr.Item(ResourceStrings.MappedPropertyNameColumn()) = name
                dr.Item(ResourceStrings.PropertyValueColumn()) = value
            Else
                ' On a miss, a new row is appended. Rows.Add throws if the row breaks a key or
                ' other constraint on the table.
                dr = mColumnMappingTable.NewRow()
                dr(ResourceStrings.PropertyNameColumn()) = name
                dr(ResourceStrings.PropertyValueColumn()) = value
                mColumnMappingTable.Rows.Add(dr)
            End If
        End Sub

        ''' <summary>
        ''' This is the way of checking Metadata custom property is exists or not.
        ''' </summary>
        ''' <param name="name"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub SetFileMapping(ByVal name As String, ByVal value As String)
            ' Same add-or-update as SetColumnMapping, on mFileMappingTable, but the primary-key
            ' lookup uses name. Calling it again with the same name updates the existing row once
            ' that row can be found.
            Dim dr As DataRow
            dr = mFileMappingTable.Rows.Find(name)

            If Not dr Is Nothing Then
                dr.Item(ResourceStrings.MappedPropertyNameColumn()) = name
                dr.Item(ResourceStrings.PropertyValueColumn()) = value
            Else
                dr = mFileMappingTable.NewRow()
                dr(ResourceStrings.PropertyNameColumn()) = name
                dr(ResourceStrings.PropertyValueColumn()) = value
                mFileMappingTable.Rows.Add(dr)
            End If
        End Sub

        ''' <summary>
        ''' This is the way of updating Metadata custom property is exists or not.
        ''' </summary>
        ''' <param name="name"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub SetPropertyMapping(ByVal name As String, ByVal value As String)
            ' Same add-or-update on mPropertyMappingTable, also looked up by name. It writes the
            ' same columns as SetFileMapping on both the update and the add path.
            Dim dr As DataRow
            dr = mPropertyMappingTable.Rows.Find(name)

            If Not dr Is Nothing Then
                dr.Item(ResourceStrings.MappedPropertyNameColumn()) = name
                dr.Item(ResourceStrings.PropertyValueColumn()) = value
            Else
                dr = mPropertyMappingTable.NewRow()
                dr(ResourceStrings.PropertyNameColumn()) = name
                dr(ResourceStrings.PropertyValueColumn()) = value
                mPropertyMappingTable.Rows.Add(dr)
            End If
        End Sub

        ''' <summary>
        ''' Fills three rich text boxes and three name lists from ColumnMetadata.ColumnManager.
        ''' Progress is reported as a marquee that starts at 0 and always ends at 100.
        ''' </summary>
        Private Sub LoadColumnLists()
            Try
                ' The marquee style is set before the first update, so the 0 to 100 updates show
                ' activity rather than real progress.
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ColumnsTitle(), 0)
                'Load data to metadata
                mIsLoadingColumns = True
                ' mIsLoadingColumns is raised just above and lowered in Finally, so it reads True
                ' only while the lists are being filled. It is reset even if loading fails.
                RtxtSharePointColumns.Text = ""
                For Each colName As String In ColumnMetadata.ColumnManager.Columns
                    ' Each name is followed by the separator, so the text ends with a trailing
                    ' separator. For example, columns A and B give "A" + sep + "B" + sep.
                    RtxtSharePointColumns.AppendText(colName + ResourceStrings.ColumnListSeparator())
                    ' The text boxes are emptied at the start, but the lists are only appended to.
                    ' Calling this twice without clearing the lists adds every name again.
                    mSharePointColumnList.Add(colName)
                Next
                RtxtMetadataColumns.Text = ""
                For Each colName1 As String In ColumnMetadata.ColumnManager.MetadataColumns
                    RtxtMetadataColumns.AppendText(colName1 + ResourceStrings.ColumnListSeparator())
                    mMetadataColumnList.Add(colName1)
                Next
                RtxtCustomProperties.Text = ""
                For Each custName As String In ColumnMetadata.ColumnManager.FilePropertyColumns
                    RtxtCustomProperties.AppendText(custName + ResourceStrings.ColumnListSeparator())
                    mFilePropertyColumnList.Add(custName)
                Next

            Catch ex As Exception
                ' A failure stops loading at that point. Text boxes and lists keep whatever was
                ' added before it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnListLogSource(), ResourceStrings.FailedLoadingColumns(), ex.Message)
            Finally
                ' Runs in Finally with a zero handle, so it happens whether or not loading threw.
                Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(System.IntPtr.Zero)
                mIsLoadingColumns = False
                ' Reports completion even after a logged failure, so the progress display always
                ' finishes.
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ColumnsTitle(), 100)
            End Try
        End Sub

    End Class
End Namespace
